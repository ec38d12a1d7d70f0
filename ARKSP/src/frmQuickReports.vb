' A two-page wizard for choosing a report tab and, where needed, a scope and URL. The choice is
' published through shared globals such as GObjInputInfo, GStrUrl and the GB/GBln scope flags.
' Prepare fills the report tree and resets the shared input. Selecting a tab node fills the fields
' preview and sets cmdNext to Next or Finish. Next shows the scope panel for the report's category
' and loads saved URLs from tblUrls. Finish validates the URL against SharePoint, saves it to
' tblUrls and sets DialogResult to OK, while the radio and combo handlers keep the list-type
' controls enabled only where they apply.
Option Strict Off
Option Explicit On

Imports System.Security.Principal
Imports System.Management
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports ARKSPSupport
Imports Microsoft.SharePoint
Imports ARKSP.modFunctions
Imports ARKSP.modVariables
Imports ARKSP.modDefaultTbls

''' <summary>
''' pnlReportMenu is the first page, and pnlSiteScope, pnlLibrary or pnlVirtualServerScope is the
''' second, chosen by the selected report's category. cmdNext's caption, "&amp;Next &gt;" or
''' "&amp;Finish", is the state that decides which branch cmdNext_Click takes.
''' </summary>
Public Class frmQuickReports
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Text of the tab node last selected in Tvw_Reports, written by Tv_Reports_AfterSelect.
    ''' </summary>
    Dim strReport As String
    ''' <summary>
    ''' Name of the list report last shown on the list scope page; cmdNext_Click compares it with
    ''' the new selection to decide whether the list types need refreshing. It starts as "" rather
    ''' than Nothing so the EndsWith calls on it work on the first visit.
    ''' </summary>
    Dim strReportName As String = ""
    ''' <summary>
    ''' Category key taken from the selected report node's Tag, for example "SITE", "LIST" or
    ''' "VIRTUALSERVER"; cmdNext_Click uses it to pick which scope panel to show.
    ''' </summary>
    Dim strReportCategory As String
    ''' <summary>
    ''' Last SelectedIndex seen by cmbListURL_SelectedIndexChanged; -1 matches no real item, so the
    ''' first selection never counts as a reselection.
    ''' </summary>
    Dim prevIndex As Integer = -1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the caption, shows the report menu page and clears the report, tab and input fields of
    ''' the shared GObjInputInfo so values from an earlier run do not carry over, then fills
    ''' Tvw_Reports through LoadAllTabs.
    ''' </summary>
    Public Sub Prepare(Optional ByVal ABlnCustomReportMenu As Boolean = False)
        On Error GoTo L0

        '******************************
        'set default settings for wizard
        '******************************

        Me.Text = "ARKSP Quick Reports Wizard - " & System.Environment.MachineName.ToString & " [" & IIf(GBlnIsWSS, "Windows SharePoint Services", "SharePoint Portal Server") & "]"
        ' BringToFront is needed because the scope panels share the same area; visibility alone
        ' does not decide which panel is on top.
        pnlReportMenu.Visible = True
        pnlReportMenu.BringToFront()
        lblWizardDesc.Text = "Step 1 of 1: Select a report"
        lblStepDescription.Text = "Select a report for which you want to collect data."
        GObjInputInfo.ReportName = ""
        GObjInputInfo.TabName = ""
        GObjInputInfo.Input = ""

        '******************************
        'load Report tree view
        '******************************

        LoadAllTabs(Tvw_Reports, False, False)
        ' Gives the tree focus so keyboard selection works at once; each selection then runs
        ' Tv_Reports_AfterSelect.
        Tvw_Reports.Select()
        Exit Sub

L0:
        ' Errors are logged and swallowed, so a failed tree load leaves the form open with
        ' whatever was set up before the failure.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Builds the fields preview for one report tab. The list from clsInfo.GetFields is
    ''' "|"-separated; if it contains any ";", each segment is read as a group name followed by
    ''' ";"-separated fields, otherwise each segment is a plain field. For example
    ''' "General;Title;Url|Security;Owner" gives two lavender groups, General holding Title and Url
    ''' and Security holding Owner, while "Title|Author" gives two top-level nodes.
    ''' </summary>
    Private Sub FillTreeWithFields(ByVal AStrReportName As String, ByVal AStrReportKey As String, ByVal ABlnIsCustom As Boolean, ByVal AStrTabName As String)
        '******************************
        'fill the fields tree with the fields of the selected report tab
        '******************************

        Dim LStrFields() As String
        Dim LStrTempList() As String
        Dim LStrList As String
        Dim LStrExcludedList As String
        Dim i As Integer
        Dim childnode As TreeNode
        Dim j As Integer

        ' The numeric labels below let Err.Erl tell the error handler which step was reached last
        ' when something fails.
        On Error GoTo L0
1:
2:
3:
4:
        ' BeginUpdate holds off repainting while nodes are added; both the normal exit and the
        ' error handler call EndUpdate, so the tree is not left frozen.
        TvFields.BeginUpdate()
5:
        TvFields.Nodes.Clear()
        Cursor.Current = Cursors.WaitCursor
6:
        ' ABlnIsCustom is passed through from Tv_Reports_AfterSelect, where it is True when the
        ' report sits under the second root node.
        LStrList = ARKSPSupport.clsInfo.GetFields(GObjGlobal, AStrReportName, ABlnIsCustom, AStrTabName, GStrFilterDBName)
7:
        ' First, remove the excluded fields for this list
        LStrExcludedList = ARKSPSupport.clsInfo.GetExcludedFields(AStrReportKey, AStrTabName)
8:
        ' Excluded fields arrive comma-separated and are removed by plain substring replacement
        ' over the whole field string. Removing "Author" from "Title|Author" leaves "Title|", and
        ' the empty segment this creates is dropped by the Trim checks below.
        If LStrExcludedList <> "" Then
9:
            LStrTempList = Split(LStrExcludedList, ",")
10:
            For j = 0 To UBound(LStrTempList)
11:
                ' Replace swaps every occurrence, so an excluded name is taken out wherever it
                ' appears in the string, not only where it forms a whole segment.
                LStrList = Replace(LStrList, LStrTempList(j), "")
12:
            Next
13:
        End If
14:
        ' The layout is decided once for the whole string: a single ";" anywhere switches every
        ' segment to the group layout.
        If InStr(LStrList, ";") > 0 Then
            ' Child nodes need to be added
15:
            LStrFields = Split(LStrList, "|")
16:
            For j = 0 To UBound(LStrFields)
17:
                ' Element 0 is the group name and is added without an emptiness check; the
                ' remaining elements are its fields.
                LStrTempList = Split(LStrFields(j), ";")
18:
                ' Add the parent node first
                childnode = TvFields.Nodes.Add(LStrTempList(0))
19:
                ' Make it lavender
                childnode.BackColor = Color.Lavender
20:
                ' Starting at 1 skips the group name; a segment without ";" has UBound 0, so its
                ' group gets no children.
                For i = 1 To UBound(LStrTempList)
21:
                    ' Blank entries, such as those left by removed excluded fields or a trailing
                    ' ";", are skipped.
                    If Trim(LStrTempList(i)) <> "" Then
                        childnode.Nodes.Add(LStrTempList(i))
                    End If
22:
                Next
23:
                childnode.Expand()
24:
            Next
25:
        Else
26:
            ' No child nodes, just parent nodes
            LStrTempList = Split(LStrList, "|")
27:
            ' An empty field string splits into one empty element, which the Trim check skips, so
            ' the tree simply stays empty.
            For i = 0 To UBound(LStrTempList)
28:
                If Trim(LStrTempList(i)) <> "" Then
                    TvFields.Nodes.Add(LStrTempList(i))
                End If
29:
            Next
30:
        End If
31:
        ' ExpandAll opens every group, so all fields are visible without clicking.
        TvFields.ExpandAll()

        TvFields.EndUpdate()
        Cursor.Current = Cursors.Default

        Exit Sub

L0:
        ' LockWindowUpdate(0) releases the redraw lock that Tv_Reports_AfterSelect takes before
        ' calling this method, so the form repaints even though the error is swallowed here and
        ' the caller carries on.
        LockWindowUpdate(0)
        TvFields.EndUpdate()
        Cursor.Current = Cursors.Default
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Fills the URL combo of one report category with every Path stored in tblUrls under that
    ''' category key. Only strReportKey chooses the combo and filters the query; AStrReport is used
    ''' only as context in the error log. cmdNext_Click calls this at the end of its scope-page
    ''' branch, after the category's panel has been shown.
    ''' </summary>
    Private Sub LoadSavedUrls(ByVal AStrReport As String, ByVal strReportKey As String)
        ': Retrieves urls for the specified report
        'param[in]: AStrReport - report name
        'param[in]: strReportKey - report category key
        'return: none

        Dim LCmbBox As System.Windows.Forms.ComboBox
        Dim LObjConn As Object

        Dim LARst As Object

        On Error GoTo L0

        'select the combo box of the report category
        If strReportKey = "VIRTUALSERVER" Then
            ' A key other than the three handled here leaves LCmbBox as Nothing, so the Clear call
            ' raises and the handler logs the error without touching any combo.
            LCmbBox = cmbVirtualServer
        ElseIf strReportKey = "SITE" Then
            LCmbBox = cmbSiteURL
        ElseIf strReportKey = "LIST" Then
            LCmbBox = cmbListURL
        End If
1:
        'clear combo box
        LCmbBox.Items.Clear()
2:
        ' With Option Strict Off the connection and recordset are used late-bound as Object, so
        ' Eof, Fields, MoveNext and Close are resolved at run time.
        LObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)
3:
        ' The key is passed through GObjGlobal.Quotes before it is placed into the SQL text.
        LARst = GObjGlobal.OpenQuery( _
            "Select * from tblUrls Where [ReportName]=" & _
                GObjGlobal.Quotes(strReportKey), LObjConn)

        ' When the query returns Nothing, the combo stays empty and only the connection is closed.
        If Not LARst Is Nothing Then
4:
            ' Each matching row adds one item in recordset order, so the first stored path becomes
            ' index 0, which cmdNext_Click selects on later visits to a scope page.
            Do While LARst.Eof = False
5:
                LCmbBox.Items.Add(LARst.Fields("Path").value)
6:
                LARst.MoveNext()
            Loop
7:
            LARst.Close()
8:
            LObjConn.Close()

        Else
            CloseQuietly(LObjConn)
        End If
9:
        ' Both references are dropped on the normal path; the error path closes them with
        ' CloseQuietly instead, because either may be only partly opened.
        LARst = Nothing
10:
        LObjConn = Nothing

        Exit Sub

L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrReport)
        CloseQuietly(LARst)
        CloseQuietly(LObjConn)
    End Sub

    ''' <summary>
    ''' Records a URL in tblUrls under a report key unless the same key and path pair already
    ''' exists, so this method never adds a duplicate pair. cmdNext_Click passes
    ''' GObjInputInfo.SrcReportName as AStrReport, which is the same category key LoadSavedUrls
    ''' filters on, so a saved URL appears in that category's combo next time.
    ''' </summary>
    Private Sub SaveUrl(ByVal AStrReport As String, ByVal AStrPath As String)
        '******************************
        'store the url for the report if it is not stored yet
        '******************************

        Dim LObjConn As Object

        Dim LARst As Object

        On Error GoTo L0
1:
        'get db connection
        LObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)

        If Not LObjConn Is Nothing Then
2:
            'open recordset
            LARst = GObjGlobal.OpenQuery( _
                "Select * from tblUrls Where [ReportName]=" & GObjGlobal.Quotes(AStrReport) & " And [Path]=" & GObjGlobal.Quotes(AStrPath), LObjConn)

            If Not LARst Is Nothing Then
3:
                ' Eof right after opening means no row matched, so a new row is added; an existing
                ' match is left unchanged.
                If LARst.Eof = True Then
4:
                    LARst.AddNew()
5:
                    LARst.Fields("ReportName") = AStrReport
6:
                    LARst.Fields("Path") = AStrPath
7:
                    LARst.Update()

                End If
8:
                LARst.Close()

            End If
9:
            'close connection
            LObjConn.Close()

        End If
10:
        LARst = Nothing
11:
        LObjConn = Nothing

        Exit Sub

L0:
        ' A failed open or update is logged and both objects are closed quietly; the caller is not
        ' told, so a Finish carries on even when the URL was not saved.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrReport)
        CloseQuietly(LARst)
        CloseQuietly(LObjConn)
    End Sub

    ''' <summary>
    ''' Cancelling the collapse of root nodes keeps the top-level groups always open; only report
    ''' nodes can be collapsed.
    ''' </summary>
    Private Sub Tvw_Reports_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Tvw_Reports.BeforeCollapse

        If e.Node.Parent Is Nothing Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' The report tree has three levels: group roots whose Tag holds a description, report nodes
    ''' whose Tag holds the category key, and tab nodes. Only a tab node enables cmdNext; it also
    ''' fills the fields preview, chooses Next or Finish, and copies the choice into GObjInputInfo
    ''' and the form fields that cmdNext_Click reads.
    ''' </summary>
    Private Sub Tv_Reports_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Tvw_Reports.AfterSelect
        '******************************
        'display report description on lblDescription
        '******************************

        Dim LBoolIsCustom As Boolean
        Dim LStrReportName As String

        On Error GoTo L0

        ' Redrawing of the whole form is locked while panels are resized and the tree is refilled;
        ' every exit path below, including the error handler, releases it with
        ' LockWindowUpdate(0).
        LockWindowUpdate(Me.Handle.ToInt32)
        TvFields.Nodes.Clear()

        LStrReportName = ""

        'write report description into label description
        If e.Node.Parent Is Nothing Then
            ' A root node is a group: its Tag is shown directly as the description and the fields
            ' panel is hidden, so the description fills the page.
            cmdNext.Enabled = False
            lblWizardDesc.Text = "Step 1 of 2: Select a report"
            lblStepDescription.Text = "Select a report for which you want to collect data."
            lblDescription.Text = e.Node.Tag
            PanelFields.Visible = False
            PanelDescription.Dock = DockStyle.Fill
            PanelSeperater.Visible = False
            LockWindowUpdate(0)
            Exit Sub
        End If
        ' Nodes.Item(1) is the second root, which holds the custom reports. For a report node its
        ' parent is tested and for a tab node its grandparent, so both levels get the same custom
        ' flag.
        If IsNothing(e.Node.Parent.Parent) = True Then
            LBoolIsCustom = e.Node.Parent Is Tvw_Reports.Nodes.Item(1)
        Else
            LBoolIsCustom = e.Node.Parent.Parent Is Tvw_Reports.Nodes.Item(1)
        End If

        ' A report node, one level below a root, shows the report description and, like a group,
        ' cannot be finished.
        If e.Node.Parent.Parent Is Nothing Then
            cmdNext.Enabled = False
            lblWizardDesc.Text = "Step 1 of 2: Select a report"
            lblStepDescription.Text = "Select a report for which you want to collect data."
            lblDescription.Text = ARKSPSupport.clsInfo.GetReportDescription(GObjGlobal, e.Node.Text, LBoolIsCustom, GStrFilterDBName)
            PanelFields.Visible = False
            PanelDescription.Dock = DockStyle.Fill
            PanelSeperater.Visible = False
            LockWindowUpdate(0)
            Exit Sub
        End If

        ' From here on the node is a tab: its parent's Tag is the category key and its parent's
        ' Text is the report name.
        cmdNext.Enabled = True
        lblDescription.Text = ARKSPSupport.clsInfo.GetTabDescription(e.Node.Parent.Tag, e.Node.Text)
        PanelFields.Visible = True
        PanelDescription.Dock = DockStyle.Top
        PanelSeperater.Visible = True

        LStrReportName = e.Node.Parent.Tag
        TvFields.Nodes.Clear()
        TvFields.Nodes.Add("Loading fields...")
        SetStatus("Loading fields")
        ' The category key goes in as the report key, which FillTreeWithFields uses to look up the
        ' excluded fields of this tab.
        FillTreeWithFields(e.Node.Parent.Text, LStrReportName, LBoolIsCustom, e.Node.Text)
        ClearStatus()
        'Site and list reports, and some virtual server reports, require the selection of a report scope
        If LStrReportName = "SITE" Or LStrReportName = "LIST" Then
            lblWizardDesc.Text = "Step 1 of 2: Select a report"
            lblStepDescription.Text = "Select a report for which you want to collect data."
            cmdNext.Text = "&Next >"
            cmdNext.Enabled = True
        ElseIf LStrReportName = "VIRTUALSERVER" Then
            ' Only these three virtual server tabs get a scope page; GBIsScopeRequiredForVS
            ' records this so that cmdNext_Click validates cmbVirtualServer only for them.
            If (e.Node.Text = "Site Collection Summary" OrElse e.Node.Text = "Disk Quota Limits and Usage" OrElse e.Node.Text = "Page Visits") Then
                lblWizardDesc.Text = "Step 1 of 2: Select a report"
                lblStepDescription.Text = "Select a report for which you want to collect data."
                cmdNext.Text = "&Next >"
                cmdNext.Enabled = True
                GBIsScopeRequiredForVS = True
            Else
                lblWizardDesc.Text = "Step 1 of 1: Select a report"
                lblStepDescription.Text = "Select a report for which you want to collect data."
                cmdNext.Text = "&Finish"
                GBIsScopeRequiredForVS = False
            End If
        Else
            ' Any other category, such as "SSO" or "PORTAL", is a one-step wizard that finishes
            ' straight from the menu page.
            lblWizardDesc.Text = "Step 1 of 1: Select a report"
            cmdNext.Text = "&Finish"
        End If

        GObjInputInfo.SrcReportName = LStrReportName
        GObjInputInfo.ReportName = e.Node.Parent.Text
        ' The "(Site only)" and "(Library only)" suffixes are stripped from the tab name and
        ' turned into flags. For example, "Web Pages (Site only)" gives TabName "Web Pages" with
        ' blnExcludeArea True, and "Version History (Library only)" gives TabName "Version
        ' History" with blnIsLibrary True.
        GObjInputInfo.TabName = e.Node.Text.Replace(" (Site only)", "").Replace(" (Library only)", "")
        GObjInputInfo.blnExcludeArea = InStr(e.Node.Text, " (Site only)") <> 0
        GObjInputInfo.blnIsLibrary = InStr(e.Node.Text, "(Library only)") <> 0
        strReport = e.Node.Text
        ' strReportCategory is updated only here, on tab nodes, so selecting a group or report
        ' node afterwards keeps the last tab's category.
        strReportCategory = LStrReportName
        LockWindowUpdate(0)
        Exit Sub
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' The button caption selects one of two modes. On Finish it validates the scope and URL for
    ''' the selected category, stores them in the shared globals, saves the URL and sets
    ''' DialogResult to OK; every failed check shows a message and exits with the dialog still open.
    ''' Otherwise it shows the scope panel for strReportCategory, restores earlier choices from the
    ''' globals, loads saved URLs and turns the button into Finish.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        '******************************
        'The event triggers when the cmdNext button is clicked
        'On Finish the selected scope and URL are validated and stored,
        'otherwise the scope page of the selected report category is displayed
        '******************************
        Dim LStrSiteUrl As String
        Dim LStrListUrl As String
        Dim LStrListType As String
        Dim LBlnIsList As Boolean
        Dim LStrValidUrl As String
        Dim LIntLngTop As IntPtr
        Dim LBlnFinish As Boolean


        ' The numbered labels feed Err.Erl for the log; the handler at L3 treats the Finish path
        ' and the scope-page path differently.
        On Error GoTo L3
1:
        ' SelectedNode is a tab node here, because only tab selection enables cmdNext, so
        ' Parent.Parent is its group root.
        GStrReportType = Tvw_Reports.SelectedNode.Parent.Parent.Text
2:
        GStrTreeViewNode = Tvw_Reports.SelectedNode.Text

        'display report
        If cmdNext.Text = "&Finish" Then
            ' Set before anything that could fail, so the error handler knows to stop instead of
            ' resuming.
            LBlnFinish = True

            MDIform.Status.Panels.Item(0).Width = 0
            MDIform.Status.Panels.Item(1).Width = 0

            'clear all data
            If GObjGlobal.HasData("Select * from tblErrorReport", GStrFilterDBName) Then

                ' HasData is checked first, so Zap runs only when tblErrorReport has rows.
                GObjGlobal.Zap(GStrFilterDBName, "tblErrorReport", "")
            End If
4:
            ' Same custom test as in Tv_Reports_AfterSelect: the report's group is the second
            ' root.
            GObjInputInfo.BlnIsCustom = Tvw_Reports.SelectedNode.Parent.Parent Is Tvw_Reports.Nodes.Item(1)

            'take input from the radio button which specifies the scope
            Select Case GObjInputInfo.SrcReportName
                'Portal
                Case "SSO", "PORTAL", "VIRTUALSERVER"

                    ' For SSO the report is refused up front when clsInfo says Single Sign-On is
                    ' not configured.
                    If GObjInputInfo.SrcReportName = "SSO" Then
                        If Not ARKSPSupport.clsInfo.IsSingleSignOnConfigured Then
                            MessageBox.Show("Single Sign-On is not configured.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            'Status clear
                            ClearStatus()
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End If

                    ' Input is cleared first, so portal, SSO and all-virtual-server runs carry no
                    ' URL left over from an earlier run.
                    GObjInputInfo.Input = ""

                    If GObjInputInfo.SrcReportName = "VIRTUALSERVER" Then
                        ' cmbVirtualServer.Enabled is True only while optSelectVirtualServer is
                        ' checked (see optVS_CheckedChanged), so with all virtual servers chosen
                        ' no URL is validated or saved and Input stays "".
                        If GBIsScopeRequiredForVS And cmbVirtualServer.Enabled = True Then
                            If Trim(cmbVirtualServer.Text) = "" Then
                                MessageBox.Show("Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                            ' The trimmed text is checked against SharePoint before it is stored,
                            ' so GStrUrl here only receives a URL that passed IsURLVirtualServer.
                            If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, Trim(cmbVirtualServer.Text)) Then
                                MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(Trim(cmbVirtualServer.Text)) & ". Please ensure the following:" & Chr(13) & Chr(10) & Chr(9) & " - URL is a valid virtual server URL." & Chr(13) & Chr(10) & Chr(9) & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            GObjInputInfo.Input = CStr(IIf(cmbVirtualServer.Enabled, Trim(cmbVirtualServer.Text), ""))
                            GStrUrl = Trim(cmbVirtualServer.Text)
                            SaveUrl(GObjInputInfo.SrcReportName, GStrUrl)
                        End If
                        ' The radio choice is kept so the virtual server scope page reselects it
                        ' next time.
                        GBAllVirtualServer = optAllVirtualServers.Checked
                    End If

                    ClearStatus()
                    Cursor.Current = Cursors.Default

                ' The three site radio buttons map onto three globals, exactly one of which ends
                ' True; if none is checked, the globals keep their previous values.
                Case "SITE"
                    'take input from the radio button which specifies the scope
                    If optAllSitesinVirtualServer.Checked = True Then
                        GBlnIsVS = True
                        GBlnSubSites = False
                        GBlnConnectedOnly = False
                    ElseIf optConnectedSiteOnly.Checked = True Then
                        GBlnIsVS = False
                        GBlnSubSites = False
                        GBlnConnectedOnly = True
                    ElseIf optConnectedandSubSites.Checked = True Then
                        GBlnIsVS = False
                        GBlnSubSites = True
                        GBlnConnectedOnly = False
                    End If


                    GObjInputInfo.blnIsList = False
5:
                    ' Recomputed from the selected node, giving the same value
                    ' Tv_Reports_AfterSelect set.
                    GObjInputInfo.blnExcludeArea = (InStr(Tvw_Reports.SelectedNode.Text, " (Site only)") <> 0)
6:
                    Cursor.Current = Cursors.WaitCursor

                    ' An empty or blank URL is rejected before any network check runs.
                    If Trim(cmbSiteURL.Text) = "" Then
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        MessageBox.Show("Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
7:
                    LStrSiteUrl = CStr(IIf(cmbSiteURL.Text.EndsWith("/"), Mid(cmbSiteURL.Text, 1, cmbSiteURL.Text.Length - 1), cmbSiteURL.Text))

                    If LCase(LStrSiteUrl).StartsWith("http://") = False And LCase(LStrSiteUrl).StartsWith("https://") = False Then
                        MessageBox.Show(GObjGlobal.Quotes(LStrSiteUrl) & " may not be a valid site URL. Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
8:
                    'check virtual server before checking site url validity
                    If optAllSitesinVirtualServer.Checked Then
19:
                        ' With all sites in the virtual server, the URL must name a virtual
                        ' server, so that check runs first and a failure stops before the site
                        ' checks.
                        If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, LStrSiteUrl) Then
20:
                            MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(cmbSiteURL.Text) & ". Please ensure the following:" & Chr(13) & Chr(10) & Chr(9) & " - URL is a valid virtual server URL." & Chr(13) & Chr(10) & Chr(9) & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
21:
                            ClearStatus()
22:
                            Cursor.Current = Cursors.Default
23:
                            Exit Sub
24:
                        End If
25:
                    End If

                    ' A False from URLCheck stops the Finish here without any message from this
                    ' method.
                    If URLCheck(LStrSiteUrl) = False Then
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
10:
                    End If

                    ' IsValidUrl signals success with an empty string; any non-empty result is
                    ' treated as an invalid site.
                    LStrValidUrl = ARKSPSupport.clsInfo.IsValidUrl(GObjGlobal, LStrSiteUrl)
                    If LStrValidUrl <> "" Then
                        MessageBox.Show(GObjGlobal.Quotes(LStrSiteUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
11:
                    ' Only on SharePoint Portal Server: three site-only tabs refuse a URL that is
                    ' an area or the portal, unless modFunctions.GBlnIsVS is set.
                    If GBlnIsWSS = False Then
12:
                        If Tvw_Reports.SelectedNode.Text = "Cross-site Groups (Site only)" Or Tvw_Reports.SelectedNode.Text = "List Users (Site only)" Or Tvw_Reports.SelectedNode.Text = "Web Pages (Site only)" Then
13:
                            If (modFunctions.IsArea(LStrSiteUrl) Or modFunctions.IsPortal(LStrSiteUrl)) And Not modFunctions.GBlnIsVS Then
14:
                                MessageBox.Show(GObjGlobal.Quotes(Tvw_Reports.SelectedNode.Text) & " is applicable only for site. " & GObjGlobal.Quotes(LStrSiteUrl) & " is not a valid site url. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
16:
                                ClearStatus()
15:
                                Cursor.Current = Cursors.Default
17:
                                Exit Sub
18:
                            End If
                        End If
                    End If
                    ' GStrUrl takes the combo text as typed, trailing slash included, not the
                    ' trimmed LStrSiteUrl used for validation; SaveUrl stores that same text.
                    GStrUrl = cmbSiteURL.Text
                    SaveUrl(GObjInputInfo.SrcReportName, GStrUrl)
                    ClearStatus()
                    Cursor.Current = Cursors.Default
                ' "List Templates" is scoped like a site report, through pnlSiteScope and
                ' cmbSiteURL; every other list report uses the list radios and cmbListURL.
                Case "LIST"
                    'take input from the radio button which specifies the scope
                    LStrListType = Tvw_Reports.SelectedNode.Text
                    Select Case Tvw_Reports.SelectedNode.Text
                        Case "List Templates"
                            ' List Templates uses none of the list scopes, so all three list scope
                            ' flags are cleared.
                            GBTopLevelSite = True
                            GBIsConnectedList = False
                            GBIsListInConnectedSiteOnly = False
                            GBIsListInConnectedSiteAndSubsites = False
                            LStrListUrl = cmbSiteURL.Text
                        Case Else
                            ' As with sites, exactly one flag ends True; if no list radio is
                            ' checked, all keep their old values.
                            If optConnectedListOnly.Checked = True Then
                                GBIsConnectedList = True
                                GBIsListInConnectedSiteOnly = False
                                GBIsListInConnectedSiteAndSubsites = False
                            ElseIf optAllListsintheConnectedSite.Checked = True Then
                                GBIsConnectedList = False
                                GBIsListInConnectedSiteOnly = True
                                GBIsListInConnectedSiteAndSubsites = False
                            ElseIf optAllListsinConnectedandSubSites.Checked = True Then
                                GBIsConnectedList = False
                                GBIsListInConnectedSiteOnly = False
                                GBIsListInConnectedSiteAndSubsites = True
                            End If
                            LStrListUrl = cmbListURL.Text
                    End Select

                    GObjInputInfo.blnIsList = True
                    ' ListType is "" whenever the type combo is disabled, as it is for the
                    ' connected-list-only scope and for the reports excluded from list types.
                    GObjInputInfo.ListType = IIf(cmbListTypes.Enabled, cmbListTypes.Text, "")

                    Cursor.Current = Cursors.WaitCursor

                    If Trim(LStrListUrl) = "" Then
                        MessageBox.Show("Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    'check if url starts with http:// or https://
                    If LCase(LStrListUrl).StartsWith("http://") = False And LCase(LStrListUrl).StartsWith("https://") = False Then
                        MessageBox.Show(GObjGlobal.Quotes(LStrListUrl) & " may not be a valid URL. Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    ' An enabled but empty type combo is refused; the URL handlers normally put
                    ' "All" in it as soon as a URL is entered.
                    If cmbListTypes.Enabled = True And cmbListTypes.Text = "" Then
                        MessageBox.Show("Please choose a List type.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ClearStatus()
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    ' In the list category, pnlSiteScope is visible only for List Templates, where
                    ' the scope page forced all sites in the virtual server, so this path
                    ' validates a virtual server URL.
                    If pnlSiteScope.Visible Then
                        If optAllSitesinVirtualServer.Checked = True Then
                            'check virtual server before checking templates url validity

                            If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, LStrListUrl) Then
                                MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(LStrListUrl) & ". Please ensure the following:" & Chr(13) & Chr(10) & Chr(9) & " - URL is a valid virtual server URL." & Chr(13) & Chr(10) & Chr(9) & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            GObjInputInfo.Input = "S" & IIf(LStrListUrl.EndsWith("/"), Mid(LStrListUrl, 1, LStrListUrl.Length - 1), LStrListUrl)
                        End If

                    Else
                        ' For a single list, the URL itself is checked with CheckForList; the
                        ' site-level checks below apply only when lists of a whole site are
                        ' reported.
                        If optConnectedListOnly.Checked Then
                            LStrSiteUrl = CStr(IIf(LStrListUrl.EndsWith("/"), Mid(LStrListUrl, 1, LStrListUrl.Length - 1), LStrListUrl))
                            ' Validate list for connected List only
                            If Not CheckForList(LStrSiteUrl, "") Then
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If
                        Else
                            If URLCheck(LStrListUrl) = False Then
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            ' Validate site url
                            LStrValidUrl = ARKSPSupport.clsInfo.IsValidUrl(GObjGlobal, LStrListUrl)
                            If LStrValidUrl <> "" Then
                                MessageBox.Show(GObjGlobal.Quotes(LStrListUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ClearStatus()
                                Cursor.Current = Cursors.Default
                                Exit Sub
                            End If

                            ' As for site reports, on Portal Server a "(Site only)" list tab
                            ' refuses area and portal URLs, here without the GBlnIsVS exception.
                            If GBlnIsWSS = False Then
                                If LStrListType.EndsWith("(Site only)") Then
                                    If modFunctions.IsArea(LStrListUrl) Or modFunctions.IsPortal(LStrListUrl) Then
                                        MessageBox.Show(GObjGlobal.Quotes(LStrListType) & " is applicable only for site. " & GObjGlobal.Quotes(LStrListUrl) & " is not a valid site url. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        ClearStatus()
                                        Cursor.Current = Cursors.Default
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The URL as typed is kept in GStrUrl and saved under the category key.
                    GStrUrl = LStrListUrl

                    SaveUrl(GObjInputInfo.SrcReportName, GStrUrl)

                    ClearStatus()

                    Cursor.Current = Cursors.Default

            End Select

            ' Setting DialogResult closes the form when it was opened with ShowDialog.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Else
            '******************************
            'check the Report Category
            'and display the scope page of the report
            '******************************
            grpSep1.Visible = True

            ' Only SITE, LIST and VIRTUALSERVER have a scope panel; any other category passes the
            ' Select below with no panel change.
            lblWizardDesc.Text = "Step 2 of 2: Select report scope"
            lblStepDescription.Text = "Select a scope option and specify URL."

            Select Case strReportCategory

                Case "SITE"
                    pnlReportMenu.Visible = False
                    pnlVirtualServerScope.Visible = False
                    pnlSiteScope.Visible = True
                    pnlLibrary.Visible = False
                    pnlSiteScope.BringToFront()
                    'capture report name
                    lblSiteReportName.Text = Tvw_Reports.SelectedNode.Text

                    ' Site Templates can only be gathered across a whole virtual server, so the
                    ' other two scopes are disabled.
                    If lblSiteReportName.Text = "Site Templates" Then
                        optConnectedSiteOnly.Enabled = False
                        optConnectedandSubSites.Enabled = False
                        optAllSitesinVirtualServer.Checked = True
                        optAllSitesinVirtualServer.Focus()
                    Else
                        optConnectedSiteOnly.Enabled = True
                        optConnectedandSubSites.Enabled = True

                        ' Otherwise the scope chosen on the last Finish is reselected from the
                        ' globals the SITE Finish branch sets.
                        If GBlnSubSites Then
                            optConnectedandSubSites.Checked = True
                            optConnectedandSubSites.Focus()
                        ElseIf GBlnConnectedOnly Then

                            optConnectedSiteOnly.Checked = True
                            optConnectedSiteOnly.Focus()
                        Else
                            optAllSitesinVirtualServer.Checked = True
                            optAllSitesinVirtualServer.Focus()
                        End If
                    End If

                    ' These items are the ones loaded on an earlier visit; LoadSavedUrls refills
                    ' the combo at the end of this branch. The text is then set to GStrUrl, which
                    ' cmdBack_Click and the Finish path keep up to date.
                    If cmbSiteURL.Items.Count > 0 Then
                        cmbSiteURL.SelectedIndex = 0
                    End If
                    cmbSiteURL.Text = GStrUrl

                Case "LIST"
                    ' The list page switches several panels and many controls, so redrawing is
                    ' locked here and released at the end of this case.
                    LIntLngTop = Me.Handle
                    LockWindowUpdate(LIntLngTop.ToInt32)

                    pnlReportMenu.Visible = False
                    pnlVirtualServerScope.Visible = False

                    ' lblListReportName is set before any call to cmdListTypes_Click below, which
                    ' filters templates by it.
                    If Tvw_Reports.SelectedNode.Text = "List Templates" Then
                        pnlSiteScope.Visible = True
                        pnlLibrary.Visible = False
                        pnlSiteScope.BringToFront()
                        'capture report name
                        lblSiteReportName.Text = Tvw_Reports.SelectedNode.Text
                    Else
                        pnlSiteScope.Visible = False
                        pnlLibrary.Visible = True
                        pnlLibrary.BringToFront()
                        'capture report name
                        lblListReportName.Text = Tvw_Reports.SelectedNode.Text
                    End If

                    LBlnIsList = False

                    If Tvw_Reports.SelectedNode.Text = "List Templates" Then
                        optAllSitesinVirtualServer.Enabled = True
                        optAllSitesinVirtualServer.Checked = True
                        optAllSitesinVirtualServer.Focus()

                        optConnectedSiteOnly.Enabled = False
                        optConnectedandSubSites.Enabled = False

                    ElseIf Tvw_Reports.SelectedNode.Text = "Unused Lists" Or Tvw_Reports.SelectedNode.Text = "Stale Lists" Or Tvw_Reports.SelectedNode.Text = "Top List Size" Or Tvw_Reports.SelectedNode.Text = "Top List Items" Or Tvw_Reports.SelectedNode.Text = "Date Last Modified" Then
                        ' These reports cover many lists, so the single-list scope is disabled and
                        ' the previous multi-list choice is restored, defaulting to the connected
                        ' site.
                        optConnectedListOnly.Enabled = False
                        optAllListsinConnectedandSubSites.Enabled = True
                        optAllListsintheConnectedSite.Enabled = True
                        If GBIsListInConnectedSiteAndSubsites Then
                            optAllListsinConnectedandSubSites.Checked = True
                            optAllListsinConnectedandSubSites.Focus()
                        Else
                            optAllListsintheConnectedSite.Checked = True
                            optAllListsintheConnectedSite.Focus()
                        End If
                        If cmbListURL.Text <> "" Then
                            lblListType.Enabled = True
                            cmbListTypes.Enabled = True
                            cmdListTypes.Enabled = True
                        End If
                    ElseIf Tvw_Reports.SelectedNode.Text = "Newly Added Items" Or Tvw_Reports.SelectedNode.Text = "Last Modified Items" Or Tvw_Reports.SelectedNode.Text = "Version History (Library only)" Then
                        ' These reports work on a single list, so only that scope is allowed and
                        ' list types are switched off.
                        optConnectedListOnly.Enabled = True
                        optConnectedListOnly.Checked = True
                        optConnectedListOnly.Focus()

                        optAllListsintheConnectedSite.Enabled = False
                        optAllListsinConnectedandSubSites.Enabled = False
                        lblListType.Enabled = False
                        cmbListTypes.Enabled = False
                        cmdListTypes.Enabled = False
                    Else
                        optConnectedListOnly.Enabled = True
                        optAllListsintheConnectedSite.Enabled = True
                        optAllListsinConnectedandSubSites.Enabled = True
                        ' List types are offered only once a URL is present and only for reports
                        ' other than the three named, the same rule that optList_CheckedChanged
                        ' and cmbListURL_TextChanged apply.
                        If cmbListURL.Text <> "" _
                            And lblListReportName.Text <> "List Visits" _
                            And lblListReportName.Text <> "List Hits Summary" _
                            And lblListReportName.Text <> "Last Deleted Items (Library only)" Then
                            lblListType.Enabled = True
                            cmbListTypes.Enabled = True
                            cmdListTypes.Enabled = True
                        Else
                            lblListType.Enabled = False
                            cmbListTypes.Enabled = False
                            cmdListTypes.Enabled = False
                        End If

                        ' The previous scope is restored from the globals; connected list only is
                        ' the fallback, and it disables list types.
                        If GBIsListInConnectedSiteAndSubsites Then
                            optAllListsinConnectedandSubSites.Checked = True
                            optAllListsinConnectedandSubSites.Focus()
                        ElseIf GBIsListInConnectedSiteOnly Then
                            optAllListsintheConnectedSite.Checked = True
                            optAllListsintheConnectedSite.Focus()
                        Else
                            optConnectedListOnly.Checked = True
                            optConnectedListOnly.Focus()
                            lblListType.Enabled = False
                            cmbListTypes.Enabled = False
                            cmdListTypes.Enabled = False
                        End If
                    End If

                    ' Refresh the list types when switching between library and other reports
                    If Not strReportName.EndsWith("(Library only)") Then
                        ' cmdListTypes_Click offers only document and picture libraries for
                        ' "(Library only)" reports, so types already loaded are refetched when
                        ' moving into or out of a library-only report. For example, going from
                        ' "Stale Lists" to a library-only report refetches them, provided the type
                        ' combo is enabled and not empty.
                        If Tvw_Reports.SelectedNode.Text.EndsWith("(Library only)") Then
                            If cmbListTypes.Enabled And cmbListTypes.Items.Count > 0 Then
                                cmdListTypes_Click(Nothing, New System.EventArgs)
                                LBlnIsList = True
                            End If
                        End If
                    ElseIf strReportName.EndsWith("(Library only)") Then
                        If Not Tvw_Reports.SelectedNode.Text.EndsWith("(Library only)") Then
                            If cmbListTypes.Enabled And cmbListTypes.Items.Count > 0 Then
                                cmdListTypes_Click(Nothing, New System.EventArgs)
                                LBlnIsList = True
                            End If
                        End If
                    End If

                    ' When no library refresh happened, moving to or from "List General Settings"
                    ' also refetches the types.
                    If Not LBlnIsList Then
                        If strReportName = "List General Settings" Then
                            If Not Tvw_Reports.SelectedNode.Text.EndsWith("List General Settings") Then
                                If cmbListTypes.Enabled And cmbListTypes.Items.Count > 0 Then
                                    cmdListTypes_Click(Nothing, New System.EventArgs)
                                End If
                            End If
                        Else
                            If strReportName <> "List General Settings" Then
                                If Tvw_Reports.SelectedNode.Text.EndsWith("List General Settings") Then
                                    If cmbListTypes.Enabled And cmbListTypes.Items.Count > 0 Then
                                        cmdListTypes_Click(Nothing, New System.EventArgs)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Stored only after the comparisons above, so the next visit compares against
                    ' this report.
                    strReportName = Tvw_Reports.SelectedNode.Text
                    If strReportName = "List Templates" Then
                        If cmbSiteURL.Items.Count > 0 Then
                            cmbSiteURL.SelectedIndex = 0
                        End If
                        cmbSiteURL.Text = GStrUrl
                    Else
                        If cmbListURL.Items.Count > 0 Then
                            cmbListURL.SelectedIndex = 0
                        End If
                        cmbListURL.Text = GStrUrl
                    End If
                    LockWindowUpdate(0)

                ' The virtual server page reselects the all-or-one choice saved in
                ' GBAllVirtualServer.
                Case "VIRTUALSERVER"
                    pnlReportMenu.Visible = False
                    pnlVirtualServerScope.Visible = True
                    If GBAllVirtualServer Then
                        optAllVirtualServers.Checked = True
                        optAllVirtualServers.Focus()
                    Else
                        optSelectVirtualServer.Checked = True
                        optSelectVirtualServer.Focus()
                    End If
                    pnlSiteScope.Visible = False
                    pnlLibrary.Visible = False
                    pnlVirtualServerScope.BringToFront()
                    lblVirtualServerReportName.Text = Tvw_Reports.SelectedNode.Text

                    If cmbVirtualServer.Items.Count > 0 Then
                        cmbVirtualServer.SelectedIndex = 0
                    End If
                    cmbVirtualServer.Text = GStrUrl

            End Select

            ' Runs after the panel switch, so the combo that gets reloaded is the one for the
            ' category just shown.
            LoadSavedUrls(GStrTreeViewNode, GObjInputInfo.SrcReportName)

            ' The next click takes the Finish branch; cmdBack_Click sets the caption back.
            cmdNext.Text = "&Finish"

            cmdBack.Enabled = True

        End If

        ' Reached only when the click completes; early exits after failed checks leave
        ' GStrReportCategory unchanged.
        GStrReportCategory = GObjInputInfo.SrcReportName

        Exit Sub
L3:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' After an error is logged on Finish, the method stops and the dialog stays open. On the
        ' scope page path, execution continues with the statement after the failing one.
        If LBlnFinish Then
            ClearStatus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns to the report menu page and copies the URL currently typed on the scope page into
    ''' GStrUrl, so that going forward again restores it.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        '******************************
        'set wizard back button to first wizard page
        '******************************
        lblWizardDesc.Text = "Step 1 of 2: Select a report"
        lblStepDescription.Text = "Select a report for which you want to collect data."
        grpSep1.Visible = False

        pnlReportMenu.Visible = True
        pnlLibrary.Visible = False
        pnlSiteScope.Visible = False
        pnlVirtualServerScope.Visible = False
        pnlReportMenu.BringToFront()
        cmdBack.Enabled = False
        cmdNext.Text = "&Next >"
        If GObjInputInfo.SrcReportName = "VIRTUALSERVER" Then
            GStrUrl = cmbVirtualServer.Text
        ElseIf GObjInputInfo.SrcReportName = "SITE" Then
            GStrUrl = cmbSiteURL.Text
        Else
            ' In the list category, List Templates keeps its URL in cmbSiteURL rather than
            ' cmbListURL.
            If Tvw_Reports.SelectedNode.Text = "List Templates" Then
                GStrUrl = cmbSiteURL.Text
            Else
                GStrUrl = cmbListURL.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three browse handlers work the same way: they set selection-mode flags on the shared
    ''' GObjInputInfo, show frmConnect modally and copy GObjInputInfo.Input into the URL combo only
    ''' when it returns OK. Input is cleared before the dialog, so an older URL cannot be read back
    ''' as this dialog's pick.
    ''' </summary>
    Private Sub cmdBrowseVS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseVS.Click
        '******************************
        'browse virtual server
        '******************************

        Dim LObjFrmConnect As frmConnect

        Cursor.Current = Cursors.WaitCursor

        LObjFrmConnect = New frmConnect

        LObjFrmConnect.MBAllowMultiSelect = False
        ' frmConnect is given a reference to this form through MObjFrmQuickReports.
        LObjFrmConnect.MObjFrmQuickReports = Me

        GObjInputInfo.Input = ""
        GObjInputInfo.blnIsVirtualServer = True
        GObjInputInfo.blnIsList = False
        GObjInputInfo.blnIsSite = False

        If LObjFrmConnect.ShowDialog() = Windows.Forms.DialogResult.OK Then

            cmbVirtualServer.Text = GObjInputInfo.Input

        End If
        ' Disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        LObjFrmConnect.Dispose()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdBrowseSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseSite.Click
        '******************************
        'browse site
        '******************************

        Dim LObjFrmConnect As frmConnect

        Cursor.Current = Cursors.WaitCursor

        LObjFrmConnect = New frmConnect

        LObjFrmConnect.MObjFrmQuickReports = Me

        LObjFrmConnect.MBAllowMultiSelect = False

        GObjInputInfo.Input = ""
        ' List Templates and the all-sites scope ask for a virtual server, and the two connected
        ' scopes ask for a site; with no radio checked, the flags keep their previous values.
        If Tvw_Reports.SelectedNode.Text = "List Templates" Then

            GObjInputInfo.blnIsVirtualServer = True
            GObjInputInfo.blnIsSite = False
            GObjInputInfo.blnIsList = False


        ElseIf optAllSitesinVirtualServer.Checked = True Then

            GObjInputInfo.blnIsVirtualServer = True
            GObjInputInfo.blnIsSite = False
            GObjInputInfo.blnIsList = False


        ElseIf optConnectedandSubSites.Checked = True Or optConnectedSiteOnly.Checked = True Then
            GObjInputInfo.blnIsVirtualServer = False
            GObjInputInfo.blnIsSite = True
            GObjInputInfo.blnIsList = False
        End If

        If LObjFrmConnect.ShowDialog() = Windows.Forms.DialogResult.OK Then
            cmbSiteURL.Text = GObjInputInfo.Input
        End If
        LObjFrmConnect.Dispose()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdBrowseList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseList.Click
        '******************************
        'browse list
        '******************************

        Dim LObjFrmConnect As frmConnect

        Cursor.Current = Cursors.WaitCursor

        LObjFrmConnect = New frmConnect

        LObjFrmConnect.MObjFrmQuickReports = Me

        LObjFrmConnect.MBAllowMultiSelect = False

        GObjInputInfo.Input = ""
        GObjInputInfo.blnIsVirtualServer = False
        ' Either all-lists scope needs a site to be picked; otherwise a single list is picked.
        If optAllListsinConnectedandSubSites.Checked = True Or optAllListsintheConnectedSite.Checked = True Then

            GObjInputInfo.blnIsSite = True
            GObjInputInfo.blnIsList = False


        Else

            GObjInputInfo.blnIsSite = False
            GObjInputInfo.blnIsList = True

        End If

        If LObjFrmConnect.ShowDialog() = Windows.Forms.DialogResult.OK Then

            cmbListURL.Text = GObjInputInfo.Input

        End If
        LObjFrmConnect.Dispose()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills cmbListTypes with "All" followed by the template names of the site in cmbListURL, read
    ''' through SPSite and SPWeb. cmdNext_Click also calls it directly, with no sender, when the
    ''' kind of list report changes.
    ''' </summary>
    Private Sub cmdListTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListTypes.Click
        '******************************
        'refresh the cmbListTypes with the list templates of the site
        '******************************

        Dim LObjSite As Microsoft.SharePoint.SPWeb
        Dim LObjSPSite As Microsoft.SharePoint.SPSite
        Dim LArrListTemplates As Microsoft.SharePoint.SPListTemplateCollection
        Dim LObjListTemplate As Microsoft.SharePoint.SPListTemplate

        Dim LStrSiteUrl As String
        Dim LStrValidUrl As String

        ' With Resume Next in the handler, an error is logged and the next statement runs. If the
        ' SPSite constructor fails, LObjSPSite stays Nothing, OpenWeb then fails, LObjSite stays
        ' Nothing and the block below is skipped, leaving the combo empty.
        On Error GoTo L0

        'clear cmbListTypes
        If cmbListTypes.Items.Count > 0 Then
            ' The old items are removed first, so any early exit leaves the combo empty rather
            ' than holding another site's types.
            cmbListTypes.Items.Clear()
        End If

        LStrSiteUrl = cmbListURL.Text
        If LStrSiteUrl = "" Then
            MessageBox.Show("Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Cursor.Current = Cursors.Default
            ClearStatus()
            Exit Sub
        End If
1:
        ' The site is opened before the URL checks, so each failed check below disposes both
        ' objects before leaving.
        LObjSPSite = New Microsoft.SharePoint.SPSite(LStrSiteUrl)
        LObjSite = LObjSPSite.OpenWeb()

        If Not LObjSite Is Nothing Then
            'validate URL
            If LCase(LStrSiteUrl).StartsWith("http://") = False And LCase(LStrSiteUrl).StartsWith("https://") = False Then
                MessageBox.Show(GObjGlobal.Quotes(LStrSiteUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Cursor.Current = Cursors.Default
                ClearStatus()
                LObjSite.Dispose()
                LObjSPSite.Dispose()
                Exit Sub
            End If

            If URLCheck(LStrSiteUrl) = False Then
                Cursor.Current = Cursors.Default
                ClearStatus()
                LObjSite.Dispose()
                LObjSPSite.Dispose()
                Exit Sub
            End If
            LStrValidUrl = ARKSPSupport.clsInfo.IsValidUrl(GObjGlobal, LStrSiteUrl)
            If LStrValidUrl <> "" Then
                MessageBox.Show(GObjGlobal.Quotes(LStrSiteUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cursor.Current = Cursors.Default
                ClearStatus()
                LObjSite.Dispose()
                LObjSPSite.Dispose()
                Exit Sub
            End If
2:
            LArrListTemplates = LObjSite.ListTemplates

            If Not LArrListTemplates Is Nothing Then
3:
                ' "All" goes first and index 0 is selected afterwards, so "All" is the default.
                cmbListTypes.Items.Add("All")
5:
                For Each LObjListTemplate In LArrListTemplates

                    'limit the list choices based on report
                    If lblListReportName.Text.EndsWith("(Library only)") Then
                        ' Library-only reports get only document and picture library templates;
                        ' other reports get every template except the list template, web template
                        ' and web part catalog types.
                        If LObjListTemplate.Type = Microsoft.SharePoint.SPListTemplateType.DocumentLibrary Or LObjListTemplate.Type = Microsoft.SharePoint.SPListTemplateType.PictureLibrary Then
                            cmbListTypes.Items.Add(LObjListTemplate.Name)
                        End If
                    ElseIf LObjListTemplate.Type <> Microsoft.SharePoint.SPListTemplateType.ListTemplateCatalog And LObjListTemplate.Type <> Microsoft.SharePoint.SPListTemplateType.WebTemplateCatalog And LObjListTemplate.Type <> Microsoft.SharePoint.SPListTemplateType.WebPartCatalog Then
                        cmbListTypes.Items.Add(LObjListTemplate.Name)
                    End If
                Next

                cmbListTypes.SelectedIndex = 0
            Else
                ' A Nothing template collection is reported as a rights or URL problem and names
                ' the current Windows user.
                MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(LStrSiteUrl) & ". Ensure the following:" & Chr(13) & Chr(10) & Chr(9) & " - " & GObjGlobal.Quotes(System.Environment.UserDomainName & "\" & System.Environment.UserName) & " has sufficient rights at the virtual server level." & Chr(13) & Chr(10) & Chr(9) & " - " & GObjGlobal.Quotes(LStrSiteUrl) & " is a valid site URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If

            ' SPWeb and SPSite hold unmanaged resources, so both are disposed explicitly;
            ' GC.Collect then forces a full collection.
            LObjSite.Close()
            LObjSite.Dispose()

            LObjSite = Nothing

            GC.Collect()

        End If
        ' LObjSPSite can be Nothing here when its constructor failed and the handler resumed.
        If Not LObjSPSite Is Nothing Then LObjSPSite.Dispose()

        ClearStatus()

        Exit Sub
L0:

        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, LStrSiteUrl)
        Resume Next
    End Sub

    ''' <summary>
    ''' Only the single virtual server choice enables the URL controls; cmdNext_Click reads
    ''' cmbVirtualServer.Enabled to decide whether a URL must be validated.
    ''' </summary>
    Private Sub optVS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectVirtualServer.CheckedChanged, optAllVirtualServers.CheckedChanged
        'The event triggers when the scope option button is changed in case of Server level lists
        If optAllVirtualServers.Checked Then
            lblVirtualServerURL.Enabled = False
            cmbVirtualServer.Enabled = False
            cmdBrowseVS.Enabled = False
            lblExVirtualServer.Enabled = False
        ElseIf optSelectVirtualServer.Checked Then
            lblVirtualServerURL.Enabled = True
            cmbVirtualServer.Enabled = True
            cmdBrowseVS.Enabled = True
            lblExVirtualServer.Enabled = True

        End If
    End Sub

    Private Sub optSites_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectedSiteOnly.CheckedChanged, optConnectedandSubSites.CheckedChanged, optAllSitesinVirtualServer.CheckedChanged
        'The event triggers when the scope option button is changed in case of Site level lists
        'set URL sample value
        If optAllSitesinVirtualServer.Checked Then
            ' The all-sites scope asks for a server URL, and the connected scopes ask for a site
            ' URL.
            lblSiteEx.Text = "e.g. http://Server Name"
        Else
            lblSiteEx.Text = "e.g. http://Server Name/Site Name"
        End If

    End Sub

    ''' <summary>
    ''' Switches the URL label between list and site and decides whether list types may be chosen.
    ''' Changing the scope resets the combo to "All" only, so the full template list must be fetched
    ''' again with cmdListTypes.
    ''' </summary>
    Private Sub optList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectedListOnly.CheckedChanged, optAllListsintheConnectedSite.CheckedChanged, optAllListsinConnectedandSubSites.CheckedChanged
        'If the scope option is changed the lable description changes accordingly

        If optConnectedListOnly.Checked = True Then
            lblListURL.Text = "List URL:"
            lblListEx.Text = "e.g. http://Server Name/Site Name/List Name"

            lblListType.Enabled = False
            cmbListTypes.Enabled = False
            cmdListTypes.Enabled = False
        Else
            lblListURL.Text = "Site URL:"
            lblListEx.Text = "e.g. http://Server Name/Site Name"

            ' "List Visits", "List Hits Summary" and "Last Deleted Items (Library only)" never get
            ' a type choice; cmdNext_Click and the cmbListURL handlers exclude the same three
            ' names.
            If cmbListURL.Text <> "" _
                And lblListReportName.Text <> "List Visits" _
                And lblListReportName.Text <> "List Hits Summary" _
                And lblListReportName.Text <> "Last Deleted Items (Library only)" Then

                lblListType.Enabled = True
                cmbListTypes.Enabled = True
                cmdListTypes.Enabled = True
                If cmbListTypes.Items.Count > 0 Then cmbListTypes.Items.Clear()
                cmbListTypes.Items.Add("All")
                cmbListTypes.SelectedIndex = 0
            Else
                lblListType.Enabled = False
                cmbListTypes.Enabled = False
                cmdListTypes.Enabled = False
            End If
        End If

    End Sub

    Private Sub txtListURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'the event triggers on change of the value in the specified control

        If cmbListURL.Text = "" Then
            lblListType.Enabled = False
            cmbListTypes.Enabled = False
            cmdListTypes.Enabled = False
        ElseIf optConnectedListOnly.Checked = True Then
            lblListType.Enabled = False
            cmbListTypes.Enabled = False
            cmdListTypes.Enabled = False
        Else
            lblListType.Enabled = True
            cmbListTypes.Enabled = True
            cmdListTypes.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Picking a saved URL under an all-lists scope enables list types and records the index in
    ''' prevIndex. If the same index is reported twice in a row, the types are reset to "All":
    ''' selecting index 2 and then index 2 again resets them on the second event and leaves
    ''' prevIndex at 2.
    ''' </summary>
    Private Sub cmbListURL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbListURL.SelectedIndexChanged
        'the event triggers on change of the selected item in the cmbListURL control
        If (optAllListsinConnectedandSubSites.Checked Or optAllListsintheConnectedSite.Checked) And _
            lblListReportName.Text <> "List Visits" And _
            lblListReportName.Text <> "List Hits Summary" And _
            lblListReportName.Text <> "Last Deleted Items (Library only)" Then
            ' -1 means no item is selected; nothing changes, and prevIndex keeps its value.
            If cmbListURL.SelectedIndex = -1 Then
                Exit Sub
            End If
            If cmbListURL.SelectedIndex = prevIndex Then
                cmbListTypes.Items.Clear()
                ' Populate combo box
                cmbListTypes.Items.Add("All")
                cmbListTypes.SelectedIndex = 0
            End If
            prevIndex = cmbListURL.SelectedIndex
            lblListType.Enabled = True
            cmbListTypes.Enabled = True
            cmdListTypes.Enabled = True
        Else
            lblListType.Enabled = False
            cmbListTypes.Enabled = False
            cmdListTypes.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Every change to the URL text empties the list types, so types fetched for a previous URL are
    ''' never offered for a new one; where types are allowed, the combo is left with just "All"
    ''' until cmdListTypes is clicked.
    ''' </summary>
    Private Sub cmbListURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbListURL.TextChanged
        'the event triggers on change of the value in the cmbListURL control
        cmbListTypes.Items.Clear()
        ' An empty URL disables the type controls. Under connected list only, or for one of the
        ' three excluded reports, they keep their current enabled state but with an empty combo.
        If cmbListURL.Text = "" Then
            lblListType.Enabled = False
            cmbListTypes.Enabled = False
            cmdListTypes.Enabled = False
        ElseIf optConnectedListOnly.Checked = False _
        And lblListReportName.Text <> "List Visits" _
        And lblListReportName.Text <> "List Hits Summary" _
        And lblListReportName.Text <> "Last Deleted Items (Library only)" Then
            lblListType.Enabled = True
            cmbListTypes.Enabled = True
            cmdListTypes.Enabled = True
            cmbListTypes.Items.Clear()
            cmbListTypes.Items.Add("All")
            cmbListTypes.SelectedIndex = 0
        End If
    End Sub

End Class
