' Pushes this form's task settings into a COM job scheduler object, and updates the icons of the
' report tree for a given report and tab. SetScheduleTaskDetails opens the named task and sets its
' account, program and parameters, then saves. It then opens the task's schedule, sets the trigger
' from the schedule combo box and the shared GTaskInfo values, and saves again. A failed save sets
' MBlnErrorTask, shows a message box and is logged through GObjGlobal. IsTaskNameValid looks for
' the name in tblSchedule, and SelectReportAndTab marks a tab in Tv_ReportSelection and then
' recomputes each category icon from its children.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Management
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    Public Function SetScheduleTaskDetails() As Boolean
        'this is the function to set the schedule task details with regard to the 
        'timing schedule and timing information
        On Error GoTo LineError
        ' Until error handling switches to Resume Next further down, any error goes to LineError,
        ' is logged, and execution carries on at the next statement, so one failed step does not
        ' stop the rest of the setup.
        Dim LObjService As Object
        Dim LObjStarttime As Object
        Dim LIntCount As Short
        Dim LObjTask As Object

        LObjService = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        LObjService.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If GStrMode = "Create" Then LObjService.AddTask(TxtTaskName.Text.Trim)

        ' A task that IsTaskExists cannot find is added here, in Edit mode as well, so that
        ' EditTask below has a task to open.
        If Not IsTaskExists(TxtTaskName.Text.Trim) Then
            LObjService.Addtask(TxtTaskName.Text.Trim)
        End If

        Dim LStrReportAnalyzerPath As String
        Dim LStrScheduleApp As String
        LStrReportAnalyzerPath = Application.StartupPath
        LStrScheduleApp = LStrReportAnalyzerPath + "\QuadaRa.Exe"

        LObjTask = LObjService.EditTask(TxtTaskName.Text.Trim)
        ' Account, program and parameters are set only when a run-as account is entered. The
        ' account is changed only when it differs from MStrAccount, and a password is sent only
        ' when it is neither "." nor blank.
        If txtRunas.Text <> "" Then
            If txtRunas.Text <> MStrAccount Then
                LObjTask.account = txtRunas.Text
                If GTaskInfo.GStrPassword <> "." And GTaskInfo.GStrPassword.Trim <> "" Then
                    LObjTask.Password = GTaskInfo.GStrPassword
                End If
            End If
            VB.Err.Clear()
            On Error GoTo LineError
            ' The path of QuadaRa.Exe in the startup folder is wrapped in quotes so a path with
            ' spaces stays one argument. The task name, also quoted, is passed as the parameter.
            LObjTask.ApplicationName = """" & LStrScheduleApp & """"
            LObjTask.Parameters = """" & TxtTaskName.Text & """"

        End If

        ' From here on errors no longer reach LineError; Err is checked after each save.
        On Error Resume Next
        VB.Err.Clear()
        LObjService.SaveTask()

        ' After a failed first save the account is blanked on the task object and Err is cleared,
        ' so the same failure is not reported again after the second save. The message wording
        ' depends on GStrMode.
        If VB.Err.Number <> 0 Then
            MBlnErrorTask = True

            If GStrMode <> "Edit" Then
                MessageBox.Show("The new task has been created, but may not run because the account" & " information could not be set." & vbCr & vbLf & "The specific error is:" & vbCr & vbLf & VB.Err.Description & vbCr & vbLf, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("The task may not run because the account information could not be set." & vbCr & vbLf & "The specific error is:" & vbCr & vbLf & VB.Err.Description & vbCr & vbLf, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, VB.Err.Erl, VB.Err.Number, VB.Err.Description, "")
            LObjTask.Account = ""
            VB.Err.Clear()

        End If

        VB.Err.Clear()
        LObjStarttime = LObjTask.EditSchedule(1)

        ' The trigger is chosen by the visible text of the combo box. ScheduleType gets the
        ' scheduler's code, from 0 for Daily through 7 for When idle.
        Select Case Me.cboScheduleTask.Text
            Case "Daily"
                LObjStarttime.ScheduleType = 0
                LObjStarttime.SetDaysInterval(Val(Me.UdDay.Value))

            Case "Weekly"
                Dim LStrWeek As String = ""

                ' Checkbox i in the chkday control array maps to WeekdayName(i + 1), and each
                ' checked name is followed by " | ".
                For LIntCount = 0 To Me.chkday.UBound
                    If Me.chkday(LIntCount).CheckState = 1 Then
                        LStrWeek = LStrWeek + DateAndTime.WeekdayName(LIntCount + 1) & " | "
                    End If
                Next
                ' Dropping the last three characters removes the trailing " | ", so two checked
                ' boxes give "NAME1 | NAME2" in upper case.
                LStrWeek = UCase(Microsoft.VisualBasic.Left(LStrWeek, Len(LStrWeek) - 3))
                LObjStarttime.ScheduleType = 1
                LObjStarttime.SetWeekInfo(Val(UDWeek.Value), LStrWeek)

            Case "Monthly"

                ' When no months are chosen, all twelve are used. The loop stops at 11 and month
                ' 12 is appended alone, so " | " only falls between names. The list is written
                ' into GTaskInfo, so it stays set for later calls.
                If GTaskInfo.GStrMonthsSel = "" Then

                    For LIntCount = 1 To 11

                        GTaskInfo.GStrMonthsSel = GTaskInfo.GStrMonthsSel & UCase(MonthName(LIntCount)) & " | "
                    Next
                    GTaskInfo.GStrMonthsSel = GTaskInfo.GStrMonthsSel & UCase(MonthName(12))
                End If

                ' OptDay selects a day-of-month trigger (type 2) with the day taken from
                ' UDMonthDay. Otherwise a weekday-of-month trigger (type 3) is built from the list
                ' positions of cboWeek and cboday.
                If Me.OptDay.Checked Then
                    LObjStarttime.ScheduleType = 2

                    LObjStarttime.SetMonthlyDateInfo(Val(Me.UDMonthDay.Value), GTaskInfo.GStrMonthsSel)
                Else

                    LObjStarttime.ScheduleType = 3
                    LObjStarttime.SetMonthlyDOWInfo(Me.cboWeek.SelectedIndex, Me.cboday.SelectedIndex, GTaskInfo.GStrMonthsSel)
                End If


            Case "Once"

                LObjStarttime.ScheduleType = 4
                LObjStarttime.StartDate = Me.DtpOnce.Value

            Case "At System startup"
                LObjStarttime.ScheduleType = 5

            Case "At Logon"
                LObjStarttime.ScheduleType = 6

            Case "When idle"
                LObjStarttime.ScheduleType = 7

                LObjTask.SetTaskIdleTime(Val(UDMin.Value), Val(Me.UDMin.Value))

        End Select

        ' This second pass goes by list position, not text. Positions 0 to 2 get the start date,
        ' start time, optional end date and repeat settings from GTaskInfo. Position 3 gets only
        ' the start time, and any other position keeps only what the first pass set.
        Select Case Me.cboScheduleTask.SelectedIndex
            Case 0, 1, 2

                LObjStarttime.StartDate = GTaskInfo.GStrStartDate
                LObjStarttime.StartTime = GetFormattedTime(dtpStartTime.Text)

                If GTaskInfo.GBEndDate Then
                    LObjStarttime.EndDate = GTaskInfo.GStrEndDate
                Else
                    ' With no end date chosen, an empty string is passed, and with repeating off,
                    ' SetRepeatTask receives three zeros.
                    LObjStarttime.EndDate = ""
                End If

                If GTaskInfo.GBRepeat Then
                    LObjStarttime.SetRepeatTask(GTaskInfo.GLRepeatDur, GTaskInfo.GLRepeatCnt, GTaskInfo.GURepeatFlag)
                Else
                    LObjStarttime.SetRepeatTask(0, 0, 0)
                End If

            Case 3
                LObjStarttime.StartTime = GetFormattedTime(dtpStartTime.Text)
        End Select

        ' The second save stores the trigger; the first only stored account, program and
        ' parameters. A failure since the schedule was opened is shown and reported to the caller.
        LObjService.SaveTask()
        If VB.Err.Number <> 0 Then
            MBlnErrorTask = True
            MessageBox.Show("The schedule of the task could not be set." & vbCr & vbLf & "The specific error is:" & vbCr & vbLf & VB.Err.Description & vbCr & vbLf, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, VB.Err.Erl, VB.Err.Number, VB.Err.Description, "")
        End If
        Exit Function

' This handler only receives errors raised before Resume Next takes over. It logs the error and
' continues with the statement after the one that failed.
LineError:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, VB.Err.Erl, VB.Err.Number, VB.Err.Description, "")
        Resume Next

    End Function

    ''' <summary>
    ''' Returns True only when no tblSchedule row has this task name. On a match it shows a warning,
    ''' and since nothing is returned, the function yields the Boolean default, False.
    ''' </summary>
    Public Function IsTaskNameValid() As Boolean

        If GObjGlobal.HasData("Select TaskName from tblSchedule where TaskName =" & GObjGlobal.Quotes(Me.TxtTaskName.Text), GStrFilterDBName) Then
            MessageBox.Show("The task " & GObjGlobal.Quotes(Me.TxtTaskName.Text) & " already exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Works in three passes over Tv_ReportSelection: mark the tab, refresh the category icons,
    ''' then adjust the selected node. Because its handler has no Resume, any error is logged and
    ''' the sub ends.
    ''' </summary>
    Private Sub SelectReportAndTab(ByVal AStrReportName As String, ByVal AStrTabName As String)
        On Error GoTo LineError
        Dim LTVNode As TreeNode
        Dim LTVSelectedNode As TreeNode
        Dim LTVParentSelect As TreeNode

        LTVNode = Tv_ReportSelection.Nodes.Item(0)
        ' The first pass follows NextNode links through three levels: top-level nodes, their
        ' reports, and each report's tabs. A tab whose text is AStrTabName and whose parent's text
        ' is AStrReportName gets image 17. A report level stops at a "No custom reports defined"
        ' node.
        Do While LTVNode Is Nothing = False


            If LTVNode.GetNodeCount(False) > 0 Then
                LTVSelectedNode = LTVNode.Nodes.Item(0)
                Do While LTVSelectedNode Is Nothing = False
                    If LTVSelectedNode.Text = "No custom reports defined" Then Exit Do
                    If LTVSelectedNode.GetNodeCount(False) > 0 Then
                        LTVParentSelect = LTVSelectedNode.Nodes.Item(0)
                        Do While LTVParentSelect Is Nothing = False
                            If LTVParentSelect.Parent.Text = AStrReportName And LTVParentSelect.Text = AStrTabName Then

                                LTVParentSelect.ImageIndex = 17
                                LTVParentSelect.SelectedImageIndex = 17

                            End If

                            LTVParentSelect = LTVParentSelect.NextNode

                        Loop

                    End If
                    LTVSelectedNode = LTVSelectedNode.NextNode
                Loop
            End If

            LTVNode = LTVNode.NextNode

        Loop

        Dim LTVNodetemp As TreeNode

        LTVNodetemp = Tv_ReportSelection.Nodes.Item(0)
        If LTVNodetemp Is Nothing Then Exit Sub
        ' The second pass gives each report that has tabs the eAppear icon when IsAllChildChecked
        ' holds, and eHidden otherwise. It stops at the first top-level node without children,
        ' because the loop tests the child count.
        Do While LTVNodetemp.GetNodeCount(False) > 0

            Dim LTVSubCategoryNode As TreeNode
            LTVSubCategoryNode = LTVNodetemp.Nodes.Item(0)
            If LTVSubCategoryNode Is Nothing Then Exit Sub
            Do While LTVSubCategoryNode Is Nothing = False

                If LTVSubCategoryNode.GetNodeCount(False) > 0 Then

                    LTVSubCategoryNode.ImageIndex = IIf(IsAllChildChecked(LTVSubCategoryNode) = True, eImageIndices.eAppear, eImageIndices.eHidden)
                    LTVSubCategoryNode.SelectedImageIndex = LTVSubCategoryNode.ImageIndex

                End If

                LTVSubCategoryNode = LTVSubCategoryNode.NextNode
            Loop

            LTVNodetemp = LTVNodetemp.NextNode
            If LTVNodetemp Is Nothing Then Exit Do

        Loop

        Dim LTVNodeSelected As TreeNode
        LTVNodeSelected = Tv_ReportSelection.SelectedNode()
        ' The third pass ends when nothing is selected or when the selected node's icon is 11 or
        ' 5.
        If LTVNodeSelected Is Nothing Then Exit Sub
        'Make the category appearance
        If LTVNodeSelected Is Nothing = False Then
            If LTVNodeSelected.ImageIndex = 11 Or LTVNodeSelected.ImageIndex = 5 Then Exit Sub
        End If


        ' A selected node with children gets ChangeImageForNodes with eAppear. If its own icon is
        ' then eHidden or -1 (no image), ChangeImageForNodes is applied again with eHidden.
        If LTVNodeSelected.GetNodeCount(False) > 0 Then

            If LTVNodeSelected.GetNodeCount(False) > 0 Then

                Call ChangeImageForNodes(LTVNodeSelected, eImageIndices.eAppear)
            Else
                If LTVNodeSelected.Parent Is Nothing = False Then
                    LTVNodeSelected.Parent.ImageIndex = IIf(IsAllChildChecked(LTVNodeSelected.Parent) = True, eImageIndices.eAppear, eImageIndices.eHidden)
                    LTVNodeSelected.Parent.SelectedImageIndex = LTVNodeSelected.Parent.ImageIndex
                End If

            End If

            If LTVNodeSelected.ImageIndex = eImageIndices.eHidden Or LTVNodeSelected.ImageIndex = -1 Then

                Call ChangeImageForNodes(LTVNodeSelected, eImageIndices.eHidden)

            End If

        End If

        Exit Sub

LineError:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, VB.Err.Erl, VB.Err.Number, VB.Err.Description, "")

    End Sub

End Class
