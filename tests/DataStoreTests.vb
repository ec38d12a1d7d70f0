Imports System.IO

''' <summary>
''' Issue 3: the .mdb data store (ADODB and ADOX stand-ins over SQLite) through JalreNo's clsGlobal
''' (CreateMDB, OpenConnection, OpenQuery, Zap, HasData) as the programs call it.
''' </summary>
Public Class DataStoreTests

    ' A new database in a new folder, named with a backslash as the programs build their paths.
    Private Shared Function NewDatabase(ByRef AGlobal As JalreNo.clsGlobal, ByVal AName As String) As String
        Dim LDir As String = NewTempDir("DataStoreTests")
        AGlobal = New JalreNo.clsGlobal(Path.Combine(LDir, "Log", "ARKSPErrorLog.txt"), "Tests", True)
        Dim LDb As String = LDir & "\" & AName
        Assert.True(AGlobal.CreateMDB(LDb))
        Assert.True(File.Exists(Path.Combine(LDir, AName)))
        Return LDb
    End Function

    <Fact>
    Public Sub RowsAddedThroughOpenQueryReadBackAndZapDeletes()
        Dim g As JalreNo.clsGlobal = Nothing
        Dim db As String = NewDatabase(g, "ARKSP_Global.mdb")
        Dim cn As Object = g.OpenConnection(db)
        Assert.NotNull(cn)
        cn.Execute("Create Table TblTaskHistory    ([TaskName] Text(255), [TaskRunTime] Date,[TaskEndTime] Date,[TaskFolder] Text(255))")

        ' As QuadaRa records a run: open on this task and second, then AddNew/Update.
        Dim runs() As Date = {#3/5/2004 2:07:09 PM#, #3/6/2004 8:00:00 AM#}
        For Each run As Date In runs
            Dim rs As Object = g.OpenQuery("Select * from tblTaskHistory Where TaskName = " & g.Quotes("Nightly") & " And " &
                                           " Format(TaskRunTime, 'yyyyMMddHHmmss') =" & g.Quotes(Format(run, "yyyyMMddHHmmss")), cn)
            Assert.True(rs.EOF)
            rs.AddNew()
            rs.Fields("TaskName").value = "Nightly"
            rs.Fields("TaskRunTime").value = run
            rs("TaskFolder") = "Power Reports\Nightly"
            rs.Update()
            rs.Close()
        Next

        Dim back As Object = g.OpenQuery("SELECT * FROM tblTaskHistory WHERE [TaskName] = 'Nightly' ORDER BY [TaskRunTime] DESC", cn)
        Assert.Equal(2, back.RecordCount)
        Assert.Equal(7, back.Fields("TaskRunTime").Type)
        Assert.Equal(runs(1), back("TaskRunTime").Value)
        Assert.Equal(DBNull.Value, back("TaskEndTime").Value)
        back.MoveNext()
        Assert.Equal(runs(0), back("TaskRunTime").Value)
        Assert.Equal("Power Reports\Nightly", back.Fields("TaskFolder").Value)
        back.Close()
        cn.Close()

        Assert.True(g.Zap(db, "tblTaskHistory", "TaskName='Nightly'"))
        Assert.False(g.HasData("Select * from tblTaskHistory", db))
    End Sub

End Class
