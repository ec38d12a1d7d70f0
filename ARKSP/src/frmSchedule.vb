' Lists scheduled report tasks in a six-column grid and lets the user create, edit, copy, delete,
' run and inspect them from toolbar buttons and matching menu items. Task names come from the
' tblSchedule table. Each name is then looked up as a job through a late-bound scheduler COM
' object, whose account, run times and status fill the other columns. LoadTasks rebuilds the whole
' grid, while TimRefresh_Tick rewrites columns 1 to 5 of the existing rows in place, so row 0
' stays a fixed header and column 0 holds the task name that every other method keys on. After
' each load, refresh or selection change, the Copy, Properties, History, Run Now and Cleanup
' buttons are enabled only when IsTaskExists accepts the selected name, and every menu handler
' runs its action only when the matching button is enabled.
Imports System.ComponentModel
Imports VSFlex7U

Public Class frmSchedule
    Dim LBLoaded As Boolean = False
    Dim LBActivated As Boolean = False
    ''' <summary>
    ''' Name of the task chosen for deletion. DeleteExistingTask fills it from the database and
    ''' DeleteTask reads it, so the two must run in that order.
    ''' </summary>
    Private MStrTask As String
    ''' <summary>
    ''' Set True by LoadTasks or AddScheduleTaskToGrid when a task row is written; the Load handler
    ''' reads it to enable the task buttons as a group.
    ''' </summary>
    Private blnExists As Boolean = False
    Private blnStrASC As Boolean = False
    Private blnNumASC As Boolean = False
    Dim strApplicationName As String = Environment.CurrentDirectory & "\QuadaRa.Exe"
    ''' <summary>
    ''' Passed to LoadTaskDetails during an edit and then compared with the quoted task name to
    ''' detect a job whose parameters no longer match.
    ''' </summary>
    Private MStrParameterName As String
    ''' <summary>
    ''' Passed to LoadTaskDetails during an edit; set back to True when the edit dialog is
    ''' cancelled.
    ''' </summary>
    Private blnIsAccountSet As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()
    End Sub

#Region "Form Control"

    Private Sub frmSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the selection off header row 0.
        If GrdSchedule.Row = 0 Then GrdSchedule.Row = 1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' LoadTasks rebuilds the grid and sets blnExists when it adds at least one row, which the
        ' block below depends on.
        LoadTasks()
        Refresh()
        If blnExists Then
            ' Enables Edit, Copy, Delete, Properties, History, Run Now and Cleanup (indices 1, 2,
            ' 3, 5, 6, 8 and 10) together once any task row exists; the lines after it then narrow
            ' five of them to the selected task.
            tlbTaskOptions.Buttons.Item(1).Enabled = True
            tlbTaskOptions.Buttons.Item(2).Enabled = True
            tlbTaskOptions.Buttons.Item(3).Enabled = True
            tlbTaskOptions.Buttons.Item(5).Enabled = True
            tlbTaskOptions.Buttons.Item(6).Enabled = True
            tlbTaskOptions.Buttons.Item(8).Enabled = True
            tlbTaskOptions.Buttons.Item(10).Enabled = True
        End If
        ' Set only after the grid has been filled.
        LBLoaded = True
        ' Copy, Properties, History, Run Now and Cleanup follow IsTaskExists for the selected
        ' name. Edit and Delete (1 and 3) are left as they are, so they stay usable for a name
        ' found only in the database, which EditExistingTask offers to recreate and
        ' DeleteExistingTask can still remove.
        tlbTaskOptions.Buttons.Item(2).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(5).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(6).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(8).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(10).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub frmSchedule_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Stops the refresh timer so no Tick runs against the grid while the form is closing.
        TimRefresh.Enabled = False
    End Sub
#End Region
#Region " Grid Manipulation and Sorting"
    ''' <summary>
    ''' Turns on word wrap and re-fits row heights over every column after a resize; LoadTasks also
    ''' calls it directly with a dummy event so a fresh load gets the same layout.
    ''' </summary>
    Private Sub GrdSchedule_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdSchedule.AfterUserResize
        GrdSchedule.WordWrap = True
        GrdSchedule.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
        GrdSchedule.AutoSize(0, GrdSchedule.Cols - 1)
    End Sub

    Private Sub GrdSchedule_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdSchedule.ClickEvent
        ' A click outside the cells reports -1 for row or column and is ignored.
        If GrdSchedule.MouseRow = -1 Or GrdSchedule.MouseCol = -1 Then Exit Sub
        ' Applies the same five-button rule as the Load handler, for the row that is now selected.
        tlbTaskOptions.Buttons.Item(2).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(5).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(6).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(8).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(10).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        ' A click on the header row sorts by the clicked column; ChangeScheduleSortOrder decides
        ' the order, and a False result skips the sort.
        If GrdSchedule.MouseRow = 0 Then
            If ChangeScheduleSortOrder(GrdSchedule, GrdSchedule.MouseCol) = False Then Exit Sub
            ScheduleSort(GrdSchedule, GrdSchedule.MouseCol)
        End If
    End Sub

    Private Sub GrdSchedule_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdSchedule.DblClick
        ' Only a double-click on a data cell opens the properties dialog; the header row and
        ' points outside the grid are ignored.
        If GrdSchedule.MouseRow = -1 Or GrdSchedule.MouseRow = 0 Or GrdSchedule.MouseCol = -1 Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        TaskProperties()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub GrdSchedule_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdSchedule.RowColChange
        ' Keeps the button state in step with keyboard or programmatic selection changes, which
        ' raise no click.
        tlbTaskOptions.Buttons.Item(2).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(5).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(6).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(8).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
        tlbTaskOptions.Buttons.Item(10).Enabled = IsTaskExists(GrdSchedule.TextMatrix(GrdSchedule.Row, 0))
    End Sub
#End Region
#Region "Menu/ToolBar Click Events"
    ''' <summary>
    ''' Dispatches on the button caption, not on its index, so changing a button's text disconnects
    ''' it from its action.
    ''' </summary>
    Private Sub tlbTaskOptions_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbTaskOptions.ButtonClick
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If e.Button.Text = "New Task" Then
            CreateNewTask()
        ElseIf e.Button.Text = "Edit Task" Then
            EditExistingTask()
        ElseIf e.Button.Text = "Copy Task" Then
            CopyExistingTask()
        ElseIf e.Button.Text = "Delete Task" Then
            DeleteExistingTask()
        ElseIf e.Button.Text = "Run Now" Then
            RunTask()
        ElseIf e.Button.Text = "Task Properties" Then
            TaskProperties()
        ElseIf e.Button.Text = "Task History" Then
            TaskHistory()
        ElseIf e.Button.Text = "Cleanup History" Then
            CleanUpTaskHistory()
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Refreshes every data row in place from the scheduler without re-reading the database, so
    ''' tasks added or removed elsewhere only appear after LoadTasks runs. The numeric statement
    ''' labels matter: the handler uses Erl to tell a failed job lookup (label 3) from any other
    ''' failure.
    ''' </summary>
    Private Sub TimRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimRefresh.Tick
        Dim LObjTask As Object
        Dim LObjLastRunStatus As Object
        Dim LobjNextRunTime As Object
        Dim LObjSchedule As Object
        Dim LStrStatus As String

        ' Any error jumps to the handler, which then resumes at the statement after the one that
        ' failed, so one bad row does not stop the loop.
        On Error GoTo Err_Renamed
1:      Dim js As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
2:      js.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' The handler also reads i to know which row to blank.
        Dim i As Integer

        ' Row 0 is the header, so the loop covers rows 1 to Rows - 1 and does nothing when there
        ' are no data rows.
        For i = 1 To GrdSchedule.Rows - 1
            ' Both are reset for each row. The handler may set LStrStatus to NOT_AVAILABLE during
            ' this row, and clearing LObjTask keeps a failed lookup from leaving the previous
            ' row's job in the variable.
            LStrStatus = ""
            LObjTask = ""
3:          LObjTask = js.Job(GrdSchedule.TextMatrix(i, 0))
4:          If i = GrdSchedule.Row Then
5:              tlbTaskOptions.Buttons.Item(2).Enabled = IsTaskExists(GrdSchedule.TextMatrix(i, 0))
6:              tlbTaskOptions.Buttons.Item(5).Enabled = IsTaskExists(GrdSchedule.TextMatrix(i, 0))
                ' Only the selected row updates the toolbar, with the same five-button rule as a
                ' click.
                tlbTaskOptions.Buttons.Item(6).Enabled = IsTaskExists(GrdSchedule.TextMatrix(i, 0))
                tlbTaskOptions.Buttons.Item(8).Enabled = IsTaskExists(GrdSchedule.TextMatrix(i, 0))
                tlbTaskOptions.Buttons.Item(10).Enabled = IsTaskExists(GrdSchedule.TextMatrix(i, 0))
7:          End If
8:          If IsTaskExists(GrdSchedule.TextMatrix(i, 0)) Then
10:             GrdSchedule.TextMatrix(i, 1) = LObjTask.account
11:             GrdSchedule.TextMatrix(i, 2) = IIf(LObjTask.lastRuntime.ToString.Trim.Replace(Chr(9), " ") = "0/0/0 0:00", "Never", LObjTask.lastRuntime.ToString.Trim.Replace(Chr(9), " "))
9:              If GrdSchedule.TextMatrix(i, 1) <> "" Then
                    ' Last run status is fetched only for rows with a run-as account. Otherwise
                    ' LObjLastRunStatus is still Nothing from the end of the previous iteration,
                    ' and column 3 receives that.
                    LObjTask.GetLastRunStatus(LobjNextRunTime, LObjLastRunStatus)
                End If
12:             GrdSchedule.TextMatrix(i, 3) = LObjLastRunStatus
13:             If LObjTask.NextRuntime.ToString.Trim.Replace(Chr(9), " ") = "0/0/0 0:00" Then
                    Err.Clear()
                    ' A next runtime of "0/0/0 0:00" is read as no scheduled time, so the trigger
                    ' kind is taken from EditSchedule(1) instead: ScheduleType 7, 6 and 5 are
                    ' shown as When idle, At Logon and At System startup, and any other value as
                    ' Never.
                    LObjSchedule = LObjTask.EditSchedule(1)
                    If LObjSchedule.ScheduleType = 7 Then
                        GrdSchedule.TextMatrix(i, 4) = "When idle"
                    ElseIf LObjSchedule.ScheduleType = 6 Then
                        GrdSchedule.TextMatrix(i, 4) = "At Logon"
                    ElseIf LObjSchedule.ScheduleType = 5 Then
                        GrdSchedule.TextMatrix(i, 4) = "At System startup"
                    Else
                        GrdSchedule.TextMatrix(i, 4) = "Never"
                    End If
                    LObjSchedule = Nothing
                Else
                    ' Tabs in the scheduler's time text are replaced with spaces before display,
                    ' as for the last runtime.
                    GrdSchedule.TextMatrix(i, 4) = LObjTask.NextRuntime.ToString.Trim.Replace(Chr(9), " ")
                End If
14:             If LStrStatus = "" Then
15:                 LStrStatus = Trim(LObjTask.Status.ToString.Replace("SCHED_S_TASK_", ""))
16:                 If LStrStatus <> GrdSchedule.TextMatrix(i, 5) Then
17:                     GrdSchedule.TextMatrix(i, 5) = LStrStatus
18:                 End If
19:             End If
20:         End If
21:         LObjLastRunStatus = Nothing
22:         LobjNextRunTime = Nothing
23:     Next

        ' Leaves here on success so the handler is not run as ordinary code.
        Exit Sub
Err_Renamed:
        ' js is Nothing only when the scheduler object could not be created, which no row can
        ' recover from: the timer is stopped, the user is warned, the error is logged and the form
        ' closes.
        If IsNothing(js) Then
            TimRefresh.Enabled = False
            MessageBox.Show("Unable to retrieve the Power Report Task information. Ensure whether " & System.Environment.SystemDirectory & "\FENNODEXScheduleMgr.dll' is available and registered.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
            Me.Close()
            Exit Sub
        Else
            ' A failure anywhere except the job lookup is only logged, and the row keeps whatever
            ' was written before the error.
            If Not Erl() = 3 Then
                GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
            Else
                ' When the lookup fails, row i is blanked and marked NOT_AVAILABLE. LStrStatus is
                ' set as well, so the status step later in the same row, which writes only when
                ' LStrStatus is empty, cannot overwrite the mark.
                GrdSchedule.TextMatrix(i, 1) = ""
                GrdSchedule.TextMatrix(i, 2) = ""
                GrdSchedule.TextMatrix(i, 4) = ""
                GrdSchedule.TextMatrix(i, 5) = "NOT_AVAILABLE"
                LStrStatus = "NOT_AVAILABLE"
            End If
        End If
        ' Continues with the statement after the one that failed, still inside the same row.
        Resume Next
    End Sub
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        ' Every menu item runs its action only when its matching toolbar button is enabled, so the
        ' toolbar state controls both ways in; New uses button 0.
        If tlbTaskOptions.Buttons.Item(0).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            CreateNewTask()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        If tlbTaskOptions.Buttons.Item(1).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            EditExistingTask()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        If tlbTaskOptions.Buttons.Item(2).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            CopyExistingTask()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        If tlbTaskOptions.Buttons.Item(3).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            DeleteExistingTask()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProperties.Click
        If tlbTaskOptions.Buttons.Item(5).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            TaskProperties()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHistory.Click
        If tlbTaskOptions.Buttons.Item(6).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            TaskHistory()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub mnuRunNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunNow.Click
        ' Unlike the other menu items, this one does not switch to the wait cursor around its
        ' action.
        If tlbTaskOptions.Buttons.Item(8).Enabled Then RunTask()
    End Sub
    Private Sub mnuCleanUpHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCleanUpHistory.Click
        If tlbTaskOptions.Buttons.Item(10).Enabled = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            CleanUpTaskHistory()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
#End Region
#Region " Supporting Subroutines"
    ''' <summary>
    ''' Rebuilds the grid from scratch: a header row, then one row for each distinct TaskName in
    ''' tblSchedule, filled from the scheduler job of that name or marked NOT_AVAILABLE when the job
    ''' cannot be read. AStrTaskName is ByRef and receives each name in turn, so after the call the
    ''' caller's variable holds the last name read, or is unchanged when no record is read.
    ''' </summary>
    Private Sub LoadTasks(Optional ByRef AStrTaskName As String = "")
        Dim LObjJobScheduler As Object
        Dim LObjConn As Object
        Dim LObjRecTasks As Object
        Dim LObjTask As Object
        On Error GoTo Err_Renamed
        Dim LstrTaskName As String
        Dim LstrNextRunTime As String
        Dim LstrLastRunTime As String
        Dim LStrStatus As String
        Dim LObj As Object
        ' Set True by the error handler and reset for each record, so the loop can notice a failed
        ' scheduler call without leaving the loop.
        Dim LBlnError As Boolean
        Dim LvntLastRunStatus As Object
        Dim LvntNextRunTime As Object

1:      If GrdSchedule.Rows = 0 Then
            ' While the grid is still empty, every task button except New is disabled before the
            ' rebuild.
            tlbTaskOptions.Buttons.Item(1).Enabled = False
            tlbTaskOptions.Buttons.Item(2).Enabled = False
            tlbTaskOptions.Buttons.Item(3).Enabled = False
            tlbTaskOptions.Buttons.Item(5).Enabled = False
            tlbTaskOptions.Buttons.Item(6).Enabled = False
            tlbTaskOptions.Buttons.Item(8).Enabled = False
            tlbTaskOptions.Buttons.Item(10).Enabled = False
5:      End If
6:      GrdSchedule.Cols = 6
7:      GrdSchedule.Rows = 0
8:      GrdSchedule.ColWidth(0) = 1400
9:      GrdSchedule.ColWidth(1) = 1500
10:     GrdSchedule.ColWidth(2) = 1400
11:     GrdSchedule.ColWidth(3) = 1400
        ' These widths are starting values only; AutoSize below re-fits the columns to their
        ' contents.
        GrdSchedule.ColWidth(4) = 1500
        GrdSchedule.ColWidth(5) = 1400
12:     GrdSchedule.AddItem("Task Name" & Chr(9) & "Run as" & Chr(9) & "Last Runtime" & Chr(9) & "Last Run Status" & Chr(9) & "Next Runtime" & Chr(9) & "Task Status")
13:     GrdSchedule.FixedRows = 1

        Dim i As Integer
        ' Every column is aligned left and top.
        For i = 0 To GrdSchedule.Cols - 1
            GrdSchedule.ColAlignment(i) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
        Next
25:     GrdSchedule.Rows = 1

26:     LObjJobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
27:     LObjJobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
24:     LObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        ' When the connection cannot be opened, the grid keeps only its header row.
        If Not LObjConn Is Nothing Then
28:         LObjRecTasks = GObjGlobal.OpenQuery("Select Distinct TaskName from tblSchedule", LObjConn)
29:         If Not LObjRecTasks Is Nothing Then
30:             While Not LObjRecTasks.Eof
31:                 LstrTaskName = ""
32:                 AStrTaskName = LObjRecTasks("TaskName").Value.ToString.Trim()
33:                 LBlnError = False
34:                 LObjTask = LObjJobScheduler.Job(AStrTaskName)
35:                 If LBlnError = False Then
36:                     LstrTaskName = LObjTask.account
                        ' Same next-runtime rule as TimRefresh_Tick: "0/0/0 0:00" is replaced by
                        ' the trigger kind read from EditSchedule(1), and a real time is shown
                        ' with tabs turned into spaces.
                        If LObjTask.NextRunTime.ToString.Trim.Replace(Chr(9), " ") = "0/0/0 0:00" Then
                            Err.Clear()
                            LObj = LObjTask.EditSchedule(1)
                            If LObj.ScheduleType = 7 Then
                                LstrNextRunTime = "When idle"
                            ElseIf LObj.ScheduleType = 6 Then
                                LstrNextRunTime = "At Logon"
                            ElseIf LObj.ScheduleType = 5 Then
                                LstrNextRunTime = "At System startup"
                            Else
                                LstrNextRunTime = "Never"
                            End If
                            LObj = Nothing
                        Else
                            LstrNextRunTime = LObjTask.NextRunTime.ToString.Trim.Replace(Chr(9), " ")
                        End If

                        ' For example, a last runtime of "0/0/0 0:00" is shown as Never; any other
                        ' value is shown as returned, with tabs replaced.
                        LstrLastRunTime = LObjTask.LastRunTime.ToString.Trim.Replace(Chr(9), " ")
                        If LstrLastRunTime = "0/0/0 0:00" Then LstrLastRunTime = "Never"
38:                     LStrStatus = LObjTask.Status.ToString.Replace("SCHED_S_TASK_", "").Trim
                        ' LBlnError is True here if a scheduler call above failed for this task.
                        ' The last run status is then skipped, column 3 receives Nothing, and the
                        ' row is still added with whatever values were read.
                        If LBlnError = False Then
                            LObjTask.GetLastRunStatus(LvntNextRunTime, LvntLastRunStatus)
                        End If
39:                     blnExists = True
41:                     GrdSchedule.AddItem("")
42:                     GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 0) = AStrTaskName
43:                     GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 1) = LstrTaskName
44:                     GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 2) = LstrLastRunTime
45:                     GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 3) = LvntLastRunStatus
                        GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 4) = LstrNextRunTime
                        ' Column 5 holds the status with its SCHED_S_TASK_ prefix removed; for
                        ' example SCHED_S_TASK_RUNNING becomes RUNNING, the text that
                        ' EditExistingTask and RunTask compare against.
                        GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 5) = LStrStatus
48:                     blnExists = True
49:                 Else
51:                     GrdSchedule.AddItem("")
52:                     GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 0) = AStrTaskName
                        ' A task whose job lookup failed keeps its name in column 0, so it can
                        ' still be selected, edited or deleted; only column 5 is set.
                        GrdSchedule.TextMatrix(GrdSchedule.Rows - 1, 5) = "NOT_AVAILABLE"
54:                     blnExists = True
55:                 End If
                    ' Cleared so the next task never shows this task's last run status.
                    LvntLastRunStatus = Nothing
                    LvntNextRunTime = Nothing
                    ' MoveNext sits outside both branches, so each record advances even after an
                    ' error.
                    LObjRecTasks.MoveNext()
56:             End While
                LObjRecTasks.Close()
                LObjRecTasks = Nothing
57:         End If
            LObjConn.Close()
            LObjConn = Nothing
        End If
59:     If GrdSchedule.Row = 0 And GrdSchedule.Rows > 1 Then GrdSchedule.Row = 1
        ' Columns are fitted to their contents first, then row heights through the resize handler
        ' below.
        GrdSchedule.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
60:     GrdSchedule.AutoSize(0, GrdSchedule.Cols - 1)
        GrdSchedule_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
58:     LObjJobScheduler = Nothing
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        LBlnError = True
        Resume Next
    End Sub
    ''' <summary>
    ''' Opens the task dialog in Create mode, then reloads the grid and selects the new task by
    ''' name, or row 1 when the dialog returns no name.
    ''' </summary>
    Private Sub CreateNewTask()
        Dim LFrmSchedule As frmTask
        Dim LStrTaskCreated As String
        Dim LStrTaskName As String
        Dim LBlnEnable As Boolean
        Dim i As Integer
        LFrmSchedule = New frmTask
        ' The status text covers PrepareForLoad, which runs before the dialog is shown; it is
        ' cleared before ShowDialog blocks.
        SetStatus("Loading reports")
        LFrmSchedule.GStrMode = "Create"
        LFrmSchedule.PrepareForLoad()
        ClearStatus()
        LFrmSchedule.ShowDialog()
        ' MStrTaskName is read after ShowDialog returns; an empty value is handled below by
        ' selecting row 1.
        LStrTaskCreated = LFrmSchedule.MStrTaskName
        LFrmSchedule = Nothing
        ' LStrTaskName only receives values here; LoadTasks overwrites it with each name it reads.
        LoadTasks(LStrTaskName)
        If GrdSchedule.Rows > 1 Then
            If LStrTaskCreated = "" Then
                GrdSchedule.Row = 1
            Else
                ' Linear search on column 0; if no row matches, the selection stays where
                ' LoadTasks left it.
                For i = 1 To GrdSchedule.Rows - 1
                    If GrdSchedule.TextMatrix(i, 0) = LStrTaskCreated Then
                        GrdSchedule.Row = i
                        Exit For
                    End If
                Next
            End If
        End If
        ' Enables the seven task buttons only when at least one data row exists below header row
        ' 0.
        LBlnEnable = (GrdSchedule.Rows > 1)
        tlbTaskOptions.Buttons.Item(1).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(2).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(3).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(5).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(6).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(8).Enabled = LBlnEnable
        tlbTaskOptions.Buttons.Item(10).Enabled = LBlnEnable
    End Sub
    ''' <summary>
    ''' Opens the task dialog in Edit mode for the selected task, after checking that it is not
    ''' running, offering to recreate it when the scheduler no longer has it, and detecting a job
    ''' whose parameters no longer match.
    ''' </summary>
    Private Sub EditExistingTask()
        Dim LfrmSchedule As frmTask
        Dim LBlnIsTaskReCreated As Boolean = False
        LfrmSchedule = New frmTask
        ' The name and row index are captured first; LintRow is restored after a successful edit
        ' because LoadTasks rebuilds the grid.
        GStrTaskName = GrdSchedule.TextMatrix(GrdSchedule.Row, 0)
        Dim LintRow As Integer = GrdSchedule.Row
        If GrdSchedule.Row = 0 Then GrdSchedule.Row = 1
        ' Uses the status cached in column 5, as last written by LoadTasks or TimRefresh_Tick.
        If GrdSchedule.TextMatrix(GrdSchedule.Row, 5) = "RUNNING" Then
            ShowMessage("Cannot edit the task " & GObjGlobal.Quotes(GStrTaskName) & ". Ensure the task is not running.", MessageBoxIcon.Warning)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' A task missing from the scheduler can be recreated through the dialog, and answering No
        ' leaves it untouched. LBlnIsTaskReCreated also skips the parameter check below, since
        ' there is no job to compare.
        If IsTaskExists(GStrTaskName) = False Then
            If MessageBox.Show("The task " & GObjGlobal.Quotes(GStrTaskName) & " is not available in the Windows Scheduled Tasks. Do you want to recreate the task?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = MsgBoxResult.No Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            LBlnIsTaskReCreated = True
        End If
        LfrmSchedule.GStrMode = "Edit"
        LfrmSchedule.PrepareForLoad()
        ' The parameter check below reads MStrParameterName after this call.
        LfrmSchedule.LoadTaskDetails(GStrTaskName, MStrParameterName, blnIsAccountSet)
        If LBlnIsTaskReCreated = False Then
            ' The job's parameters are expected to be the task name wrapped in double-quote
            ' characters: for a task named Daily, MStrParameterName must be Daily with a quote on
            ' each side.
            If Not ("""" & GStrTaskName & """" = MStrParameterName) Then
                If MessageBox.Show("The parameters of the task " & GObjGlobal.Quotes(GStrTaskName) & " has been changed in the Windows Scheduled Tasks. Do you want to recreate the task?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = MsgBoxResult.No Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If
                ' GTaskInfo.GblnIsTaskReCreated is raised only while the dialog is open and is
                ' reset right after ShowDialog returns; the tooltip asks for a password in this
                ' case.
                GTaskInfo.GblnIsTaskReCreated = True
                LfrmSchedule.tlpCriteria.SetToolTip(LfrmSchedule.LblNoPassword, "Password should not be empty")
            Else
                ' For an unchanged job, the no-password marker stays only when the row has no
                ' run-as account; otherwise it is hidden.
                If GrdSchedule.TextMatrix(GrdSchedule.Row, 1) = "" Then
                    LfrmSchedule.tlpCriteria.SetToolTip(LfrmSchedule.LblNoPassword, "Password should not be empty")
                Else
                    LfrmSchedule.LblNoPassword.Visible = False
                End If
            End If
        End If

        ClearStatus()
        LfrmSchedule.ShowDialog()
        GTaskInfo.GblnIsTaskReCreated = False
        ' GBlnIsTaskCancelClick and MBlnErrorTask are read after the dialog closes. Only an edit
        ' that was not cancelled and had no error reloads the grid and reports success, while a
        ' cancel resets blnIsAccountSet for the next edit.
        If Not GBlnIsTaskCancelClick Then
            If LfrmSchedule.MBlnErrorTask = False Then
                LoadTasks()
                GrdSchedule.Row = LintRow
                ShowMessage(GObjGlobal.Quotes(GStrTaskName) & " has been updated.", MessageBoxIcon.Information)
            End If
        Else
            blnIsAccountSet = True
        End If
        LfrmSchedule = Nothing
    End Sub
    ''' <summary>
    ''' Opens the copy dialog filled in from the selected row and, on OK, reloads the grid and
    ''' selects the copy named in txtSaveAs.
    ''' </summary>
    Private Sub CopyExistingTask()
        Dim LFrmCopyTaskName As frmCopyTask
        Dim LNewTaskName As String
        Dim LblnCancel As Boolean = False
        LFrmCopyTaskName = New frmCopyTask

        If GrdSchedule.Row = 0 Then GrdSchedule.Row = 1
        ' The dialog is handed the grid control itself.
        LFrmCopyTaskName.GrdSchedule = GrdSchedule
        LFrmCopyTaskName.txtCopyTask.Text = GrdSchedule.TextMatrix(GrdSchedule.Row, 0)
        If GrdSchedule.TextMatrix(GrdSchedule.Row, 1) <> "" Then
            LFrmCopyTaskName.txtRunAs.Text = GrdSchedule.TextMatrix(GrdSchedule.Row, 1)
        Else
            LFrmCopyTaskName.txtRunAs.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        End If
        If LFrmCopyTaskName.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Refresh()
            LoadTasks()
            Dim I As Integer
            For I = 1 To GrdSchedule.Rows - 1
                If GrdSchedule.TextMatrix(I, 0) = LFrmCopyTaskName.txtSaveAs.Text Then
                    GrdSchedule.Row = I
                    Exit For
                End If
            Next
            LNewTaskName = LFrmCopyTaskName.txtSaveAs.Text
            ' Success is reported only when the dialog reports no error; the reload and selection
            ' happen either way.
            If LFrmCopyTaskName.MblnErrorTask = False Then
                MessageBox.Show("Task " & GObjGlobal.Quotes(LNewTaskName) & " created successfully.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        LFrmCopyTaskName.Dispose()
        LFrmCopyTaskName = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the selected task from the database, from the scheduler and, on request, its folder
    ''' under Power Reports. A running task is refused, and the user is asked twice.
    ''' </summary>
    Private Sub DeleteExistingTask()
        On Error GoTo Err_Renamed
        Dim LObjRec As Object
        Dim JSched As Object
        Dim LobjConn As Object
        Dim LblnCancel As Boolean = False

        If GrdSchedule.Row = 0 Then GrdSchedule.Row = 1
        Dim LStrTaskShortName As String = GrdSchedule.TextMatrix(GrdSchedule.Row, 0)
        MStrTask = ""
        LobjConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        ' The selected name is looked up in tblSchedule and the stored TaskName is copied into
        ' MStrTask. If reading the field fails, the handler logs and resumes, MStrTask stays
        ' empty, and the MStrTask <> "" test below skips the whole deletion.
        LObjRec = GObjGlobal.OpenQuery("Select TaskName from tblSchedule where TaskName =" & GObjGlobal.Quotes(LStrTaskShortName), LobjConn)
        MStrTask = LObjRec("TaskName").Value.ToString
        LObjRec.Close()
        LObjRec = Nothing
        LobjConn.Close()
        LobjConn = Nothing

        ' Running status is read here from a fresh scheduler job rather than from the grid's
        ' column 5.
        If IsTaskExists(MStrTask) Then
            JSched = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            JSched.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            Dim TaskName As Object = JSched.Job(MStrTask)
            Dim TaskStatus As String = Trim(TaskName.Status.ToString.Replace("SCHED_S_TASK_", ""))
            JSched = Nothing
            TaskName = Nothing
            If TaskStatus = "RUNNING" Then
                ShowMessage("Unable to delete the task " & GObjGlobal.Quotes(MStrTask) & ". Ensure the task is not running.", MessageBoxIcon.Warning)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
        End If

        If MStrTask <> "" Then
            ' The first confirmation defaults to No (Button2); answering No leaves everything in
            ' place.
            If MessageBox.Show("This operation will permanently delete the task " & GObjGlobal.Quotes(MStrTask) & " in ARKSP and the Windows Scheduled Tasks folder. Are you sure you want to continue?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = MsgBoxResult.No Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            ' The folder path is the application startup path, then Power Reports, then the task
            ' name from column 0; the folder is removed recursively with all its contents.
            If MessageBox.Show("Do you want to delete the task related folders?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = MsgBoxResult.Yes Then
                If System.IO.Directory.Exists(System.Windows.Forms.Application.StartupPath & "\Power Reports\" & GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) = True Then System.IO.Directory.Delete(System.Windows.Forms.Application.StartupPath & "\Power Reports\" & GrdSchedule.TextMatrix(GrdSchedule.Row, 0), True)
            End If
            ' DeleteTask relies on MStrTask and on GrdSchedule.Row still pointing at this task,
            ' because it removes the selected grid row.
            DeleteTask()

            'Main form buttons disabling
            If GrdSchedule.Rows = 1 Then
                ' If only the header row remains, every task button except New is disabled.
                tlbTaskOptions.Buttons.Item(1).Enabled = False
                tlbTaskOptions.Buttons.Item(2).Enabled = False
                tlbTaskOptions.Buttons.Item(3).Enabled = False
                tlbTaskOptions.Buttons.Item(5).Enabled = False
                tlbTaskOptions.Buttons.Item(6).Enabled = False
                tlbTaskOptions.Buttons.Item(8).Enabled = False
                tlbTaskOptions.Buttons.Item(10).Enabled = False
            End If
        End If
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Errors are logged, and execution continues with the next statement.
        Resume Next
    End Sub
    ''' <summary>
    ''' Shows the properties dialog. MFrmSchedule is set to this form before SetGridProperties is
    ''' called, and the status text set here is not cleared in this method.
    ''' </summary>
    Private Sub TaskProperties()
        SetStatus("Loading task properties")

        Dim LFrmTaskProperties As New frmTaskProperties
        LFrmTaskProperties.MFrmSchedule = Me
        LFrmTaskProperties.SetGridProperties()
        LFrmTaskProperties.ShowDialog()
        LFrmTaskProperties = Nothing

    End Sub
    Private Sub TaskHistory()
        SetStatus("Loading task history")
        Dim LFrmTaskHistory As New frmTaskHistory()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Moves the selection off header row 0 before the history dialog is prepared from this
        ' form.
        If GrdSchedule.Row = 0 Then GrdSchedule.Row = 1
        LFrmTaskHistory.MObjFrmSch = Me
        LFrmTaskHistory.SetGridProperties_TaskName()
        LFrmTaskHistory.ShowDialog()
        LFrmTaskHistory = Nothing
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes every row for MStrTask from seven tables, removes the selected grid row, then
    ''' deletes the scheduler job if it exists. Under On Error Resume Next, a failed step is skipped
    ''' silently and the next one still runs.
    ''' </summary>
    Private Sub DeleteTask()
        On Error Resume Next
        Dim LObjConn As Object
        Dim LObjFrmScheduleManager As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        LObjFrmScheduleManager.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        LObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)

        LObjConn.Execute("DELETE * from TblCriteria      WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblSchedule      WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblTaskHistory   WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblReportDetails WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblVirtualServer WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblSiteArea      WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Execute("DELETE * from TblList          WHERE TaskName=" & GObjGlobal.Quotes(MStrTask))
        LObjConn.Close()
        LObjConn = Nothing
        ' The grid row goes before the scheduler job; the job is deleted only when IsTaskExists
        ' still finds it.
        GrdSchedule.RemoveItem(GrdSchedule.Row)
        If IsTaskExists(MStrTask) Then
            LObjFrmScheduleManager.DeleteTask(MStrTask)
            LObjFrmScheduleManager = Nothing
        End If
        LObjFrmScheduleManager = Nothing
    End Sub
    ''' <summary>
    ''' Returns True only when tblSchedule has a row for the name and its stored TaskName equals the
    ''' argument exactly; an empty recordset leaves the default False.
    ''' </summary>
    Public Function IsTaskNameInDb(ByVal AStrTaskName As String) As Boolean
        Dim LObjRecTasks As Object
        Dim LObjConn As Object

        LObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        LObjRecTasks = GObjGlobal.OpenQuery("Select TaskName from tblSchedule where TaskName =" & GObjGlobal.Quotes(AStrTaskName), LObjConn)
        If Not LObjRecTasks.Eof Then IsTaskNameInDb = (AStrTaskName = LObjRecTasks("TaskName").value.ToString())
        LObjRecTasks.close()
        LObjRecTasks = Nothing
        LObjConn.close()
        LObjConn = Nothing

    End Function
    ''' <summary>
    ''' Fills an existing grid row, given by index in AStrScheduleRow, from the scheduler job of
    ''' that name and writes all six columns; NextRunTime is shown as returned, with tabs replaced
    ''' by spaces.
    ''' </summary>
    Private Sub AddScheduleTaskToGrid(ByVal AStrTaskName As String, ByVal AStrScheduleRow As Integer)
        Dim LObjTask As Object
        Dim LObjScheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        LObjScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        Dim sUser, Description, LastRunTime, NextRunTime, RunStatus As String
        Dim varLastRunStatus As Object, varNextRunTime As Object
        LObjTask = LObjScheduler.Job(AStrTaskName)
        sUser = LObjTask.account
        Description = GetScheduleDescription(AStrTaskName)
        ' Uses the same prefix stripping as LoadTasks, so SCHED_S_TASK_RUNNING becomes RUNNING.
        RunStatus = LObjTask.Status.ToString().Replace("SCHED_S_TASK_", "").Trim
        NextRunTime = LObjTask.NextRunTime.ToString.Trim.Replace(Chr(9), " ")
        LastRunTime = LObjTask.lastRuntime.ToString.Trim.Replace(Chr(9), " ")
        If LastRunTime = "0/0/0 0:00" Then LastRunTime = "Never"

        LObjTask.GetLastRunStatus(varNextRunTime, varLastRunStatus)
        blnExists = True
        GrdSchedule.TextMatrix(AStrScheduleRow, 0) = AStrTaskName
        GrdSchedule.TextMatrix(AStrScheduleRow, 1) = sUser
        GrdSchedule.TextMatrix(AStrScheduleRow, 2) = LastRunTime
        GrdSchedule.TextMatrix(AStrScheduleRow, 3) = varLastRunStatus
        GrdSchedule.TextMatrix(AStrScheduleRow, 4) = NextRunTime
        GrdSchedule.TextMatrix(AStrScheduleRow, 5) = RunStatus
        LObjScheduler = Nothing
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns whatever StartTask returns for the name; RunTask treats False as a failure to start.
    ''' </summary>
    Private Function RunTaskNow(ByVal AStrTaskName As String) As Boolean
        Dim LObjJobScheduler As Object

        LObjJobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        LObjJobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        RunTaskNow = LObjJobScheduler.StartTask(AStrTaskName)
        LObjJobScheduler = Nothing

    End Function
    ''' <summary>
    ''' Requires a run-as account in column 1 and refuses a task whose cached status is RUNNING. It
    ''' then asks for confirmation and starts the task, warning when RunTaskNow returns False.
    ''' </summary>
    Private Sub RunTask()
        If GrdSchedule.TextMatrix(GrdSchedule.Row, 1) <> "" Then
            If GrdSchedule.TextMatrix(GrdSchedule.Row, 5) = "RUNNING" Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MessageBox.Show("Task " & GObjGlobal.Quotes(GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) & " is already running.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf MessageBox.Show("Are you sure you want to run the task " & GObjGlobal.Quotes(GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) & " now?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = MsgBoxResult.Yes Then
                If RunTaskNow(GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) = False Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    ShowMessage("Unable to start the task " & GObjGlobal.Quotes(GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) & ".", MessageBoxIcon.Warning)
                End If
            Else
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
        Else
            ShowMessage("Cannot run the task " & GObjGlobal.Quotes(GrdSchedule.TextMatrix(GrdSchedule.Row, 0)) & ". Ensure the account information is set correctly.", MessageBoxIcon.Warning)
        End If
    End Sub
#End Region
End Class
