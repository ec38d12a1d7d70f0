''' <summary>
''' Copies an existing scheduled task under a new name. When OK is clicked, the form checks the new
''' name and the Run As and password fields, and GetTaskDetails reads the source task's schedule
''' from the job scheduler object into the shared GTaskInfo. CopyTask then creates the new task from
''' GTaskInfo with the form's account and password. The five Save* methods then copy the source
''' task's rows in tblVirtualServer, tblSiteArea, tblList, tblCriteria and tblSchedule in the filter
''' database, putting the new name in TaskName. The table rows are copied when CopyTask succeeds,
''' and also when only its final save failed and MblnErrorTask was set.
''' </summary>
Public Class frmCopyTask
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid of existing tasks, set by the caller before OK is clicked. Column 0 holds task names
    ''' and row 0 is skipped as a header, so only rows 1 to Rows - 1 are compared with the new name.
    ''' </summary>
    Public GrdSchedule As AxVSFlex7U.AxVSFlexGrid
    ''' <summary>
    ''' Set to True only when CopyTask created the task but SaveTask then failed. cmdOK_Click reads
    ''' it to continue copying the table rows anyway. Nothing shown resets it, so once True it stays
    ''' True for the life of this form instance.
    ''' </summary>
    Public MblnErrorTask As Boolean = False
    ''' <summary>
    ''' The path is fixed when the form is created, from the folder the program was started from.
    ''' </summary>
    Dim strApplicationName As String = Application.StartupPath & "\QuadaRa.Exe"
    ''' <summary>
    ''' Runs the checks in a fixed order: duplicate name, empty name, invalid characters, empty Run
    ''' As, empty password. Then come the scheduler copy and the table copies. The dialog closes
    ''' with OK only when the handler reaches the end without an error.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '****************************************************
        'Add a Copy Task. OK
        'Add all the schedule related details of the new Task.
        '****************************************************
        On Error GoTo LocalErr
        ' The name is trimmed back into the text box, so every later step, including the task name
        ' written to the database, uses the trimmed value.
        txtSaveAs.Text = Trim(txtSaveAs.Text)
        Cursor.Current = Cursors.WaitCursor
        Dim lnRowNo As Integer
        ' The comparison ignores case, so "Daily" matches an existing "daily". IsTaskExists is
        ' called inside the loop, once per grid row, so it is not called at all when the grid
        ' holds only its header row.
        For lnRowNo = 1 To GrdSchedule.Rows - 1
            If LCase(txtSaveAs.Text) = LCase(GrdSchedule.TextMatrix(lnRowNo, 0)) Or IsTaskExists(txtSaveAs.Text) Then
                MessageBox.Show("Task name " & GObjGlobal.Quotes(txtSaveAs.Text) & " already exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtSaveAs.Focus()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Next

        If txtSaveAs.Text = "" Then
            MessageBox.Show("Enter the task name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSaveAs.Focus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If ValidName(txtSaveAs.Text) = False Then
            MessageBox.Show("Task name may not contain the following characters: " & Chr(13) & Chr(10) & "/\|<>*?:""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSaveAs.Focus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If Trim(txtRunAs.Text) = "" Then
            MessageBox.Show("Run As should not be empty", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtRunAs.Focus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If txtpassword.Text = "" Then
            MessageBox.Show("Password should not be empty", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtpassword.Focus()
            Exit Sub
        End If
        ' Stops the window from redrawing while the scheduler and database work runs. Every exit
        ' after this point calls LockWindowUpdate(0) so the form repaints again.
        LockWindowUpdate(Me.Handle.ToInt32)
        ' The copy source is the task named in txtCopyTask. GTaskInfo is a reference type (it is
        ' tested with Is Nothing), so the fields filled here are the ones CopyTask reads next. The
        ' Boolean result is not checked.
        GetTaskDetails(Me.txtCopyTask.Text, GTaskInfo)

        ' Stops only when CopyTask failed before saving. If CopyTask returned False because
        ' SaveTask failed, MblnErrorTask is True, so the table rows are still copied to match the
        ' task that was created.
        If Not CopyTask(txtSaveAs.Text, GTaskInfo) AndAlso Not MblnErrorTask Then
            LockWindowUpdate(0)
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' Each call opens and closes its own connection. A failure in one is logged inside it and
        ' does not stop the ones that follow.
        Call SaveVirtualServerReports(txtCopyTask.Text, txtSaveAs.Text)
        Call SaveSiteAreaReports(txtCopyTask.Text, txtSaveAs.Text)
        Call SaveListReports(txtCopyTask.Text, txtSaveAs.Text)
        Call SaveCriteriaDetails(txtCopyTask.Text, txtSaveAs.Text)
        Call SaveScheduleDetails(txtCopyTask.Text, txtSaveAs.Text)

        Cursor.Current = Cursors.Default

        LockWindowUpdate(0)
        Me.DialogResult = DialogResult.OK
        Exit Sub
' Any runtime error in the steps above lands here. It is logged and the cursor is reset, but
' DialogResult is not set, so the form stays open.
LocalErr:
        LockWindowUpdate(0)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies every tblSchedule row of the old task as a new row under the new name. For example,
    ''' an old task with three report rows gives three new rows whose TaskName is AStrNewTaskName,
    ''' with all other listed columns copied as text.
    ''' </summary>
    Private Sub SaveScheduleDetails(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String)
        '*******************************************************
        'Set the schedule related details of the new Task Name.
        '
        '******************************************************
        On Error GoTo LocalErr
        'Select the Records to be inserted 
        Dim lObjDB As Object
        lObjDB = GObjGlobal.OpenConnection(GStrFilterDBName)

        Dim lObjRS As Object
        lObjRS = GObjGlobal.OpenQuery("Select * from tblSchedule where TaskName =" & GObjGlobal.Quotes(AStrOldTaskName), lObjDB)

        Dim lObjRSI As Object 'Dest RS
        ' An unfiltered recordset on the same table, opened only to append new rows with AddNew
        ' and Update.
        lObjRSI = GObjGlobal.OpenQuery("Select * from tblSchedule", lObjDB)

        'Insert the selected Records 
        While Not lObjRS.eof
            ' Rows are written only while the insert recordset reports State 1. Otherwise the
            ' source rows are still walked to EOF, but nothing is inserted.
            If lObjRSI.state = 1 Then
                lObjRSI.AddNew()
                lObjRSI("TaskName").Value = AStrNewTaskName
                ' Each value is converted with ToString before it is stored, so a database null is
                ' written as an empty string.
                lObjRSI("ReportName").Value = lObjRS("ReportName").Value.ToString
                lObjRSI("URL").Value = lObjRS("URL").Value.ToString
                lObjRSI("ExportType").Value = lObjRS("ExportType").Value.ToString
                lObjRSI("ExportPath").Value = lObjRS("ExportPath").Value.ToString
                lObjRSI("FileOption").Value = lObjRS("FileOption").Value.ToString
                lObjRSI("Publish to").Value = lObjRS("Publish to").Value.ToString
                lObjRSI("Publish Option").Value = lObjRS("Publish Option").Value.ToString
                lObjRSI("PrinterName").Value = lObjRS("PrinterName").Value.ToString
                lObjRSI("File Name").Value = lObjRS("File Name").Value.ToString
                lObjRSI("Publish Type").Value = lObjRS("Publish Type").Value.ToString
                lObjRSI.Update()
            End If
            lObjRS.MoveNext()
        End While

        ' Objects are closed in the order recordsets first, then the connection. The error path
        ' below closes the same three objects with CloseQuietly, so one that is already closed or
        ' never opened does not raise a second error.
        lObjRSI.Close()
        lObjRSI = Nothing
        lObjRS.Close()
        lObjRS = Nothing
        lObjDB.Close()
        lObjDB = Nothing
        Exit Sub
LocalErr:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        CloseQuietly(lObjRSI)
        CloseQuietly(lObjRS)
        CloseQuietly(lObjDB)
    End Sub

    ''' <summary>
    ''' Same copy pattern as SaveScheduleDetails, applied to tblCriteria. The source rows are
    ''' filtered by the old task name, and each copy gets the new name.
    ''' </summary>
    Private Sub SaveCriteriaDetails(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String)
        Dim lObjDB As Object
        '*******************************************************
        'Set the criteria related details of the new Task Name.
        '
        '******************************************************
        On Error GoTo LocalErr
        'Select the Records to be inserted 

        lObjDB = GObjGlobal.OpenConnection(GStrFilterDBName)

        Dim lObjRS As Object
        lObjRS = GObjGlobal.OpenQuery("Select * from tblCriteria where TaskName =" & GObjGlobal.Quotes(AStrOldTaskName), lObjDB)

        Dim lObjRSI As Object 'Dest RS
        lObjRSI = GObjGlobal.OpenQuery("Select * from tblCriteria", lObjDB)

        'Insert the selected Records 
        While Not lObjRS.eof
            If lObjRSI.State = 1 Then
                lObjRSI.AddNew()
                lObjRSI("TaskName").Value = AStrNewTaskName
                lObjRSI("ReportName").Value = lObjRS("ReportName").Value.ToString
                lObjRSI("TabName").Value = lObjRS("TabName").Value.ToString
                lObjRSI("URL").Value = lObjRS("URL").Value.ToString
                lObjRSI("Scope").Value = lObjRS("Scope").Value.ToString
                lObjRSI("Criteria").Value = lObjRS("Criteria").Value.ToString
                lObjRSI("Filter").Value = lObjRS("Filter").Value.ToString
                lObjRSI("Scope").Value = lObjRS("Scope").Value.ToString
                ' In this table the column name has a space ("List Template"), while tblList uses
                ' "ListTemplate". Each name must match its own table's schema.
                lObjRSI("List Template").Value = lObjRS("List Template").Value.ToString
                lObjRSI.Update()
            End If
            lObjRS.MoveNext()
        End While

        lObjRS.Close()
        lObjRS = Nothing
        lObjRSI.Close()
        lObjRSI = Nothing
        lObjDB.Close()
        lObjDB = Nothing
        Exit Sub
LocalErr:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        CloseQuietly(lObjRSI)
        CloseQuietly(lObjRS)
        CloseQuietly(lObjDB)
    End Sub
    ''' <summary>
    ''' Copies the old task's tblVirtualServer rows (ReportName, Scope, URL) under the new task
    ''' name, using the same open-filter-append-close sequence as the other Save methods.
    ''' </summary>
    Private Sub SaveVirtualServerReports(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String)
        Dim lObjDB As Object
        '*******************************************************
        'Set the Virtual Server related details of the new Task Name.
        '
        '******************************************************
        On Error GoTo LocalErr
        'Select the Records to be inserted 
        lObjDB = GObjGlobal.OpenConnection(GStrFilterDBName)

        Dim lObjRS As Object
        lObjRS = GObjGlobal.OpenQuery("Select * from tblVirtualServer where TaskName =" & GObjGlobal.Quotes(AStrOldTaskName), lObjDB)

        Dim lObjRSI As Object 'Dest RS
        lObjRSI = GObjGlobal.OpenQuery("Select * from tblVirtualServer", lObjDB)

        'Insert the selected Records 
        While Not lObjRS.eof
            If lObjRSI.State = 1 Then
                lObjRSI.AddNew()
                lObjRSI("TaskName").Value = AStrNewTaskName
                lObjRSI("ReportName").Value = lObjRS("ReportName").Value.ToString
                lObjRSI("Scope").Value = lObjRS("Scope").Value.ToString
                lObjRSI("URL").Value = lObjRS("URL").Value.ToString
                lObjRSI.Update()
            End If
            lObjRS.MoveNext()
        End While

        lObjRS.Close()
        lObjRS = Nothing
        lObjRSI.Close()
        lObjRSI = Nothing
        lObjDB.Close()
        lObjDB = Nothing
        Exit Sub
LocalErr:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        CloseQuietly(lObjRSI)
        CloseQuietly(lObjRS)
        CloseQuietly(lObjDB)
    End Sub

    ''' <summary>
    ''' Copies the old task's tblSiteArea rows (ReportName, Scope, URL) under the new task name. A
    ''' source task with no rows in this table leaves the loop unentered and writes nothing.
    ''' </summary>
    Private Sub SaveSiteAreaReports(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String)
        Dim lObjDB As Object
        '*******************************************************
        'Set the Site Area related details of the new Task Name.
        '
        '******************************************************
        On Error GoTo LocalErr
        'Select the Records to be inserted 
        lObjDB = GObjGlobal.OpenConnection(GStrFilterDBName)

        Dim lObjRS As Object
        lObjRS = GObjGlobal.OpenQuery("Select * from tblSiteArea where TaskName =" & GObjGlobal.Quotes(AStrOldTaskName), lObjDB)

        Dim lObjRSI As Object 'Dest RS

        lObjRSI = GObjGlobal.OpenQuery("Select * from tblSiteArea", lObjDB)

        'Insert the selected Records 
        While Not lObjRS.eof
            If lObjRSI.State = 1 Then
                lObjRSI.AddNew()

                lObjRSI("TaskName").Value = AStrNewTaskName
                lObjRSI("ReportName").Value = lObjRS("ReportName").Value.ToString
                lObjRSI("Scope").Value = lObjRS("Scope").Value.ToString
                lObjRSI("URL").Value = lObjRS("URL").Value.ToString
                lObjRSI.Update()
            End If
            lObjRS.MoveNext()
        End While

        lObjRS.Close()
        lObjRS = Nothing
        lObjRSI.Close()
        lObjRSI = Nothing
        lObjDB.Close()
        lObjDB = Nothing

        Exit Sub
LocalErr:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        CloseQuietly(lObjRSI)
        CloseQuietly(lObjRS)
        CloseQuietly(lObjDB)
    End Sub
    ''' <summary>
    ''' Copies the old task's tblList rows, including the ListTemplate column, under the new task
    ''' name.
    ''' </summary>
    Private Sub SaveListReports(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String)
        Dim lObjDB As Object
        '*******************************************************
        'Set the list related details of the new Task Name.
        '
        '******************************************************
        On Error GoTo LocalErr
        'Select the Records to be inserted 
        lObjDB = GObjGlobal.OpenConnection(GStrFilterDBName)

        Dim lObjRS As Object
        lObjRS = GObjGlobal.OpenQuery("Select * from tblList where TaskName =" & GObjGlobal.Quotes(AStrOldTaskName), lObjDB)

        Dim lObjRSI As Object 'Dest RS
        lObjRSI = GObjGlobal.OpenQuery("Select * from tblList", lObjDB)

        'Insert the selected Records 

        While Not lObjRS.eof
            If lObjRSI.State = 1 Then
                lObjRSI.AddNew()
                lObjRSI("TaskName").Value = AStrNewTaskName
                lObjRSI("ReportName").Value = lObjRS("ReportName").Value.ToString
                lObjRSI("Scope").Value = lObjRS("Scope").Value.ToString
                lObjRSI("URL").Value = lObjRS("URL").Value.ToString
                lObjRSI("ListTemplate").Value = lObjRS("ListTemplate").Value.ToString
                lObjRSI.Update()
            End If

            lObjRS.MoveNext()
        End While

        lObjRS.Close()
        lObjRS = Nothing
        lObjRSI.Close()
        lObjRSI = Nothing
        lObjDB.Close()
        lObjDB = Nothing
        Exit Sub
LocalErr:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        CloseQuietly(lObjRSI)
        CloseQuietly(lObjRS)
        CloseQuietly(lObjDB)
    End Sub
    ''' <summary>
    ''' Fills ATaskInfo from the first schedule of the named job. Under On Error Resume Next, only
    ''' the scheduler creation is checked. Any later failed read is skipped and leaves that field
    ''' unchanged, yet the function still returns True. It returns False when ATaskInfo is Nothing
    ''' or the scheduler object cannot be created.
    ''' </summary>
    Private Function GetTaskDetails(ByVal AStrTaskName As String, ByVal ATaskInfo As ScheduleInfo) As Boolean
        '******************************************
        'Retrieve Task Details from Windows Schedular
        '******************************************
        On Error Resume Next
        If ATaskInfo Is Nothing Then Exit Function

        Dim lvnInterval As Object, lVsMax As Object, lvnMonths As Object, lvnRunWeek As Object, lvnWeekDays As Object

        Dim lObjSchMgr As Object
        lObjSchMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        ' The handle must be set before Job can be called. Any error from creating the object or
        ' setting the handle is caught by the check below.
        lObjSchMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number <> 0 Then
            Call GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description, "ModGlob", "GetTaskDetails")
            Exit Function
        End If

        ATaskInfo.GStrTaskName = AStrTaskName

        Dim lObjTask As Object
        lObjTask = lObjSchMgr.Job(AStrTaskName)

        Dim lObjSchedule As Object
        ' Schedule 1 is read because CopyTask writes the copy into schedule 1 as well.
        lObjSchedule = lObjTask.Schedule(1)
        ATaskInfo.GStrRunAS = lObjTask.account

        ATaskInfo.GLScheduleType = lObjSchedule.ScheduleType

        ' The fields filled depend on the schedule type. Type 0 fills only the interval, and type
        ' 1 fills the interval and a second value. Type 2 fills the interval and months, and type
        ' 3 fills the week, weekdays and months. Types 5 and 6 store nothing extra. Type 7 reads
        ' its two values from the task's idle time, not from the schedule.
        Select Case lObjSchedule.ScheduleType
            Case 0
                lObjSchedule.GetDaysInterval(ATaskInfo.GVarVnInterval)
            Case 1
                lObjSchedule.GetWeekInfo(lvnInterval, lVsMax)
                ATaskInfo.GVarVnInterval = lvnInterval
                ATaskInfo.GVarVsMax = lVsMax
            Case 2
                lObjSchedule.GetMonthlyDateInfo(lvnInterval, lvnMonths)
                ATaskInfo.GVarVnInterval = lvnInterval
                ATaskInfo.GStrMonthsSel = lvnMonths
            Case 3
                lObjSchedule.GetMonthlyDOWInfo(lvnRunWeek, lvnWeekDays, lvnMonths)
                ATaskInfo.GLRunWeek = lvnRunWeek
                ATaskInfo.GLWeekDays = lvnWeekDays
                ATaskInfo.GStrMonthsSel = lvnMonths
            Case 4
                ATaskInfo.GStrStartDate = lObjSchedule.StartDate
            Case 5
            Case 6
            Case 7
                lObjTask.GetTaskIdleTime(lvnInterval, lVsMax)
                ATaskInfo.GVarVnInterval = lvnInterval
                ATaskInfo.GVarVsMax = lVsMax
        End Select
        ' Start and end dates, start time and repeat settings are read only for types 0 to 4. For
        ' every other type, both flags are cleared, so CopyTask will not write an end date or a
        ' repeat.
        Select Case lObjSchedule.ScheduleType
            Case 0, 1, 2, 3, 4
                ATaskInfo.GStrStartDate = lObjSchedule.StartDate
                ATaskInfo.GStrEndDate = lObjSchedule.EndDate
                ATaskInfo.GStrStartTime = lObjSchedule.StartTime
                ' An empty EndDate means the schedule has no end date, so GBEndDate is False. Any
                ' other value sets it to True.
                ATaskInfo.GBEndDate = IIf(lObjSchedule.EndDate = "", False, True)

                lObjSchedule.GetRepeatTask(ATaskInfo.GLRepeatCnt, ATaskInfo.GLRepeatDur, ATaskInfo.GURepeatFlag)
                ' Repeat counts as on only when both values are non-zero. A count of 0 with a
                ' duration of 60 gives GBRepeat = False.
                ATaskInfo.GBRepeat = (ATaskInfo.GLRepeatCnt <> 0) And (ATaskInfo.GLRepeatDur <> 0)
            Case Else
                ATaskInfo.GBEndDate = False
                ATaskInfo.GBRepeat = False
        End Select

        lObjSchedule = Nothing
        lObjTask = Nothing
        lObjSchMgr = Nothing
        lObjSchMgr = Nothing

        Return True

    End Function
    ''' <summary>
    ''' Creates the new task in the scheduler: add, edit, set the account and program, write
    ''' schedule 1 from ATaskInfo, then save. Errors are checked only at object creation, AddTask
    ''' and SaveTask. A failure anywhere else is passed over by On Error Resume Next. The function
    ''' returns False on any checked failure, because Exit Function leaves the default result.
    ''' </summary>
    Private Function CopyTask(ByVal AStrNewTaskName As String, _
                        ByVal ATaskInfo As ScheduleInfo) As Boolean
        '*************************************************
        'Purpose: Saves Task Info
        '
        'Parameters:
        '   input: ATaskInfo 
        '
        '**************************************************

        'NOTE ( From "Platform SDK- Admin & Management Services" ) :
        'When the schedule is set through the Scheduled Tasks UI, only one
        'schedule is set per task. Consequently, the Scheduled Task
        'engine assumes that every task has only one schedule and uses 'GetSchedule( 1 )'
        'to retrieve that schedule. When setting the schedule using the ITask
        'interface, you have the option of creating any number of schedules for a task.
        'If the task was created using the ITask interface, and was scheduled with a schedule
        'other than 1, Scheduled Tasks UI will not show the details of when the task is scheduled to run.
        'To fix this problem, set the task schedule using the ITask interface.
        '*************************************************
        On Error Resume Next
        Dim lbCopyTask As Boolean = True

        Err.Clear()
        Dim lObjSchMgr As Object
        lObjSchMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            Call GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description, "ModGlob", "CopyTask")
            lbCopyTask = False
            Exit Function
        End If
        lObjSchMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"


        ' Adds the task under the new name. A failure here is logged and returns False, so
        ' cmdOK_Click stops without copying any rows.
        lObjSchMgr.AddTask(AStrNewTaskName)
        If Err.Number <> 0 Then
            Call GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description, "ModGlob", "CopyTask")
            lbCopyTask = False
            Exit Function
        End If
        'Adding Task 

        Dim lobjTask As Object
        lobjTask = lObjSchMgr.EditTask(AStrNewTaskName)


        lobjTask.account = Trim(txtRunAs.Text)
        ' Account and password come from the form, not from the source task. The copy therefore
        ' runs under whatever account was typed in.
        lobjTask.Password = txtpassword.Text
        ' The program path and the task-name argument are each wrapped in double quotes. This
        ' keeps paths or names with spaces as single values when the task starts the program.
        lobjTask.ApplicationName = """" & strApplicationName & """"
        lobjTask.Parameters = """" & Trim(AStrNewTaskName) & """"
        ' Clears any error left by the property assignments above, so the SaveTask check later
        ' reports only its own failure.
        Err.Clear()
        Dim lobjSchedule As Object
        lobjSchedule = lobjTask.EditSchedule(1)


        Dim lvnInterval As Object, lVsMax As Object, lvnMonths As Object
        Dim lnMonthlyDateInterval As Long, lnMonthlyDOWInterval As Long
        Dim lStrStartDate As String, lStrStartTime As String, lStrEndDate As String, lnWeekDays As Long
        Dim lnDurTime As Long, lnRepeatInterval As Object, lnRepeatCnt As Object, lnRepeatFlag As Long

        ' Writes the schedule-type details in the same pairing GetTaskDetails used to read them.
        ' For types 4 to 7, only the type itself is set. For type 7, the idle-time values are also
        ' set on the task rather than on the schedule.
        Select Case ATaskInfo.GLScheduleType
            Case 0
                lobjSchedule.SetDaysInterval(ATaskInfo.GVarVnInterval)
                lvnInterval = ATaskInfo.GVarVnInterval
            Case 1
                lobjSchedule.SetWeekInfo(ATaskInfo.GVarVnInterval, ATaskInfo.GVarVsMax)
                lvnInterval = ATaskInfo.GVarVnInterval
                lVsMax = ATaskInfo.GVarVsMax
            Case 2
                lnMonthlyDateInterval = ATaskInfo.GVarVnInterval
                lvnMonths = ATaskInfo.GStrMonthsSel
                lobjSchedule.SetMonthlyDateInfo(lnMonthlyDateInterval, lvnMonths)
            Case 3
                lnMonthlyDOWInterval = ATaskInfo.GLRunWeek
                lnWeekDays = ATaskInfo.GLWeekDays
                lvnMonths = ATaskInfo.GStrMonthsSel
                lobjSchedule.SetMonthlyDOWInfo(lnMonthlyDOWInterval, lnWeekDays, lvnMonths)
            Case 4
                lobjSchedule.ScheduleType = 4
            Case 5
                lobjSchedule.ScheduleType = 5
            Case 6
                lobjSchedule.ScheduleType = 6
            Case 7
                lobjSchedule.ScheduleType = 7
                lnDurTime = ATaskInfo.GVarVnInterval
                lobjTask.SetTaskIdleTime(lnDurTime, ATaskInfo.GVarVsMax)
        End Select

        ' Only types 0 to 4 get a start date, start time, end date and repeat settings, matching
        ' what GetTaskDetails read. The start time is passed through GetFormattedTime before it is
        ' assigned.
        Select Case ATaskInfo.GLScheduleType
            Case 0, 1, 2, 3, 4
                lStrStartDate = ATaskInfo.GStrStartDate
                lobjSchedule.StartDate = lStrStartDate

                lStrStartTime = ATaskInfo.GStrStartTime
                lobjSchedule.StartTime = GetFormattedTime(lStrStartTime)

                If ATaskInfo.GBEndDate Then
                    lStrEndDate = ATaskInfo.GStrEndDate
                    lobjSchedule.EndDate = lStrEndDate
                Else
                    ' With no end date flagged, EndDate is set to an empty string. This is the
                    ' same value GetTaskDetails treats as "no end date".
                    lobjSchedule.EndDate = ""
                End If

                If ATaskInfo.GBRepeat Then
                    lobjSchedule.SetRepeatTask(ATaskInfo.GLRepeatDur, ATaskInfo.GLRepeatCnt, ATaskInfo.GURepeatFlag)

                    lnRepeatInterval = ATaskInfo.GLRepeatDur
                    lnRepeatCnt = ATaskInfo.GLRepeatCnt
                    lnRepeatFlag = ATaskInfo.GURepeatFlag
                    lobjSchedule.SetRepeatTask(lnRepeatInterval, lnRepeatCnt, lnRepeatFlag)
                Else
                    ' Repeat is cleared with zeros whenever GBRepeat is False. This happens when
                    ' either the saved count or the saved duration was zero.
                    lobjSchedule.SetRepeatTask(0, 0, 0)
                End If
        End Select


        On Error Resume Next
        Err.Clear()
        ' Nothing is saved until this call; every setting above only edits the pending task. The
        ' task was already added, so a failure here sets MblnErrorTask. That lets cmdOK_Click
        ' still copy the table rows, even though this function returns False.
        lObjSchMgr.SaveTask()
        If Err.Number <> 0 Then
            MblnErrorTask = True
            MessageBox.Show("The task may not run because the account information could not be set." & vbCrLf & "The specific error is:" & vbCrLf & Err.Description & vbCrLf, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Call GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
            ' After a failed save, the account is cleared on the task object, and the function
            ' exits with the default result of False.
            lobjTask.Account = ""

            lObjSchMgr = Nothing
            lobjTask = Nothing
            lobjSchedule = Nothing
            Exit Function
        End If
        lObjSchMgr = Nothing
        lobjTask = Nothing
        lobjSchedule = Nothing
        ' lbCopyTask is never set to False on any path that reaches this line, so a completed save
        ' always returns True.
        Return lbCopyTask

    End Function

End Class
