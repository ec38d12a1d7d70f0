' Event handlers for a report-scheduling task form. Picking a schedule type shows one of five
' detail panels, and changes to any schedule input call PrepareLabel to refresh the summary. A
' report tree stores each node's checked state in its image index: 17 is checked, and 16 or -1 is
' unchecked. Several FlexGrid controls share header-click sorting through ChangeScheduleSortOrder
' and ScheduleSort, and grow their row heights after a user resize. The handlers read and set form
' fields such as MBlnClose, MStrUserName and MBlnUserChanged, and use GObjGlobal both to log
' errors and to open the database connection that removes a task's rows.
Option Strict Off
Option Explicit On
Imports Microsoft.SharePoint
Imports ARKSPSupport

Partial Public Class frmTask
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides all five schedule panels, shows the one named by the combo text, then sets start-time
    ''' and Advanced availability from the selected index.
    ''' </summary>
    Private Sub cboScheduleTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScheduleTask.SelectedIndexChanged
        ' With Resume Next in the handler below, a failing statement is logged and execution
        ' continues with the statement after it, so one bad panel index does not stop the
        ' remaining steps.
        On Error GoTo ErrHandler
1:      FrmScheduleInfo.Item(0).Visible = False
2:      FrmScheduleInfo.Item(1).Visible = False
3:      FrmScheduleInfo.Item(2).Visible = False
4:      FrmScheduleInfo.Item(3).Visible = False
5:      FrmScheduleInfo.Item(4).Visible = False
6:      lblSelected.Visible = True
        ' The panel is chosen by text. Text outside these five values leaves every panel hidden,
        ' while lblSelected stays visible.
        Select Case cboScheduleTask.Text
            Case "Daily"
7:              FrmScheduleInfo.Item(0).Visible = True
            Case "Weekly"
8:              FrmScheduleInfo.Item(1).Visible = True
            Case "Monthly"
9:              FrmScheduleInfo.Item(2).Visible = True
            Case "Once"
10:             FrmScheduleInfo.Item(3).Visible = True
            Case "When idle"
11:             FrmScheduleInfo.Item(4).Visible = True
        End Select


        ' Availability is keyed on SelectedIndex, not on text, so reordering the combo items
        ' changes it independently of the panel choice. Indices 0–3 enable the controls, 4–6
        ' disable them, and any other index (such as -1) leaves them as they were.
        Select Case cboScheduleTask.SelectedIndex
            Case 0, 1, 2, 3
12:             dtpStartTime.Enabled = True
13:             cmdAdvanced.Enabled = True
            Case 4, 5, 6
14:             dtpStartTime.Enabled = False
15:             cmdAdvanced.Enabled = False

        End Select
        ' Runs after the panel and enablement changes, so the summary label sees the final state.
        PrepareLabel()
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    Private Sub cboday_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboday.SelectedIndexChanged
        PrepareLabel()
    End Sub

    Private Sub cboWeek_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWeek.SelectedIndexChanged
        PrepareLabel()
    End Sub


    ''' <summary>
    ''' The tooltip is set on each mouse entry because the MouseLeave handler clears all of
    ''' tlpCriteria's tips.
    ''' </summary>
    Private Sub LblNoPassword_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblNoPassword.MouseEnter
        tlpCriteria.SetToolTip(LblNoPassword, "Password should not be empty")
    End Sub

    ''' <summary>
    ''' RemoveAll clears every tip on tlpCriteria, including the one the criteria grid sets on mouse
    ''' move.
    ''' </summary>
    Private Sub LblNoPassword_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblNoPassword.MouseLeave
        tlpCriteria.RemoveAll()
    End Sub
    ''' <summary>
    ''' Switches the monthly schedule to a numbered day of the month: the day and week combos are
    ''' disabled and greyed, and UDMonthDay is enabled. eventSender.Checked is late-bound, which
    ''' Option Strict Off allows.
    ''' </summary>
    Private Sub OptDay_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDay.CheckedChanged
        If eventSender.Checked Then
            PrepareLabel()
            cboday.Enabled = False
            cboday.BackColor = SystemColors.Control
            cboWeek.Enabled = False
            cboWeek.BackColor = SystemColors.Control
            UDMonthDay.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Mirror of OptDay: enables the day and week combos with a normal window background and
    ''' disables UDMonthDay. Only the option that became checked acts, so the handler for the option
    ''' being unchecked does nothing.
    ''' </summary>
    Private Sub OptThe_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptThe.CheckedChanged
        If eventSender.Checked Then
            PrepareLabel()
            UDMonthDay.Enabled = False
            cboday.Enabled = True
            cboday.BackColor = SystemColors.Window
            cboWeek.Enabled = True
            cboWeek.BackColor = SystemColors.Window
        End If
    End Sub
    ''' <summary>
    ''' Toggles a report node's checked image on a left click and propagates the state to children
    ''' or to the parent.
    ''' </summary>
    Private Sub Tv_ReportSelection_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tv_ReportSelection.MouseDown
        On Error GoTo ErrHandler
        Dim atPos As New System.Drawing.Point
        Dim currentNode As TreeNode
        Dim nodeSize As System.Drawing.Rectangle

        atPos.X = e.X
        atPos.Y = e.Y
3:      currentNode = Tv_ReportSelection.GetNodeAt(atPos)

4:      If (MouseButtons = MouseButtons.Left) Then
            ' A click on empty space (no node at the point) is ignored.
            If (currentNode Is Nothing) Then Exit Sub
            'Controlling the Click Event in Treeview  
5:          If (currentNode.ImageIndex = 11) Or (currentNode.ImageIndex = 5) _
                Or (currentNode.ImageIndex = 19) Then Exit Sub


7:          nodeSize = currentNode.Bounds
8:          If e.X < nodeSize.Left - 18 Then Exit Sub
            'If Click apart from the text then exit        
9:          If e.X > nodeSize.Right Then Exit Sub
            'Set the Checked/Unchecked property        
10:         If (currentNode.ImageIndex = 16) Or (currentNode.ImageIndex = -1) Then
11:             currentNode.ImageIndex = 17
            ElseIf (currentNode.ImageIndex = 17) Then
13:             currentNode.ImageIndex = 16
            End If
            'Set the same value for Selected Image        
15:         currentNode.SelectedImageIndex = currentNode.ImageIndex

16:         If (currentNode.GetNodeCount(False) > 0) Then
17:             ChangeImageForNodes(currentNode, 17)
            Else 'When the child is clicked

                ' A leaf's parent becomes 17 only when IsAllChildChecked reports every child
                ' checked, and 16 otherwise; its selected image is kept equal.
                If (Not currentNode.Parent Is Nothing) Then
19:                 currentNode.Parent.ImageIndex = IIf(IsAllChildChecked(currentNode.Parent), 17, 16)
20:                 currentNode.Parent.SelectedImageIndex = currentNode.Parent.ImageIndex
                End If
            End If

22:         If (currentNode.ImageIndex = 16) Or (currentNode.ImageIndex = -1) Then
23:             ChangeImageForNodes(currentNode, 16)
            End If

        End If
        Exit Sub
ErrHandler:
        ' There is no Resume here, so after logging the handler simply ends and leaves any partial
        ' toggle as it stands.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub
    ''' <summary>
    ''' Keyboard counterpart of the mouse handler: a space on the selected node applies the same
    ''' skip list, toggle rule and propagation to children and parent.
    ''' </summary>
    Private Sub Tv_ReportSelection_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tv_ReportSelection.KeyPress
        On Error GoTo ErrHandler
        Dim Tn As TreeNode
2:      Tn = Tv_ReportSelection.SelectedNode


3:      If Tn Is Nothing OrElse Tn.ImageIndex = 11 OrElse Tn.ImageIndex = 5 OrElse Tn.ImageIndex = 19 Then Exit Sub
4:      If e.KeyChar = " " Then
6:          If (Tn.ImageIndex = 16) Or (Tn.ImageIndex = -1) Then
7:              Tn.ImageIndex = 17
            ElseIf (Tn.ImageIndex = 17) Then
9:              Tn.ImageIndex = 16
            End If

11:         Tn.SelectedImageIndex = Tn.ImageIndex
12:         If (Tn.GetNodeCount(False) > 0) Then
13:             ChangeImageForNodes(Tn, 17)
            Else 'When the child is clicked

                ' As with the mouse, a leaf's parent mirrors whether all of its children are now
                ' checked.
                If (Not Tn.Parent Is Nothing) Then
15:                 Tn.Parent.ImageIndex = IIf(IsAllChildChecked(Tn.Parent), 17, 16)
16:                 Tn.Parent.SelectedImageIndex = Tn.Parent.ImageIndex
                End If
            End If

18:         If Tn.ImageIndex = 16 Or Tn.ImageIndex = -1 Then
19:             ChangeImageForNodes(Tn, 16)
            End If


        End If
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Cancels collapse for root nodes, so only nodes that have a parent can be collapsed.
    ''' </summary>
    Private Sub Tv_ReportSelection_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Tv_ReportSelection.BeforeCollapse
        If e.Node.Parent Is Nothing Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Each weekday checkbox, like the numeric spinners below, only refreshes the schedule summary
    ''' label.
    ''' </summary>
    Private Sub _chkday_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_0.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_1.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_2.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_3.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_4.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_5.CheckedChanged
        PrepareLabel()
    End Sub

    Private Sub _chkday_6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chkday_6.CheckedChanged
        PrepareLabel()
    End Sub


    Private Sub UdDay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UdDay.ValueChanged
        PrepareLabel()
    End Sub

    Private Sub UDMin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDMin.ValueChanged
        PrepareLabel()
    End Sub

    Private Sub UDMonthDay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDMonthDay.ValueChanged
        PrepareLabel()
    End Sub

    Private Sub UDWeek_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDWeek.ValueChanged
        PrepareLabel()
    End Sub

    ''' <summary>
    ''' Blocks a further digit once the text is 4 characters long; non-digit keys such as Backspace
    ''' still pass. Example: with "1234" shown, typing 5 is swallowed.
    ''' </summary>
    Private Sub UdDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UdDay.KeyPress
        If Len(UdDay.Text) = 4 And (Char.IsDigit(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub UDMin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UDMin.KeyPress
        ' Same limit as UdDay, but at 3 characters.
        If Len(UDMin.Text) = 3 And (Char.IsDigit(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub UDMonthDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UDMonthDay.KeyPress
        ' Same limit, at 2 characters.
        If Len(UDMonthDay.Text) = 2 And (Char.IsDigit(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub UDWeek_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UDWeek.KeyPress
        ' Same limit, at 4 characters.
        If Len(UDWeek.Text) = 4 And (Char.IsDigit(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        PrepareLabel()
    End Sub

    ''' <summary>
    ''' Also refreshes on KeyUp, alongside ValueChanged, so typed edits to the time update the
    ''' label.
    ''' </summary>
    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        PrepareLabel()
    End Sub

    ''' <summary>
    ''' Asks for confirmation only while MBlnClose is True; otherwise the form closes without a
    ''' prompt. The default button is No, and a Yes answer sets GBlnIsTaskCancelClick before
    ''' allowing the close.
    ''' </summary>
    Private Sub frmTask_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If MBlnClose = True Then
            If MessageBox.Show("Are you sure you want to close the Power Reports Wizard?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                e.Cancel = True
            Else
                GBlnIsTaskCancelClick = True
                e.Cancel = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' In Edit mode, an empty MStrUserName is first seeded from MStrAccount. The run-as name is
    ''' then compared case-insensitively: "Admin" against "admin" counts as unchanged and hides the
    ''' password warning, while any other name sets MBlnUserChanged and shows it.
    ''' </summary>
    Private Sub txtRunas_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRunas.TextChanged
        If GStrMode = "Edit" And MStrUserName = "" Then MStrUserName = MStrAccount
        If LCase(MStrUserName) = LCase(txtRunas.Text) Then
            MBlnUserChanged = False
            LblNoPassword.Visible = False
        Else
            MBlnUserChanged = True
            LblNoPassword.Visible = True
            tlpCriteria.SetToolTip(LblNoPassword, "Password should not be empty")
        End If
    End Sub

    ''' <summary>
    ''' Builds a tooltip for column 2 of data rows. The report type comes from the row's column 0
    ''' via clsInfo.GetReportType: SITE shows the title of the web opened at the cell's URL, and
    ''' LIST shows GetDisplayNameAndType's text. Any other type leaves the tooltip string unset.
    ''' Other columns clear the tip.
    ''' </summary>
    Private Sub grdCriteria_MouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseMoveEvent) Handles grdCriteria.MouseMoveEvent
        Dim strRepName, strToolTip As String
        ' Row 0 is the header and -1 means the pointer is outside any row; both are skipped.
        If grdCriteria.MouseRow = 0 Or grdCriteria.MouseRow = -1 Then Exit Sub
        If grdCriteria.MouseCol = 2 Then
            Dim strCriteriaValue As String
            strCriteriaValue = grdCriteria.TextMatrix(grdCriteria.MouseRow, grdCriteria.MouseCol)
            strRepName = clsInfo.GetReportType(GObjGlobal, grdCriteria.TextMatrix(grdCriteria.MouseRow, 0), GStrFilterDBName)

            If strRepName = "SITE" Then
                Dim objSPSite As Microsoft.SharePoint.SPSite
                ' A new SPSite is opened from the cell value on every mouse move over a SITE cell
                ' in column 2.
                objSPSite = New SPSite(strCriteriaValue)
                Dim objSPwebSite As Microsoft.SharePoint.SPWeb
                objSPwebSite = objSPSite.OpenWeb()
                strToolTip = objSPwebSite.Title.ToString
                ' The web is closed and disposed before its site is disposed.
                objSPwebSite.Close()
                objSPwebSite.Dispose()
                objSPwebSite = Nothing
                objSPSite.Dispose()

                GC.Collect()
            ElseIf strRepName = "LIST" Then
                strToolTip = GetDisplayNameAndType(strCriteriaValue)
            End If

            ' Sets the tip only when it differs, so repeated moves over the same cell do not reset
            ' the tooltip.
            If tlpCriteria.GetToolTip(grdCriteria) <> strToolTip Then
                tlpCriteria.SetToolTip(grdCriteria, strToolTip)
            End If
        Else
            tlpCriteria.SetToolTip(grdCriteria, "")
        End If
    End Sub

    Private Sub grdCriteria_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCriteria.RowColChange
        Dim strReportName, strElement As String

        ' Column 0 holds "Name (Element)"; a row without " (" is left alone. Example: for "Usage (Web)",
        ' LastIndexOf gives 5, so the name is "Usage", and Mid from 8 gives "Web)".
        If grdCriteria.Row < 1 OrElse grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" (") < 0 Then Exit Sub
        ' Mid is 1-based while LastIndexOf is 0-based, so the 0-based position of " (" equals the
        ' length of the name that precedes it.
        strReportName = Mid(grdCriteria.TextMatrix(grdCriteria.Row, 0), 1, grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" ("))
        strElement = Mid(grdCriteria.TextMatrix(grdCriteria.Row, 0), grdCriteria.TextMatrix(grdCriteria.Row, 0).LastIndexOf(" (") + 3)
        ' Drops the trailing ")": "Web)" becomes "Web".
        strElement = Mid(strElement, 1, Len(strElement) - 1)

    End Sub

    ''' <summary>
    ''' Only a double-click on a data row in a valid column opens EditCriteria.
    ''' </summary>
    Private Sub grdCriteria_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCriteria.DblClick
        If grdCriteria.MouseRow <> -1 And grdCriteria.MouseRow <> 0 And grdCriteria.MouseCol <> -1 Then
            EditCriteria()
        End If
    End Sub

    ''' <summary>
    ''' A current row of 0 disables cmdEdit. A header click sorts by the clicked column when
    ''' ChangeScheduleSortOrder returns True, then calls grdCriteria_RowColChange directly with a
    ''' Nothing sender so the row parsing runs again for the row current after the sort.
    ''' </summary>
    Private Sub grdCriteria_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCriteria.ClickEvent
        If grdCriteria.Row = 0 Then
            cmdEdit.Enabled = False
        End If

        If grdCriteria.MouseRow = 0 Then
            If Not ChangeScheduleSortOrder(grdCriteria, grdCriteria.MouseCol) Then Exit Sub
            ScheduleSort(grdCriteria, grdCriteria.MouseCol)
            grdCriteria_RowColChange(Nothing, New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' After a column resize, turns on word wrap and recomputes row heights across columns 0 to
    ''' Cols - 1. The other grids' resize handlers below follow the same pattern.
    ''' </summary>
    Public Sub grdCriteria_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdCriteria.AfterUserResize
        grdCriteria.WordWrap = True
        grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdCriteria.AutoSize(0, grdCriteria.Cols - 1)
    End Sub

    ''' <summary>
    ''' Only data rows in a valid column open EditExport.
    ''' </summary>
    Private Sub GrdExport_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdExport.DblClick
        If GrdExport.MouseRow <> -1 And GrdExport.MouseRow <> 0 And GrdExport.MouseCol <> -1 Then
            EditExport()
        End If
    End Sub

    ''' <summary>
    ''' Shares cmdEdit with grdCriteria: a current row of 0 in either grid disables it. Header
    ''' clicks sort the same way, without re-running any row logic.
    ''' </summary>
    Private Sub GrdExport_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdExport.ClickEvent
        If GrdExport.Row = 0 Then
            cmdEdit.Enabled = False
        End If

        If GrdExport.MouseRow = 0 Then
            If Not ChangeScheduleSortOrder(GrdExport, GrdExport.MouseCol) Then Exit Sub
            ScheduleSort(GrdExport, GrdExport.MouseCol)
        End If
    End Sub

    Public Sub GrdExport_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdExport.AfterUserResize
        GrdExport.WordWrap = True
        GrdExport.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        GrdExport.AutoSize(0, GrdExport.Cols - 1)
    End Sub

    ''' <summary>
    ''' Clicks outside any row are ignored. On a header click with only the header row present, the
    ''' three URL/report commands are disabled before any sort is attempted.
    ''' </summary>
    Private Sub grdSiteUrl_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSiteUrl.ClickEvent
        If grdSiteUrl.MouseRow = -1 Then Exit Sub

        If grdSiteUrl.MouseRow = 0 Then
            If grdSiteUrl.Rows = 1 Then
                cmdRemoveReport.Enabled = False
                cmdRemoveURL.Enabled = False
                cmdSpecifyScopeAndURL.Enabled = False
            End If
            If Not ChangeScheduleSortOrder(grdSiteUrl, grdSiteUrl.MouseCol) Then Exit Sub
            ScheduleSort(grdSiteUrl, grdSiteUrl.MouseCol)
        End If
    End Sub

    Private Sub grdSiteUrl_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdSiteUrl.AfterUserResize
        grdSiteUrl.WordWrap = True
        grdSiteUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdSiteUrl.AutoSize(0, grdSiteUrl.Cols - 1)
    End Sub

    ''' <summary>
    ''' Reuses the scope-and-URL button handler, with a Nothing sender, for double-clicks on data
    ''' cells.
    ''' </summary>
    Private Sub grdSiteUrl_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSiteUrl.DblClick
        If grdSiteUrl.MouseRow <> -1 And grdSiteUrl.MouseRow <> 0 And grdSiteUrl.MouseCol <> -1 Then
            cmdSpecifyScopeAndURL_Click(Nothing, New System.EventArgs)
        End If
    End Sub


    ''' <summary>
    ''' Unlike grdSiteUrl, the no-data check comes after the sort call, so it is skipped when
    ''' ChangeScheduleSortOrder returns False.
    ''' </summary>
    Private Sub GrdListUrl_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdListUrl.ClickEvent
        If GrdListUrl.MouseRow = -1 Then Exit Sub
        If GrdListUrl.MouseRow = 0 Then
            If Not ChangeScheduleSortOrder(GrdListUrl, GrdListUrl.MouseCol) Then Exit Sub
            ScheduleSort(GrdListUrl, GrdListUrl.MouseCol)
            If GrdListUrl.Rows = 1 Then
                cmdRemoveReport.Enabled = False
                cmdRemoveURL.Enabled = False
                cmdSpecifyScopeAndURL.Enabled = False
            End If
        End If
    End Sub

    Private Sub GrdListUrl_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdListUrl.AfterUserResize
        GrdListUrl.WordWrap = True
        GrdListUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        GrdListUrl.AutoSize(0, GrdListUrl.Cols - 1)
    End Sub

    ''' <summary>
    ''' Double-clicking a data cell opens the same scope-and-URL editor as the button.
    ''' </summary>
    Private Sub GrdListUrl_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdListUrl.DblClick
        If GrdListUrl.MouseRow <> -1 And GrdListUrl.MouseRow <> 0 And GrdListUrl.MouseCol <> -1 Then
            cmdSpecifyScopeAndURL_Click(Nothing, New System.EventArgs)
        End If
    End Sub


    ''' <summary>
    ''' Follows the GrdListUrl order: sort first, then disable the three commands when only the
    ''' header row remains.
    ''' </summary>
    Private Sub grdVirtualServer_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdVirtualServer.ClickEvent
        If grdVirtualServer.MouseRow = -1 Then Exit Sub

        If grdVirtualServer.MouseRow = 0 Then
            If Not ChangeScheduleSortOrder(grdVirtualServer, grdVirtualServer.MouseCol) Then Exit Sub
            ScheduleSort(grdVirtualServer, grdVirtualServer.MouseCol)

            If grdVirtualServer.Rows = 1 Then
                cmdRemoveReport.Enabled = False
                cmdRemoveURL.Enabled = False
                cmdSpecifyScopeAndURL.Enabled = False
            End If
        End If
    End Sub

    Private Sub grdVirtualServer_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdVirtualServer.AfterUserResize
        grdVirtualServer.WordWrap = True
        grdVirtualServer.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdVirtualServer.AutoSize(0, grdVirtualServer.Cols - 1)
    End Sub
    ''' <summary>
    ''' Double-clicking a data cell opens the same scope-and-URL editor.
    ''' </summary>
    Private Sub grdVirtualServer_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdVirtualServer.DblClick
        If grdVirtualServer.MouseRow <> -1 And grdVirtualServer.MouseRow <> 0 And grdVirtualServer.MouseCol <> -1 Then
            cmdSpecifyScopeAndURL_Click(Nothing, New System.EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' The summary grid only sorts on header clicks; it changes no command state.
    ''' </summary>
    Private Sub GrdSummary_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSummary.ClickEvent
        If grdSummary.MouseRow = 0 Then
            If Not ChangeScheduleSortOrder(grdSummary, grdSummary.MouseCol) Then Exit Sub
            ScheduleSort(grdSummary, grdSummary.MouseCol)
        End If
    End Sub

    Private Sub GrdSummary_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdSummary.AfterUserResize
        grdSummary.WordWrap = True
        grdSummary.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdSummary.AutoSize(0, grdSummary.Cols - 1)
    End Sub


    ''' <summary>
    ''' Returns True as soon as any second- or third-level node in the report tree has image 17, and
    ''' False otherwise. Root nodes and anything deeper than the third level are not examined.
    ''' </summary>
    Private Function AnyReportSelected() As Boolean
        Dim Node As TreeNode 'node of the controls
        Dim ChildCtrlNode As TreeNode 'child node
        Dim SubChildCtrlNode As TreeNode 'SubChild node
        AnyReportSelected = False
        For Each ChildCtrlNode In Tv_ReportSelection.Nodes
            For Each SubChildCtrlNode In ChildCtrlNode.Nodes
                Node = SubChildCtrlNode

                If Node.ImageIndex = 17 Then
                    AnyReportSelected = True
                    Exit Function
                Else
                    ' For Each evaluates Node.Nodes once before looping, so reusing Node as the
                    ' loop variable walks the grandchildren of the original child node.
                    For Each Node In Node.Nodes
                        If Node.ImageIndex = 17 Then
                            AnyReportSelected = True
                            Exit For
                        End If
                    Next
                End If

                ' Carries the inner Exit For out through both outer loops.
                If AnyReportSelected = True Then Exit Function
            Next
            If AnyReportSelected = True Then Exit Function
        Next
    End Function
    ''' <summary>
    ''' Runs five separate DELETE statements, one table at a time: schedule, criteria, virtual
    ''' server, site area, then list. If one throws, the deletes before it have already run, the
    ''' rest are skipped, and the exception reaches the caller after Close.
    ''' </summary>
    Private Sub DeleteDatabases()
        'Deletes the records corresponding to the Taskname.
        With GObjGlobal.OpenConnection(GStrFilterDBName)
          Try
            ' The stored TaskName is trimmed but the text box value is not, so text with
            ' surrounding spaces matches no rows.
            .Execute("DELETE * FROM TblSchedule       " & _
                     "WHERE trim(TaskName)=" & (GObjGlobal.Quotes((Me.TxtTaskName.Text))))
            .Execute("DELETE * FROM TblCriteria       " & _
                     "WHERE trim(TaskName)=" & (GObjGlobal.Quotes((Me.TxtTaskName.Text))))
            .Execute("DELETE * FROM TblVirtualServer  " & _
                     "WHERE trim(TaskName)=" & (GObjGlobal.Quotes((Me.TxtTaskName.Text))))
            .Execute("DELETE * FROM TblSiteArea       " & _
                     "WHERE trim(TaskName)=" & (GObjGlobal.Quotes((Me.TxtTaskName.Text))))
            .Execute("DELETE * FROM TblList           " & _
                     "WHERE trim(TaskName)=" & (GObjGlobal.Quotes((Me.TxtTaskName.Text))))
          Finally
            ' Close is reached whether or not all five deletes succeed.
            .close()
          End Try
        End With
    End Sub


End Class
