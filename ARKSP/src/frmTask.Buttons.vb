' Button handlers that drive a step-numbered wizard held in MICurrentStep. Step 2 picks reports;
' steps 3, 4 and 5 collect URLs for virtual-server, site/area and list reports; step 6 shows
' criteria; steps 7 and 8 hold the export and schedule panels; Next on step 9 saves everything and
' closes the form. Next and Back skip steps 3 to 5 according to MBlnVirtualServerSelected,
' MBlnSiteSelected and MBlnListSelected, and MBlnIsReportChanged decides whether criteria details
' are reloaded. Most handlers freeze painting with LockWindowUpdate, hide the current panels,
' change the step, call ShowPanel and SetDescription, then unfreeze with LockWindowUpdate(0).
Partial Public Class frmTask
	Inherits System.Windows.Forms.Form

#Region "Command Button Click Events"
    ''' <summary>
    ''' Finds the previous step by walking back over the optional URL steps. For example, from step
    ''' 6 with only the site flag set, the list test fails and the site test succeeds, so it lands
    ''' on 4; with no flags set it lands on 2.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' Errors jump to ErR, which logs them and releases the painting lock so the form does not
        ' stay frozen.
        On Error GoTo ErR
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Back button is clicked. This moves the panels for
        '             selecting the entities,properties for an older step
        '-----------------------------------------------------------------------------------------------------

        Cursor.Current = Cursors.WaitCursor
        ' Suspends drawing of the form while panels are swapped; every exit path, including ErR,
        ' calls LockWindowUpdate(0) to undo it.
        LockWindowUpdate((Me.Handle).ToInt32)
        ' Step 1 has no case, so Back on the first step leaves MICurrentStep unchanged and only
        ' redraws it.
        Select Case MICurrentStep
            Case 2
                MICurrentStep = 1
            Case 3
                pnlVirtualServer.Visible = False
                pnlAddRemove.Visible = False
                cmdNext.Enabled = True
                'If Report is Changed from this panel and Criteria is set then Reset Criteria
                If MBlnIsCriteriaSet = True Then
                    MBlnIsReportChanged = False
                End If
                MICurrentStep = 2
            Case 4
                pnlSiteAreaSelection.Visible = False
                pnlAddRemove.Visible = False
                'If Report is Changed from this panel and Criteria is set then Reset Criteria
                If MBlnIsCriteriaSet = True Then
                    MBlnIsReportChanged = False
                End If
                cmdNext.Enabled = True
                ' Step 3 exists only when virtual-server reports are selected, so without them
                ' Back goes straight to report selection.
                If MBlnVirtualServerSelected = True Then
                    MICurrentStep = 3
                Else
                    MICurrentStep = 2
                End If
            Case 5
                PnlListSelection.Visible = False
                pnlAddRemove.Visible = False
                'If Report is Changed from this panel and Criteria is set then Reset Criteria
                If MBlnIsCriteriaSet = True Then
                    MBlnIsReportChanged = False
                End If
                cmdNext.Enabled = True
                If MBlnSiteSelected = True Then
                    MICurrentStep = 4
                ElseIf MBlnVirtualServerSelected = True Then
                    MICurrentStep = 3
                Else
                    MICurrentStep = 2
                End If

            Case 6
                PnlReportCriteria.Visible = False
                PnlEdit.Visible = False
                ' Leaving the criteria step clears the change flag unconditionally, whereas steps
                ' 3 to 5 clear it only when criteria are set.
                MBlnIsReportChanged = False
                If MBlnListSelected = True Then
                    MICurrentStep = 5
                ElseIf MBlnSiteSelected = True Then
                    MICurrentStep = 4
                ElseIf MBlnVirtualServerSelected = True Then
                    MICurrentStep = 3
                Else
                    MICurrentStep = 2
                End If
            ' Steps 7 to 9 are always consecutive, so Back just decrements; all three panels are
            ' hidden because the one being left could be any of them.
            Case 7, 8, 9
                MBlnIsReportChanged = False
                PnlExportOptions.Visible = False
                PnlScheduleSettings.Visible = False
                pnlSummary.Visible = False
                PnlEdit.Visible = False
                If MICurrentStep = 8 Then
                    cmdNext.Text = "&Next"
                End If
                MICurrentStep = MICurrentStep - 1
        End Select
        ' The caption is reset on every Back, which also replaces the Finish caption set when step
        ' 9 was reached.
        cmdNext.Text = "&Next >"
        cmdBack.Enabled = MICurrentStep <> 1
        ' ShowPanel and SetDescription take the new step number, so MICurrentStep must be final
        ' before they run.
        ShowPanel(MICurrentStep)
        SetDescription(MICurrentStep)
        LockWindowUpdate(0)
        Cursor.Current = Cursors.Default
        Exit Sub
ErR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name(), Err.Erl, Err.Number, Err.Description, "")
        LockWindowUpdate(0)
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Validates the current step before advancing; a failed check shows a warning and exits with
    ''' MICurrentStep unchanged. Steps 2 to 5 call SetReportSelected and pick the next step from the
    ''' selection flags; steps 6 and 7 just increment; step 8 gathers a run-as password; step 9
    ''' saves the task and closes the form.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Next button is clicked. This moves the panels for
        '             selecting the entities,properties to a newer step
        '-----------------------------------------------------------------------------------------------------

        Dim IblnIsURLExist As Boolean
        Dim IIntRow As Integer
        Dim intSiteRow As Integer
        Dim intVirtualServerCount As Integer
        On Error GoTo ErR
        Cursor.Current = Cursors.WaitCursor
        Select Case Me.MICurrentStep
            Case 1
                MICurrentStep = 2
            Case 2
                LockWindowUpdate((Me.Handle).ToInt32)
                ' MPrevStep records step 2 here and is set back to 0 below when the report
                ' selection has changed.
                MPrevStep = MICurrentStep
                If AnyReportSelected() = False Then
                    ' The lock is released before the message box so the warning and the form can
                    ' repaint.
                    LockWindowUpdate(0)
                    MessageBox.Show("Select atleast one report.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' SetReportSelected runs before the flags are read. For example, with only list
                ' reports chosen, the virtual-server and site flags are false, so Next goes from 2
                ' straight to 5.
                SetReportSelected(Tv_ReportSelection)
                If MBlnVirtualServerSelected = True Then
                    MICurrentStep = 3
                ElseIf MBlnSiteSelected = True Then
                    MICurrentStep = 4
                ElseIf MBlnListSelected = True Then
                    MICurrentStep = 5
                Else
                    MICurrentStep = 6
                End If
                ' A changed report set clears the three URL list boxes, reloads criteria with
                ' False and a blank category, refreshes the export grid and zeros MPrevStep.
                If MBlnIsReportChanged = True Then
                    lstVirtualServer.Items.Clear()
                    LstList.Items.Clear()
                    LstSite.Items.Clear()
                    LoadCriteriaDetails(False, "")
                    RefreshTempExportGrid()
                    MPrevStep = 0
                End If
                PnlReportSelection.Visible = False
            Case 3
                cmdNext.Enabled = True
                IblnIsURLExist = True
                'Check for no url specified entry for all the reports.
                For IIntRow = 1 To grdVirtualServer.Rows - 1
                    If grdVirtualServer.get_TextMatrix(IIntRow, 1) = "" Then
                        IblnIsURLExist = False
                        Exit For
                    End If
                Next
                SetReportSelected(Tv_ReportSelection)
                'If url not specified for any one of report show error message
                If IblnIsURLExist = False Then
                    MessageBox.Show("No URL specified for one or more reports.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Staying on step 3 lets the user fill in the missing URL.
                    MICurrentStep = 3
                    Exit Sub
                Else
                    If MBlnSiteSelected = True Then
                        MICurrentStep = 4
                    ElseIf MBlnListSelected = True Then
                        MICurrentStep = 5
                    Else
                        MICurrentStep = 6
                    End If
                End If
                ' The lock is taken only after validation, so the early exit above never leaves
                ' painting suspended.
                LockWindowUpdate((Me.Handle).ToInt32)
                pnlVirtualServer.Visible = False
                pnlAddRemove.Visible = False
                If MBlnIsReportChanged = True Then
                    ' Only the virtual-server criteria are reloaded, and only when the report set
                    ' has changed.
                    LoadCriteriaDetails(True, "VIRTUALSERVER")
                End If
            Case 4
1:              cmdNext.Enabled = True
3:              For IIntRow = 1 To grdSiteUrl.Rows - 1
5:                  If grdSiteUrl.get_TextMatrix(IIntRow, 1) = "" Then
6:                      intSiteRow = intSiteRow + 1
7:                  End If
8:              Next
9:              If grdSiteUrl.Rows > 1 Then
10:                 If intSiteRow > 0 Then
11:                     MessageBox.Show("No URL specified for one or more reports.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Every blank URL in rows 1 to Rows - 1 of grdSiteUrl is counted, and any
                        ' count above zero stops here before the window is locked; for example,
                        ' two blank rows give 2 and Next does nothing more.
                        Exit Sub
13:                 End If
14:             End If
                ' Only the list flag can still route to an optional step, so the next step is 5 or
                ' criteria step 6.
                SetReportSelected(Tv_ReportSelection)
15:             If MBlnListSelected = True Then
16:                 MICurrentStep = 5
17:             Else
18:                 MICurrentStep = 6
                End If
                LockWindowUpdate((Me.Handle).ToInt32)
19:             pnlSiteAreaSelection.Visible = False
20:             pnlAddRemove.Visible = False
21:             If MBlnIsReportChanged = True Then
                    ' Criteria for the site category are reloaded only when the report set has
                    ' changed.
                    LoadCriteriaDetails(True, "SITE")
                End If

            Case 5
                cmdNext.Enabled = True
                ' Same blank-URL count as the site step, over the data rows of GrdListUrl; it
                ' blocks only when the grid has at least one data row.
                For IIntRow = 1 To GrdListUrl.Rows - 1
                    If GrdListUrl.get_TextMatrix(IIntRow, 1) = "" Then
                        intVirtualServerCount = intVirtualServerCount + 1
                    End If
                Next
                If GrdListUrl.Rows > 1 Then
                    If intVirtualServerCount > 0 Then
                        MessageBox.Show("No URL specified for one or more reports.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If

                SetReportSelected(Tv_ReportSelection)
                ' List is the last optional step, so Next always goes to criteria step 6 from
                ' here.
                MICurrentStep = 6
                LockWindowUpdate((Me.Handle).ToInt32)
                PnlListSelection.Visible = False
                pnlAddRemove.Visible = False
                If MBlnIsReportChanged = True Then
                    LoadCriteriaDetails(True, "LIST")
                End If

            ' The criteria and export steps have no validation here; all three panels they may
            ' show are hidden and the step moves by one.
            Case 6, 7
                LockWindowUpdate((Me.Handle).ToInt32)
                PnlReportCriteria.Visible = False
                PnlExportOptions.Visible = False
                PnlEdit.Visible = False
                MICurrentStep = MICurrentStep + 1
            Case 8
                ' CheckForValidInput must pass before any password prompt is shown.
                If CheckForValidInput() = False Then
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' A task that does not yet exist needs a password; if the dialog closes with
                ' GStrPassword still empty, Next stops on step 8.
                If Not IsTaskExists(TxtTaskName.Text) And GTaskInfo.GStrPassword = "" Then

                    frmPassword.DefInstance.ShowDialog()
                    frmPassword.DefInstance.Dispose()
                    frmPassword.DefInstance = Nothing
                    If GTaskInfo.GStrPassword = "" Then
                        Exit Sub
                    End If
                End If
                ' Without an account error, the dialog is shown again in Create mode when no
                ' password is held yet, and whenever the run-as name differs from the last
                ' accepted MStrUserName.
                If GTaskInfo.GBIsAccoutError = False Then
                    If GStrMode = "Create" AndAlso GTaskInfo.GStrPassword = "" Then
                        If GTaskInfo.GStrPassword = "" Then
                            frmPassword.DefInstance.ShowDialog()
                            frmPassword.DefInstance.Dispose()
                            frmPassword.DefInstance = Nothing
                        End If
                    End If
                    ' LCase makes the comparison case-insensitive, so "Admin" and "admin" count as
                    ' the same account and do not prompt again.
                    If (MStrUserName <> "" AndAlso LCase(txtRunas.Text) <> LCase(MStrUserName)) Then
                        frmPassword.DefInstance.ShowDialog()
                        frmPassword.DefInstance.Dispose()
                        frmPassword.DefInstance = Nothing
                    End If
                End If

                ' An account error or a recreated task always forces a prompt, and an empty
                ' password afterwards keeps the wizard on step 8.
                If GTaskInfo.GBIsAccoutError = True Or GTaskInfo.GblnIsTaskReCreated Then
                    frmPassword.DefInstance.ShowDialog()
                    frmPassword.DefInstance.Dispose()
                    frmPassword.DefInstance = Nothing
                    If GTaskInfo.GStrPassword = "" Then
                        Exit Sub
                    End If
                End If
                LblNoPassword.Visible = False
                ' Both flags are cleared once a password is in place, so they do not force another
                ' prompt on a later pass.
                GTaskInfo.GBIsAccoutError = False
                GTaskInfo.GblnIsTaskReCreated = False
                LockWindowUpdate((Me.Handle).ToInt32)
                ' MStrUserName becomes the baseline for the run-as comparison above and in
                ' cmdSetpassword_Click.
                MStrUserName = txtRunas.Text
                MStrTaskName = Trim(TxtTaskName.Text)
                PnlScheduleSettings.Visible = False
                MICurrentStep = MICurrentStep + 1
                ' Reaching step 9 turns Next into Finish; cmdBack_Click restores the Next caption.
                cmdNext.Text = "&Finish"
            Case 9
                ' In Edit mode DeleteDatabases runs before any of the save calls below.
                If GStrMode = "Edit" Then DeleteDatabases()
                MBlnClose = False
                GBlnIsTaskCancelClick = False
                Cursor.Current = Cursors.WaitCursor
                ' Evaluation builds get a warning, but the save still goes ahead.
                If GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Then
                    MessageBox.Show(GStrEvalMsg & "This evaluation copy exports only 10 records and print feature is disabled.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' The progress bar range is the row count of the export and criteria grids
                ' combined, header rows included; for example, 4 export rows and 6 criteria rows
                ' give 10.
                MDIform.InitiateProgressBar(GrdExport.Rows + grdCriteria.Rows)

                SetStatus("Saving task details")
                ' The saves run in a fixed order: URL reports for each category, then criteria,
                ' then schedule, and finally the scheduled task itself.
                SaveVirtualServerReports()
                SaveSiteAreaReports()
                SaveListReports()
                SaveCriteriaDetails()
                SaveScheduleDetails()
                SetScheduleTaskDetails()
                MStrUserName = txtRunas.Text
                cmdNext.Enabled = False
                ClearStatus()
                Cursor.Current = Cursors.Default
                ' Closing returns before the common ShowPanel and unlock code below; no lock was
                ' taken on this path.
                Me.Close()
                Exit Sub
        End Select
        ' Back is enabled for every step above 1.
        cmdBack.Enabled = MICurrentStep > 1
        ShowPanel(MICurrentStep)
        SetDescription(MICurrentStep)
        ' Releases the lock taken by whichever case ran; for step 1 none was taken and this only
        ' unlocks.
        LockWindowUpdate(0)
        Cursor.Current = Cursors.Default
        Exit Sub
ErR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name(), Err.Erl, Err.Number, Err.Description, "")
        LockWindowUpdate(0)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Removes the selected URL row from the grid of whichever URL panel is visible, marks the
    ''' report set as changed, then moves the wizard on when the current category empties. If no
    ''' report remains, the wizard returns to step 2. If the current grid is down to its header,
    ''' that category's flag is cleared, its criteria are reloaded and the next step is chosen as in
    ''' cmdNext_Click. Otherwise the current row is reselected.
    ''' </summary>
    Private Sub cmdRemoveURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveURL.Click
        On Error GoTo ErR
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the REmove URL button is clicked. This removes the
        '             selected URL.
        '-----------------------------------------------------------------------------------------------------
        LockWindowUpdate((Me.Handle).ToInt32)
        ' Panel visibility, not MICurrentStep, chooses the grid, and the first visible panel in
        ' this order wins.
        If pnlSiteAreaSelection.Visible = True Then
            RemoveSelectedURL(grdSiteUrl)
            grdSiteUrl.Refresh()
        ElseIf PnlListSelection.Visible = True Then
            RemoveSelectedURL(GrdListUrl)
            GrdListUrl.Refresh()
        ElseIf pnlVirtualServer.Visible = True Then
            RemoveSelectedURL(grdVirtualServer)
            grdVirtualServer.Refresh()
        End If
        ' Marks the change so that leaving the step through Next reloads criteria.
        MBlnIsReportChanged = True
        If Not AnyReportSelected() Then
            MICurrentStep = 2
            pnlAddRemove.Visible = False
            PnlEdit.Visible = False
            ShowPanel(MICurrentStep)
            SetDescription(MICurrentStep)
        ElseIf MICurrentStep = 3 Then
            ' Rows = 1 means only the header row is left, so this category has no reports.
            If grdVirtualServer.Rows = 1 Then
                MBlnVirtualServerSelected = False
                ' Criteria for the emptied category are reloaded at once rather than on the next
                ' Next.
                LoadCriteriaDetails(True, "VIRTUALSERVER")
                If MBlnSiteSelected = True Then
                    MICurrentStep = 4
                    ' The add/remove panel stays for another URL step, while the edit panel goes
                    ' with criteria step 6.
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                ElseIf MBlnListSelected = True Then
                    MICurrentStep = 5
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                Else
                    MICurrentStep = 6
                    pnlAddRemove.Visible = False
                    PnlEdit.Visible = True
                End If
                pnlVirtualServer.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                ' When rows remain, the grid's current row is marked selected again after the
                ' removal.
                grdVirtualServer.set_IsSelected(grdVirtualServer.Row, True)
            End If
        ElseIf MICurrentStep = 4 Then
            If grdSiteUrl.Rows = 1 Then
                MBlnSiteSelected = False
                LoadCriteriaDetails(True, "SITE")
                If MBlnListSelected = True Then
                    MICurrentStep = 5
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                Else
                    MICurrentStep = 6
                    pnlAddRemove.Visible = False
                    PnlEdit.Visible = True
                End If
                pnlSiteAreaSelection.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                grdSiteUrl.set_IsSelected(grdSiteUrl.Row, True)
            End If
        ElseIf MICurrentStep = 5 Then
            If GrdListUrl.Rows = 1 Then
                MBlnListSelected = False
                LoadCriteriaDetails(True, "LIST")
                MICurrentStep = 6
                pnlAddRemove.Visible = False
                PnlEdit.Visible = True
                PnlListSelection.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                GrdListUrl.set_IsSelected(GrdListUrl.Row, True)
            End If
        End If
        LockWindowUpdate(0)
        Exit Sub
ErR:
        ' Errors here only release the window lock; nothing is logged and the cursor is not
        ' touched.
        LockWindowUpdate(0)

    End Sub

    ''' <summary>
    ''' Follows the same step logic as cmdRemoveURL_Click, but calls RemoveReports on the visible
    ''' grid and does not refresh that grid afterwards.
    ''' </summary>
    Private Sub cmdRemoveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveReport.Click
        On Error GoTo ErR
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Remove Report button is clicked.
        '-----------------------------------------------------------------------------------------------------
        LockWindowUpdate((Me.Handle).ToInt32)
        If pnlSiteAreaSelection.Visible = True Then
            RemoveReports(grdSiteUrl)
        ElseIf PnlListSelection.Visible = True Then
            RemoveReports(GrdListUrl)
        ElseIf pnlVirtualServer.Visible = True Then
            RemoveReports(grdVirtualServer)
        End If
        MBlnIsReportChanged = True
        ' As with URL removal, removing the last report anywhere sends the wizard back to report
        ' selection.
        If Not AnyReportSelected() Then
            MICurrentStep = 2
            pnlAddRemove.Visible = False
            PnlEdit.Visible = False
            ShowPanel(MICurrentStep)
            SetDescription(MICurrentStep)
        ElseIf MICurrentStep = 3 Then
            If grdVirtualServer.Rows = 1 Then
                MBlnVirtualServerSelected = False
                LoadCriteriaDetails(True, "VIRTUALSERVER")
                If MBlnSiteSelected = True Then
                    MICurrentStep = 4
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                ElseIf MBlnListSelected = True Then
                    MICurrentStep = 5
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                Else
                    MICurrentStep = 6
                    pnlAddRemove.Visible = False
                    PnlEdit.Visible = True
                End If
                pnlVirtualServer.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                grdVirtualServer.set_IsSelected(grdVirtualServer.Row, True)
            End If
        ElseIf MICurrentStep = 4 Then
            If grdSiteUrl.Rows = 1 Then
                MBlnSiteSelected = False
                LoadCriteriaDetails(True, "SITE")
                If MBlnListSelected = True Then
                    MICurrentStep = 5
                    pnlAddRemove.Visible = True
                    PnlEdit.Visible = False
                Else
                    MICurrentStep = 6
                    pnlAddRemove.Visible = False
                    PnlEdit.Visible = True
                End If
                pnlSiteAreaSelection.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                grdSiteUrl.set_IsSelected(grdSiteUrl.Row, True)
            End If
        ElseIf MICurrentStep = 5 Then
            If GrdListUrl.Rows = 1 Then
                MBlnListSelected = False
                LoadCriteriaDetails(True, "LIST")
                MICurrentStep = 6
                pnlAddRemove.Visible = False
                PnlEdit.Visible = True
                PnlListSelection.Visible = False
                ShowPanel(MICurrentStep)
                SetDescription(MICurrentStep)
            Else
                GrdListUrl.set_IsSelected(GrdListUrl.Row, True)
            End If
        End If
        LockWindowUpdate(0)
        Exit Sub
ErR:
        LockWindowUpdate(0)

    End Sub

    ''' <summary>
    ''' The button caption selects the mode. With the "&amp;Details..." caption it fills the summary
    ''' grid; otherwise it edits criteria, export settings, or both, depending on which of
    ''' MBlnCriteriaPnl and MBlnExportPnl is true.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Edit button is clicked. This assists in editing the
        '             the conditions already specified. Moreover it also shows the selected property for each
        '             of the selected entity in tree view.
        '-----------------------------------------------------------------------------------------------------
        If cmdEdit.Text = "&Details..." Then
            ' Grid properties are set before the summary rows are loaded into it.
            SetSummaryGridProperties()
            LoadSummaryInGrid()
        Else
            If MBlnCriteriaPnl = True Then
                EditCriteria()
            End If
            If MBlnExportPnl = True Then
                EditExport()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens frmSpecifyURL for the current row of the visible URL grid, passing the panel's Tag and
    ''' that row's column 0 text, then refreshes this form once the dialog closes.
    ''' </summary>
    Private Sub cmdSpecifyScopeAndURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpecifyScopeAndURL.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Specify Scope and URL button is clicked.
        '-----------------------------------------------------------------------------------------------------
        Cursor.Current = Cursors.WaitCursor
        Dim ifrmSpecifyUrl As frmSpecifyURL
        ifrmSpecifyUrl = New frmSpecifyURL
        ' The dialog gets a reference back to this form through MObjFrmTask.
        ifrmSpecifyUrl.MObjFrmTask = Me
        If pnlVirtualServer.Visible = True Then
            ' Row 0 is the header, so a header or unset row is moved to the first data row before
            ' column 0 is read.
            If grdVirtualServer.Row <= 0 Then
                grdVirtualServer.Row = 1
            End If
            Call ifrmSpecifyUrl.PrepareForLoad(pnlVirtualServer.Tag, grdVirtualServer.get_TextMatrix(grdVirtualServer.Row, 0))
        ElseIf pnlSiteAreaSelection.Visible = True Then
            If grdSiteUrl.Row <= 0 Then
                grdSiteUrl.Row = 1
            End If
            Call ifrmSpecifyUrl.PrepareForLoad(pnlSiteAreaSelection.Tag, grdSiteUrl.get_TextMatrix(grdSiteUrl.Row, 0))
        ElseIf PnlListSelection.Visible = True Then
            If GrdListUrl.Row <= 0 Then
                GrdListUrl.Row = 1
            End If
            ' Rows whose column 0 text starts with "List Templates" are passed with the site/area
            ' panel's Tag instead of the list panel's.
            If GrdListUrl.get_TextMatrix(GrdListUrl.Row, 0).StartsWith("List Templates") Then
                Call ifrmSpecifyUrl.PrepareForLoad(pnlSiteAreaSelection.Tag, GrdListUrl.get_TextMatrix(GrdListUrl.Row, 0))
            Else
                Call ifrmSpecifyUrl.PrepareForLoad(PnlListSelection.Tag, GrdListUrl.get_TextMatrix(GrdListUrl.Row, 0))
            End If

        End If

        ' ShowDialog blocks until the URL dialog closes; the dialog is then disposed.
        ifrmSpecifyUrl.ShowDialog()
        ifrmSpecifyUrl.Dispose()
        ifrmSpecifyUrl = Nothing
        Me.Refresh()
        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Shows the password dialog, then decides whether the LblNoPassword warning stays visible. It
    ''' stays when the run-as name differs from MStrUserName with an account error, when the
    ''' password is blank outside Edit mode, or when any account error remains. Otherwise the run-as
    ''' name is accepted into MStrUserName and the user and parameter change flags are cleared.
    ''' </summary>
    Private Sub cmdSetpassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetpassword.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the SetPassword button is clicked. This enables the user
        '             to specify the password for the windows account.
        '-----------------------------------------------------------------------------------------------------
        frmPassword.DefInstance.ShowDialog()
        frmPassword.DefInstance.Dispose()
        frmPassword.DefInstance = Nothing
        LblNoPassword.Visible = False
        cboScheduleTask.Focus()

        'If (username is not same) and If (password of account isnt valid) then
        If MStrUserName <> "" Then
            ' LCase on both names makes this check case-insensitive; with no earlier user name the
            ' check is skipped.
            If LCase(MStrUserName) <> LCase(txtRunas.Text) And GTaskInfo.GBIsAccoutError = True Then
                LblNoPassword.Visible = True
                tlpCriteria.SetToolTip(LblNoPassword, "Password should not be empty")
                Exit Sub
            End If
        End If
        'If password is not valid
        If (Trim(GTaskInfo.GStrPassword) = "" And GStrMode <> "Edit") Or GTaskInfo.GBIsAccoutError = True Then
            LblNoPassword.Visible = True
            tlpCriteria.SetToolTip(LblNoPassword, "Password should not be empty")
        Else
            MBlnUserChanged = False
            MStrUserName = txtRunas.Text
            LblNoPassword.Visible = False
            MBlnParameterNameChanged = False
        End If
    End Sub

    ''' <summary>
    ''' blnIsCond is set to False before the months dialog opens, and PrepareLabel runs after it
    ''' closes so it sees the dialog's changes.
    ''' </summary>
    Private Sub cmdMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMonths.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Month button is clicked.
        '-----------------------------------------------------------------------------------------------------
        frmMonths.DefInstance.blnIsCond = False
        frmMonths.DefInstance.ShowDialog()
        frmMonths.DefInstance.Dispose()
        frmMonths.DefInstance = Nothing
        PrepareLabel()

    End Sub
    ''' <summary>
    ''' The start date and end-date options are disabled when the schedule type text is exactly
    ''' "Once"; PrepareLabel runs after the dialog closes.
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        '-----------------------------------------------------------------------------------------------------
        ' Purpose   : This Procedure is called when the Specify Advanced button is clicked.
        '-----------------------------------------------------------------------------------------------------
        frmAdvanced.DefInstance.DtpStartDate.Enabled = cboScheduleTask.Text <> "Once"
        frmAdvanced.DefInstance.ChkEndDate.Enabled = cboScheduleTask.Text <> "Once"
        frmAdvanced.DefInstance.blnIsCond = False
        frmAdvanced.DefInstance.ShowDialog()
        frmAdvanced.DefInstance.Dispose()
        frmAdvanced.DefInstance = Nothing
        PrepareLabel()
    End Sub
#End Region

End Class
