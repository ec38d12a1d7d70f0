Imports System.Reflection

''' <summary>
''' Every form of the three programs builds itself from its designer and the resources
''' embedded under its class name.
''' </summary>
Public Class FormResourceTests

    <Fact>
    Public Sub EveryFormInitializes()
        Dim failures As New List(Of String)
        For Each asm As Assembly In {GetType(ARKSP.frmMain).Assembly, GetType(QuadaRa.frmSchedule).Assembly, GetType(BrasaRio.frmUninstall).Assembly}
            For Each t As Type In asm.GetTypes()
                If t.IsAbstract OrElse Not GetType(Form).IsAssignableFrom(t) OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                Try
                    CType(Activator.CreateInstance(t), Form).Dispose()
                Catch ex As Exception
                    failures.Add(t.FullName & ": " & ex.GetBaseException().Message)
                End Try
            Next
        Next
        Assert.Empty(failures)
    End Sub

End Class
