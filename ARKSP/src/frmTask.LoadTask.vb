Imports Microsoft.VisualBasic.Compatibility
Imports VSFlex7U
Imports System.io
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"
#End Region

#Region "To Load Task Properties"

    ''' <summary>
    ''' Loads a saved job into the form. blnIsAccountSet is only ever set to False here, never True,
    ''' and AStrParameterName receives the job's parameter string.
    ''' </summary>
    Public Sub LoadTaskDetails(ByVal AStrTaskName As String, ByRef AStrParameterName As String, ByRef blnIsAccountSet As Boolean)
        On Error GoTo ErrHandler
        SetStatus("Loading task details")
        ' Resets the form first, so any field the job does not set keeps its default.
        SetDefaultSchedule()
        txtRunas.Text = ""
        TxtTaskName.ReadOnly = True
        TxtTaskName.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Dim lblnError As Boolean
        Dim ll As Short
        Dim lobjModule, lobjSchedule, lvartemp, lvartemp1, lvartemp2, lvartemp3, lvarSchedule As Object
        Dim lStrTaskName As String
        lStrTaskName = AStrTaskName
        'Creating com object for task manager
        lobjModule = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        lobjModule.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        'To check if the task is found abort else get all the task details
        If Not IsTaskExists(lStrTaskName) Then
            TxtTaskName.Text = lStrTaskName
            SetDefaultSchedule()
            ' An unknown task skips the scheduler read and the record count, so the progress bar
            ' is not initiated on this path.
            GoTo LblChk
        End If
        lobjSchedule = lobjModule.Job(lStrTaskName)

        'To access object reference
        lvarSchedule = lobjSchedule.Schedule(1)

        TxtTaskName.Text = lStrTaskName
        MStrAccount = ""
        lblnError = False
        'Get the account name
        MStrAccount = lobjSchedule.account
        If MStrAccount = "" Then blnIsAccountSet = False
        ' lblnError is only set by the error handler, so this flags a failed account read just
        ' above.
        If lblnError = True Then GTaskInfo.GBIsAccoutError = True
        'If the parameter name is changed then set to MBlnParameterNameChanged to true. Havent used AStrParameterName[ Global variable] as it may return previous task parameter name
        AStrParameterName = lobjSchedule.parameters
        ' The job's parameters are compared with the global task name wrapped in double quotes
        ' (Chr(34)).
        If lobjSchedule.parameters <> Chr(34) & GStrTaskName & Chr(34) Then
            MBlnParameterNameChanged = True
        End If
        txtRunas.Text = lobjSchedule.account
        ' With no stored account, the run-as name defaults to DOMAIN\USER of the current session.
        If txtRunas.Text = "" Then txtRunas.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        MStrUserName = txtRunas.Text
        MStrApplicationName = lobjSchedule.ApplicationName
        'To call the function that shows the day ,week or the month field depending on the schedule mode selection

        cboScheduleTask.SelectedIndex = IIf(lvarSchedule.ScheduleType < 3, lvarSchedule.ScheduleType, lvarSchedule.ScheduleType - 1)

        'check with schedule type to know if the task is a daily,weekly,monthly,one time,at idle,continously repeated task.
        Select Case cboScheduleTask.Text
            Case "Daily"
                lvarSchedule.GetDaysInterval(lvartemp)
                UdDay.Value = lvartemp
            Case "Weekly"
                lvarSchedule.GetWeekInfo(lvartemp, lvartemp1)
                UDWeek.Value = lvartemp
                'To check and set the weekdays checkboxes
                For ll = 0 To chkday.UBound
                    ' The "&" accelerator is removed and the caption upper-cased, then matched as
                    ' a substring of the scheduler's weekday string.
                    chkday(ll).CheckState = IIf(InStr(lvartemp1, UCase(Replace(chkday(ll).Text, "&", ""))) > 0, CheckState.Checked, CheckState.Unchecked)
                Next
            Case "Monthly"
                'After "Monthly" Option          
                If lvarSchedule.ScheduleType = 2 Then
                    'Day option for Monthly(eg:15th of every 2 Months)
                    OptDay.Checked = True
                    ' Called directly so the dependent fields update even when the option was
                    ' already checked and no CheckedChanged event fires.
                    OptDay_CheckedChanged(OptDay, New System.EventArgs)

                    lvarSchedule.GetMonthlyDateInfo(lvartemp, lvartemp2)
                    If lvartemp2.ToString.Trim <> "" Then
                        GTaskInfo.GStrMonthsSel = lvartemp2
                    End If
                    'Initializes the combos that show the priod and day information
                    UDMonthDay.Value = lvartemp
                Else
                    'Option Day of the month
                    OptThe.Checked = True
                    OptThe_CheckedChanged(OptThe, New System.EventArgs)
                    'Options to select the Day of the Week combo box.

                    lvarSchedule.GetMonthlyDOWInfo(lvartemp3, lvartemp1, lvartemp2)
                    If lvartemp2.ToString.Trim <> "" Then
                        GTaskInfo.GStrMonthsSel = lvartemp2
                    End If

                    'Initializes the WeekName and DayName combo boxes with the day of the week
                    cboWeek.SelectedIndex = lvartemp3
                    cboday.SelectedIndex = lvartemp1
                End If
            'Options to select the Interval options in the Monthday and Monthweek combo boxes
            Case "Once"
                DtpOnce.Value = lvarSchedule.StartDate
            Case "At System startup"
            Case "At Logon"
            Case "When idle"
                lobjSchedule.GetTaskIdleTime(lvartemp, lvartemp1)
                UDMin.Value = lvartemp
        End Select
        'To display the start time at appropriate UI fields

        Select Case cboScheduleTask.SelectedIndex
            ' Only indexes 0 to 2 read start time, end date and repeat settings; every other index
            ' clears end date and repeat.
            Case 0, 1, 2
                ' if Once/Daily/Weekly/specific date /monthly

                GTaskInfo.GStrStartDate = lvarSchedule.StartDate
                ' Set through Value: Mono's picker rejects any text, which left the start time at now.
                dtpStartTime.Value = Date.Parse(lvarSchedule.StartTime)
                GTaskInfo.GBEndDate = IIf(lvarSchedule.EndDate = "", False, True)
                GTaskInfo.GStrEndDate = lvarSchedule.EndDate
                lvarSchedule.GetRepeatTask(GTaskInfo.GLRepeatCnt, GTaskInfo.GLRepeatDur, GTaskInfo.GURepeatFlag)
                ' Not binds looser than "=", so repeat is on only when both count and duration are
                ' non-zero.
                GTaskInfo.GBRepeat = Not GTaskInfo.GLRepeatCnt = 0 And Not GTaskInfo.GLRepeatDur = 0
            Case Else
                ' For Idle/At System startup
                GTaskInfo.GBEndDate = False
                GTaskInfo.GBRepeat = False
        End Select

        'Cleaning ODC Objects

        lvarSchedule = Nothing
        lobjSchedule = Nothing
        lobjModule = Nothing

        ' Forces a collection so the COM objects released above can be freed before the database
        ' work starts.
        System.GC.Collect()

        Dim lintRCount As Integer
        Dim lobjCon, lobjTmpCriteria, lobjSearchCriteria As Object
        lobjCon = GObjGlobal.OpenConnection(GStrFilterDBName)

        If Not lobjCon Is Nothing Then
            'Query to get the record count of tblCriteria that are related to the currently selected task in the combobox.
            lobjTmpCriteria = GObjGlobal.OpenQuery("Select * from tblCriteria where TaskName =" & GObjGlobal.Quotes(AStrTaskName), lobjCon)
            If Not lobjTmpCriteria.Eof Then
                lintRCount = lobjTmpCriteria.RecordCount
                'To close the query after getting the record count.
                lobjTmpCriteria.Close()
                lobjTmpCriteria = Nothing
            End If
            'Query to get the record count of tblSchedule that are related to the currently selected task in the combobox.
            lobjSearchCriteria = GObjGlobal.OpenQuery("Select * from tblSchedule where TaskName =" & GObjGlobal.Quotes(AStrTaskName), lobjCon)
            If Not lobjSearchCriteria.Eof Then
                lintRCount = lintRCount + lobjSearchCriteria.RecordCount
                'To close the query after getting the record count.
                lobjSearchCriteria.Close()
                lobjSearchCriteria = Nothing
            End If
        End If
        'Cleaning object(qry for record counting) after getting results.
        lobjCon.Close()
        lobjCon = Nothing
        'To load alltabs
        MDIform.InitiateProgressBar(Tv_ReportSelection.GetNodeCount(False) + lintRCount)
LblChk:
        LoadAllTabs(Tv_ReportSelection, False, True)

        lobjCon = GObjGlobal.OpenConnection(GStrFilterDBName)

        If Not lobjCon Is Nothing Then
            Dim lobjReport, lStrReportType, lStrTabName As Object
            'Query to check if there are any reports related to the selected task.
            lobjReport = GObjGlobal.OpenQuery("Select ReportName from tblSchedule where TaskName =" & GObjGlobal.Quotes(AStrTaskName), lobjCon)
            Dim lStrReportName As String
            Do While Not lobjReport.Eof
                'To get the report type.
                lStrReportType = lobjReport("ReportName").Value.ToString
                ' For "Usage (Site)", LastIndexOf gives 5 (0-based), Mid starts at 8 (1-based) and
                ' returns "Site)", and the next line drops the ")" to leave "Site".
                lStrReportType = Mid(lStrReportType, lStrReportType.LastIndexOf(" (") + 3)
                lStrReportName = Mid(lStrReportType, 1, Len(lStrReportType) - 1)
                'To get the tab name.
                lStrTabName = Trim(Replace(lobjReport("ReportName").Value.ToString, "(" & lStrReportName & ")", ""))

                Call SelectReportAndTab(lStrReportName, lStrTabName)
                lobjReport.MoveNext()            'moves to the next record if avaliable
            Loop
            'Closing and cleaning the reporting object
            lobjReport.Close()
            lobjReport = Nothing
        End If
        ReloadVirtualServerReports(lobjCon, AStrTaskName)
        ReloadSiteAreaReports(lobjCon, AStrTaskName)
        ReloadListReports(lobjCon, AStrTaskName)
        ReloadExportDetails(lobjCon, AStrTaskName)
        ReloadCriteria(lobjCon, AStrTaskName)

        lobjCon.Close()

        lobjCon = Nothing
        ' Loading sets many controls, so the change flag is cleared only after everything is
        ' loaded.
        MBlnIsReportChanged = False
        ClearStatus()
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        lblnError = True
        ' Each failing statement is logged and execution continues with the next one, so a failure
        ' part-way through leaves the remaining fields loaded and the form still usable.
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds one grid row per tblVirtualServer record for the task (report name, scope, URL) and
    ''' advances the progress bar per row.
    ''' </summary>
    Private Sub ReloadVirtualServerReports(ByVal AObjCn As Object, ByVal AStrTaskName As String)
        On Error GoTo ErrHandler
        If AObjCn IsNot Nothing Then
            Dim lobjTV As Object
            'Query to get the report related to the particular task from tblVirtualServer.
            lobjTV = GObjGlobal.OpenQuery("Select * from tblVirtualServer where TaskName = " & GObjGlobal.Quotes(AStrTaskName), AObjCn)
            Do While Not lobjTV.EOF
                'Looping for filling all the controls related to the tab.
                grdVirtualServer.AddItem("")
                ' Rows - 1 is the row just added by AddItem.
                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 0) = lobjTV("ReportName").Value.ToString
                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 1) = lobjTV("Scope").Value.ToString
                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 2) = lobjTV("URL").Value.ToString

                MDIform.UpdateProgressBar()
                'To move to the next report that is avaliable.
                lobjTV.MoveNext()
            Loop
            'Cleaning the object
            lobjTV.Close()
            lobjTV = Nothing
        End If
        grdVirtualServer.AutoSizeMode = Vsflex7u.AutoSizeSettings.flexAutoSizeColWidth
        grdVirtualServer.AutoSize(0, grdVirtualServer.Cols - 1)

        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

#End Region
End Class
