' Runs the main MDI window that hosts report child forms and routes menu, toolbar and status-bar
' actions to them. On load it may show a licence dialog, offers task-history cleanup, then opens
' the report picker. The picked report becomes a child form, and that form's Name later decides
' how RefreshData clears cached rows before the child fetches its data again. Menu items and
' toolbar buttons all pass a text key to ToolBar_Click. State is shared through globals such as
' Objfrm, MDIform, GObjGlobal and the database paths, and ClearDB empties the local cache on close
' or on cancel.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.SharePoint.Administration
Imports ARKSPSupport.clsInfo

Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmMain
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Returns the shared instance, building a new form when none exists or the last one was
    ''' disposed, so a caller after a close gets a usable window instead of a disposed one.
    ''' </summary>
    Public Shared Property DefInstance() As frmMain
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMain()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMain)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

#Region "Member Events"
    ''' <summary>
    ''' Load either ends the app through the licence dialog's cancel path or finishes by opening the
    ''' report picker straight away.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objprefrm As frmAbout
        On Error Resume Next
        Dim Cancelled As Boolean

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'place progress bar on the status bar
        pgb.Parent = Me.Status
        ' Called by hand because the progress bar was just reparented into Status, and no Resize
        ' event has placed it yet.
        Status_Resize(Nothing, Nothing)
        Cancelled = False
        ' The licence dialog opens when the evaluation has expired, no licence name is set, or the
        ' evaluation type is either of the two listed values; any other case only sets the title.
        If GblnIsEvalPeriodExpired Or GStrLicenseDisplayName = "" Or GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Or GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeFullFeature Then

            objprefrm = New frmAbout(True)
            objprefrm.MobjMainForm = Me
            objprefrm.ShowDialog()
            ' A DialogResult other than OK or Cancel leaves Cancelled False, so loading continues.
            If objprefrm.DialogResult = Windows.Forms.DialogResult.OK Then
                Cancelled = False
            ElseIf objprefrm.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Cancelled = True
            End If
            If Not IsNothing(objprefrm) Then
                objprefrm.Dispose()
                objprefrm.Close()
            End If
            If Cancelled Then
                ClearDB()
                ' Close ends the ShowDialog that Main is in; a form disposed inside its own Load
                ' makes that ShowDialog throw (Cannot access a disposed object).
                Me.Close()
                Exit Sub
            End If
        Else
            Me.Text = "Admin Report Kit for SharePoint (ARKSP) v4.5"
        End If
        'Calculating due date for Task Folder cleanup
        'If the 31st day comes ARKSP should ask whether to clean up
        If GVSSEvalType <> FENNODEXEvalType.FENNODEXEvalTypeEval Then
            ' DateDiff counts whole days from CleanupDate to now: a cleanup 31 days ago gives 31
            ' and prompts, while exactly 30 days does not.
            If DateDiff(DateInterval.Day, CleanupDate, Now) > 30 Then
                ' The second button (No) is the default, so pressing Enter does not delete task
                ' history.
                If MessageBox.Show("Task history cleanup was performed more than 30 days ago. This action will delete the task folder with the corresponding date and time stamp. " & vbNewLine & vbNewLine & "Would you like to cleanup the task history now?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    CleanUpTaskHistory()
                End If
            End If
        End If
        Me.Refresh()

        ' The menu check mirrors the global CanShowDialog flag, which the "Error Alert" action
        ' toggles.
        mnuErrAlert.Checked = CanShowDialog

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'On opening ARKSP immediately, the reports list will be displayed
        GetAndShowReport()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Also fires when the last child closes, and then ActiveMdiChild is Nothing.
    ''' </summary>
    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MdiChildActivate
        Dim BlnGridWithData As Boolean
        ' Sets MDIform so that InitiateProgressBar, which goes through MDIform, reaches this
        ' window's progress bar.
        MDIform = Me

        If ActiveMdiChild Is Nothing Then
            EnableToolbars(False, 0, False, False, True)
            ShowPanel(False, False)
            ' Panel 1 is hidden while no report is open.
            Status.Panels(1).Width = 0
            Exit Sub
        End If

        Objfrm = Me.ActiveMdiChild
        With Objfrm
            ' Row 0 is the header, so a grid with one row has no data; a first data row reading
            ' "No record found" is a placeholder and also counts as empty.
            If .VSFlexGrd.Rows > 1 Then
                BlnGridWithData = Not (.vsFlexgrd.get_Textmatrix(1, 0) = "No record found")
            End If
            EnableToolbars(BlnGridWithData, .VSFlexGrd.Rows, .blnCanFilter, .blnFiltered, False)
            ShowPanel(.blnCanFilter, .blnFiltered)
            ' Panel 0 is 55 wide only when the child has recorded errors; width 0 hides it.
            Status.Panels(0).Width = IIf(.blnError, 55, 0)
        End With
    End Sub

    ''' <summary>
    ''' Clears the cache on every close. ClearDB ignores errors, so repeating it after Load's cancel
    ''' path does not fail.
    ''' </summary>
    Private Sub frmmain_closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ClearDB()
    End Sub

    Private Sub MnuReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReports.Click
        'get report
        GetAndShowReport()
    End Sub

    Private Sub MnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRefresh.Click
        ToolBar_Click("Refresh")
    End Sub

    Private Sub MnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrint.Click
        ToolBar_Click("Print")
    End Sub

    Private Sub MnuPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPreview.Click
        'prepare Print Preview
        ToolBar_Click("Preview")
    End Sub

    Private Sub MnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuHori_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHori.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub mnuVer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVer.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub mnuCas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCas.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub


    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExport.Click
        'Export and Publish
        ToolBar_Click("Export")
    End Sub

    Private Sub MnuPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPublish.Click
        'Export and Publish
        ToolBar_Click("Publish")
    End Sub

    Private Sub mnuFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilter.Click
        'display customize filter options
        ToolBar_Click("Filter")
    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolBar_Click("Options")
    End Sub

    Private Sub mnuErrAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuErrAlert.Click
        ToolBar_Click("Error Alert")
    End Sub
    Private Sub mnuPowerReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPowerReports.Click
        ToolBar_Click("Power Reports")
    End Sub
    Private Sub mnuCustomReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomReport.Click
        ToolBar_Click("Custom Reports")
    End Sub
    ''' <summary>
    ''' Opens the dialog with False, unlike the True used at startup; cancelling here clears the
    ''' cache and closes the main window.
    ''' </summary>
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim objprefrm As frmAbout
        Dim Cancelled As Boolean
        objprefrm = New frmAbout(False)
        Cancelled = False
        objprefrm.MobjMainForm = Me
        objprefrm.ShowDialog()
        If objprefrm.DialogResult = Windows.Forms.DialogResult.OK Then
            Cancelled = False
        ElseIf objprefrm.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Cancelled = True
        End If
        If Not IsNothing(objprefrm) Then
            objprefrm.Dispose()
            objprefrm.Close()
        End If
        If Cancelled Then
            ClearDB()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
    End Sub


    Private Sub mnuHelpTopis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTopis.Click
        ToolBar_Click("Help")
    End Sub


    ''' <summary>
    ''' The button's caption is the dispatch key, so a caption must match a Case label in
    ''' ToolBar_Click or the click does nothing.
    ''' </summary>
    Friend Sub maintoolbar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles maintoolbar.ButtonClick
        ToolBar_Click(e.Button.Text)
    End Sub

    ''' <summary>
    ''' Reacts to left clicks only; the panel's text, "Filtered" or "Error", picks the action.
    ''' </summary>
    Private Sub Status_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles Status.PanelClick
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If
        If e.StatusBarPanel.Text = "Filtered" Then
            ToolBar_Click("Filter")
        ElseIf e.StatusBarPanel.Text = "Error" Then
            ToolBar_Click("Error Report")
        End If
    End Sub

    Private Sub Status_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Status.Resize
        ' Lays the bar over pnlProgress at the right end of Status: with Status 600 wide and
        ' pnlProgress 150, Left becomes 452 and Width 148, leaving a 2-pixel inset.
        pgb.Left = Status.Width - pnlProgress.Width + 2
        pgb.Width = pnlProgress.Width - 2
        pgb.Top = 2
        pgb.Height = Status.Height - 2
    End Sub
#End Region

#Region "Member Procedures"
    ''' <summary>
    ''' The numeric labels inside are what Err.Erl() reports to Log_Error, so they mark where a
    ''' failure happened.
    ''' </summary>
    Public Sub ToolBar_Click(ByVal AButtonText As String)
        ' After logging, Resume Next continues with the statement that follows the failing one.
        On Error GoTo ErrHandler

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
1:
        ' The active child is stored in the global Objfrm before branching; Filter, Export and
        ' Publish read it.
        Objfrm = Me.ActiveMdiChild
2:
        ' Text with no matching Case does nothing apart from the cursor change.
        Select Case AButtonText
            Case "Quick Reports"
3:
                GetAndShowReport()
            Case "Refresh"
4:
                RefreshData()
            Case "Filter"
                Dim ObjfrmCustom As frmCustomize
5:
                ObjfrmCustom = New frmCustomize
                ObjfrmCustom.Refresh()
6:
                ' Only OK applies the filter: the child is repainted and BuildQuery runs.
                If ObjfrmCustom.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ObjfrmCustom.Refresh()
                    objfrm.Refresh()
                    BuildQuery()
                End If
                ObjfrmCustom.Dispose()
            Case "Error Alert"
                ' Flips the menu check and copies it into CanShowDialog, which Load also reads
                ' back into the menu.
                mnuErrAlert.Checked = Not mnuErrAlert.Checked
                CanShowDialog = mnuErrAlert.Checked
                ShowMenuStates()
            Case "Error Report"
                Dim reportform As New frmErrorReport
                reportform.ShowDialog()
                reportform.Dispose()
            ' Both captions share one routine, and the text passed in tells it whether to preview
            ' or print.
            Case "Preview", "Print"
7:
                PreparePrintPreview(AButtonText)
            Case "Export"
                Dim objfrmExportOptions As frmExportOptions
8:
                objfrmExportOptions = New frmExportOptions
                ' The export dialog gets the report name, the selected tab caption, the child's
                ' path and its grid, so it works on what the user is viewing.
                objfrmExportOptions.LoadExportDetails(objfrm.MStrRepName, objfrm.PortalTab.Selectedtab.Text)
                objfrmExportOptions.MStrURL = objfrm.Path
                objfrmExportOptions.MObjGrid = objfrm.VSFlexGrd
9:
                objfrmExportOptions.ShowDialog()
                objfrmExportOptions.Dispose()
            Case "Publish"
                Dim objfrmPublish As frmPublish
                objfrmPublish = New frmPublish
                objfrmPublish.LoadExportDetails(objfrm.MStrRepName, objfrm.PortalTab.Selectedtab.Text)
                objfrmPublish.MStrURL = objfrm.Path
                objfrmPublish.MObjGrid = objfrm.VSFlexGrd
                objfrmPublish.ShowDialog()
                objfrmPublish.Dispose()
            Case "Power Reports"
                Dim objresult As Object
                Dim objfrmschedule As frmSchedule
16:
26:
                ' Checks that the COM scheduler can be created, then releases it. If creation
                ' throws, the handler logs it and resumes at the Nothing check, so the warning
                ' still appears.
                objresult = CreateObject("VSSSCHEDULEMGR.JobScheduler")
                If IsNothing(objresult) Then
                    MessageBox.Show("Unable to retrieve the Power Report Task information. Ensure whether " & Environment.SystemDirectory & "\FENNODEXScheduleMgr.dll' is available and registered.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                objresult = Nothing
10:
                objfrmschedule = New frmSchedule
11:
                objfrmschedule.ShowDialog()
                objfrmschedule.Dispose()
            Case "Custom Reports"
                Dim blnIsCustomMenu As Boolean
                Dim objfrmReportMenu As frmreportmenu
                ' Prepare(True) opens the report menu in custom-report mode.
                blnIsCustomMenu = True
                objfrmReportMenu = New frmreportmenu
                objfrmReportMenu.Prepare(blnIsCustomMenu)
                objfrmReportMenu.ShowDialog()
                objfrmReportMenu.Dispose()
                blnIsCustomMenu = False

            Case "Help"
12:
                ' The help file is resolved against the executable folder, not the current
                ' directory.
                System.Diagnostics.Process.Start(Application.StartupPath & "\ARKSP.chm")

        End Select
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Relies on MDIform being set; a negative MaxVal is clamped, so -5 gives the range 0 to 0.
    ''' </summary>
    Public Function InitiateProgressBar(ByVal MaxVal As Integer)
        On Error GoTo ErrHandler
        With MDIform.pgb
            .Refresh()
            ' Value is zeroed first so every run starts with an empty bar.
            .Value = 0
            .Minimum = 0
            .Maximum = IIf(MaxVal < 0, 0, MaxVal)
            .Step = 1
        End With
        Exit Function
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function

    ''' <summary>
    ''' Clears the status text and restores the default 0 to 100 range.
    ''' </summary>
    Public Function ResetStatusBar()
        SetStatus("")
        InitiateProgressBar(100)
    End Function

    Public Function UpdateProgressBar()
        On Error GoTo ErrHandler
        ' Adds Step (1 after InitiateProgressBar) to this form's own bar; the bar stops at
        ' Maximum.
        pgb.PerformStep()
        Exit Function
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function


    ''' <summary>
    ''' For the active child, deletes cached rows in the scope it shows and its logged errors, then
    ''' calls GetInfo to fetch fresh data.
    ''' </summary>
    Public Sub RefreshData()
        Dim Area As String
        Dim SubQuery As String
        'To remove old content table and fetch new result
        'based on the newly specified options
        On Error GoTo ErrHandler
        If objfrm Is Nothing Then Exit Sub
        Dim StrTable As String 'To Store the name of the content table
1:
        ' MStrTable names the child's content table; when it is empty, only the error and status
        ' rows are cleared.
        StrTable = objfrm.MStrTable
        Dim StrCriteria As String 'To construct Query which fetches resut of new options
2:
        StrCriteria = ""
        Status.Panels(0).Width = 0
        Status.Panels(1).Width = 0
8:
        ' A child Name not listed here skips straight to the final Zap with empty criteria, the
        ' form ClearDB uses to empty whole tables.
        Select Case objfrm.Name
            Case "frmSso"
                ' Exits before anything is deleted, so the old results stay when Single Sign-On is
                ' not configured.
                If Not IsSingleSignOnConfigured() Then
                    MessageBox.Show("Single Sign-On is not configured.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Case "frmPortalSummaryReport"
                ' Single quotes are doubled for the SQL literal: a name "Bob's" becomes 'Bob''s'.
                GObjGlobal.Zap(GStrFilterDBName, "tblErrorReport", "[ReportCategory] ='" & Replace(objfrm.MstrRepName, "'", "''") & "' and [ReportName]='" & Replace(objfrm.PortalTab.SelectedTab.Text, "'", "''") & "'")
            Case "frmVirtualServerSummaryReport"
                ' A new SPGlobalAdmin reloads the virtual server list before the child fetches
                ' again.
                objfrm.globAdmin = New SPGlobalAdmin
                objfrm.vServers = objfrm.globAdmin.VirtualServers
                GObjGlobal.Zap(GStrFilterDBName, "tblErrorReport", "[ReportCategory] ='" & Replace(objfrm.MstrRepName, "'", "''") & "' and [ReportName]='" & Replace(objfrm.PortalTab.SelectedTab.Text, "'", "''") & "'")
53:
            Case "frmsitesareasummary", "frmsiteSummary"
                ' Tag 1 skips the URL check; every other Tag value validates Path first.
                If Not objfrm.txtURL.Tag = 1 Then
                    Area = IsValidUrl(GObjGlobal, objfrm.Path.ToString)
                    ' A non-empty result from IsValidUrl means failure: the grid is cut back to
                    ' its header and the rights message is shown.
                    If Area <> "" Then
                        objfrm.vsflexgrd.rows = 1
                        MessageBox.Show("Unable to retrieve site details. Please ensure '" & (Environment.UserDomainName & "\" & Environment.UserName) & "' has the following rights at virtual server level." & vbCrLf & vbTab & "- Manage Lists" & vbCrLf & vbTab & "- Manage List Permission" & vbCrLf & vbTab & "- Manage Roles" & vbCrLf & vbTab & "- Manage webs", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
                If objfrm.txtURL.Tag = 1 Then
                    StrCriteria = "([Site] like" & GObjGlobal.Quotes(objfrm.Path & "/%") & " Or [Site] =" & GObjGlobal.Quotes(objfrm.Path) & ")"
                ElseIf objfrm.txtURL.Tag = 2 Then
                    StrCriteria = "([Site] like" & GObjGlobal.Quotes(objfrm.Path & "/%") & " Or [Site] =" & GObjGlobal.Quotes(objfrm.Path) & ")"
6:
                    If GBlnIsWSS = False Then
7:
                        If IsArea(objfrm.Path) = True Then
                            Dim arLists As Object
                            arLists = CollectArea(objfrm.Path)
                            ' For an area, the result of GetSubQueryForArea is added inside the
                            ' same parentheses, so the extra sites are ORed in.
                            StrCriteria = "([Site] like" & GObjGlobal.Quotes(objfrm.Path & "/%") & " Or [Site] =" & GObjGlobal.Quotes(objfrm.Path) & GetSubQueryForArea(arLists, SubQuery) & ")"
16:
                        Else

                            Dim oGlobalAdmin As New SPGlobalAdmin()
                            Dim oVs As SPVirtualServer = oGlobalAdmin.OpenVirtualServer(New System.Uri(objfrm.Path))
                            Dim vsurl As String = LCase(Mid(oVs.Url.ToString, 1, oVs.Url.ToString.Length - 1))
                            If vsurl = LCase(objfrm.Path) Then
                                Dim listName3 As String
                                ' Each managed path adds a Not Like on Path plus that path, so
                                ' sites under managed paths are not cleared along with the root.
                                For Each listName3 In GetManagedPaths(GObjGlobal, oVs)
                                    StrCriteria = StrCriteria & " and [Site] Not Like " & GObjGlobal.Quotes(objfrm.path & listName3 & "%")
                                Next
                            End If
                        End If
                    Else
                        Dim oGlobalAdmin1 As New SPGlobalAdmin()
                        Dim oVs1 As SPVirtualServer = oGlobalAdmin1.OpenVirtualServer(New System.Uri(objfrm.Path))
                        ' Same root comparison and managed-path exclusions as above, taken when
                        ' GBlnIsWSS is True.
                        Dim vsurl As String = LCase(Mid(oVs1.Url.ToString, 1, oVs1.Url.ToString.Length - 1))
                        If vsurl = LCase(objfrm.Path) Then
                            Dim listName As String
                            For Each listName In GetManagedPaths(GObjGlobal, oVs1)
                                StrCriteria = StrCriteria & " and [Site] Not Like " & GObjGlobal.Quotes(objfrm.path & listName & "%")
                            Next
                        End If
                    End If
                Else
                    ' Any other Tag clears only rows for this exact site.
                    StrCriteria = "[Site]=" & GObjGlobal.Quotes(objfrm.Path)
                End If
                ' Status rows are cleared for this URL and the selected tab only.
                GObjGlobal.Zap(GStrDBName, "tblSiteStatus", "[web url] ='" & Replace(objfrm.Path, "'", "''") & "' and tabname='" & Replace(objfrm.PortalTab.SelectedTab.Text, "'", "''") & "'")
74:
                ' Top-N and staleness settings return to their defaults (10, or 30 for stale
                ' lists) for the tab being refreshed.
                Select Case objfrm.PortalTab.SelectedTab.Text
                    Case "Top List Size"
76:
                        objfrm.intTopList = 10
77:
                    Case "Top Versions"
78:
                        objfrm.intTopVersion = 10
79:
                    Case "Top Folders and Files"
80:
                        objfrm.intTopItems = 10
81:
                    Case "Stale Lists"
82:
                        objfrm.intStaleList = 30
                End Select
                ' Error rows here are narrowed further by RefURL and MIType, so other URLs keep
                ' their errors.
                GObjGlobal.Zap(GStrFilterDBName, "tblErrorReport", "[ReportCategory] =" & GObjGlobal.Quotes(objfrm.MstrRepName) & " and [ReportName]=" & GObjGlobal.Quotes(objfrm.PortalTab.SelectedTab.Text) & " And [RefURL] = " & GObjGlobal.Quotes(objfrm.Path) & " and [Type] = " & GObjGlobal.Quotes(objfrm.MIType))
95:
            Case "frmlistdetails"
                ' Tag 1 resolves the list from the URL; if none is found, the grid keeps only its
                ' header and nothing is deleted.
                If objfrm.txturl.tag = 1 Then
                    objfrm.list = GetListFromUrl(objfrm.path.ToString, True)
                    If (objfrm.list Is Nothing) Then
                        objfrm.vsflexgrd.rows = 1
                        Exit Sub
                    End If
                    StrCriteria = "[SiteName]='" & Replace(objfrm.Path, "'", "''") & "' and [ListName]='" & Replace(objfrm.List.Title, "'", "''") & "'"
                ElseIf objfrm.txturl.tag = 2 Then
                    ' Tag 2 targets rows with a blank ListName, the site-level rows.
                    StrCriteria = "[SiteName]='" & Replace(objfrm.Path, "'", "''") & "' and [ListName]=" & GObjGlobal.Quotes("")
                Else
                    StrCriteria = ""
                End If
                GObjGlobal.Zap(GStrFilterDBName, "tblErrorReport", "[ReportCategory] =" & GObjGlobal.Quotes(objfrm.MstrRepName) & " and [ReportName]=" & GObjGlobal.Quotes(objfrm.PortalTab.SelectedTab.Text) & " And [RefURL] = " & GObjGlobal.Quotes(objfrm.Path))
        End Select
        'Refreshes (re-builds) table to contain fresh information,
        'if an older version from the last query exists.
        If StrTable <> "" Then
            GObjGlobal.Zap(GStrDBName, StrTable, StrCriteria)
        End If
        ' Refetches after the deletes, so the child fills tables that no longer hold its old
        ' scope.
        objfrm.GetInfo()
        Exit Sub

' Unlike the other handlers, this one exits, so GetInfo does not run after a failed delete.
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
        Exit Sub
    End Sub

    Public Sub Initialize()
        'Sets up additional program startup parameters
        On Error GoTo ErrHandler
        ' Starts with every toolbar action disabled and the filter panels hidden until a child
        ' activates.
        EnableToolbars(False, 0, False, False, False)
        ShowPanel(False, False)
        Status.Panels(0).Width = 0
        Me.AllowTransparency = False
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Shows the report picker modally; the picker fills GObjInputInfo, which is read only after it
    ''' closes.
    ''' </summary>
    Private Sub GetAndShowReport()

        Dim ReportTab As TabPage
        Dim FormName As String
        On Error GoTo ErrHandler
        Me.Refresh()
        SetStatus("Loading available reports")
        Dim GetReportForm As frmQuickReports
        GetReportForm = New frmQuickReports
        GetReportForm.Prepare(False)
        ClearStatus()
        Dim ReportResult As Windows.Forms.DialogResult = GetReportForm.ShowDialog()
        GetReportForm.Dispose()
        ' Only Cancel aborts; any other result opens the chosen report.
        If ReportResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        'close the active child window, so the new report does not open alongside the old one
        ' (Mono ignores its Close while the wizard is shown modally)
        If Me.MdiChildren.Length > 0 Then
            Me.ActiveMdiChild.Close()
        End If
        Me.Refresh()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' SrcReportName picks which child form class holds the report.
        Select Case GObjInputInfo.SrcReportName
            Case "SSO"
5:
                objfrm = New frmSso
            Case "PORTAL"
                'Portal
6:
                objfrm = New frmPortalSummaryReport
            Case "VIRTUALSERVER"
                'virtual server
7:
                objfrm = New frmVirtualServerSummaryReport
            Case "SITE"
                'site
8:
                objfrm = New frmsitesareasummary
            Case "LIST"
                'list
9:
                objfrm = New frmlistdetails
        End Select
11:
12:
13:
        ' Removes the scope suffixes from the tab name: "Top Versions (Library Only)" becomes "Top
        ' Versions".
        FormName = Replace(Replace(GObjInputInfo.TabName, " (Library Only)", ""), " (Site Only)", "")
14:
        objfrm.MStrStdRepName = GObjInputInfo.SrcReportName
15:
        objfrm.MStrRepName = GObjInputInfo.ReportName
16:
        objfrm.MBIsCustom = GObjInputInfo.BlnIsCustom
17:
        ' MdiParent is set before Show so the report opens inside this window.
        objfrm.MdiParent = Me
18:
        ' LoadTabs builds the child's tabs and returns the one to select.
        ReportTab = LoadTabs(objfrm, FormName)
19:
        objfrm.Show()
20:
        ' When the tab is already selected, clearing the selection first makes the assignment
        ' below a real change, so selection handlers run and load it.
        If ReportTab Is objfrm.PortalTab.SelectedTab Then
            objfrm.PortalTab.SelectedTab = Nothing
        End If
21:
        objfrm.PortalTab.SelectedTab = ReportTab
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Logs and ends without resuming, so a half-built report is not shown further.
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, "")
    End Sub
    ''' <summary>
    ''' Deletes the main cache database file and empties the filter and error tables; errors are
    ''' ignored, so a missing file does not stop the table clears.
    ''' </summary>
    Public Sub ClearDB()
        On Error Resume Next
        File.Delete(GStrDBName)
        GObjGlobal.Zap(GStrFilterDBName, "tblFilter", "")
        GObjGlobal.Zap(GStrFilterDBName, "tblerrorreport", "")
    End Sub
#End Region

End Class
