Imports System.IO
Imports System.Reflection

''' <summary>
''' What the test classes share: ARKSP's Friend modules and a form's Friend controls, reached by
''' reflection; a new temp folder; a program folder's global database as ARKSP's start makes it.
''' </summary>
Friend Module TestApp

    Friend ReadOnly ARKSPAssembly As Assembly = GetType(ARKSP.frmMain).Assembly

    Friend Sub SetGlobal(ByVal AName As String, ByVal AValue As Object)
        ARKSPAssembly.GetType("ARKSP.modVariables").GetField(AName).SetValue(Nothing, AValue)
    End Sub

    Friend Function GetGlobal(ByVal AName As String) As Object
        Return ARKSPAssembly.GetType("ARKSP.modVariables").GetField(AName).GetValue(Nothing)
    End Function

    ' A member of modFunctions or modDefaultTbls, called as the program calls it.
    Friend Function CallModule(ByVal AModule As String, ByVal AName As String, ByVal ParamArray AArgs() As Object) As Object
        Return ARKSPAssembly.GetType("ARKSP." & AModule).GetMethod(AName).Invoke(Nothing, AArgs)
    End Function

    Friend Function Ctl(ByVal AForm As Object, ByVal AName As String) As Object
        Return AForm.GetType().GetProperty(AName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(AForm, Nothing)
    End Function

    ' A new folder under the temp folder, in one named after the test class.
    Friend Function NewTempDir(ByVal AClass As String) As String
        Dim LDir As String = Path.Combine(Path.GetTempPath(), AClass, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(LDir)
        Return LDir
    End Function

    ' As ARKSP's start sets up its folder ADir (paths with backslashes, as Main builds them): the
    ' error log's clsGlobal, and ARKSP_Global.mdb with its default tables (CreateDefaultTables).
    Friend Function UseGlobalDb(ByVal ADir As String) As JalreNo.clsGlobal
        Dim g As New JalreNo.clsGlobal(ADir & "\Log\ARKSPErrorLog.txt", "Tests", True)
        SetGlobal("GObjGlobal", g)
        SetGlobal("GStrFilterDBName", ADir & "\ARKSP_Global.mdb")
        CallModule("modDefaultTbls", "CreateDefaultTables")
        Return g
    End Function

    ' Runs AAction and closes every dialog it shows, returning their texts (a message box's own).
    ' Each dialog is closed after the timer's tick returns, so one that asks on closing is answered
    ' by a later tick.
    Friend Function DismissBoxes(ByVal AAction As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim closing As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       If f.Modal AndAlso closing.Add(f) Then
                                           Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           texts.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                                           f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                       End If
                                   Next
                               End Sub
        timer.Start()
        AAction()
        timer.Stop()
        Return texts
    End Function

End Module
