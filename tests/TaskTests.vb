Imports System.IO
Imports System.Reflection

''' <summary>
''' Power Reports tasks through the project's own code. The task wizard (frmTask)
''' saves a task's schedule to the job scheduler and loads it back; QuadaRa runs a task saved in
''' the tables; BrasaRio /Uninstall clears a program folder holding tasks.
''' </summary>
Public Class TaskTests

    Private Shared ReadOnly OutDir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Keeps files and folders of the program folder as they were: files listed are put back (or
    ''' removed when they were not there), folders listed are removed when they were not there.
    ''' </summary>
    Private NotInheritable Class OutGuard
        Implements IDisposable
        Private ReadOnly MFiles As New Dictionary(Of String, Byte())
        Private ReadOnly MNewDirs As New List(Of String)

        Public Sub New(ByVal AFiles() As String, ByVal ADirs() As String)
            For Each LFile As String In AFiles
                Dim LPath As String = Path.Combine(OutDir, LFile)
                MFiles(LPath) = If(File.Exists(LPath), File.ReadAllBytes(LPath), Nothing)
            Next
            For Each LDir As String In ADirs
                If Not Directory.Exists(Path.Combine(OutDir, LDir)) Then MNewDirs.Add(Path.Combine(OutDir, LDir))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each LPair As KeyValuePair(Of String, Byte()) In MFiles
                If LPair.Value Is Nothing Then
                    If File.Exists(LPair.Key) Then File.Delete(LPair.Key)
                ElseIf Directory.Exists(Path.GetDirectoryName(LPair.Key)) Then
                    ' Put back whole, so a program reading the file meanwhile never finds it half written.
                    File.WriteAllBytes(LPair.Key & ".tasktests", LPair.Value)
                    If File.Exists(LPair.Key) Then
                        File.Replace(LPair.Key & ".tasktests", LPair.Key, Nothing)
                    Else
                        File.Move(LPair.Key & ".tasktests", LPair.Key)
                    End If
                End If
            Next
            For Each LDir As String In MNewDirs
                If Directory.Exists(LDir) Then Directory.Delete(LDir, True)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Fills step 8 of the wizard as a user does and lets the wizard register the task with the
    ''' scheduler (frmTask.SetScheduleTaskDetails).
    ''' </summary>
    Private Shared Sub SaveSchedule(ByVal AName As String, ByVal AStrType As String, ByVal ASetUp As Action(Of ARKSP.frmTask))
        Using frm As New ARKSP.frmTask
            frm.GetType().GetField("GStrMode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, "Create")
            Ctl(frm, "TxtTaskName").Text = AName
            Ctl(frm, "txtRunas").Text = "CONTOSO\spadmin"
            Dim info As Object = GetGlobal("GTaskInfo")
            info.GStrMonthsSel = ""
            Ctl(frm, "cboScheduleTask").SelectedIndex = Ctl(frm, "cboScheduleTask").Items.IndexOf(AStrType)
            ' The wizard reads the picker's text, which a picker only has once its window is made.
            Dim LHandle As IntPtr = Ctl(frm, "dtpStartTime").Handle
            Ctl(frm, "dtpStartTime").Value = Date.Today.AddHours(7).AddMinutes(15)
            If ASetUp IsNot Nothing Then ASetUp(frm)
            ' As frmAdvanced and frmPassword leave them, after the schedule label's last refresh.
            info.GStrPassword = "secret"
            info.GStrStartDate = "3/4/2031"
            info.GBEndDate = True
            info.GStrEndDate = "3/4/2032"
            info.GBRepeat = False
            frm.SetScheduleTaskDetails()
        End Using
    End Sub

    ' Whether the wizard shows a schedule group: Visible reads False while the wizard is off screen,
    ' so the control's own flag (Mono's is_visible) is read.
    Private Shared Function GroupShown(ByVal AForm As Object, ByVal AIndex As Integer) As Boolean
        Dim LGroup As Control = Ctl(AForm, "FrmScheduleInfo").Item(AIndex)
        Return CBool(GetType(Control).GetField("is_visible", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(LGroup))
    End Function

    ' A column of the task's rows in a table.
    Private Shared Function TaskRows(ByVal g As JalreNo.clsGlobal, ByVal cn As Object, ByVal ATable As String, ByVal AName As String, ByVal AColumn As String) As List(Of String)
        Dim LRows As New List(Of String)
        Dim rs As Object = g.OpenQuery("Select * from " & ATable, cn)
        Do While Not rs.EOF
            If rs("TaskName").Value.ToString = AName Then LRows.Add(rs(AColumn).Value.ToString)
            rs.MoveNext()
        Loop
        rs.Close()
        Return LRows
    End Function

    Private Shared Function LoadSchedule(ByVal AName As String) As ARKSP.frmTask
        Dim frm As New ARKSP.frmTask
        Dim LStrParameters As String = ""
        Dim LBlnAccount As Boolean = True
        frm.LoadTaskDetails(AName, LStrParameters, LBlnAccount)
        Return frm
    End Function

    <Fact>
    Public Sub WeeklyTaskSavedByTheWizardLoadsBackWithItsSchedule()
        Dim LDir As String = NewTempDir("TaskTests")
        UseGlobalDb(LDir)
        Dim name As String = "TaskTests Weekly " & Path.GetFileName(LDir)
        Using New OutGuard({"ScheduledTasks.xml"}, {})
            ' Typed with a leading space, which the task's name loses.
            SaveSchedule(" " & name, "Weekly", Sub(f)
                                             Ctl(f, "UDWeek").Value = 2
                                             Dim days As Object = Ctl(f, "chkday")
                                             For i As Integer = 0 To days.UBound
                                                 Dim d As String = Replace(days(i).Text, "&", "")
                                                 days(i).Checked = (d = "Wed" OrElse d = "Fri")
                                             Next
                                         End Sub)
            Dim js As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            Assert.Equal(1, CInt(js.Job(name).Schedule(1).ScheduleType))

            Using frm As ARKSP.frmTask = LoadSchedule(name)
                Assert.Equal("Weekly", Ctl(frm, "cboScheduleTask").Text)
                For i As Integer = 0 To 4
                    Assert.Equal(i = 1, GroupShown(frm, i))
                Next
                Assert.Equal(2D, Ctl(frm, "UDWeek").Value)
                Dim ticked As New List(Of String)
                Dim days As Object = Ctl(frm, "chkday")
                For i As Integer = 0 To days.UBound
                    If days(i).Checked Then ticked.Add(Replace(days(i).Text, "&", ""))
                Next
                Assert.Equal({"Wed", "Fri"}, ticked.ToArray())
                Assert.Equal("CONTOSO\spadmin", Ctl(frm, "txtRunas").Text)
                ' The start time is the saved one, not the time the wizard opened.
                Assert.Equal(New TimeSpan(7, 15, 0), CDate(Ctl(frm, "dtpStartTime").Value).TimeOfDay)
                Dim info As Object = GetGlobal("GTaskInfo")
                Assert.True(info.GBEndDate)
                Assert.Equal(#3/4/2032#, CDate(info.GStrEndDate))
            End Using
        End Using
    End Sub

    ' Wizard type, the scheduler's type it is saved as, and the wizard type it loads back as; the
    ' two monthly kinds share "Monthly", told apart by the Day/The option. Weekly (1) is the test
    ' above.
    <Theory>
    <InlineData("Daily", 0, "Daily", 0)>
    <InlineData("Monthly", 2, "Monthly", 2)>
    <InlineData("Monthly", 3, "Monthly", 2)>
    <InlineData("Once", 4, "Once", 3)>
    <InlineData("At System startup", 5, "At System startup", -1)>
    <InlineData("At Logon", 6, "At Logon", -1)>
    <InlineData("When idle", 7, "When idle", 4)>
    Public Sub ScheduleTypesSaveAndLoadBack(ByVal AStrType As String, ByVal AIntStored As Integer, ByVal AStrLoaded As String, ByVal AIntGroup As Integer)
        Dim LDir As String = NewTempDir("TaskTests")
        UseGlobalDb(LDir)
        Dim name As String = "TaskTests Type " & Path.GetFileName(LDir)
        Using New OutGuard({"ScheduledTasks.xml"}, {})
            SaveSchedule(name, AStrType, Sub(f)
                                             If AIntStored = 3 Then
                                                 Ctl(f, "OptThe").Checked = True
                                                 Ctl(f, "cboWeek").SelectedIndex = 1
                                                 Ctl(f, "cboday").SelectedIndex = 4
                                             End If
                                             If AIntStored = 7 Then Ctl(f, "UDMin").Value = 25
                                         End Sub)
            Dim js As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            Assert.Equal(AIntStored, CInt(js.Job(name).Schedule(1).ScheduleType))

            Using frm As ARKSP.frmTask = LoadSchedule(name)
                Assert.Equal(AStrLoaded, Ctl(frm, "cboScheduleTask").Text)
                ' Only the group of the type shows (startup and logon have none).
                For i As Integer = 0 To 4
                    Assert.Equal(i = AIntGroup, GroupShown(frm, i))
                Next
                If AIntStored = 3 Then
                    Assert.True(Ctl(frm, "OptThe").Checked)
                    Assert.Equal(1, Ctl(frm, "cboWeek").SelectedIndex)
                    Assert.Equal(4, Ctl(frm, "cboday").SelectedIndex)
                End If
                If AIntStored = 7 Then Assert.Equal(25D, Ctl(frm, "UDMin").Value)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A task as the task manager saves it (tblSchedule, tblCriteria and its scheduler job) runs
    ''' with QuadaRa.exe "task" in the program folder: one CSV per report with the sample farm's
    ''' rows, filtered by the criterion (Site Collection Summary: every site collection of the
    ''' connected server, none of the other), and the run in tblTaskHistory and tblReportDetails.
    ''' </summary>
    <Fact>
    Public Sub QuadaRaRunsATaskToItsExportFilesAndHistory()
        Dim LDir As String = NewTempDir("TaskTests")
        Dim name As String = "TaskTests Run " & Path.GetFileName(LDir)
        Dim LExport As String = Path.Combine(LDir, "Export")
        Dim LGlobalDb As String = Path.Combine(OutDir, "ARKSP_Global.mdb")
        Using New OutGuard({"ScheduledTasks.xml", "ARKSP_4.5_Evaluation.txt", "Power Reports/PRErrorLog.txt", "Log/PRTErrorLog.txt", "Log/ARKSPErrorLog.txt"},
                           {"Power Reports", "Log", "Power Reports/" & name})
            Dim LHadDb As Boolean = File.Exists(LGlobalDb)
            ' The program folder's global database, with its default tables when ARKSP has not made it yet.
            Dim g As New JalreNo.clsGlobal(LDir & "\ARKSPErrorLog.txt", "Tests", True)
            SetGlobal("GObjGlobal", g)
            SetGlobal("GStrFilterDBName", LGlobalDb)
            If Not File.Exists(LGlobalDb) Then CallModule("modDefaultTbls", "CreateDefaultTables")
            Dim cn As Object = g.OpenConnection(LGlobalDb)
            Try
                ' Rows as the wizard's Finish writes them (frmTask.7).
                Dim rs As Object = g.OpenQuery("Select * from tblSchedule", cn)
                For Each report As String In {"Site Summary (Site)", "List Summary (List)", "Site Collection Summary (Virtual Server)"}
                    rs.AddNew()
                    rs("TaskName").Value = name
                    rs("ReportName").Value = report
                    rs("ExportPath").Value = LExport
                    rs("ExportType").Value = "CSV"
                    rs("FileOption").Value = "SEPARATE FILE"
                    rs("File Name").Value = "Report Category - Report Name - URL"
                    rs.Update()
                Next
                rs.Close()
                rs = g.OpenQuery("Select * from tblCriteria", cn)
                For Each c As String() In {New String() {"Site", "Site Summary", "http://localhost/hr", "", "", "Connected site only", ""},
                                           New String() {"List", "List Summary", "http://localhost", "[Base Template] = 'Events'", "Web URL", "All lists in the connected site", "All"},
                                           New String() {"Virtual Server", "Site Collection Summary", "http://localhost", "", "", "Connected virtual server only", ""},
                                           New String() {"Virtual Server", "Site Collection Summary", "http://localhost:8081", "", "", "Connected virtual server only", ""}}
                    rs.AddNew()
                    rs("TaskName").Value = name
                    rs("ReportName").Value = c(0)
                    rs("TabName").Value = c(1)
                    rs("URL").Value = c(2)
                    rs("Criteria").Value = c(3)
                    rs("Filter").Value = c(4)
                    rs("Scope").Value = c(5)
                    rs("List Template").Value = c(6)
                    rs.Update()
                Next
                rs.Close()
                SaveSchedule(name, "Daily", Nothing)
                cn.Close()

                Dim LStart As New ProcessStartInfo(Path.Combine(OutDir, "QuadaRa.exe"), """" & name & """")
                LStart.UseShellExecute = False
                LStart.WorkingDirectory = OutDir
                Using p As Process = Process.Start(LStart)
                    Assert.True(p.WaitForExit(120000), "QuadaRa did not finish")
                End Using

                Dim LLog As String = String.Join(vbLf, Directory.GetFiles(Path.Combine(OutDir, "Power Reports", name), "PRTErrorLog.txt", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f)))
                Assert.True(Directory.Exists(Path.Combine(LExport, name)), LLog)
                Dim runs() As String = Directory.GetDirectories(Path.Combine(LExport, name))
                Assert.Single(runs)
                Dim site As String = File.ReadAllText(Path.Combine(runs(0), "Site - Site Summary - http_localhost_hr.CSV"))
                Assert.Contains("""http://localhost/hr"",""Human Resources""", site)
                Dim list As String = File.ReadAllText(Path.Combine(runs(0), "List - List Summary - http_localhost.CSV"))
                Assert.Contains("""http://localhost"",""Contoso Team Site"",""Events"",""Events""", list)
                Assert.DoesNotContain("Announcements", list)
                Dim sites As String = File.ReadAllText(Path.Combine(runs(0), "Virtual Server - Site Collection Summary - http_localhost.CSV"))
                Assert.Contains("""http://localhost/sites/projects""", sites)
                Assert.Contains("""http://localhost/sites/meetings""", sites)
                Assert.DoesNotContain("localhost:8081", sites)
                Assert.Contains("""http://localhost:8081/personal/jsmith""", File.ReadAllText(Path.Combine(runs(0), "Virtual Server - Site Collection Summary - http_localhost_8081.CSV")))

                cn = g.OpenConnection(LGlobalDb)
                Dim hist As List(Of String) = TaskRows(g, cn, "tblTaskHistory", name, "TaskFolder")
                Assert.Single(hist)
                Dim runFolder As String = hist(0).Replace("\", "/")
                Assert.StartsWith(Path.Combine(OutDir, "Power Reports", name) & "/", runFolder)
                Assert.True(File.Exists(Path.Combine(runFolder, "PRTErrorLog.txt")))
                Assert.False(File.Exists(Path.Combine(runFolder, "ARKSP_Data.mdb")))
                Assert.Equal({"Site Summary (Site)", "List Summary (List)", "Site Collection Summary (Virtual Server)", "Site Collection Summary (Virtual Server)"}, TaskRows(g, cn, "tblReportDetails", name, "ReportName").ToArray())
                cn.Close()
            Finally
                If cn.State <> 0 Then cn.Close()
                ' The task manager's Delete Task: its rows in every task table and its job.
                Using manager As New ARKSP.frmSchedule
                    manager.GetType().GetField("MStrTask", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(manager, name)
                    manager.GetType().GetMethod("DeleteTask", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(manager, Nothing)
                End Using
                If Not LHadDb Then File.Delete(LGlobalDb)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Clean-up History with "Retain task history for last 30 days" only: the run of 40 days ago
    ''' leaves tblTaskHistory and tblReportDetails and its folder goes; the run of 2 days ago stays.
    ''' </summary>
    <Fact>
    Public Sub CleanupByDateRemovesOnlyTheOlderRuns()
        Dim LDir As String = NewTempDir("TaskTests")
        Dim g As JalreNo.clsGlobal = UseGlobalDb(LDir)
        Dim cn As Object = g.OpenConnection(LDir & "\ARKSP_Global.mdb")
        Dim rs As Object = g.OpenQuery("Select * from tblSchedule", cn)
        rs.AddNew()
        rs("TaskName").Value = "Nightly"
        rs.Update()
        rs.Close()
        ' A run of each age, as QuadaRa writes it: its history row, its report row and its folder.
        For Each LDays As Integer In {2, 40}
            Directory.CreateDirectory(Path.Combine(LDir, LDays.ToString()))
            For Each LTable As String() In {New String() {"tblTaskHistory", "TaskRunTime", "TaskFolder"}, New String() {"tblReportDetails", "StartTime", "ReportName"}}
                rs = g.OpenQuery("Select * from " & LTable(0), cn)
                rs.AddNew()
                rs("TaskName").Value = "Nightly"
                rs(LTable(1)).Value = Date.Today.AddDays(-LDays).AddHours(7)
                rs(LTable(2)).Value = Path.Combine(LDir, LDays.ToString())
                rs.Update()
                rs.Close()
            Next
        Next
        cn.Close()

        Using frm As New ARKSP.frmCleanupTaskHistory
            frm.Show()
            Ctl(frm, "chkRuns").Checked = False
            Ctl(frm, "txtDays").Text = "30"
            Ctl(frm, "cmdCleanup").PerformClick()
            ' The clean-up runs on its own thread and enables Close again when it ends.
            Dim LEnd As Date = Now.AddSeconds(60)
            Do
                Application.DoEvents()
            Loop Until Ctl(frm, "cmdClose").Enabled Or Now > LEnd
        End Using

        cn = g.OpenConnection(LDir & "\ARKSP_Global.mdb")
        For Each LTable As String() In {New String() {"tblTaskHistory", "TaskFolder"}, New String() {"tblReportDetails", "ReportName"}}
            Assert.Equal({Path.Combine(LDir, "2")}, TaskRows(g, cn, LTable(0), "Nightly", LTable(1)).ToArray())
        Next
        cn.Close()
        Assert.True(Directory.Exists(Path.Combine(LDir, "2")))
        Assert.False(Directory.Exists(Path.Combine(LDir, "40")))
    End Sub

    ''' <summary>
    ''' BrasaRio /Uninstall in a copy of the program folder holding a task: the task leaves the
    ''' scheduler, every subfolder and both databases go.
    ''' </summary>
    <Fact>
    Public Sub BrasaRioUninstallClearsTasksFoldersAndDatabases()
        Dim LDir As String = NewTempDir("TaskTests")
        For Each f As String In Directory.GetFiles(OutDir)
            If f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") Then File.Copy(f, Path.Combine(LDir, Path.GetFileName(f)))
        Next
        Dim name As String = "TaskTests Uninstall " & Path.GetFileName(LDir)
        Dim g As JalreNo.clsGlobal = UseGlobalDb(LDir)
        ' A task of two reports: two rows of one name, which uninstall walks as one task.
        Dim rs As Object = g.OpenQuery("Select * from tblSchedule", g.OpenConnection(LDir & "\ARKSP_Global.mdb"))
        For Each report As String In {"Site Summary (Site)", "List Summary (List)"}
            rs.AddNew()
            rs("TaskName").Value = name
            rs("ReportName").Value = report
            rs.Update()
        Next
        rs.Close()
        File.WriteAllText(Path.Combine(LDir, "ARKSP_Data.mdb"), "")
        ' The task's job, made by the wizard, goes with the copy's job store.
        Using New OutGuard({"ScheduledTasks.xml"}, {})
            SaveSchedule(name, "Daily", Nothing)
            File.Copy(Path.Combine(OutDir, "ScheduledTasks.xml"), Path.Combine(LDir, "ScheduledTasks.xml"))
        End Using
        Directory.CreateDirectory(Path.Combine(LDir, "Power Reports", name, "01_01_2031_07_15_00"))
        Directory.CreateDirectory(Path.Combine(LDir, "Export"))
        Assert.Contains(name, File.ReadAllText(Path.Combine(LDir, "ScheduledTasks.xml")))

        Dim LStart As New ProcessStartInfo(Path.Combine(LDir, "BrasaRio.exe"), "/Uninstall")
        LStart.UseShellExecute = False
        LStart.WorkingDirectory = LDir
        Using p As Process = Process.Start(LStart)
            Assert.True(p.WaitForExit(60000), "BrasaRio did not finish")
        End Using

        Assert.Empty(Directory.GetDirectories(LDir))
        Assert.False(File.Exists(Path.Combine(LDir, "ARKSP_Global.mdb")))
        Assert.False(File.Exists(Path.Combine(LDir, "ARKSP_Data.mdb")))
        Assert.DoesNotContain(name, File.ReadAllText(Path.Combine(LDir, "ScheduledTasks.xml")))
        Assert.True(File.Exists(Path.Combine(LDir, "BrasaRio.exe")))
    End Sub

End Class
