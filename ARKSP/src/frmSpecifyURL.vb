' Lets the user build the list of virtual server, site or list URLs that one report of the owning
' task form runs against, then writes that list back into the task form's grids. PrepareForLoad
' must run first: it shows one of three panels, resets that panel's scope grid and refills it from
' the task form rows that share the report name of the task grid's current row. The add handlers
' validate a typed URL and append it unless it is already listed (compared case-insensitively),
' the browse handlers defer to frmConnect, and Apply To stores extra report names in hidden list
' boxes. cmdOK_Click then replaces the report's task rows with the scope rows it accepts and
' merges the same rows into each stored report under that report's own rules. The add, browse,
' remove, list type, change scope and OK handlers all set MBlnIsReportChanged on the task form.
Option Explicit On 

Imports System.Windows.Forms
Imports VSFlex7U.AutoSizeSettings
Imports ARKSPSupport
Imports System.Reflection.MethodBase
Imports Microsoft.SharePoint
Imports ARKSP.modFunctions
Imports ARKSP.modVariables

''' <summary>
''' Every grid in this form keeps one fixed header row (row 0), so data rows run from 1 to Rows - 1
''' and Rows = 1 means an empty list. The task form grids are read the same way, with the report
''' name in column 0, the scope text in column 1, the URL in column 2 and, in the list grid, the
''' list template in column 3.
''' </summary>
Public Class frmSpecifyURL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Task form whose grids PrepareForLoad reads and cmdOK_Click writes. It must be assigned
    ''' before PrepareForLoad or any button handler runs, because nearly every handler sets its
    ''' MBlnIsReportChanged flag and reads its grids or panels.
    ''' </summary>
    Public MObjFrmTask As frmTask

    ''' <summary>
    ''' Only the designer controls are created here; panels, grids and radio buttons are configured
    ''' later by PrepareForLoad.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Validates the typed virtual server URL and appends it to the virtual server scope grid. A
    ''' blank entry, or one that clsInfo.IsURLVirtualServer rejects, shows a message and leaves the
    ''' grid as it was. A URL already listed is not added twice, but the buttons are still enabled
    ''' and the task form is still marked changed.
    ''' </summary>
    Private Sub cmdAddVS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddVS.Click

        Dim BlnRowAdded As Boolean
        Dim IntCount As Integer
        Dim StrVSUrl As String

        ' Each early exit below restores the default cursor itself before returning, since no
        ' other code on those paths resets it.
        Cursor.Current = Cursors.WaitCursor

        StrVSUrl = Trim(txtVSURL.Text)
        If StrVSUrl = "" Then
            Cursor.Current = Cursors.Default
            MessageBox.Show("Please enter a valid Virtual Server URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The URL reaches the grid only if clsInfo.IsURLVirtualServer, given the shared GObjGlobal
        ' object, returns True; the message names the URL wrapped by GObjGlobal.Quotes.
        If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, StrVSUrl) Then
            Cursor.Current = Cursors.Default
            MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(StrVSUrl) & ". Please ensure the following:" & vbCrLf & vbTab & " - URL is a valid virtual server URL." & vbCrLf & vbTab & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        BlnRowAdded = False
        For IntCount = 1 To grdVirtualServerScope.Rows - 1
            If LCase(StrVSUrl) = LCase(grdVirtualServerScope.TextMatrix(IntCount, 0)) Then
                BlnRowAdded = True
                Exit For
            End If
        Next IntCount
        ' The Rows = 1 test adds nothing beyond BlnRowAdded, which is already False for an empty
        ' grid; in both cases a new row goes to the bottom with the URL in column 0.
        If grdVirtualServerScope.Rows = 1 Or BlnRowAdded = False Then
            grdVirtualServerScope.AddItem("")
            grdVirtualServerScope.TextMatrix(grdVirtualServerScope.Rows - 1, 0) = StrVSUrl
        End If
        ' The first data row becomes current, not the row just added, so a following Remove click
        ' removes row 1.
        grdVirtualServerScope.Row = 1
        cmdOK.Enabled = True
        cmdApplyTo.Enabled = True
        cmdRemoveVS.Enabled = True
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdVirtualServerScope.AutoSizeMode = flexAutoSizeColWidth
        ' AutoSizeMode has to be set to column width before each AutoSize call because the
        ' AfterUserResize handler switches the same grid to row-height mode.
        grdVirtualServerScope.AutoSize(0, grdVirtualServerScope.Cols - 1)
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdAddSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSite.Click

        Dim BlnRowAdded As Boolean
        Dim IntCount As Integer
        Dim StrSiteUrl As String
        Dim StrValidUrl As String

        ' The wait cursor stays until one of the exits below resets it; each rejection also calls
        ' ClearStatus before leaving.
        Cursor.Current = Cursors.WaitCursor

        StrSiteUrl = Trim(txtSiteURL.Text)
        If StrSiteUrl = "" Then
            MessageBox.Show("Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearStatus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If Not LCase(StrSiteUrl).StartsWith("http://") And Not LCase(StrSiteUrl).StartsWith("https://") Then
            MessageBox.Show(GObjGlobal.Quotes(StrSiteUrl) & " may not be a valid URL. Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearStatus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ' The scope option decides which check applies: a whole virtual server needs a virtual
        ' server URL, while the connected-site options need a URL that IsValidUrl accepts.
        If optAllSitesinVirtualServer.Checked Then
            If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, StrSiteUrl) Then
                MessageBox.Show("Unable to add " & GObjGlobal.Quotes(StrSiteUrl) & ". Please ensure the following:" & vbCrLf & vbTab & " - URL is a valid virtual server URL." & vbCrLf & vbTab & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearStatus()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Else
            ' IsValidUrl returns a string; any non-empty result is treated as rejection and its
            ' text is not shown to the user.
            StrValidUrl = clsInfo.IsValidUrl(GObjGlobal, StrSiteUrl)
            If StrValidUrl <> "" Then
                MessageBox.Show(GObjGlobal.Quotes(StrSiteUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearStatus()
                Cursor.Current = Cursors.Default
                Exit Sub
            ElseIf Not GBlnIsWSS Then
                ' This test needs the label text to equal one of the two report names exactly,
                ' whereas cmdOK_Click matches the same names with StartsWith.
                If (lblSiteReportName.Text = "Cross-site Groups (Site only)" Or lblSiteReportName.Text = "Web Pages (Site only)") AndAlso (IsArea(StrSiteUrl) Or IsPortal(StrSiteUrl)) Then
                    MessageBox.Show(GObjGlobal.Quotes(lblSiteReportName.Text) & " is applicable only for site. " & GObjGlobal.Quotes(StrSiteUrl) & " is not a valid site url. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ClearStatus()
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
            End If
        End If

        ' Same case-insensitive duplicate scan as in the virtual server handler, over column 0 of
        ' the site scope grid.
        BlnRowAdded = False
        For IntCount = 1 To grdSiteScope.Rows - 1
            If LCase(StrSiteUrl) = LCase(grdSiteScope.TextMatrix(IntCount, 0)) Then
                BlnRowAdded = True
                Exit For
            End If
        Next IntCount
        If grdSiteScope.Rows = 1 Or BlnRowAdded = False Then
            grdSiteScope.AddItem("")
            grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 0) = StrSiteUrl
            ' Column 1 stores the scope as display text. cmdOK_Click and PrepareForLoad compare
            ' against these exact strings, so all of them must stay identical. If no option is
            ' checked, column 1 stays blank.
            If optAllSitesinVirtualServer.Checked Then
                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 1) = "All sites in virtual server"
            ElseIf optConnectedandSubSites.Checked Then
                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 1) = "Connected site and its sub-sites"
            ElseIf optConnectedSiteOnly.Checked Then
                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 1) = "Connected site only"
            End If
        End If
        grdSiteScope.Row = 1
        cmdOK.Enabled = True
        ' Change Scope is withheld for Site Templates and List Templates, whose scope
        ' PrepareForLoad fixes to "All sites in virtual server"; Apply To is withheld for List
        ' Templates.
        cmdChangeSiteScope.Enabled = Not LblSiteReportName.Text.StartsWith("Site Templates") And Not LblSiteReportName.Text.StartsWith("List Templates")
        cmdApplyTo.Enabled = (grdSiteScope.Rows > 1) And Not LblSiteReportName.Text.StartsWith("List Templates")
        cmdRemoveSite.Enabled = True
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdSiteScope.AutoSizeMode = flexAutoSizeColWidth
        grdSiteScope.AutoSize(0, grdSiteScope.Cols - 1)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds a typed URL to the list scope grid with the scope text in column 1 and the template in
    ''' column 2. The two "All lists" options need a site URL that IsValidUrl accepts, "All sites in
    ''' virtual server" needs a virtual server URL, and any other choice validates the URL as a list
    ''' through CheckForList.
    ''' </summary>
    Private Sub cmdAddList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddList.Click

        Dim BlnRowAdded As Boolean
        Dim IntCount As Integer
        Dim StrListUrl As String

        Cursor.Current = Cursors.WaitCursor

        StrListUrl = Trim(txtListURL.Text)
        If StrListUrl = "" Then
            MessageBox.Show("Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearStatus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If Not LCase(StrListUrl).StartsWith("http://") And Not LCase(StrListUrl).StartsWith("https://") Then
            MessageBox.Show(GObjGlobal.Quotes(StrListUrl) & " may not be a valid URL. Please select or enter a valid URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearStatus()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ' Both whole-site options take a site URL, so both use the same IsValidUrl test; an empty
        ' result means the URL is accepted.
        If optAllListsinConnectedandSubSites.Checked Or optAllListsintheConnectedSite.Checked Then
            If ARKSPSupport.clsInfo.IsValidUrl(GObjGlobal, StrListUrl) <> "" Then
                MessageBox.Show(GObjGlobal.Quotes(StrListUrl) & " may not be a valid site URL. Please select or enter a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearStatus()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        ElseIf optAllSitesinVirtualServer.Checked Then
            If Not ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, StrListUrl) Then
                MessageBox.Show("Unable to add " & GObjGlobal.Quotes(StrListUrl) & ". Please ensure the following:" & vbCrLf & vbTab & " - URL is a valid virtual server URL." & vbCrLf & vbTab & " - virtual server is extended.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearStatus()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        Else
            ' BlnIsLibrary on the shared GObjInputInfo is set from the report name immediately
            ' before CheckForList, so it reflects the current report whenever CheckForList runs.
            ' For "Version History (Library only)" it becomes True; for "Newly Added Items" it
            ' becomes False.
            GObjInputInfo.BlnIsLibrary = LblListReportName.Text.StartsWith("File Types (Library only)") Or LblListReportName.Text.StartsWith("All Folder Items (Library only)") Or LblListReportName.Text.StartsWith("Version History (Library only)")
            ' A False result from CheckForList ends the add with the grid unchanged; this handler
            ' shows no message of its own on that path.
            If Not CheckForList(StrListUrl, LblListReportName.Text) Then
                ClearStatus()
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If

        ' Same case-insensitive duplicate scan over column 0 of the list scope grid.
        BlnRowAdded = False
        For IntCount = 1 To grdListScope.Rows - 1
            If LCase(StrListUrl) = LCase(grdListScope.TextMatrix(IntCount, 0)) Then
                BlnRowAdded = True
                Exit For
            End If
        Next IntCount
        If grdListScope.Rows = 1 Or BlnRowAdded = False Then
            grdListScope.AddItem("")
            grdListScope.TextMatrix(grdListScope.Rows - 1, 0) = StrListUrl
            ' "All" in column 2 stands for every list template under the two whole-site scopes;
            ' "NA" marks a single connected list. cmdSelectListType_Click can later overwrite
            ' column 2 with a chosen template.
            If optAllListsinConnectedandSubSites.Checked Then
                grdListScope.TextMatrix(grdListScope.Rows - 1, 1) = "All lists in the connected site and its sub-sites"
                grdListScope.TextMatrix(grdListScope.Rows - 1, 2) = "All"
            ElseIf optAllListsintheConnectedSite.Checked Then
                grdListScope.TextMatrix(grdListScope.Rows - 1, 1) = "All lists in the connected site"
                grdListScope.TextMatrix(grdListScope.Rows - 1, 2) = "All"
            ElseIf optConnectedListOnly.Checked Then
                grdListScope.TextMatrix(grdListScope.Rows - 1, 1) = "Connected list only"
                grdListScope.TextMatrix(grdListScope.Rows - 1, 2) = "NA"
            End If
        End If
        grdListScope.Row = 1
        cmdChangeListScope.Enabled = True
        ' List type selection stays off for List Visits, List Hits Summary and Last Deleted Items;
        ' the same three names are excluded in the remove handler, the browse handler and
        ' PrepareForLoad.
        If Not LblListReportName.Text.StartsWith("List Visits") And _
            Not LblListReportName.Text.StartsWith("List Hits Summary") And _
            Not LblListReportName.Text.StartsWith("Last Deleted Items") Then
            cmdSelectListType.Enabled = True
        End If
        cmdRemoveList.Enabled = True
        cmdApplyTo.Enabled = True
        cmdOK.Enabled = True
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdListScope.AutoSizeMode = flexAutoSizeColWidth
        grdListScope.AutoSize(0, grdListScope.Cols - 1)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens frmConnect for virtual server selection. The three GObjInputInfo flags are set so that
    ''' only BlnIsVirtualServer is True before ShowDialog, and frmConnect receives this form through
    ''' MObjFrmSpecifyURL. Afterwards the handler only inspects how many rows the scope grid now
    ''' holds.
    ''' </summary>
    Private Sub cmdBrowseVS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseVS.Click

        Dim ObjFrmConnect As frmConnect

        ObjFrmConnect = New frmConnect
        ObjFrmConnect.MObjFrmSpecifyURL = Me
        ObjFrmConnect.MBAllowMultiSelect = True
        GObjInputInfo.BlnIsVirtualServer = True
        GObjInputInfo.BlnIsSite = False
        GObjInputInfo.BlnIsList = False
        ObjFrmConnect.ShowDialog()
        ' Buttons are enabled only if at least one data row exists after the dialog closes,
        ' whether or not the dialog added it.
        ObjFrmConnect = Nothing
        If grdVirtualServerScope.Rows > 1 Then
            grdVirtualServerScope.Row = 1
            cmdRemoveVS.Enabled = True
            cmdApplyTo.Enabled = True
            cmdOK.Enabled = True
        End If
        ' The task form is marked changed even when the dialog was cancelled and the grid is
        ' unchanged.
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdVirtualServerScope.AutoSizeMode = flexAutoSizeColWidth
        grdVirtualServerScope.AutoSize(0, grdVirtualServerScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' The browse level follows the report and the scope option: List Templates and "All sites in
    ''' virtual server" browse virtual servers, the two connected-site options browse sites. If none
    ''' of those options is checked and the report is not List Templates, the flags keep whatever an
    ''' earlier call left in GObjInputInfo.
    ''' </summary>
    Private Sub cmdBrowseSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseSite.Click

        Dim ObjFrmConnect As frmConnect

        ObjFrmConnect = New frmConnect
        ObjFrmConnect.MObjFrmSpecifyURL = Me
        ObjFrmConnect.MBAllowMultiSelect = True
        If LblSiteReportName.Text.StartsWith("List Templates") Then
            GObjInputInfo.BlnIsVirtualServer = True
            GObjInputInfo.BlnIsSite = False
            GObjInputInfo.BlnIsList = False
        ElseIf optAllSitesinVirtualServer.Checked Then
            GObjInputInfo.BlnIsVirtualServer = True
            GObjInputInfo.BlnIsSite = False
            GObjInputInfo.BlnIsList = False
        ElseIf optConnectedandSubSites.Checked Or optConnectedSiteOnly.Checked Then
            GObjInputInfo.BlnIsVirtualServer = False
            GObjInputInfo.BlnIsSite = True
            GObjInputInfo.BlnIsList = False
        End If
        ObjFrmConnect.ShowDialog()
        ObjFrmConnect = Nothing

        ' Button states mirror cmdAddSite_Click, except that Apply To here depends only on the
        ' report name, since this block already requires data rows.
        If grdSiteScope.Rows > 1 Then
            grdSiteScope.Row = 1
            cmdOK.Enabled = True
            cmdChangeSiteScope.Enabled = Not LblSiteReportName.Text.StartsWith("Site Templates") And Not LblSiteReportName.Text.StartsWith("List Templates")
            cmdApplyTo.Enabled = (Not LblSiteReportName.Text.StartsWith("List Templates"))
            cmdRemoveSite.Enabled = True
        End If
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdSiteScope.AutoSizeMode = flexAutoSizeColWidth
        grdSiteScope.AutoSize(0, grdSiteScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' The two "All lists" options browse at site level; any other option, including "Connected
    ''' list only", browses at list level. BlnIsVirtualServer is cleared first in every case.
    ''' </summary>
    Private Sub cmdBrowseList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseList.Click

        Dim ObjFrmConnect As frmConnect

        ObjFrmConnect = New frmConnect
        ObjFrmConnect.MObjFrmSpecifyURL = Me
        ObjFrmConnect.MBAllowMultiSelect = True
        GObjInputInfo.BlnIsVirtualServer = False
        If optAllListsinConnectedandSubSites.Checked Or optAllListsintheConnectedSite.Checked Then
            GObjInputInfo.BlnIsSite = True
            GObjInputInfo.BlnIsList = False
        Else
            GObjInputInfo.BlnIsSite = False
            GObjInputInfo.BlnIsList = True
        End If
        ObjFrmConnect.ShowDialog()
        ObjFrmConnect = Nothing

        ' When data rows exist, the same buttons as in cmdAddList_Click are enabled, with list
        ' type selection again excluded for the three report types that never use it.
        If grdListScope.Rows > 1 Then
            cmdChangeListScope.Enabled = True
            If Not LblListReportName.Text.StartsWith("List Visits") And _
                Not LblListReportName.Text.StartsWith("List Hits Summary") And _
                Not LblListReportName.Text.StartsWith("Last Deleted Items") Then
                cmdSelectListType.Enabled = True
            End If
            cmdRemoveList.Enabled = True
            cmdApplyTo.Enabled = True
            cmdOK.Enabled = True
            grdListScope.Row = 1
        End If
        MObjFrmTask.MBlnIsReportChanged = True

        'Adjusting width of Grid to Data
        grdListScope.AutoSizeMode = flexAutoSizeColWidth
        grdListScope.AutoSize(0, grdListScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' Removes the current row. The guard skips the call when only the header is left, when the
    ''' header (row 0) is current, or when there is no current row or column (-1), so the fixed
    ''' header row is never removed.
    ''' </summary>
    Private Sub cmdRemoveVS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveVS.Click

        If grdVirtualServerScope.Rows = 1 Or grdVirtualServerScope.Row = 0 Or grdVirtualServerScope.Row = -1 Or grdVirtualServerScope.Col = -1 Then
            Exit Sub
        End If
        grdVirtualServerScope.RemoveItem(grdVirtualServerScope.Row)

        ' Button states follow the remaining count: removing the only data row from a header + 1
        ' grid leaves Rows = 1, which turns off Remove, OK and Apply To.
        cmdRemoveVS.Enabled = grdVirtualServerScope.Rows > 1
        cmdOK.Enabled = grdVirtualServerScope.Rows > 1
        cmdApplyTo.Enabled = grdVirtualServerScope.Rows > 1
        MObjFrmTask.MBlnIsReportChanged = True

    End Sub

    ''' <summary>
    ''' Same guard and removal as the virtual server version, applied to the site scope grid.
    ''' </summary>
    Private Sub cmdRemoveSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveSite.Click

        If grdSiteScope.Rows = 1 Or grdSiteScope.Row = 0 Or grdSiteScope.Row = -1 Or grdSiteScope.Col = -1 Then
            Exit Sub
        End If
        grdSiteScope.RemoveItem(grdSiteScope.Row)

        cmdRemoveSite.Enabled = grdSiteScope.Rows > 1
        ' Change Scope, OK and Apply To are re-derived from the remaining count only, so with rows
        ' left they are enabled even for reports where the add handler keeps them off.
        cmdChangeSiteScope.Enabled = grdSiteScope.Rows > 1
        cmdOK.Enabled = grdSiteScope.Rows > 1
        cmdApplyTo.Enabled = grdSiteScope.Rows > 1
        MObjFrmTask.MBlnIsReportChanged = True

    End Sub

    ''' <summary>
    ''' Same guard and removal as the virtual server version, applied to the list scope grid.
    ''' </summary>
    Private Sub cmdRemoveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveList.Click

        If grdListScope.Rows = 1 Or grdListScope.Row = 0 Or grdListScope.Row = -1 Or grdListScope.Col = -1 Then
            Exit Sub
        End If
        grdListScope.RemoveItem(grdListScope.Row)

        cmdChangeListScope.Enabled = grdListScope.Rows > 1
        ' List type selection needs a data row and also stays off for List Visits, List Hits
        ' Summary and Last Deleted Items.
        cmdSelectListType.Enabled = grdListScope.Rows > 1 And _
                                        Not LblListReportName.Text.StartsWith("List Visits") And _
                                        Not LblListReportName.Text.StartsWith("List Hits Summary") And _
                                        Not LblListReportName.Text.StartsWith("Last Deleted Items")
        cmdRemoveList.Enabled = grdListScope.Rows > 1
        cmdApplyTo.Enabled = grdListScope.Rows > 1
        cmdOK.Enabled = grdListScope.Rows > 1
        MObjFrmTask.MBlnIsReportChanged = True

    End Sub

    ''' <summary>
    ''' Collects the reports to which this URL list should also be copied. The three hidden list
    ''' boxes are emptied first, so each click replaces earlier choices and a cancelled dialog
    ''' leaves all three empty. cmdOK_Click later treats every stored entry as a report name to
    ''' match against column 0 of the task grids.
    ''' </summary>
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click

        Dim ObjFrmApplyUrlsTo As frmApplyURLsTo
        Dim ObjNode As TreeNode

        HiddenlstVirtualServer.Items.Clear()
        HiddenLstSite.Items.Clear()
        HiddenLstList.Items.Clear()

        ObjFrmApplyUrlsTo = New frmApplyURLsTo
        ObjFrmApplyUrlsTo.MObjFrmSpecifyURL = Me
        ' frmApplyURLsTo receives both this form and the task form before it is shown.
        ObjFrmApplyUrlsTo.PrepareForLoad(MObjFrmTask)
        If ObjFrmApplyUrlsTo.ShowDialog = DialogResult.OK Then
            ' Only the top-level Nodes collection of TvReports is walked, so a checked child node
            ' is not collected.
            For Each ObjNode In ObjFrmApplyUrlsTo.TvReports.Nodes
                If ObjNode.Checked Then
                    ' Entries go to the hidden list for whichever panel of this form is visible;
                    ' cmdOK_Click reads the list that belongs to the task form's visible panel.
                    If pnlVirtualServer.Visible Then
                        HiddenlstVirtualServer.Items.Add(ObjNode.Text)
                    ElseIf pnlSite.Visible Then
                        HiddenLstSite.Items.Add(ObjNode.Text)
                    ElseIf pnlList.Visible Then
                        HiddenLstList.Items.Add(ObjNode.Text)
                    End If
                End If
            Next ObjNode
        End If
        ObjFrmApplyUrlsTo = Nothing

    End Sub

    ''' <summary>
    ''' Lets the user pick a list template for the current row of the list scope grid and writes it
    ''' into column 2. The row's URL must first pass clsInfo.IsValidUrl as a site URL;
    ''' frmListTemplates is then prepared with that URL, and its SelectedItem is stored only when
    ''' the dialog returns OK.
    ''' </summary>
    Private Sub cmdSelectListType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectListType.Click

        Dim ObjFrmListTemplates As frmListTemplates

        Cursor.Current = Cursors.WaitCursor
        If ARKSPSupport.clsInfo.IsValidUrl(GObjGlobal, grdListScope.TextMatrix(grdListScope.Row, 0)) <> "" Then
            MessageBox.Show(GObjGlobal.Quotes(grdListScope.TextMatrix(grdListScope.Row, 0)) & " may not be a valid site URL. Please select a valid site url.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ObjFrmListTemplates = New frmListTemplates
        ObjFrmListTemplates.MObjFrmSpecifyURL = Me
        ObjFrmListTemplates.PrepareForLoad(grdListScope.TextMatrix(grdListScope.Row, 0))
        ' The wait cursor is dropped before the modal dialog opens, while the preparation above
        ' ran under it.
        Cursor.Current = Cursors.Default
        If ObjFrmListTemplates.ShowDialog = DialogResult.OK Then
            grdListScope.TextMatrix(grdListScope.Row, 2) = ObjFrmListTemplates.LstListTemplates.SelectedItem
        End If

        'Adjusting width of Grid to Data
        grdListScope.AutoSizeMode = flexAutoSizeColWidth
        grdListScope.AutoSize(0, grdListScope.Cols - 1)
        ObjFrmListTemplates = Nothing
        ' The task form is marked changed even when the dialog was cancelled.
        MObjFrmTask.MBlnIsReportChanged = True

    End Sub

    ''' <summary>
    ''' Copies the scope grid into the matching task form grid, choosing the branch by which panel
    ''' is visible on the task form, not on this form. For the current report, all its task rows are
    ''' deleted and the accepted scope rows are inserted at the task grid's current row. Each report
    ''' stored by Apply To is then merged the same way, deleting only its rows whose URL is empty
    ''' (or "NA" for virtual servers) or equals a scope URL, except in "All virtual servers" mode,
    ''' where all its rows are replaced. A warning appears when rows are refused and no Apply To
    ''' report exists.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim IntCount As Integer
        Dim IntNewCount As Integer
        Dim IntCounter As Integer

        Dim IntCounter1 As Integer
        Dim IntCounter2 As Integer

        Dim BlnIsRowPresent As Boolean
        Dim BlnIsSupported As Boolean

        Dim IntSelectedPort As Integer

        Dim objListCollection As SPList
        Dim objSiteCollection As SPList
        Dim strReportName As String

        ' Any runtime error is logged and execution resumes at the statement after the one that
        ' failed, so the copy continues past it. The numeric labels let Err.Erl in the log show
        ' the section that was running.
        On Error GoTo ErrorHandler

        Cursor.Current = Cursors.WaitCursor

        'Adding urls to main form from this form
1:      If MObjFrmTask.pnlVirtualServer.Visible Then
2:          If grdVirtualServerScope.Enabled And grdVirtualServerScope.Rows > 1 Then
3:              For IntCounter1 = 1 To grdVirtualServerScope.Rows - 1
                    'Removing existing items in the grid for the selected report
                    IntCounter = 1
4:                  Do Until IntCounter > MObjFrmTask.grdVirtualServer.Rows - 1
5:                      If lblVirtualServerReportName.Text = MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 0) Then
6:                          MObjFrmTask.grdVirtualServer.RemoveItem(IntCounter)
7:                      Else
8:                          IntCounter = IntCounter + 1
9:                      End If
10:                 Loop
11:             Next IntCounter1

12:             IntNewCount = CInt(IIf(MObjFrmTask.grdVirtualServer.Row > MObjFrmTask.grdVirtualServer.Rows, 1, IIf(MObjFrmTask.grdVirtualServer.Row = 0, 1, MObjFrmTask.grdVirtualServer.Row)))

                'Adding the current grid data to Main form
13:             For IntCounter1 = 1 To grdVirtualServerScope.Rows - 1
                    ' Each scope URL becomes a task row with scope "Connected virtual server
                    ' only", and IntNewCount advances so the rows keep scope grid order. Inserting
                    ' two URLs at current row 3 puts them at rows 3 and 4 and pushes the old row 3
                    ' down to row 5.
                    MObjFrmTask.grdVirtualServer.AddItem("", IntNewCount)
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 0) = lblVirtualServerReportName.Text
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 1) = "Connected virtual server only"
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 2) = grdVirtualServerScope.TextMatrix(IntCounter1, 0)
                    IntNewCount = IntNewCount + 1
14:             Next IntCounter1

15:             For IntCount = 0 To HiddenlstVirtualServer.Items.Count - 1
16:                 For IntCounter1 = 1 To grdVirtualServerScope.Rows - 1
                        ' For each Apply To report, each scope URL is compared against every
                        ' existing task row of that report.
                        IntCounter = 1
17:                     Do Until IntCounter > MObjFrmTask.grdVirtualServer.Rows - 1
                            'Remove the current url "ALL" scope is selected if present in hidden list
18:                         If HiddenlstVirtualServer.Items(IntCount) = MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 0) Then
                                'Updating row index in grid for adding the url to the correct row
                                IntNewCount = IntCounter
19:                             If MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 2) = "NA" Or MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 2) = "" Then
                                    ' A row of this report with "NA" or an empty URL is dropped
                                    ' before specific URLs are added, since "NA" is what the "All
                                    ' virtual servers" mode writes. The scan does not advance
                                    ' after any removal because the next row has moved up into
                                    ' IntCounter.
                                    MObjFrmTask.grdVirtualServer.RemoveItem(IntCounter)
20:                             ElseIf LCase(MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 2)) = LCase(grdVirtualServerScope.TextMatrix(IntCounter1, 0)) Then
                                    ' IntNewCount follows the last row of this report seen in the
                                    ' scan, so the replacement rows are inserted where that
                                    ' report's rows were.
                                    IntNewCount = IntCounter
                                    MObjFrmTask.grdVirtualServer.RemoveItem(IntCounter)
21:                             Else
                                    ' Rows of this report holding some other URL are kept, so an
                                    ' Apply To report keeps URLs that are not in this scope grid.
                                    IntCounter = IntCounter + 1
22:                             End If
23:                         Else
                                IntCounter = IntCounter + 1
24:                         End If
25:                     Loop
26:                 Next IntCounter1
                    'Adding the current grid data to Main form
27:                 For IntCounter1 = 1 To grdVirtualServerScope.Rows - 1
                        ' Insertion starts at IntNewCount; if the Apply To report had no rows at
                        ' all, IntNewCount still points just past the rows inserted before it, so
                        ' its new rows follow them.
                        MObjFrmTask.grdVirtualServer.AddItem("", IntNewCount)
                        MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 0) = HiddenlstVirtualServer.Items(IntCount)
                        MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 1) = "Connected virtual server only"
                        MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 2) = grdVirtualServerScope.TextMatrix(IntCounter1, 0)
                        IntNewCount = IntNewCount + 1
28:                 Next IntCounter1
29:             Next IntCount
30:         Else
                ' With "All virtual servers" chosen, every task row of the report is replaced by a
                ' single row with scope "All virtual servers" and URL "NA", the value
                ' PrepareForLoad tests to re-select that option.
                BlnIsRowPresent = False
                IntCounter = 1
31:             Do Until IntCounter > MObjFrmTask.grdVirtualServer.Rows - 1
32:                 If lblVirtualServerReportName.Text = MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 0) Then
                        MObjFrmTask.grdVirtualServer.RemoveItem(IntCounter)
33:                 Else
                        IntCounter = IntCounter + 1
34:                 End If
35:             Loop
                ' The insertion point is the task grid's current row, falling back to 1 when the
                ' current row is the header (0) or beyond Rows; Row 4 in a 6-row grid inserts at
                ' 4, Row 0 inserts at 1.
                IntNewCount = CInt(IIf(MObjFrmTask.grdVirtualServer.Row > MObjFrmTask.grdVirtualServer.Rows, 1, IIf(MObjFrmTask.grdVirtualServer.Row = 0, 1, MObjFrmTask.grdVirtualServer.Row)))
                MObjFrmTask.grdVirtualServer.AddItem("", IntNewCount)
                MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 0) = lblVirtualServerReportName.Text
                MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 1) = "All virtual servers"
                MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 2) = "NA"
36:             For IntCount = 0 To HiddenlstVirtualServer.Items.Count - 1
                    IntCounter = 1
37:                 Do Until IntCounter > MObjFrmTask.grdVirtualServer.Rows - 1
38:                     If HiddenlstVirtualServer.Items(IntCount) = MObjFrmTask.grdVirtualServer.TextMatrix(IntCounter, 0) Then
                            ' Every row of the Apply To report is removed whatever its URL, and
                            ' IntNewCount keeps the last removed position so the single
                            ' replacement row goes there.
                            IntNewCount = IntCounter
                            MObjFrmTask.grdVirtualServer.RemoveItem(IntCounter)
39:                     Else
                            IntCounter = IntCounter + 1
40:                     End If
41:                 Loop
                    ' If the Apply To report had no rows, IntNewCount still holds the index of the
                    ' row inserted just before, so this row is placed directly above that one and
                    ' pushes it down.
                    MObjFrmTask.grdVirtualServer.AddItem("", IntNewCount)
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 0) = HiddenlstVirtualServer.Items(IntCount)
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 1) = "All virtual servers"
                    MObjFrmTask.grdVirtualServer.TextMatrix(IntNewCount, 2) = "NA"
42:             Next IntCount
43:         End If
            'Selecting the first row if the selected row is zero and adjusting the width of the grid
44:         If MObjFrmTask.grdVirtualServer.Row = 0 Then
                ' Row 0 is the header, so a grid left on it moves to the first data row; otherwise
                ' the current row is highlighted through IsSelected.
                MObjFrmTask.grdVirtualServer.Row = 1
45:         Else
                MObjFrmTask.grdVirtualServer.IsSelected(MObjFrmTask.grdVirtualServer.Row) = True
46:         End If

            'Adjusting width of Grid to Data
            MObjFrmTask.grdVirtualServer.AutoSizeMode = flexAutoSizeColWidth
            MObjFrmTask.grdVirtualServer.AutoSize(0, MObjFrmTask.grdVirtualServer.Cols - 1)

47:     ElseIf MObjFrmTask.pnlSiteAreaSelection.Visible Then
            ' BlnIsSupported records whether any scope row is refused for this report, and
            ' IntSelectedPort counts the accepted rows; as a fresh local it starts at 0.
            BlnIsSupported = True
48:         If lblSiteReportName.Text.StartsWith("Cross-site Groups (Site only)") Or lblSiteReportName.Text.StartsWith("Web Pages (Site only)") Then
49:             For IntCounter1 = 1 To grdSiteScope.Rows - 1
50:                 If (IsPortal(grdSiteScope.TextMatrix(IntCounter1, 0)) Or (IsArea(grdSiteScope.TextMatrix(IntCounter1, 0)))) And grdSiteScope.TextMatrix(IntCounter1, 1) <> "All sites in virtual server" Then
                        ' For the two "(Site only)" reports a portal or area URL is refused unless
                        ' its scope is "All sites in virtual server". Rows (portal, "Connected
                        ' site only") and (team site, "Connected site only") give BlnIsSupported
                        ' False and IntSelectedPort 1.
                        BlnIsSupported = False
51:                 Else
                        IntSelectedPort = IntSelectedPort + 1
52:                 End If
53:             Next IntCounter1
54:         ElseIf lblSiteReportName.Text.StartsWith("Site Templates") Then
55:             For IntCounter1 = 1 To grdSiteScope.Rows - 1
56:                 If grdSiteScope.TextMatrix(IntCounter1, 1) <> "All sites in virtual server" Then
                        ' Site Templates accepts only rows whose scope is "All sites in virtual
                        ' server".
                        BlnIsSupported = False
57:                 Else
                        IntSelectedPort = IntSelectedPort + 1
58:                 End If
59:             Next IntCounter1
            Else
                ' Every other site report accepts all rows, so the count is simply set to 1 to let
                ' the copy go ahead.
                IntSelectedPort = 1
60:         End If

61:         If BlnIsSupported = False And HiddenLstSite.Items.Count = 0 Then
                ' The warning appears only when no Apply To report exists; with Apply To reports,
                ' refused rows are skipped without a message.
                MessageBox.Show("Some of the URLs may not be applicable for the selected report.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            'Adding urls to main form from this form

62:         If IntSelectedPort > 0 Then
63:             For IntCounter1 = 1 To grdSiteScope.Rows - 1
                    'Removing existing items in the grid for the selected report
                    IntCounter = 1
64:                 Do Until IntCounter > MObjFrmTask.grdSiteUrl.Rows - 1
65:                     If lblSiteReportName.Text = MObjFrmTask.grdSiteUrl.TextMatrix(IntCounter, 0) Then
                            ' All task rows of this report are deleted before the accepted rows
                            ' are added back, so a URL removed from the scope grid disappears from
                            ' the task. This only happens when IntSelectedPort > 0; if every row
                            ' was refused, the report keeps its old rows.
                            MObjFrmTask.grdSiteUrl.RemoveItem(IntCounter)
66:                     Else
                            IntCounter = IntCounter + 1
67:                     End If
68:                 Loop
69:             Next IntCounter1
                ' Same insertion point rule as the virtual server grid: the current row, or 1 when
                ' it is the header or beyond Rows.
                IntNewCount = CInt(IIf(MObjFrmTask.grdSiteUrl.Row > MObjFrmTask.grdSiteUrl.Rows, 1, IIf(MObjFrmTask.grdSiteUrl.Row = 0, 1, MObjFrmTask.grdSiteUrl.Row)))

70:             For IntCounter1 = 1 To grdSiteScope.Rows - 1
71:                 If lblSiteReportName.Text.StartsWith("Cross-site Groups (Site only)") Or lblSiteReportName.Text.StartsWith("Web Pages (Site only)") Then
                        'If condition not satisfied would mean pageviews for a site task is being applied to a task for
                        'a virtualserver_only with scope not being All sites in virtual server.
                        'In such case the scope has to be chnaged from VirtualServerOnly to All sites in VS along with the all checkbox already checked.
72:                     If (Not IsPortal(grdSiteScope.TextMatrix(IntCounter1, 0)) And Not IsArea(grdSiteScope.TextMatrix(IntCounter1, 0))) Or grdSiteScope.TextMatrix(IntCounter1, 1) = "All sites in virtual server" Then
                            ' Accepted rows get the scope text in column 1 and the URL in column
                            ' 2. This test is the exact complement of the refusal test above, so
                            ' for these two reports IntSelectedPort equals the number of rows
                            ' inserted.
                            MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = lblSiteReportName.Text
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                            IntNewCount = IntNewCount + 1
73:                     End If
74:                 ElseIf lblSiteReportName.Text.StartsWith("Site Templates") Then
75:                     If grdSiteScope.TextMatrix(IntCounter1, 1) = "All sites in virtual server" Then
                            MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = lblSiteReportName.Text
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                            IntNewCount = IntNewCount + 1
76:                     End If
77:                 Else
                        ' Any other site report receives every scope row unchanged.
                        MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                        MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = lblSiteReportName.Text
                        MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                        MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                        IntNewCount = IntNewCount + 1
78:                 End If
79:             Next IntCounter1
80:         End If

81:         For IntCount = 0 To HiddenLstSite.Items.Count - 1
82:             If HiddenLstSite.Items(IntCount).ToString.StartsWith("Cross-site Groups (Site only)") Or _
                    HiddenLstSite.Items(IntCount).ToString.StartsWith("Web Pages (Site only)") Then
                    ' The acceptance count is recomputed under each Apply To report's own rules;
                    ' for names outside these two groups it is not recomputed, and those reports
                    ' are updated regardless.
                    BlnIsSupported = True
                    IntSelectedPort = 0
83:                 For IntCounter1 = 1 To grdSiteScope.Rows - 1
84:                     If (IsPortal(grdSiteScope.TextMatrix(IntCounter1, 0)) Or (IsArea(grdSiteScope.TextMatrix(IntCounter1, 0)))) And grdSiteScope.TextMatrix(IntCounter1, 1) <> "All sites in virtual server" Then
                            BlnIsSupported = False
85:                     Else
                            IntSelectedPort = IntSelectedPort + 1
86:                     End If
87:                 Next IntCounter1
88:             ElseIf HiddenLstSite.Items(IntCount).ToString.StartsWith("Site Templates") Then
                    ' Site Templates targets again accept only rows scoped "All sites in virtual
                    ' server".
                    BlnIsSupported = True
                    IntSelectedPort = 0
89:                 For IntCounter1 = 1 To grdSiteScope.Rows - 1
90:                     If grdSiteScope.TextMatrix(IntCounter1, 1) <> "All sites in virtual server" Then
                            BlnIsSupported = False
91:                     Else
                            IntSelectedPort = IntSelectedPort + 1
92:                     End If
93:                 Next IntCounter1
94:             End If
                BlnIsRowPresent = False
95:             If HiddenLstSite.Items(IntCount).ToString.StartsWith("Cross-site Groups (Site only)") Or _
                    HiddenLstSite.Items(IntCount).ToString.StartsWith("Web Pages (Site only)") Then
                    ' A "(Site only)" or Site Templates target is updated only when at least one
                    ' scope row suits it; any other target always is.
                    BlnIsRowPresent = IntSelectedPort > 0
96:             ElseIf HiddenLstSite.Items(IntCount).ToString.StartsWith("Site Templates") Then
                    BlnIsRowPresent = IntSelectedPort > 0
97:             Else
                    BlnIsRowPresent = True
                End If
                If BlnIsRowPresent Then
                    'Removing existing items in the grid for the selected report
98:                 For IntCounter1 = 1 To grdSiteScope.Rows - 1
                        ' Each scope row triggers its own pass over the task grid, so every scope
                        ' URL removes its match from the target's rows.
                        IntCounter = 1
99:                     Do Until IntCounter > MObjFrmTask.grdSiteUrl.Rows - 1
                            'Remove the current url "ALL" scope is selected if present in hidden list
100:                        If HiddenLstSite.Items(IntCount) = MObjFrmTask.grdSiteUrl.TextMatrix(IntCounter, 0) Then
                                ' A target row with an empty URL, or with a URL equal to the scope
                                ' URL ignoring case, is removed; other URLs stay, and IntNewCount
                                ' tracks the last row of the target seen.
                                IntNewCount = IntCounter
101:                            If MObjFrmTask.grdSiteUrl.TextMatrix(IntCounter, 2) = "" Then
                                    MObjFrmTask.grdSiteUrl.RemoveItem(IntCounter)
                                    'Updating row index in grid for adding the url to the correct row
102:                            ElseIf LCase(MObjFrmTask.grdSiteUrl.TextMatrix(IntCounter, 2)) = LCase(grdSiteScope.TextMatrix(IntCounter1, 0)) Then
                                    IntNewCount = IntCounter
                                    MObjFrmTask.grdSiteUrl.RemoveItem(IntCounter)
103:                            Else
                                    ' Rows of the target with another URL are kept in place, so
                                    ' the scan moves on to the next index.
                                    IntCounter = IntCounter + 1
104:                            End If
105:                        Else
                                IntCounter = IntCounter + 1
106:                        End If
107:                    Loop
108:                Next IntCounter1
                    'Adding items to the Group after the report is removed
109:                For IntCounter1 = 1 To grdSiteScope.Rows - 1
110:                    If HiddenLstSite.Items(IntCount).ToString.StartsWith("Cross-site Groups (Site only)") Or _
                            HiddenLstSite.Items(IntCount).ToString.StartsWith("Web Pages (Site only)") Then
111:                        If (Not IsPortal(grdSiteScope.TextMatrix(IntCounter1, 0)) And Not IsArea(grdSiteScope.TextMatrix(IntCounter1, 0))) Or grdSiteScope.TextMatrix(IntCounter1, 1) = "All sites in virtual server" Then
                                ' Inserted rows carry the Apply To report name in column 0, with
                                ' scope and URL taken from the scope grid row.
                                MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = HiddenLstSite.Items(IntCount)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                                IntNewCount = IntNewCount + 1
                            End If
112:                    ElseIf HiddenLstSite.Items(IntCount).ToString.StartsWith("Site Templates") Then
                            If grdSiteScope.TextMatrix(IntCounter1, 1) = "All sites in virtual server" Then
                                MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = HiddenLstSite.Items(IntCount)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                                IntNewCount = IntNewCount + 1
113:                        End If
114:                    Else
                            ' Other target reports receive every scope row.
                            MObjFrmTask.grdSiteUrl.AddItem("", IntNewCount)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 0) = HiddenLstSite.Items(IntCount)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                            MObjFrmTask.grdSiteUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                            IntNewCount = IntNewCount + 1
115:                    End If
116:                Next IntCounter1
117:            End If
118:        Next IntCount
            'Selecting the first row if the selected row is zero and adjusting the width of the grid
119:        If MObjFrmTask.grdSiteUrl.Row = 0 Then
                ' The same header guard and autosize as for the virtual server grid, applied to
                ' the site grid.
                MObjFrmTask.grdSiteUrl.Row = 1
            Else
                MObjFrmTask.grdSiteUrl.IsSelected(MObjFrmTask.grdSiteUrl.Row) = True
            End If

            'Adjusting width of Grid to Data
            MObjFrmTask.grdSiteUrl.AutoSizeMode = flexAutoSizeColWidth
            MObjFrmTask.grdSiteUrl.AutoSize(0, MObjFrmTask.grdSiteUrl.Cols - 1)

120:    ElseIf MObjFrmTask.PnlListSelection.Visible Then
            ' The list branch repeats the site branch pattern with a four-column grid whose column
            ' 3 holds the list template.
            BlnIsSupported = True

121:        If lblSiteReportName.Text.StartsWith("List Templates") Then

122:            For IntCounter1 = 1 To grdSiteScope.Rows - 1
                    'Removing existing items in the grid for the selected report
                    IntCounter2 = 1
123:                Do Until IntCounter2 > MObjFrmTask.GrdListUrl.Rows - 1
124:                    If lblSiteReportName.Text = MObjFrmTask.GrdListUrl.TextMatrix(IntCounter2, 0) Then
                            ' List Templates is edited through this form's site panel but stored
                            ' in GrdListUrl, so its task rows are replaced there from the site
                            ' scope grid.
                            MObjFrmTask.GrdListUrl.RemoveItem(IntCounter2)
125:                    Else
                            IntCounter2 = IntCounter2 + 1
126:                    End If
127:                Loop
128:            Next IntCounter1

                ' Same insertion rule as the other grids, except that a current row beyond Rows
                ' falls back to the last row (Rows - 1) instead of 1.
                IntNewCount = CInt(IIf(MObjFrmTask.GrdListUrl.Row > MObjFrmTask.GrdListUrl.Rows, MObjFrmTask.GrdListUrl.Rows - 1, IIf(MObjFrmTask.GrdListUrl.Row = 0, 1, MObjFrmTask.GrdListUrl.Row)))
                'Adding the current grid data to Main form
129:            For IntCounter1 = 1 To grdSiteScope.Rows - 1
                    MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblSiteReportName.Text
                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdSiteScope.TextMatrix(IntCounter1, 1)
                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdSiteScope.TextMatrix(IntCounter1, 0)
                    ' Column 3 is "NA" for these rows because the site scope grid has no template
                    ' column.
                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = "NA"
                    IntNewCount = IntNewCount + 1
130:            Next IntCounter1
131:        Else
132:            If lblListReportName.Text.StartsWith("List Users (Site only)") Then
133:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        'If condition not satisfied would mean listuser task is being applied to a task for
                        'a (virtualserver || Sites) with scope selected is connected list only.
134:                    If IsPortal(grdListScope.TextMatrix(IntCounter1, 0)) Or (IsArea(grdListScope.TextMatrix(IntCounter1, 0))) Then
                            ' List Users (Site only) refuses any portal or area URL whatever its
                            ' scope.
                            BlnIsSupported = False
135:                    Else
                            IntSelectedPort = IntSelectedPort + 1
136:                    End If
137:                Next IntCounter1
138:            ElseIf lblListReportName.Text.StartsWith("File Types (Library only)") Or _
                        lblListReportName.Text.StartsWith("All Folder Items (Library only)") Or _
                        lblListReportName.Text.StartsWith("Version History (Library only)") Then
139:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        ' For library-only reports with "Connected list only" checked on this
                        ' form, each URL is looked up through GetListFromUrl and only document
                        ' libraries are counted. This test reads the radio button, not column 1 of
                        ' each row.
                        objListCollection = GetListFromUrl(grdListScope.TextMatrix(IntCounter1, 0), False)
140:                    If optConnectedListOnly.Checked Then
141:                        If Not clsInfo.IsLibrary(objListCollection) Then
                                BlnIsSupported = False
142:                        Else
                                IntSelectedPort = IntSelectedPort + 1
143:                        End If
144:                    Else
                            ' Under any other option every row counts, whether or not the list is
                            ' a library.
                            IntSelectedPort = IntSelectedPort + 1
145:                    End If
                        objListCollection = Nothing
146:                Next
147:            ElseIf lblListReportName.Text.StartsWith("Date Last Modified") Or _
                        lblListReportName.Text.StartsWith("Stale Lists") Or _
                        lblListReportName.Text.StartsWith("Unused Lists") Or _
                        lblListReportName.Text.StartsWith("Top List Size") Or _
                        lblListReportName.Text.StartsWith("Top List Items") Then
148:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        'If condition not satisfied would mean listsummaryviews task is being applied to a task for
                        'a (virtualserver || Sites) with scope selected is connected list only.
149:                    If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                            ' These summary reports refuse rows scoped "Connected list only".
                            BlnIsSupported = False
150:                    Else
                            IntSelectedPort = IntSelectedPort + 1
151:                    End If
152:                Next IntCounter1
153:            ElseIf lblListReportName.Text.StartsWith("Newly Added Items") Or _
                        lblListReportName.Text.StartsWith("Last Modified Items") Or _
                        lblListReportName.Text.StartsWith("Version History") Then
154:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        'If condition not satisfied would mean listuser task is being applied to a task for
                        'a (virtualserver || Sites) with scope selected is connected list only.
155:                    If grdListScope.TextMatrix(IntCounter1, 1) <> "Connected list only" Then
                            ' These item reports accept only "Connected list only" rows. Names
                            ' starting "Version History (Library only)" never reach here, because
                            ' the library test earlier in the chain is checked first.
                            BlnIsSupported = False
156:                    Else
                            IntSelectedPort = IntSelectedPort + 1
157:                    End If
158:                Next IntCounter1
159:            Else
                    ' Every other list report accepts all rows.
                    IntSelectedPort = 1
160:            End If
                'Showing message if the report is not applicable to any url in the main form
                'and if none of the rows in this form could be applied
161:            If BlnIsSupported = False And HiddenLstList.Items.Count = 0 Then
                    ' As in the site branch, the warning is suppressed whenever Apply To reports
                    ' exist.
                    MessageBox.Show("Some of the URLs may not be applicable for the selected report.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
162:            End If

                'Adding urls to main form from this form
163:            If IntSelectedPort > 0 Then
164:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        'Removing existing items in the grid for the selected report
                        IntCounter2 = 1
165:                    Do Until IntCounter2 > MObjFrmTask.GrdListUrl.Rows - 1
166:                        If lblListReportName.Text = MObjFrmTask.GrdListUrl.TextMatrix(IntCounter2, 0) Then
                                ' All task rows of this report are deleted first, but only when at
                                ' least one scope row was accepted.
                                MObjFrmTask.GrdListUrl.RemoveItem(IntCounter2)
167:                        Else
                                IntCounter2 = IntCounter2 + 1
168:                        End If
169:                    Loop
170:                Next IntCounter1

                    ' Same insertion point rule as for List Templates above.
                    IntNewCount = CInt(IIf(MObjFrmTask.GrdListUrl.Row > MObjFrmTask.GrdListUrl.Rows, MObjFrmTask.GrdListUrl.Rows - 1, IIf(MObjFrmTask.GrdListUrl.Row = 0, 1, MObjFrmTask.GrdListUrl.Row)))

171:                For IntCounter1 = 1 To grdListScope.Rows - 1
                        'The following couns were added so that for portal reports the other reports will not be added
                        '===START====
172:                    If lblListReportName.Text.StartsWith("List Users (Site only)") Then
173:                        If Not IsPortal(grdListScope.TextMatrix(IntCounter1, 0)) And Not IsArea(grdListScope.TextMatrix(IntCounter1, 0)) Then
                                ' Portal and area URLs are skipped for List Users (Site only); all
                                ' others are copied with all four columns.
                                MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblListReportName.Text
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                IntNewCount = IntNewCount + 1
                            End If
174:                    ElseIf (lblListReportName.Text.StartsWith("File Types (Library only)") Or _
                            lblListReportName.Text.StartsWith("All Folder Items (Library only)") Or _
                            lblListReportName.Text.StartsWith("Version History (Library only)")) And _
                            grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                            ' Here the library test is per row: only rows scoped "Connected list
                            ' only" whose list is a library are inserted.
                            objListCollection = GetListFromUrl(grdListScope.TextMatrix(IntCounter1, 0), False)
175:                        If clsInfo.IsLibrary(objListCollection) Then
                                MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblListReportName.Text
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                IntNewCount = IntNewCount + 1
                            End If
                            objListCollection = Nothing
176:                    ElseIf lblListReportName.Text.StartsWith("Date Last Modified") Or _
                            lblListReportName.Text.StartsWith("Stale Lists") Or _
                            lblListReportName.Text.StartsWith("Unused Lists") Or _
                            lblListReportName.Text.StartsWith("Top List Size") Or _
                            lblListReportName.Text.StartsWith("Top List Items") Then
                            ' Summary reports receive every row not scoped "Connected list only".
                            If grdListScope.TextMatrix(IntCounter1, 1) <> "Connected list only" Then
                                MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblListReportName.Text
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                IntNewCount = IntNewCount + 1
                            End If
                            ''===END==
177:                    ElseIf lblListReportName.Text.StartsWith("Newly Added Items") Or _
                            lblListReportName.Text.StartsWith("Last Modified Items") Or _
                            lblListReportName.Text.StartsWith("Version History") Then
                            ' A "Version History (Library only)" row whose scope is not "Connected
                            ' list only" misses the library branch and lands here, where it is not
                            ' inserted; "File Types (Library only)" or "All Folder Items (Library
                            ' only)" rows in that case fall to the final Else and are inserted.
                            If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblListReportName.Text
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                IntNewCount = IntNewCount + 1
                            End If
178:                    Else
                            ' Every other report, including library reports whose row scope is not
                            ' "Connected list only", is copied as it stands.
                            MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                            MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = lblListReportName.Text
                            MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                            MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                            MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                            IntNewCount = IntNewCount + 1
179:                    End If
180:                Next IntCounter1
181:            End If
                ' Reset so counts from this report do not carry into the first Apply To target.
                ' They are reset again for each target.
                BlnIsSupported = True
                IntSelectedPort = 0

182:            For IntCount = 0 To HiddenLstList.Items.Count - 1
                    ' Each Apply To entry is judged on its own: the name is cached in
                    ' strReportName and both flags and the count are cleared for this target.
                    strReportName = HiddenLstList.Items(IntCount).ToString
                    BlnIsRowPresent = False
                    BlnIsSupported = True
                    IntSelectedPort = 0
183:                If strReportName.StartsWith("List Users (Site only)") Then
184:                    For IntCounter1 = 1 To grdListScope.Rows - 1
                            'If condition not satisfied would mean listuser task is being applied to a task for
                            'a (virtualserver || Sites) with scope selected is connected list only.
185:                        If IsPortal(grdListScope.TextMatrix(IntCounter1, 0)) Or (IsArea(grdListScope.TextMatrix(IntCounter1, 0))) Then
                                ' Portal and area URLs are refused for List Users targets whatever
                                ' their scope.
                                BlnIsSupported = False
                            Else
                                IntSelectedPort = IntSelectedPort + 1
                            End If
186:                    Next IntCounter1
187:                ElseIf strReportName.StartsWith("File Types (Library only)") Or _
                        strReportName.StartsWith("All Folder Items (Library only)") Or _
                        strReportName.StartsWith("Version History (Library only)") Then
188:                    For IntCounter1 = 1 To grdListScope.Rows - 1
                            ' Unlike the check for the current report, this one uses each row's
                            ' scope column: only rows scoped "Connected list only" must point to a
                            ' library.
                            objSiteCollection = GetListFromUrl(grdListScope.TextMatrix(IntCounter1, 0), False)
189:                        If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
190:                            If Not clsInfo.IsLibrary(objSiteCollection) Then
                                    BlnIsSupported = False
                                Else
                                    IntSelectedPort = IntSelectedPort + 1
                                End If
                            Else
                                ' Rows with any wider scope count as accepted without the library
                                ' test.
                                IntSelectedPort = IntSelectedPort + 1
                            End If
                            objSiteCollection = Nothing

                        Next
191:                ElseIf strReportName.StartsWith("Date Last Modified") Or _
                        strReportName.StartsWith("Stale Lists") Or _
                        strReportName.StartsWith("Unused Lists") Or _
                        strReportName.StartsWith("Top List Size") Or _
                        strReportName.StartsWith("Top List Items") Then
192:                    For IntCounter1 = 1 To grdListScope.Rows - 1
                            'If condition not satisfied would mean listsummaryviews task is being applied to a task for
                            'a (virtualserver || Sites) with scope selected is connected list only.
193:                        If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                ' Summary report targets refuse rows scoped "Connected list only".
                                BlnIsSupported = False
194:                        Else
                                IntSelectedPort = IntSelectedPort + 1
                            End If
195:                    Next IntCounter1
196:                ElseIf strReportName.StartsWith("Newly Added Items") Or _
                        strReportName.StartsWith("Last Modified Items") Or _
                        strReportName.ToString.StartsWith("Version History") Then
197:                    For IntCounter1 = 1 To grdListScope.Rows - 1
                            'If condition not satisfied would mean listuser task is being applied to a task for
                            'a (virtualserver || Sites) with scope selected is connected list only.
                            If grdListScope.TextMatrix(IntCounter1, 1) <> "Connected list only" Then
                                ' Item report targets accept only rows scoped "Connected list
                                ' only".
                                BlnIsSupported = False
                            Else
                                IntSelectedPort = IntSelectedPort + 1
                            End If
                        Next IntCounter1
                    Else
                        ' Other targets accept all rows.
                        IntSelectedPort = 1
                    End If
198:                If strReportName.StartsWith("List Users (Site only)") Then
                        ' Each pass overwrites BlnIsRowPresent, so the last row decides: True if
                        ' it suits the target, otherwise IntSelectedPort > 0. Either way the
                        ' result is True exactly when at least one row suits it; rows (portal,
                        ' team site) give True from the last row, rows (team site, portal) give 1
                        ' > 0. An empty scope grid leaves it False.
                        For IntCounter1 = 1 To grdListScope.Rows - 1
                            If IsPortal(grdListScope.TextMatrix(IntCounter1, 0)) Or (IsArea(grdListScope.TextMatrix(IntCounter1, 0))) Then
                                BlnIsRowPresent = IntSelectedPort > 0
                            Else
                                BlnIsRowPresent = True
                            End If
                        Next IntCounter1
199:                ElseIf strReportName.StartsWith("File Types (Library only)") Or _
                        strReportName.StartsWith("All Folder Items (Library only)") Or _
                        strReportName.StartsWith("Version History (Library only)") Then
                        ' Same last-row rule for library targets; GetListFromUrl is called for
                        ' every row, including rows whose scope makes the library test
                        ' unnecessary.
                        For IntCounter1 = 1 To grdListScope.Rows - 1
                            objListCollection = GetListFromUrl(grdListScope.TextMatrix(IntCounter1, 0), False)
                            If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                If Not clsInfo.IsLibrary(objListCollection) Then
                                    BlnIsRowPresent = IntSelectedPort > 0
                                Else
                                    BlnIsRowPresent = True
                                End If
                            Else
                                BlnIsRowPresent = True
                            End If
                            objListCollection = Nothing
                        Next

200:                ElseIf strReportName.StartsWith("Date Last Modified") Or _
                        strReportName.StartsWith("Stale Lists") Or _
                        strReportName.StartsWith("Unused Lists") Or _
                        strReportName.StartsWith("Top List Size") Or _
                        strReportName.StartsWith("Top List Items") Then
                        ' Same last-row rule for summary targets.
                        For IntCounter1 = 1 To grdListScope.Rows - 1
                            'If condition not satisfied would mean listsummaryviews task is being applied to a task for
                            'a (virtualserver || Sites) with scope selected is connected list only.
                            If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                BlnIsRowPresent = IntSelectedPort > 0
                            Else
                                BlnIsRowPresent = True
                            End If
                        Next IntCounter1
201:                ElseIf strReportName.StartsWith("Newly Added Items") Or _
                        strReportName.StartsWith("Last Modified Items") Or _
                        strReportName.StartsWith("Version History") Then
                        ' Same last-row rule for item targets.
                        For IntCounter1 = 1 To grdListScope.Rows - 1
                            'If condition not satisfied would mean listuser task is being applied to a task for
                            'a (virtualserver || Sites) with scope selected is connected list only.
                            If grdListScope.TextMatrix(IntCounter1, 1) <> "Connected list only" Then
                                BlnIsRowPresent = IntSelectedPort > 0
                            Else
                                BlnIsRowPresent = True
                            End If
                        Next IntCounter1
202:                Else
                        ' Other targets are always updated.
                        BlnIsRowPresent = True
                    End If
                    ' A target with no suitable row keeps its task rows untouched.
                    If BlnIsRowPresent Then
                        'Removing existing items in the grid for the selected report
203:                    For IntCounter1 = 1 To grdListScope.Rows - 1
                            IntCounter2 = 1
204:                        Do Until IntCounter2 > MObjFrmTask.GrdListUrl.Rows - 1
                                'Remove the current url "ALL" scope is selected if present in hidden list
205:                            If HiddenLstList.Items(IntCount) = MObjFrmTask.GrdListUrl.TextMatrix(IntCounter2, 0) Then
                                    ' IntNewCount tracks the last row of the target seen, so
                                    ' replacement rows go where its rows were.
                                    IntNewCount = IntCounter2
206:                                If MObjFrmTask.GrdListUrl.TextMatrix(IntCounter2, 2) = "" Then
                                        ' Rows of the target with an empty URL are dropped; the
                                        ' rows appended at the end of this branch hold only a
                                        ' report name, so they are cleared here once real URLs are
                                        ' merged in.
                                        MObjFrmTask.GrdListUrl.RemoveItem(IntCounter2)
                                        'Updating row index in grid for adding the url to the correct row
207:                                ElseIf LCase(MObjFrmTask.GrdListUrl.TextMatrix(IntCounter2, 2)) = LCase(grdListScope.TextMatrix(IntCounter1, 0)) Then
                                        ' A row whose URL equals the scope URL ignoring case is
                                        ' removed so it is not duplicated when the scope rows are
                                        ' inserted.
                                        IntNewCount = IntCounter2
                                        MObjFrmTask.GrdListUrl.RemoveItem(IntCounter2)
208:                                Else
                                        IntCounter2 = IntCounter2 + 1
                                    End If
209:                            Else
                                    IntCounter2 = IntCounter2 + 1
                                End If
                            Loop
210:                    Next IntCounter1

                        'Adding items to the Group after the report is removed
211:                    For IntCounter1 = 1 To grdListScope.Rows - 1
222:                        If strReportName.StartsWith("List Users (Site only)") Then
                                ' Inserted rows carry the target's name in column 0; the per-type
                                ' tests match those used for the current report.
                                If Not IsPortal(grdListScope.TextMatrix(IntCounter1, 0)) And Not IsArea(grdListScope.TextMatrix(IntCounter1, 0)) Then
                                    MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = HiddenLstList.Items(IntCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                    IntNewCount = IntNewCount + 1
                                End If
223:                        ElseIf (strReportName.StartsWith("File Types (Library only)") Or _
                                strReportName.StartsWith("All Folder Items (Library only)") Or _
                                strReportName.StartsWith("Version History (Library only)")) And _
                                grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                ' Library targets again need "Connected list only" and a library
                                ' at that URL.
                                objSiteCollection = GetListFromUrl(grdListScope.TextMatrix(IntCounter1, 0), False)
                                If clsInfo.IsLibrary(objSiteCollection) Then
                                    MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = HiddenLstList.Items(IntCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                    IntNewCount = IntNewCount + 1
                                End If
                                objSiteCollection = Nothing
224:                        ElseIf strReportName.StartsWith("Date Last Modified") Or _
                                strReportName.StartsWith("Stale Lists") Or _
                                strReportName.StartsWith("Unused Lists") Or _
                                strReportName.StartsWith("Top List Size") Or _
                                strReportName.StartsWith("Top List Items") Then
                                ' Summary targets receive rows not scoped "Connected list only".
                                If grdListScope.TextMatrix(IntCounter1, 1) <> "Connected list only" Then
                                    MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = HiddenLstList.Items(IntCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                    IntNewCount = IntNewCount + 1
                                End If
                                ''===END==
225:                        ElseIf strReportName.StartsWith("Newly Added Items") Or _
                                strReportName.StartsWith("Last Modified Items") Or _
                                strReportName.StartsWith("Version History") Then
                                ' Item targets receive only rows scoped "Connected list only".
                                If grdListScope.TextMatrix(IntCounter1, 1) = "Connected list only" Then
                                    MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = HiddenLstList.Items(IntCount)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                    MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                    IntNewCount = IntNewCount + 1
                                End If
226:                        Else
                                ' Other targets receive every row.
                                MObjFrmTask.GrdListUrl.AddItem("", IntNewCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 0) = HiddenLstList.Items(IntCount)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 1) = grdListScope.TextMatrix(IntCounter1, 1)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 2) = grdListScope.TextMatrix(IntCounter1, 0)
                                MObjFrmTask.GrdListUrl.TextMatrix(IntNewCount, 3) = grdListScope.TextMatrix(IntCounter1, 2)
                                IntNewCount = IntNewCount + 1
                            End If
                        Next IntCounter1
                    End If
                Next IntCount
                ' Every Apply To report keeps at least one row in GrdListUrl: if filtering left it
                ' none, a row with just the report name is appended at the bottom, with scope, URL
                ' and template empty.
                For IntCount = 0 To HiddenLstList.Items.Count - 1
                    IntCounter1 = 1
                    BlnIsRowPresent = False
                    For IntCounter = 1 To MObjFrmTask.GrdListUrl.Rows - 1
                        ' Report names are compared exactly, case included.
                        If HiddenLstList.Items(IntCount) = MObjFrmTask.GrdListUrl.TextMatrix(IntCounter, 0) Then
                            BlnIsRowPresent = True
                            Exit For
                        End If
                    Next IntCounter
                    If BlnIsRowPresent = False Then
                        MObjFrmTask.GrdListUrl.AddItem("")
                        MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Rows - 1, 0) = HiddenLstList.Items(IntCount)
                    End If
                Next IntCount

            End If
            'Selecting the first row if the selected row is zero and adjusting the width of the grid
            If MObjFrmTask.GrdListUrl.Row = 0 Then
                ' The same header guard and autosize as the other grids; this runs for List
                ' Templates as well as for list reports.
                MObjFrmTask.GrdListUrl.Row = 1
            Else
                MObjFrmTask.GrdListUrl.IsSelected(MObjFrmTask.GrdListUrl.Row) = True
            End If

            'Adjusting width of Grid to Data
            MObjFrmTask.GrdListUrl.AutoSizeMode = flexAutoSizeColWidth
            MObjFrmTask.GrdListUrl.AutoSize(0, MObjFrmTask.GrdListUrl.Cols - 1)

        End If
        ' Marked changed even when nothing was copied, for example when every scope row was
        ' refused.
        MObjFrmTask.MBlnIsReportChanged = True
        Cursor.Current = Cursors.Default
        ' Leaves before the handler label so normal completion is not logged as an error.
        Exit Sub

' Logs the form name, method name, last numeric label reached (Err.Erl), error number and
' description.
ErrorHandler:
        GObjGlobal.Log_Error(Me.Name, GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Execution continues with the statement after the failure, so a failed lookup inside a
        ' loop still lets later rows be processed.
        Resume Next

    End Sub

    ''' <summary>
    ''' Handles both Change Scope buttons: frmChangeScope receives this form through
    ''' MObjFrmSpecifyURL and its PrepareForLoad runs before the modal display. The task is marked
    ''' changed whatever the dialog returns.
    ''' </summary>
    Private Sub cmdChangeScope_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeListScope.Click, cmdChangeSiteScope.Click

        Dim ObjFrmChangeScope As frmChangeScope

        ObjFrmChangeScope = New frmChangeScope
        ObjFrmChangeScope.MObjFrmSpecifyURL = Me
        ObjFrmChangeScope.PrepareForLoad()
        ObjFrmChangeScope.ShowDialog()
        ObjFrmChangeScope = Nothing
        MObjFrmTask.MBlnIsReportChanged = True

    End Sub

    ''' <summary>
    ''' Configures the form for one report before it is shown. Panel selects "VIRTUALSERVER", "SITE"
    ''' or "LIST"; any other value changes nothing. The chosen scope grid is reset to its header and
    ''' filled from task rows whose column 0 equals that of the task grid's current row, so that
    ''' grid must have this report's row selected. Radio buttons default by report type and are then
    ''' overridden by the current task row's scope.
    ''' </summary>
    Public Sub PrepareForLoad(ByVal Panel As String, ByVal ReportName As String)

        Dim IntGridRow As Integer

        'Setting Controls deoending on the scope
        Select Case Panel
            Case "VIRTUALSERVER"
                'Loading properties of grid Scope
                SetVirtualServerGridProperties()
                ' Only the chosen panel stays visible and it is brought to the front;
                ' cmdApplyTo_Click relies on these Visible flags to pick a hidden list.
                pnlVirtualServer.Visible = True
                pnlSite.Visible = False
                pnlList.Visible = False
                pnlVirtualServer.BringToFront()
                lblVirtualServerReportName.Text = ReportName
                ' Only these three reports may target chosen virtual servers; every other report
                ' is fixed to "All virtual servers".
                If ReportName.StartsWith("Site Collection Summary") Or ReportName.StartsWith("Page Visits") Or ReportName.StartsWith("Disk Quota Limits and Usage") Then
                    optSelectVirtualServer.Enabled = True
                    ' "NA" in the URL column marks the "All virtual servers" mode written by
                    ' cmdOK_Click, so it re-selects that option and disables URL entry. Checking a
                    ' radio button here also raises its CheckedChanged handler when the value
                    ' changes, which sets the same controls.
                    If MObjFrmTask.grdVirtualServer.TextMatrix(MObjFrmTask.grdVirtualServer.Row, 2) = "NA" Then
                        optAllVirtualServers.Checked = True
                        lblVSURL.Enabled = False
                        txtVSURL.Enabled = False
                        cmdAddVS.Enabled = False
                        cmdBrowseVS.Enabled = False
                        grdVirtualServerScope.Enabled = False
                        cmdRemoveVS.Enabled = False
                    Else
                        optSelectVirtualServer.Checked = True
                        lblVSURL.Enabled = True
                        txtVSURL.Enabled = True
                        cmdAddVS.Enabled = True
                        cmdBrowseVS.Enabled = True
                        grdVirtualServerScope.Enabled = True
                        cmdRemoveVS.Enabled = True
                    End If
                    ' Rows are copied only when the current task row holds a real URL, so an "NA"
                    ' or empty row leaves the scope grid empty.
                    If MObjFrmTask.grdVirtualServer.TextMatrix(MObjFrmTask.grdVirtualServer.Row, 2) <> "NA" And MObjFrmTask.grdVirtualServer.TextMatrix(MObjFrmTask.grdVirtualServer.Row, 2) <> "" Then
                        ' Every task row with the same report name contributes its URL, not only
                        ' the current row; three "Page Visits" rows give three scope rows.
                        For IntGridRow = 1 To MObjFrmTask.grdVirtualServer.Rows - 1
                            If MObjFrmTask.grdVirtualServer.TextMatrix(IntGridRow, 0) = MObjFrmTask.grdVirtualServer.TextMatrix(MObjFrmTask.grdVirtualServer.Row, 0) Then
                                grdVirtualServerScope.AddItem("")
                                grdVirtualServerScope.TextMatrix(grdVirtualServerScope.Rows - 1, 0) = MObjFrmTask.grdVirtualServer.TextMatrix(IntGridRow, 2)
                            End If
                        Next IntGridRow
                        If grdVirtualServerScope.Rows > 1 Then
                            grdVirtualServerScope.Row = 1

                            'Adjusting width of Grid to Data
                            grdVirtualServerScope.AutoSizeMode = flexAutoSizeColWidth
                            grdVirtualServerScope.AutoSize(0, grdVirtualServerScope.Cols - 1)
                        End If
                    End If
                Else
                    ' URL entry is shut off entirely for reports that only support all virtual
                    ' servers.
                    optSelectVirtualServer.Enabled = False
                    optAllVirtualServers.Enabled = True
                    optAllVirtualServers.Checked = True
                    lblVSURL.Enabled = False
                    txtVSURL.Enabled = False
                    cmdAddVS.Enabled = False
                    cmdBrowseVS.Enabled = False
                    grdVirtualServerScope.Enabled = False
                    cmdRemoveVS.Enabled = False
                End If

                ' OK and Apply To are usable in "All virtual servers" mode even with an empty
                ' grid, because that mode needs no URL.
                cmdApplyTo.Enabled = (grdVirtualServerScope.Enabled And grdVirtualServerScope.Rows > 1) Or optAllVirtualServers.Checked
                cmdOK.Enabled = (grdVirtualServerScope.Enabled And grdVirtualServerScope.Rows > 1) Or optAllVirtualServers.Checked
            Case "SITE"
                'Loading properties of grid Scope
                SetSiteGridProperties()
                pnlVirtualServer.Visible = False
                pnlSite.Visible = True
                pnlList.Visible = False
                pnlSite.BringToFront()
                lblSiteReportName.Text = ReportName
                ' Site Templates and List Templates are fixed to "All sites in virtual server"
                ' with both connected-site options disabled; other reports default to "Connected
                ' site only".
                If ReportName.StartsWith("Site Templates") Or ReportName.StartsWith("List Templates") Then
                    cmdChangeSiteScope.Enabled = False
                    cmdChangeListScope.Enabled = False
                    optConnectedSiteOnly.Enabled = False
                    optConnectedandSubSites.Enabled = False
                    optAllSitesinVirtualServer.Checked = True
                Else
                    cmdChangeSiteScope.Enabled = True
                    optConnectedSiteOnly.Enabled = True
                    optConnectedandSubSites.Enabled = True
                    optConnectedSiteOnly.Checked = True
                End If
                ' For reports other than List Templates, the current task row's scope text
                ' overrides the default when it matches one of the three known values.
                If Not ReportName.StartsWith("List Templates") Then
                    If MObjFrmTask.grdSiteUrl.TextMatrix(MObjFrmTask.grdSiteUrl.Row, 1) = "All sites in virtual server" Then
                        optAllSitesinVirtualServer.Checked = True
                    ElseIf MObjFrmTask.grdSiteUrl.TextMatrix(MObjFrmTask.grdSiteUrl.Row, 1) = "Connected site and its sub-sites" Then
                        optConnectedandSubSites.Checked = True
                    ElseIf MObjFrmTask.grdSiteUrl.TextMatrix(MObjFrmTask.grdSiteUrl.Row, 1) = "Connected site only" Then
                        optConnectedSiteOnly.Checked = True
                    End If
                End If

                ' List Templates rows live in GrdListUrl, so they are read from there with the URL
                ' in column 2 and the scope in column 1; other reports read grdSiteUrl.
                If LblSiteReportName.Text.StartsWith("List Templates") Then
                    If MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 2) <> "" Then
                        For IntGridRow = 1 To MObjFrmTask.GrdListUrl.Rows - 1
                            If MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 0) = MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 0) Then
                                grdSiteScope.AddItem("")
                                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 0) = MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 2)
                                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 1) = MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 1)
                            End If
                        Next IntGridRow
                    End If
                Else
                    If MObjFrmTask.grdSiteUrl.TextMatrix(MObjFrmTask.grdSiteUrl.Row, 2) <> "" Then
                        For IntGridRow = 1 To MObjFrmTask.grdSiteUrl.Rows - 1
                            If MObjFrmTask.grdSiteUrl.TextMatrix(IntGridRow, 0) = MObjFrmTask.grdSiteUrl.TextMatrix(MObjFrmTask.grdSiteUrl.Row, 0) Then
                                grdSiteScope.AddItem("")
                                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 0) = MObjFrmTask.grdSiteUrl.TextMatrix(IntGridRow, 2)
                                grdSiteScope.TextMatrix(grdSiteScope.Rows - 1, 1) = MObjFrmTask.grdSiteUrl.TextMatrix(IntGridRow, 1)
                            End If
                        Next IntGridRow
                    End If
                End If
                ' Button states depend on whether any row was loaded; with none, only the add and
                ' browse controls remain useful.
                cmdOK.Enabled = grdSiteScope.Rows > 1
                cmdChangeSiteScope.Enabled = grdSiteScope.Rows > 1
                cmdApplyTo.Enabled = grdSiteScope.Rows > 1 And Not LblSiteReportName.Text.StartsWith("List Templates")
                cmdRemoveSite.Enabled = grdSiteScope.Rows > 1
                If grdSiteScope.Rows > 1 Then
                    grdSiteScope.Row = 1
                    'Adjusting width of Grid to Data
                    grdSiteScope.AutoSizeMode = flexAutoSizeColWidth
                    grdSiteScope.AutoSize(0, grdSiteScope.Cols - 1)
                End If

            Case "LIST"
                'Loading properties of grid Scope
                SetListGridProperties()
                pnlVirtualServer.Visible = False
                pnlSite.Visible = False
                pnlList.Visible = True
                pnlList.BringToFront()
                lblListReportName.Text = ReportName
                ' Summary reports disable "Connected list only" and default to all lists in the
                ' site and sub-sites; the two item reports and "Version History (Library only)"
                ' allow only "Connected list only"; other reports allow all three and default to
                ' "Connected list only".
                If ReportName.StartsWith("Unused Lists") Or _
                ReportName.StartsWith("Stale Lists") Or _
                ReportName.StartsWith("Top List Size") Or _
                ReportName.StartsWith("Top List Items") Or _
                ReportName.StartsWith("Date Last Modified") Then
                    optConnectedListOnly.Enabled = False
                    optAllListsinConnectedandSubSites.Enabled = True
                    optAllListsintheConnectedSite.Enabled = True
                    optAllListsinConnectedandSubSites.Checked = True
                ElseIf ReportName.StartsWith("Newly Added Items") Or _
                        ReportName.StartsWith("Last Modified Items") Or _
                        ReportName.StartsWith("Version History (Library only)") Then
                    optConnectedListOnly.Enabled = True
                    optAllListsintheConnectedSite.Enabled = False
                    optAllListsinConnectedandSubSites.Enabled = False
                    optConnectedListOnly.Checked = True
                Else
                    optConnectedListOnly.Enabled = True
                    optAllListsintheConnectedSite.Enabled = True
                    optAllListsinConnectedandSubSites.Enabled = True
                    optConnectedListOnly.Checked = True
                End If
                ' The current task row's scope, when it is one of the recognised texts, replaces
                ' that default.
                If MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 1) = "Connected list only" Then
                    optConnectedListOnly.Checked = True
                ElseIf MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 1) = "All lists in the connected site" Then
                    optAllListsintheConnectedSite.Checked = True
                ElseIf MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 1) = "All lists in the connected site and its sub-sites" Then
                    optAllListsinConnectedandSubSites.Checked = True
                ElseIf MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 1) = "All sites in the virtual server" Then
                    optConnectedListOnly.Checked = False
                    optAllListsintheConnectedSite.Checked = False
                    optAllListsintheConnectedSite.Checked = False
                    optAllSitesinVirtualServer.Checked = True
                End If
                ' Rows of the same report are copied with URL, scope and template from task
                ' columns 2, 1 and 3.
                If MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 2) <> "" Then
                    For IntGridRow = 1 To MObjFrmTask.GrdListUrl.Rows - 1
                        If MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 0) = MObjFrmTask.GrdListUrl.TextMatrix(MObjFrmTask.GrdListUrl.Row, 0) Then
                            grdListScope.AddItem("")
                            grdListScope.TextMatrix(grdListScope.Rows - 1, 0) = MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 2)
                            grdListScope.TextMatrix(grdListScope.Rows - 1, 1) = MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 1)
                            grdListScope.TextMatrix(grdListScope.Rows - 1, 2) = MObjFrmTask.GrdListUrl.TextMatrix(IntGridRow, 3)
                        End If
                    Next IntGridRow
                End If
                ' Button states follow the loaded row count, with list type selection kept off for
                ' the three report types that never use it.
                cmdChangeListScope.Enabled = grdListScope.Rows > 1
                cmdSelectListType.Enabled = grdListScope.Rows > 1 And _
                                                Not LblListReportName.Text.StartsWith("List Visits") And _
                                                Not LblListReportName.Text.StartsWith("List Hits Summary") And _
                                                Not LblListReportName.Text.StartsWith("Last Deleted Items")
                cmdRemoveList.Enabled = grdListScope.Rows > 1
                cmdApplyTo.Enabled = grdListScope.Rows > 1
                cmdOK.Enabled = grdListScope.Rows > 1
                If grdListScope.Rows > 1 Then
                    grdListScope.Row = 1
                    'Adjusting width of Grid to Data
                    grdListScope.AutoSizeMode = flexAutoSizeColWidth
                    grdListScope.AutoSize(0, grdListScope.Cols - 1)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the virtual server scope grid as one column with the header "URL". Setting Rows to
    ''' 0 clears rows loaded by an earlier call, and FixedRows = 1 after AddItem makes that header
    ''' row 0, so data rows start at 1 as every handler assumes.
    ''' </summary>
    Private Sub SetVirtualServerGridProperties()

        Dim IntCounter As Integer

        grdVirtualServerScope.Cols = 1
        grdVirtualServerScope.Rows = 0
        grdVirtualServerScope.ColWidth(0) = 6000
        grdVirtualServerScope.AddItem("URL")
        grdVirtualServerScope.FixedRows = 1
        For IntCounter = 0 To grdVirtualServerScope.Cols - 1
            grdVirtualServerScope.ColAlignment(IntCounter) = 0
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the site scope grid with columns URL and Scope, which the add handler and
    ''' cmdOK_Click index as 0 and 1.
    ''' </summary>
    Private Sub SetSiteGridProperties()

        Dim IntCounter As Integer

        grdSiteScope.Cols = 2
        grdSiteScope.Rows = 0
        grdSiteScope.ColWidth(0) = 4000
        grdSiteScope.ColWidth(1) = 2500
        ' The vbTab splits the header text across the two columns.
        grdSiteScope.AddItem("URL" & vbTab & "Scope")
        grdSiteScope.FixedRows = 1
        For IntCounter = 0 To grdSiteScope.Cols - 1
            grdSiteScope.ColAlignment(IntCounter) = 0
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the list scope grid with columns URL, Scope and List Template, indexed as 0, 1 and
    ''' 2 by the add handlers, cmdSelectListType_Click and cmdOK_Click.
    ''' </summary>
    Private Sub SetListGridProperties()

        Dim IntCounter As Integer

        grdListScope.Cols = 3
        grdListScope.Rows = 0
        grdListScope.ColWidth(0) = 4000
        grdListScope.ColWidth(1) = 2500
        grdListScope.ColWidth(2) = 1500
        grdListScope.AddItem("URL" & vbTab & "Scope" & vbTab & "List Template")
        grdListScope.FixedRows = 1
        For IntCounter = 0 To grdListScope.Cols - 1
            grdListScope.ColAlignment(IntCounter) = 0
        Next

    End Sub

    ''' <summary>
    ''' Switches to "All virtual servers" mode: URL entry and the grid are disabled, and OK and
    ''' Apply To are enabled because this mode needs no URL. The body does not test Checked, so it
    ''' runs the same way when this button is being cleared.
    ''' </summary>
    Private Sub optAllVirtualServers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllVirtualServers.CheckedChanged

        lblVSURL.Enabled = False
        txtVSURL.Enabled = False
        cmdAddVS.Enabled = False
        cmdBrowseVS.Enabled = False
        cmdRemoveVS.Enabled = False
        grdVirtualServerScope.Enabled = False
        cmdApplyTo.Enabled = True
        cmdOK.Enabled = True

    End Sub

    ''' <summary>
    ''' Re-enables URL entry; Remove, OK and Apply To depend on the grid holding a data row, so an
    ''' empty grid keeps them off until a URL is added.
    ''' </summary>
    Private Sub optSelectVirtualServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectVirtualServer.CheckedChanged

        lblVSURL.Enabled = True
        txtVSURL.Enabled = True
        cmdAddVS.Enabled = True
        cmdBrowseVS.Enabled = True
        cmdRemoveVS.Enabled = IIf(grdVirtualServerScope.Rows > 1, True, False)
        grdVirtualServerScope.Enabled = True
        cmdApplyTo.Enabled = (grdVirtualServerScope.Rows > 1) And True
        cmdOK.Enabled = (grdVirtualServerScope.Rows > 1) And True

    End Sub

    ''' <summary>
    ''' After a user resize, word wrap is switched on and row heights are fitted to the content; the
    ''' add handlers switch AutoSizeMode back to column width before their own AutoSize call.
    ''' </summary>
    Private Sub grdVirtualServerScope_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdVirtualServerScope.AfterUserResize

        grdVirtualServerScope.WordWrap = True

        'Adjusting height of Grid rows to Data
        grdVirtualServerScope.AutoSizeMode = flexAutoSizeRowHeight
        grdVirtualServerScope.AutoSize(0, grdVirtualServerScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' Same word-wrap and row-height fitting for the site scope grid.
    ''' </summary>
    Private Sub grdSiteScope_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdSiteScope.AfterUserResize

        grdSiteScope.WordWrap = True

        'Adjusting height of Grid rows to Data
        grdSiteScope.AutoSizeMode = flexAutoSizeRowHeight
        grdSiteScope.AutoSize(0, grdSiteScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' Same word-wrap and row-height fitting for the list scope grid.
    ''' </summary>
    Private Sub grdListScope_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdListScope.AfterUserResize

        grdListScope.WordWrap = True

        'Adjusting height of Grid rows to Data
        grdListScope.AutoSizeMode = flexAutoSizeRowHeight
        grdListScope.AutoSize(0, grdListScope.Cols - 1)

    End Sub

    ''' <summary>
    ''' Remove is enabled only when data rows exist and the click landed on a cell; MouseRow or
    ''' MouseCol is -1 for a click outside the cells. The remove handler checks the current row
    ''' again, including the header row 0.
    ''' </summary>
    Private Sub grdVirtualServerScope_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdVirtualServerScope.ClickEvent

        If grdVirtualServerScope.Rows = 1 Or grdVirtualServerScope.MouseRow = -1 Or grdVirtualServerScope.MouseCol = -1 Then
            cmdRemoveVS.Enabled = False
        Else
            cmdRemoveVS.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Same click rule for the site scope grid's Remove button.
    ''' </summary>
    Private Sub grdSiteScope_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSiteScope.ClickEvent

        If grdSiteScope.Rows = 1 Or grdSiteScope.MouseRow = -1 Or grdSiteScope.MouseCol = -1 Then
            cmdRemoveSite.Enabled = False
        Else
            cmdRemoveSite.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Same click rule for the list scope grid's Remove button.
    ''' </summary>
    Private Sub grdListScope_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdListScope.ClickEvent

        If grdListScope.Rows = 1 Or grdListScope.MouseRow = -1 Or grdListScope.MouseCol = -1 Then
            cmdRemoveList.Enabled = False
        Else
            cmdRemoveList.Enabled = True
        End If

    End Sub

End Class
