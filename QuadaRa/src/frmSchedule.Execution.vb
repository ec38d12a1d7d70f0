' Runs one scheduled task inside the schedule form and records the run. StartExecution builds a
' run folder under "Power Reports" named from the task and its start time, points the error log
' into it, checks that the global database exists, then creates the data table and calls Process.
' Process sizes the progress bar from the task's tblSchedule rows, then collects and exports data.
' Afterwards the log goes back to the shared file, a tblTaskHistory row is added and the run's
' data file is deleted. Errors in StartExecution and CalculateSteps are logged and execution
' resumes at the next statement.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ARKSPSupport
Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

    Public Sub StartExecution()
        On Error GoTo L0
        ' Pending window messages are handled and the form repainted and brought forward, so it is
        ' visible before the long-running work blocks the UI thread.
        Application.DoEvents()
        Refresh()
        Activate()
        'Find the start time of execution
        Text = LStrTaskName
        LDtStartTime = Date.Now
        ' The start time is rebuilt from its parts starting at Date.MinValue, which drops
        ' fractions of a second; 14:05:09.734 becomes 14:05:09.000, the value stored as
        ' TaskRunTime.
        RsDtStartTime = Date.MinValue 'To initialize
        RsDtStartTime = RsDtStartTime.AddYears(LDtStartTime.Year - 1)
        RsDtStartTime = RsDtStartTime.AddMonths(LDtStartTime.Month - 1)
        RsDtStartTime = RsDtStartTime.AddDays(LDtStartTime.Day - 1)
        RsDtStartTime = RsDtStartTime.AddHours(LDtStartTime.Hour)
        RsDtStartTime = RsDtStartTime.AddMinutes(LDtStartTime.Minute)
        RsDtStartTime = RsDtStartTime.AddSeconds(LDtStartTime.Second)
        'Display Start Time
        Lbl_Start.Text = "Start Time: " & LDtStartTime.ToLongDateString & " " & LDtStartTime.ToShortTimeString
        ' For 3 Mar 2024 14:05:09 this gives "03_03_2024_14_05_09", because "HH" is the 24-hour
        ' clock.
        LStrStartTime = LDtStartTime.ToString("dd_MM_yyyy_HH_mm_ss")
        'Set the path to store the data collected
        LStrAppDir = Application.StartupPath
        ' A backslash is appended only when missing, so "C:\App" becomes "C:\App\" and "C:\App\"
        ' is unchanged.
        LStrAppDir = LStrAppDir & IIf(LStrAppDir.EndsWith("\"), "", "\")
        LStrDataDir = LStrAppDir & "Power Reports"
        LStrPublishFolder = Application.StartupPath & "\" & "Publish"
        If Not Directory.Exists(LStrDataDir) Then
            Directory.CreateDirectory(LStrDataDir)
        End If
        'Set the Error Log path
        MObjGlobal.Log_Error("-" & LStrTaskName & " Start-")
        SetStatus("Creating folders for collecting data...")
        Refresh()
        LStrDataDir = LStrDataDir & IIf(LStrDataDir.EndsWith("\"), "", "\")
        ' Together with the next steps this yields "Power Reports\<task>\<dd_MM_yyyy_HH_mm_ss>",
        ' creating each level that does not yet exist.
        LStrDataDir &= LStrTaskName
        If Not Directory.Exists(LStrDataDir) Then
            Directory.CreateDirectory(LStrDataDir)
        End If
        LStrDataDir = LStrDataDir & "\" & LStrStartTime
        If Not Directory.Exists(LStrDataDir) Then
            Directory.CreateDirectory(LStrDataDir)
        End If
        ' From here until the log path is reset, logged messages go to PRTErrorLog.txt inside this
        ' run's folder.
        MObjGlobal.SetLogPath(LStrDataDir & "\PRTErrorLog.txt")
        'Initialize Data File path, Database path
        LStrDataFile = LStrDataDir & "\" & "ARKSP_Data.mdb"
        LStrGlobalDb = LStrAppDir & "ARKSP_Global.mdb"
        'Check
        If Not System.IO.File.Exists(LStrGlobalDb) Then
            MObjGlobal.Log_Error("Schedule exited due to Schedule Database does not exists.")
            ' Leaving here skips the log path reset and the history record, so later logging still
            ' targets the run folder.
            Exit Sub
        End If
        clsInfo.GB_IsWss = CheckWss()
        GBlnIsWss = CheckWss()

        MObjGlobal.Log_Error("-Schedule Start-")
        SetStatus("Creating database for collecting data...")
        ' Process runs only when the data table was created, but the history row below is written
        ' either way.
        If Not clsInfo.CheckAndCreateTable(MObjGlobal, LStrDataFile) Then
            MObjGlobal.Log_Error("Schedule exited due to error in creating data table.")
        Else
            Process()
        End If
        MObjGlobal.Log_Error("-Schedule End-")
        'Set the Error Log path
        MObjGlobal.SetLogPath(LStrAppDir & "Power Reports\PRErrorLog.txt")
        MObjGlobal.Log_Error("-" & LStrTaskName & " End-")
        'Update the Schedule History, Set the current Time as End Time
        'Find the end time of execution
        Dim LObjConn, LObjRs As Object
        Dim LDtRunTime As DateTime
        LDtEndTime = Date.Now
        RsDtEndTime = Date.MinValue 'To initialize
        RsDtEndTime = RsDtEndTime.AddYears(LDtEndTime.Year - 1)
        RsDtEndTime = RsDtEndTime.AddMonths(LDtEndTime.Month - 1)
        RsDtEndTime = RsDtEndTime.AddDays(LDtEndTime.Day - 1)
        RsDtEndTime = RsDtEndTime.AddHours(LDtEndTime.Hour)
        RsDtEndTime = RsDtEndTime.AddMinutes(LDtEndTime.Minute)
        RsDtEndTime = RsDtEndTime.AddSeconds(LDtEndTime.Second)
        LObjConn = MObjGlobal.OpenConnection(LStrGlobalDb) 'Open connection to the Global Database
        If Not LObjConn Is Nothing Then
            LDtRunTime = LDtStartTime
            ' The query is only used to get an updatable recordset; a new row is added whenever
            ' the recordset is open, whether or not a row for this task and start second already
            ' exists.
            LObjRs = MObjGlobal.OpenQuery("Select * from tblTaskHistory Where TaskName = " & MObjGlobal.Quotes(LStrTaskName) & " And " & _
                                    " Format(TaskRunTime, 'yyyyMMddHHmmss') =" & MObjGlobal.Quotes(Format(LDtStartTime, "yyyyMMddHHmmss")), LObjConn)
            ' State 1 is the ADO open state.
            If LObjRs.State = 1 Then
                LObjRs.AddNew()
                LObjRs.Fields("TaskName").value = LStrTaskName
                LObjRs.Fields("TaskRunTime").value = RsDtStartTime
                LObjRs.Fields("TaskEndTime").value = RsDtEndTime
                LObjRs.Fields("TaskFolder").value = LStrDataDir
                LObjRs.Update()
            End If
            LObjRs.close()
            LObjRs = Nothing
            LObjConn.Close()
            LObjConn = Nothing
        End If
        ' The run's Access data file is removed, leaving other files in the run folder in place.
        If IO.File.Exists(LStrDataFile) Then
            IO.File.Delete(LStrDataFile)
        End If
        Exit Sub
L0:
        ' Err.Erl gives the numbered statement that failed; Resume Next then continues, so one
        ' failing step does not stop the remaining steps.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' CalculateSteps must run first so GProgress.Maximum is set before collection advances the
    ''' bar.
    ''' </summary>
    Private Sub Process()
        SetStatus("Preparing to collect data...")
        'Calculate the steps for processing bar
        CalculateSteps()
        SetStatus("Collecting data...")
        'Collect data from sources
        Pan_Report.Visible = True
        Pan_Tab.Visible = True
        SetStatus("Preparing reports...")
        CollectData()
        ExportData()
    End Sub

    Private Sub SetStatus(ByVal AStrInfo As String)
        ' Refresh forces an immediate repaint, since the UI thread stays busy with the work that
        ' follows.
        Lbl_Status.Text = AStrInfo
        Refresh()
    End Sub

    ''' <summary>
    ''' Counts the tblSchedule rows for the task; three rows give GProgress.Maximum = 3.
    ''' </summary>
    Private Sub CalculateSteps()
        On Error GoTo L0
        Dim LObjConn, LObjTaskRs As Object
        Dim LIntSteps As Integer
        LIntSteps = 0
        LObjConn = MObjGlobal.OpenConnection(LStrGlobalDb) 'Open connection to the Global Database
        If LObjConn Is Nothing Then
            MObjGlobal.Log_Error("Schedule exited due to error in connection to global database.")
            ' On a connection or query failure the method returns and leaves GProgress.Maximum
            ' unchanged.
            Exit Sub
        End If
        LObjTaskRs = MObjGlobal.OpenQuery("Select * from tblSchedule where TaskName=" & MObjGlobal.Quotes(LStrTaskName), LObjConn)
        If LObjTaskRs Is Nothing Then
            LObjConn.Close()
            LObjConn = Nothing
            MObjGlobal.Log_Error("Schedule exited due to error in retrieving schedule details.")
            Exit Sub
        End If
        ' Rows are counted by walking to EOF, one increment per row; no rows gives zero.
        While Not LObjTaskRs.eof
            LIntSteps = LIntSteps + 1
            LObjTaskRs.MoveNext()
        End While
        LObjTaskRs.Close()
        LObjTaskRs = Nothing
        LObjConn.Close()
        LObjConn = Nothing
        GProgress.Maximum = LIntSteps
        Exit Sub
L0:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


End Class
