Imports System.IO
Imports System.Reflection

''' <summary>
''' What ARKSP's start rests on, through its own code: the licence check (CheckEval), the
''' default tables of ARKSP_Global.mdb (modDefaultTbls.CreateDefaultTables), the fresh
''' ARKSP_Data.mdb (clsInfo.CheckAndCreateTable) and the exit's ClearDB.
''' </summary>
Public Class StartupTests

    Private Shared Function CheckEval(ByVal ABlnRegister As Boolean) As Boolean
        Return CallModule("modFunctions", "CheckEval", ABlnRegister)
    End Function

    <Fact>
    Public Sub CheckEvalGivesTheEvaluationAndRegistrationIsRefused()
        Dim LDir As String = NewTempDir("StartupTests") & "\"
        SetGlobal("GObjGlobal", New JalreNo.clsGlobal(LDir & "Log\ARKSPErrorLog.txt", "Tests", True))
        Dim LCwd As String = Environment.CurrentDirectory
        ' CheckEval hands the licence component the current folder, where it keeps its first run.
        Environment.CurrentDirectory = LDir
        Try
            Assert.True(CheckEval(False))
            Assert.Equal(1, CInt(GetGlobal("GVSSEvalType")))
            Assert.Equal(1, GetGlobal("GINthDay"))
            Assert.Equal(30, GetGlobal("GITotalDay"))
            Assert.False(GetGlobal("GblnIsEvalPeriodExpired"))
            Assert.Equal("Evaluation License", GetGlobal("GStrLicenseDisplayName"))
            Assert.StartsWith("This is a 30-day evaluation version", GetGlobal("GStrEvalMsg"))

            ' Activate: the licence server refuses; the product stays an evaluation and says so.
            Assert.True(CheckEval(True))
            Assert.Equal(1, CInt(GetGlobal("GVSSEvalType")))
            Assert.Contains("Registration was refused", GetGlobal("GStrLicenseDesc"))

            ' Past the period the check marks the licence expired, which closes the program.
            File.WriteAllText(LDir & "ARKSP_4.5_Evaluation.txt", Date.Today.AddDays(-30).ToString("yyyy-MM-dd"))
            Assert.True(CheckEval(False))
            Assert.Equal(0, CInt(GetGlobal("GVSSEvalType")))
            Assert.True(GetGlobal("GblnIsEvalPeriodExpired"))
        Finally
            Environment.CurrentDirectory = LCwd
        End Try
    End Sub

    ' The start's CheckAppInstances, here in the test runner's process: alone it lets the program
    ' start; with a second process running the same program file (the runner, waiting for a key) it
    ' refuses with its message, under Mono too, where that process is named after the runtime.
    <Fact>
    Public Sub ASecondCopyOfTheProgramIsRefused()
        SetGlobal("GObjGlobal", New JalreNo.clsGlobal(NewTempDir("StartupTests") & "\Log\ARKSPErrorLog.txt", "Tests", True))
        Dim LCheck As MethodInfo = ARKSPAssembly.GetType("ARKSP.modFunctions").GetMethod("CheckAppInstances", BindingFlags.NonPublic Or BindingFlags.Static)
        Assert.True(LCheck.Invoke(Nothing, Nothing))
        ' Processes that end while the check reads them are no copies: beside loops of short
        ' processes the check lets the program start, with no question.
        Dim LLoops As List(Of Process) = Enumerable.Range(1, 3).Select(Function(i) Process.Start("sh", "-c ""while :; do /bin/true; done""")).ToList()
        Try
            Assert.Empty(DismissBoxes(Sub() Assert.All(Enumerable.Range(1, 20), Sub(i) Assert.True(LCheck.Invoke(Nothing, Nothing)))))
        Finally
            LLoops.ForEach(Sub(p) p.Kill())
        End Try
        Dim LStart As New ProcessStartInfo("mono", """" & Application.ExecutablePath & """ Tests.dll -method None -wait")
        LStart.UseShellExecute = False
        LStart.RedirectStandardInput = True
        LStart.RedirectStandardOutput = True
        Using p As Process = Process.Start(LStart)
            Dim LTexts As List(Of String) = DismissBoxes(Sub() Assert.False(LCheck.Invoke(Nothing, Nothing)))
            p.StandardInput.Close()
            p.WaitForExit()
            Assert.Equal({"More than one instance of ARKSP cannot be executed at the same time."}, LTexts)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultTablesAndAFreshDataDatabase()
        Dim LDir As String = NewTempDir("StartupTests")
        Dim g As JalreNo.clsGlobal = UseGlobalDb(LDir)
        LDir &= "\"
        Dim LGlobalDb As String = LDir & "ARKSP_Global.mdb"
        Dim cn As Object = g.OpenConnection(LGlobalDb)
        Dim rs As Object = g.OpenQuery("Select * from tblOptions where Option = 'ShowDialog'", cn)
        Assert.Equal("True", rs("Value").Value)
        rs = g.OpenQuery("Select * from tblOptions where Option = 'LastCleanupOn'", cn)
        Assert.Matches("^\d{14}$", CStr(rs("Value").Value))
        Assert.Equal(32, g.OpenQuery("Select * from tblScopeLevel", cn).RecordCount)
        For Each t As String In {"tblFilter", "tblUrls", "TblReportHdr", "TblReportTabs", "TblVirtualServer", "TblSiteArea", "TblList", "TblSchedule", "TblCriteria", "TblTaskHistory", "TblErrorReport", "TblReportDetails"}
            Assert.Equal(1, g.OpenQuery("Select * from " & t, cn).State)
        Next
        cn.Execute("Update tblOptions Set [Value] = 'False' Where [Option] = 'ShowDialog'")
        cn.Close()
        ' An existing global database is kept with its settings.
        CallModule("modDefaultTbls", "CreateDefaultTables")
        Assert.True(g.HasData("Select * from tblOptions where Option = 'ShowDialog' and Value = 'False'", LGlobalDb))

        ' The data database is made anew at every start: a row left from the last run is gone.
        Dim LDataDb As String = LDir & "ARKSP_Data.mdb"
        Assert.True(ARKSPSupport.clsInfo.CheckAndCreateTable(g, LDataDb))
        g.OpenConnection(LDataDb).Execute("Insert into tblSSO_Server_Settings (Properties) Values ('Ticket Time-out')")
        Assert.True(g.HasData("Select * from tblSSO_Server_Settings", LDataDb))
        Assert.True(ARKSPSupport.clsInfo.CheckAndCreateTable(g, LDataDb))
        Assert.False(g.HasData("Select * from tblSSO_Server_Settings", LDataDb))
        ' No table of either database failed to be created.
        Dim LLog As String = Path.Combine(LDir, "Log", "ARKSPErrorLog.txt")
        Assert.DoesNotContain("Create", If(File.Exists(LLog), File.ReadAllText(LLog), ""))
    End Sub

    <Fact>
    Public Sub ClearDBDeletesTheDataAndEmptiesFiltersAndErrors()
        Dim LDir As String = NewTempDir("StartupTests")
        Dim g As JalreNo.clsGlobal = UseGlobalDb(LDir)
        LDir &= "\"
        SetGlobal("GStrDBName", LDir & "ARKSP_Data.mdb")
        Assert.True(ARKSPSupport.clsInfo.CheckAndCreateTable(g, LDir & "ARKSP_Data.mdb"))
        Dim cn As Object = g.OpenConnection(LDir & "ARKSP_Global.mdb")
        cn.Execute("Insert into tblFilter ([ReportName], [Path]) Values ('Virtual Server.Site Collection Summary', 'http://localhost')")
        cn.Execute("Insert into tblErrorReport ([ReportCategory], [ReportName], [Name]) Values ('Virtual Server', 'Site Collection Summary', 'Portal')")
        cn.Close()

        Using frm As New ARKSP.frmMain
            frm.ClearDB()
        End Using
        Assert.False(File.Exists(Path.Combine(LDir, "ARKSP_Data.mdb")))
        Assert.False(g.HasData("Select * from tblFilter", LDir & "ARKSP_Global.mdb"))
        Assert.False(g.HasData("Select * from tblErrorReport", LDir & "ARKSP_Global.mdb"))
        Assert.True(g.HasData("Select * from tblOptions", LDir & "ARKSP_Global.mdb"))
    End Sub

End Class
