Imports System.IO

''' <summary>
''' Issue 6: a report's rows reach the grid through ARKSP's FillGrid (ADODB query bound to the grid,
''' then InitSort/DoSort) and leave it through clsExporter's CSV export.
''' </summary>
Public Class GridTests

    <Fact>
    Public Sub FillGridRowsExportAsCsvInSortedOrder()
        Dim LDir As String = NewTempDir("GridTests")
        Dim g As New JalreNo.clsGlobal(Path.Combine(LDir, "ARKSPErrorLog.txt"), "Tests", True)
        Dim db As String = LDir & "\ARKSP_Data.mdb"
        Assert.True(g.CreateMDB(db))
        Dim cn As Object = g.OpenConnection(db)
        cn.Execute("Create Table tblPortal_Users ([Display Name] Text(255), [Number of Users] Long)")
        cn.Execute("Insert Into tblPortal_Users Values ('carol', 3)")
        cn.Execute("Insert Into tblPortal_Users Values ('Alice', 12)")
        cn.Execute("Insert Into tblPortal_Users Values ('bob', 7)")
        cn.Close()

        Dim frm As New ARKSP.frmPortalSummaryReport
        SetGlobal("GObjGlobal", g)
        SetGlobal("GStrDBName", db)
        SetGlobal("MDIform", New ARKSP.frmMain)
        SetGlobal("Objfrm", frm)
        CallModule("modFunctions", "FillGrid", frm.vsFlexgrd, "SELECT [Display Name], [Number of Users] FROM tblPortal_Users")

        ' InitSort sorts by the first column, as text without regard to case.
        Dim exporter As New ARKSPExporter.clsExporter("ARKSP", "1.0", Path.Combine(LDir, "ARKSPErrorLog.txt"), "http://portal", "Portal", LDir, "Users", "CSV", frm.vsFlexgrd, True, "Users")
        Assert.True(exporter.OpenExport())
        Assert.True(exporter.Export("Users", "http://portal"))
        Assert.True(exporter.CloseExport())

        Dim lines() As String = File.ReadAllLines(Path.Combine(LDir, "Users.CSV"))
        Dim head As Integer = Array.IndexOf(lines, """Display Name"",""Number of Users""")
        Assert.True(head > 0, String.Join(vbLf, lines))
        Assert.Equal({"""Alice"",""12""", """bob"",""7""", """carol"",""3""", ""}, lines.Skip(head + 1).ToArray())
        frm.Dispose()
    End Sub

End Class
