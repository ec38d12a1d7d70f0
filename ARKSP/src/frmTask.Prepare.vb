' Sets up the task-scheduling wizard form when it loads and shows a given wizard step: a lazily
' created shared form instance, a load routine, per-step panel and caption switching, tree-node
' image helpers and a readable summary of the chosen schedule. PrepareForLoad resets the shared
' GTaskInfo, sets MICurrentStep to 1, configures the grids, then calls ShowPanel and
' SetDescription for that step before loading the report tree. The default schedule and
' PrepareLabel run only in "Create" mode. The load, panel and label routines send errors to
' GObjGlobal.Log_Error with the numbered label reached (Err.Erl); PrepareLabel then resumes at the
' next statement, while the others stop.
#Region "Imports"
Imports System.Threading.Thread
Imports System.Data.SqlClient
#End Region

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"
#End Region

#Region "Upgrade Support"
    ''' <summary>
    ''' Returns one shared form, building a new one only when none exists or the previous one was
    ''' disposed; m_InitializingDefInstance is True only while that constructor runs. The setter
    ''' replaces the shared form outright, so a later Get returns whatever was assigned unless it
    ''' has been disposed.
    ''' </summary>
    Public Shared Property DefInstance() As frmTask
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTask()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTask)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

#Region "Implementation"

    ''' <summary>Called when form is loaded.</summary>
    Public Sub PrepareForLoad()

        ' The numeric labels in this routine feed Err.Erl, so the logged error shows the last
        ' labelled stretch reached before the failure.
        On Error GoTo ErrHandler
1:
        ' Clears the shared task state first; PrepareLabel later reads GTaskInfo start date, end
        ' date, repeat and month values.
        GTaskInfo.Reset()
        MBGridInitialize = False
        ' Set default panel
        Me.ActiveControl = Tv_ReportSelection
        ' Initialize the temporary grid
        grdTempExport.Rows = 1
        grdTempExport.Cols = 8
        cmdBack.Enabled = False
        ' Must be set before ShowPanel and SetDescription; SetDescription reads this field rather
        ' than its own parameter.
        MICurrentStep = 1
        MStrUserName = txtRunas.Text
        SetGridProperties()
        ' Assign description label and the heading for each panel
        WizardDescription()
        SetVirtualServerGridProp()
        SetSiteGridProp()
        SetListGridProp()
        ' Show the desired panel
        ShowPanel(MICurrentStep)
        ' Set the description
        SetDescription(MICurrentStep)
        ' Sizes the progress bar by the tree's top-level node count, since GetNodeCount(False)
        ' does not count nested nodes.
        MDIform.InitiateProgressBar(Tv_ReportSelection.GetNodeCount(False))
14:
        LoadAllTabs(Tv_ReportSelection, False, True)
15:
        ' Set default schedule properties only for new task
        If GStrMode = "Create" Then
16:
            ' Edit mode skips this, so a stored schedule is not overwritten by defaults.
            SetDefaultSchedule()
17:
            ' Runs after SetDefaultSchedule so the summary text describes the defaults just
            ' applied.
            PrepareLabel()
        End If
        ClearStatus()
        Me.Refresh()
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' The status is cleared on the error path as well as on success.
        ClearStatus()
    End Sub

    ''' <summary>Change node image for their childs on user check/uncheck the parent node</summary>
    ''' <param name="AtreeNode">Parent treenode</param>
    ''' <param name="AI_ImageIndex">Image index of treeview</param>
    Private Sub ChangeImageForNodes(ByRef AtreeNode As System.Windows.Forms.TreeNode, Optional ByVal AI_ImageIndex As Integer = 17)
        ' Only direct children are changed, not deeper descendants; the selected image is set to
        ' match so the icon does not change when a node is selected.
        Dim itemnode As TreeNode

        ' Marks the report selection as changed even when the node has no children.
        MBlnIsReportChanged = True

        For Each itemnode In AtreeNode.Nodes
            itemnode.ImageIndex = AI_ImageIndex
            itemnode.SelectedImageIndex = itemnode.ImageIndex
        Next

    End Sub

    ''' <summary>Check whether all child node in the tree is selected</summary>
    ''' <param name="ARootNode">Parent to do the particular operation</param>
    Private Function IsAllChildChecked(ByVal ARootNode As System.Windows.Forms.TreeNode) As Boolean
        ' Returns True unless some direct child shows image 16 or none (-1), so a parent with no
        ' children counts as all checked. Children with images 17, 17, 16 give False at the third.
        ' A Nothing root falls through and returns the default False.
        Dim predicate As Boolean
        Dim AchildNode As System.Windows.Forms.TreeNode

        If Not ARootNode Is Nothing Then

            predicate = True
            ' Side effect: any call with a root node flags the report selection as changed.
            MBlnIsReportChanged = True
            For Each AchildNode In ARootNode.Nodes
                If AchildNode.SelectedImageIndex = 16 Or AchildNode.SelectedImageIndex = -1 Then
                    predicate = False
                    Exit For
                End If
            Next

            Return predicate

        End If

    End Function

    ''' <summary>
    ''' Set wizard description step and heading step wise
    ''' </summary>
    Private Sub SetDescription(ByVal iCurrentStep As Integer)

        ' Switches on MICurrentStep, not iCurrentStep; a step outside 1 to 9 leaves both labels
        ' unchanged.
        Select Case MICurrentStep
            Case 1
                lblStep.Text = "Step 1 of 9: Welcome to ARKSP Power Reports Wizard"
                lblDescription.Text = "This wizard helps you to complete the steps necessary to schedule a task for ARKSP to perform."
            Case 2

                lblStep.Text = "Step 2 of 9: Select Report(s)"
                lblDescription.Text = "Select the desired report(s) using the checkboxes given below."
            Case 3

                lblStep.Text = "Step 3 of 9: Select Virtual Server"
                lblDescription.Text = "Click 'Add / Edit' button to select a scope option and assign Virtual Server URL(s) for the selected report. Use Control key to select and remove multiple URLs or reports."
            Case 4
                ' GBlnIsWSS selects the shorter "Site" wording instead of "Site / Area".
                lblStep.Text = "Step 4 of 9: " & IIf(GBlnIsWSS = True, "Select Site", "Select Site / Area")
                lblDescription.Text = "Click 'Add / Edit' button to select a scope option and assign " & IIf(GBlnIsWSS = True, "Site URL(s)", "Site/Area URL(s)") & " for the selected report. Use Control key to select and remove multiple URLs or reports."
            Case 5
                lblStep.Text = "Step 5 of 9: Select List"
                lblDescription.Text = "Click 'Add / Edit' button to select a scope option and assign " & IIf(GBlnIsWSS = True, "Site URL(s)", "Site/Area URL(s)") & " or List URL(s) for the selected report. Use Control key to select and remove multiple URLs or reports."
            Case 6
                lblStep.Text = "Step 6 of 9: Specify Report Criteria"
                lblDescription.Text = "Click Edit or double click a row to specify the criteria to filter report data (Optional)."
            Case 7
                lblStep.Text = "Step 7 of 9: Specify Delivery Options"
                lblDescription.Text = "Click Edit or double click a row to change the delivery options - export/publish/print settings (Optional)."
            Case 8
                lblStep.Text = "Step 8 of 9: Specify Schedule Settings"
                ' Any mode other than "Edit" gets the new-task text that asks for a unique name.
                If GStrMode <> "Edit" Then
                    lblDescription.Text = "Enter a unique name for the new task to be created and specify its corresponding schedule settings."
                Else
                    lblDescription.Text = "Modify schedule settings (Run As, Schedule Task, Start time, etc.), if necessary."
                End If
            Case 9
                lblStep.Text = "Step 9 of 9: Summary"
                lblDescription.Text = "Click Finish to save the task details."
        End Select

    End Sub

    ''' <summary>
    ''' Show the current panel
    ''' </summary>
    Private Sub ShowPanel(ByVal iCurrentStep As Integer)

        On Error GoTo ErrHandler

        ' Show the current panel
        Select Case iCurrentStep
            Case 1
                pnlWelcomeStep.Visible = True
                pnlWelcomeStep.BringToFront()

            Case 2
                PnlReportSelection.Visible = True
                PnlReportSelection.BringToFront()

            Case 3

                pnlVirtualServer.Visible = True
                pnlVirtualServer.BringToFront()
                pnlAddRemove.Visible = True
                ' Row 0 is the header, so Rows > 1 means at least one data row; with no current
                ' row, row 1 is chosen, otherwise the current row is marked selected. The remove
                ' buttons are enabled only when there is data, while scope and URL entry is always
                ' allowed.
                If grdVirtualServer.Rows > 1 Then
                    Me.ActiveControl = grdVirtualServer
                    If grdVirtualServer.Row <= 0 Then
                        grdVirtualServer.Row = 1
                    Else
                        grdVirtualServer.IsSelected(grdVirtualServer.Row) = True
                    End If

                    cmdSpecifyScopeAndURL.Enabled = True
                    cmdRemoveReport.Enabled = True
                    cmdRemoveURL.Enabled = True
                Else
                    cmdRemoveReport.Enabled = False
                    cmdRemoveURL.Enabled = False
                    cmdSpecifyScopeAndURL.Enabled = True
                End If
                ' Columns are auto-sized to their content from the first column to the last.
                grdVirtualServer.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                grdVirtualServer.AutoSize(0, grdVirtualServer.Cols - 1)

            Case 4

                pnlSiteAreaSelection.Visible = True
                pnlSiteAreaSelection.BringToFront()
                pnlAddRemove.Visible = True
                If grdSiteUrl.Rows > 1 Then
                    Me.ActiveControl = grdSiteUrl
                    If grdSiteUrl.Row <= 0 Then
                        grdSiteUrl.Row = 1
                    Else
                        grdSiteUrl.IsSelected(grdSiteUrl.Row) = True
                    End If

                    cmdRemoveReport.Enabled = True
                    cmdRemoveURL.Enabled = True
                    cmdSpecifyScopeAndURL.Enabled = True
                Else
                    cmdRemoveReport.Enabled = False
                    cmdRemoveURL.Enabled = False
                    cmdSpecifyScopeAndURL.Enabled = True
                End If
                grdSiteUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                grdSiteUrl.AutoSize(0, grdSiteUrl.Cols - 1)

            Case 5

                PnlListSelection.Visible = True
                PnlListSelection.BringToFront()
                pnlAddRemove.Visible = True
                If GrdListUrl.Rows > 1 Then
                    Me.ActiveControl = GrdListUrl
                    If GrdListUrl.Row <= 0 Then
                        GrdListUrl.Row = 1
                    Else
                        GrdListUrl.IsSelected(GrdListUrl.Row) = True
                    End If
                    cmdRemoveReport.Enabled = True
                    cmdRemoveURL.Enabled = True
                    cmdSpecifyScopeAndURL.Enabled = True
                Else
                    cmdRemoveReport.Enabled = False
                    cmdRemoveURL.Enabled = False
                    cmdSpecifyScopeAndURL.Enabled = True
                End If
                GrdListUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                GrdListUrl.AutoSize(0, GrdListUrl.Cols - 1)

            Case 6
                ' These flags tell the shared Edit button which panel it is acting on: criteria
                ' here, export on step 7, neither on the summary.
                MBlnExportPnl = False
                MBlnCriteriaPnl = True
                If grdCriteria.Rows > 1 Then
                    Me.ActiveControl = grdCriteria
                    If grdCriteria.Row <= 0 Then
                        grdCriteria.Row = 1
                    End If

                End If

                PnlReportCriteria.Visible = True
                PnlReportCriteria.BringToFront()
                PnlEdit.Visible = True
                cmdEdit.Text = "&Edit..."
                Dim strReportName As String
                Dim StrCriteriaName As String
                If grdCriteria.Rows > 1 AndAlso grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" (") >= 0 Then
                    strReportName = Mid(grdCriteria.TextMatrix(grdCriteria.Row, 0), 1, grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" ("))
                    StrCriteriaName = Mid(grdCriteria.TextMatrix(grdCriteria.Row, 0), grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" (") + 3)
                    If Len(StrCriteriaName) > 0 Then StrCriteriaName = Mid(StrCriteriaName, 1, Len(StrCriteriaName) - 1)
                End If
                grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                grdCriteria.AutoSize(0, grdCriteria.Cols - 1)
                ' Calls the resize handler directly, with no sender and row and column 0, so its
                ' column-width logic is reapplied after auto-sizing.
                grdCriteria_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))

            Case 7
                MBlnExportPnl = True
                MBlnCriteriaPnl = False
                ' Fills the export grid before it is auto-sized, so the widths fit the loaded
                ' rows.
                LoadExportDetails()
                GrdExport.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                GrdExport.AutoSize(0, GrdExport.Cols - 1)
                GrdExport_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))

                If GrdExport.Rows > 1 Then
                    Me.ActiveControl = GrdExport
                    If GrdExport.Row <= 0 Then
                        GrdExport.Row = 1
                    End If

                End If
                PnlExportOptions.Visible = True
                PnlExportOptions.BringToFront()
                PnlEdit.Visible = True
                cmdEdit.Text = "&Edit..."
            Case 8
                PnlScheduleSettings.Visible = True
                PnlScheduleSettings.BringToFront()
                If GStrMode = "Create" Then
                    ' Focus goes to the task name only for a new task.
                    TxtTaskName.Focus()
                End If

            Case 9
                MBlnExportPnl = False
                MBlnCriteriaPnl = False
                ' Grid properties are set before the rows are loaded and sized; the shared button
                ' reads "Details" here instead of "Edit".
                SetSummaryGridProperties()
                LoadSummaryInGrid()
                grdSummary.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                grdSummary.AutoSize(0, grdSummary.Cols - 1)
                GrdSummary_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
                pnlSummary.Visible = True
                pnlSummary.BringToFront()
                cmdEdit.Text = "&Details..."
        End Select

        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Prepare label to show the selected options 
    ''' </summary>
    Private Sub PrepareLabel()
        On Error GoTo ErrHandler
        Dim SelDay As String, StrDay As String, WeekArr() As String
        Dim i As Short
        ' The label is rebuilt from scratch on each call.
        lblSelected.Text = ""
5:
        ' Today fills the start date only where none is set (frmAdvanced sets one).
        If GTaskInfo.GStrStartDate = "" Then GTaskInfo.GStrStartDate = Date.Today
6:
        ' Combo indexes 0 to 3 get a time prefix; higher indexes start from empty text before the
        ' Select below.
        If cboScheduleTask.SelectedIndex < 4 Then
7:
            If GTaskInfo.GBRepeat Then
8:
                lblSelected.Text = "Every "
9:
                ' GLRepeatCnt is in minutes and is shown in hours only when it divides by 60: 120
                ' gives "Every 2 hour(s)", 90 gives "Every 90 minute(s)".
                If (GTaskInfo.GLRepeatCnt Mod 60) = 0 Then
10:
                    lblSelected.Text = lblSelected.Text & (GTaskInfo.GLRepeatCnt / 60) & " hour(s)"
11:
                Else
12:
                    lblSelected.Text = lblSelected.Text & GTaskInfo.GLRepeatCnt & " minute(s)"
13:
                End If
14:
                lblSelected.Text = lblSelected.Text & " from "
15:
                lblSelected.Text = lblSelected.Text & dtpStartTime.Value & " for "
16:
                ' The duration follows the same minutes-or-hours rule, for example 180 gives "for
                ' 3 hour(s)".
                If (GTaskInfo.GLRepeatDur Mod 60) = 0 Then
17:
                    lblSelected.Text = lblSelected.Text & (GTaskInfo.GLRepeatDur / 60) & " hour(s)"
18:
                Else
19:
                    lblSelected.Text = lblSelected.Text & GTaskInfo.GLRepeatDur & " minute(s)"
20:
                End If
21:
            Else
22:
                lblSelected.Text = "At "
23:
                lblSelected.Text = lblSelected.Text & dtpStartTime.Value
24:
            End If
25:
        End If
        ' The branches match on the combo's visible text. "Once" appends its date and returns
        ' before the start and end dates are added. The startup, logon and idle cases replace the
        ' whole label and also return early.
        Select Case cboScheduleTask.Text
            Case "Daily"
27:
                lblSelected.Text = lblSelected.Text & " every "
28:
                If Val(UdDay.Value) = 1 Then
29:
                    lblSelected.Text = lblSelected.Text & "day"
30:
                Else
31:
                    lblSelected.Text = lblSelected.Text & Val(UdDay.Value) & " days"
32:
                End If
            Case "Weekly"
34:
                SelDay = ""
35:
                ' Stays hidden unless at least one day is checked, so a weekly schedule with no
                ' days shows nothing.
                lblSelected.Visible = False
36:
                For i = 0 To chkday.Count - 1
37:
                    If chkday(i).CheckState = CheckState.Checked Then
38:
                        ' Takes the first three letters of each checked day, and the trailing ", "
                        ' is removed afterwards: Monday and Friday give "Mon, Fri".
                        SelDay = SelDay & Microsoft.VisualBasic.Left(chkday(i).Text, 3) & ", "
39:
                    End If
40:
                Next
41:
                If SelDay <> "" Then
42:
                    lblSelected.Visible = True
43:
                    SelDay = Microsoft.VisualBasic.Left(SelDay, Len(SelDay) - 2)
44:
                    lblSelected.Text = lblSelected.Text & " every " & SelDay & " of every "
45:
                    If Val(UDWeek.Value) = 1 Then
46:
                        lblSelected.Text = lblSelected.Text & "week"
47:
                    Else
48:
                        lblSelected.Text = lblSelected.Text & Val(UDWeek.Value) & " weeks"
49:
                    End If
50:
                End If
            Case "Monthly"
52:
                lblSelected.Text = lblSelected.Text & " on "
53:
                If OptDay.Checked Then
54:
                    lblSelected.Text = lblSelected.Text & "day " & Val(UDMonthDay.Value)
55:
                ElseIf OptThe.Checked Then
56:
                    lblSelected.Text = lblSelected.Text & "the " & LCase(cboWeek.Text) & " " & Microsoft.VisualBasic.Left(cboday.Text, 3)
57:
                End If
58:
                StrDay = "every month"
59:
                WeekArr = Split(CStr(GTaskInfo.GStrMonthsSel), "|")
60:
                ' An upper bound of 11 means twelve entries, shown as "every month"; otherwise
                ' each entry is trimmed and title-cased to three letters, so "january|MARCH"
                ' becomes "Jan, Mar".
                If UBound(WeekArr) <> 11 Then
61:
                    StrDay = ""
62:
                    For i = 0 To UBound(WeekArr)
63:
                        WeekArr(i) = Trim(WeekArr(i))
64:
                        StrDay = StrDay & UCase(Microsoft.VisualBasic.Left(WeekArr(i), 1)) & LCase(Mid(WeekArr(i), 2, 2)) & ", "
65:
                    Next
66:
                    ' Len is used as a condition: any non-zero length strips the trailing
                    ' separator.
                    If Len(StrDay) Then
                        StrDay = Microsoft.VisualBasic.Left(StrDay, Len(StrDay) - 2)
                    End If
67:
                End If
68:
                lblSelected.Text = lblSelected.Text & " of " & StrDay
            Case "Once"
70:
                lblSelected.Text = lblSelected.Text & " on " & FormatDateTime(DtpOnce.Value, DateFormat.GeneralDate)
71:
                Exit Sub
            Case "At System startup"
73:
                lblSelected.Text = "Run at system startup"
74:
                Exit Sub
            Case "At Logon"
76:
                lblSelected.Text = "Run at user logon"
77:
                Exit Sub
            Case "When idle"
79:
                lblSelected.Text = "Run When idle"
80:
                Exit Sub
        End Select
82:
        If GTaskInfo.GStrStartDate <> "" Then
            ' The start date is parsed and re-formatted, so an unparsable value raises an error
            ' that is logged and skipped via Resume Next.
            lblSelected.Text = lblSelected.Text & ", starting " & FormatDateTime(CDate(GTaskInfo.GStrStartDate), DateFormat.GeneralDate)
        End If
83:
        ' "MM/dd/yyyy" is treated as an unset end date, like an empty string.
        If GTaskInfo.GStrEndDate <> "" And GTaskInfo.GStrEndDate <> "MM/dd/yyyy" Then
184:
            ' The end date is shown only when it is on or after the start date and GBEndDate is
            ' set; it is appended as stored, not re-formatted.
            If DateDiff(DateInterval.Day, CDate(GTaskInfo.GStrStartDate), CDate(GTaskInfo.GStrEndDate)) >= 0 And GTaskInfo.GBEndDate Then
85:
                lblSelected.Text = lblSelected.Text & " and ending " & GTaskInfo.GStrEndDate
86:
            End If
87:
        End If
88:
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues after the failing statement, so one bad value leaves the rest of
        ' the label still being built.
        Resume Next
    End Sub

#End Region

End Class
