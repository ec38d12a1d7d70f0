Imports System.IO

''' <summary>
''' Issue 3: the .mdb data store (ADODB and ADOX stand-ins over SQLite) through the project's own
''' calls and SQL.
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

    <Fact>
    Public Sub JetSqlOfTheCodeRuns()
        Dim g As JalreNo.clsGlobal = Nothing
        Dim db As String = NewDatabase(g, "ARKSP_Data.mdb")
        Dim cn As Object = g.OpenConnection(db)
        cn.Execute("Create table tblOptions      ([Option] Text(255), [Value] Text(255))")
        cn.Execute("Insert into tblOptions Values('ShowDialog','True')")
        cn.Execute("Create table tblSSO_Server_Settings         ([Properties] Text(255), [Values] Memo)")
        cn.Execute("Create table tblList_Top_Items                (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Number of Items] Number)")
        cn.Execute("Create table tblPortal_UsersProfile                   ([Portal URL] text(255),[Portal Name] text(255))")

        ' Unbracketed Option and Values (modFunctions.7, frmSso).
        Assert.Equal("True", g.OpenQuery("Select * from tblOptions where Option = 'ShowDialog'", cn)("Value").Value)
        Dim sso As Object = g.OpenQuery("Select * from tblSSO_Server_Settings Where 1=2", cn)
        sso.AddNew() : sso.Fields("Properties").Value = "Ticket Time-out" : sso.Fields("Values").Value = "2" : sso.Update()
        Assert.Equal("2", cn.Execute("SELECT Properties, Values From tblSSO_Server_Settings where Properties In ('Ticket Time-out')")("Values").Value)

        ' TOP inside IN, LIKE, <>, as frmlistdetails builds a Top List Items query.
        For Each n As Integer In {5, 9, 9, 1}
            cn.Execute("Insert into tblList_Top_Items ([Web URL], ListName, [Number of Items]) Values('http://srv/web', 'Docs', " & n & ")")
        Next
        Dim top As Object = cn.Execute("SELECT [Web URL], [Number of Items] from tblList_Top_Items Where (ListName = 'docs' AND ([Web URL] LIKE 'http://srv%')) And [Number of Items] in (select top 2 [Number of Items] from tblList_Top_Items group by [Number of Items] order by [Number of Items] Desc) And [Number of Items] <> 0")
        Assert.Equal(3, top.RecordCount)

        ' Filter, Requery, AddNew and a column added since (Portal users profile).
        Dim prof As Object = g.OpenQuery("select * from tblPortal_UsersProfile", cn)
        prof.Filter = "[Portal Name]=" & g.Quotes("Main") & " And [Portal URL]= " & g.Quotes("http://srv")
        prof.Requery()
        Assert.True(prof.Eof())
        prof.AddNew() : prof.Fields("Portal Name").value = "Main" : prof.Fields("Portal URL").value = "http://srv" : prof.Update()
        prof.Filter = ""
        cn.Execute("Alter Table tblPortal_UsersProfile Add [Department] Memo")
        prof.Requery()
        Assert.Equal(3, prof.Fields.Count)
        Assert.Equal(1, prof.RecordCount)

        ' DELETE *, trim, lcase.
        cn.Execute("DELETE * FROM tblOptions WHERE trim(Option)=" & g.Quotes("ShowDialog"))
        cn.Execute("Delete from tblPortal_UsersProfile Where lcase([Portal Name])=" & g.Quotes("main"))
        Assert.True(g.OpenQuery("Select * from tblPortal_UsersProfile", cn).Eof)
        Assert.True(g.OpenQuery("Select * from tblOptions", cn).Eof)
        cn.Close()
    End Sub

    <Fact>
    Public Sub UninstallWalksDistinctTaskNames()
        Dim g As JalreNo.clsGlobal = Nothing
        Dim schedulePath As String = NewDatabase(g, "ARKSP_Global.mdb")
        Dim cn As Object = g.OpenConnection(schedulePath)
        cn.Execute("Create Table TblSchedule       ([TaskName] Text(255), [ReportName] Text(100), [URL] Memo, [ExportPath] Memo, [ExportType] Text(10), [FileOption] Text(100), [Publish to] Memo,[Publish Option] Text(100), [Publish Type] Text(10), [PrinterName] Text(255), [File Name] Text(255))")
        For Each task As String In {"Nightly", "Weekly", "Nightly"}
            cn.Execute("Insert into TblSchedule ([TaskName]) Values(" & g.Quotes(task) & ")")
        Next
        cn.Close()

        ' As BrasaRio's modStartup.CheckTasks: count with one walk, then reopen and read each name.
        Dim objdbRead As Object = CreateObject("ADODB.Connection")
        Dim objdbRec As Object = CreateObject("ADODB.Recordset")
        objdbRead.Open("Provider=Microsoft.Jet.OLEDb.4.0;Data Source=" & schedulePath)
        objdbRec.open("Select Distinct TaskName from tblSchedule", objdbRead, 0, 3)
        Dim count As Integer = 0
        Do While Not objdbRec.Eof()
            count += 1
            objdbRec.MoveNext()
        Loop
        objdbRec.Close()
        objdbRec.open("Select Distinct TaskName from tblSchedule", objdbRead, 0, 3)
        Dim names As New List(Of String)
        Do While Not objdbRec.Eof
            names.Add(objdbRec("TaskName").Value)
            objdbRec.MoveNext()
        Loop
        objdbRec.close()
        objdbRead.close()

        Assert.Equal(2, count)
        names.Sort()
        Assert.Equal({"Nightly", "Weekly"}, names.ToArray())
    End Sub

End Class
