''' <summary>
''' Lets the user pick a SharePoint virtual server, a site or area, or a document library from a
''' tree that loads on demand under a node named after this machine. The choice goes back through
''' GObjInputInfo.Input, or in multi-select mode through the scope grids of frmSpecifyURL.
''' LoadDetails fills in the virtual servers when the form is first activated or shown. Deeper
''' levels are built in BeforeExpand by AddWSSSiteCollection, AddWebs, ModSPS.AddAreas and
''' AddLibraries, and BeforeCollapse discards them, so each expansion reads the server again. Node
''' tags drive the routing: an SPVirtualServer object, a URL prefixed with "S" or "A", or "DocLib".
''' In multi-select mode UpdateToList toggles a node's image between 25 and 26 and keeps grdTemp in
''' step, and cmdOk_Click copies grdTemp into frmSpecifyURL.
''' </summary>
Public Class frmConnect
Inherits System.Windows.Forms.Form
#Region "Declaration"
    Public blnNA As Boolean                 'Flag variable to hold sps enabled or not
    ''' <summary>
    ''' Not read anywhere in this form.
    ''' </summary>
    Public MObjFrmTask As frmTask
    ''' <summary>
    ''' Must be assigned before OK is pressed in multi-select mode, because cmdOk_Click reads its
    ''' visible panel and writes into its scope grids.
    ''' </summary>
    Public MObjFrmSpecifyURL As frmSpecifyURL
    ''' <summary>
    ''' Read by tvTarget_AfterSelect in site mode, so it must be assigned whenever
    ''' GObjInputInfo.blnIsSite is set.
    ''' </summary>
    Public MObjFrmQuickReports As frmQuickReports
    ''' <summary>
    ''' After a multi-select OK, these three flags are True when at least one picked URL was already
    ''' present in the matching scope grid of frmSpecifyURL.
    ''' </summary>
    Public blnListURLAdded As Boolean
    Public blnSiteURLAdded As Boolean
    Public blnVirtualServerURLAdded As Boolean
    ''' <summary>
    ''' Read in frmconnect_Load, LoadDetails and the tree handlers, so it has to be set before the
    ''' form loads.
    ''' </summary>
    Public MBAllowMultiSelect As Boolean = False      'Allows to select multiple web pages
    ''' <summary>
    ''' Text that Timer1_Tick applies to the tree tooltip.
    ''' </summary>
    Private MStrToolTip As String
    ''' <summary>
    ''' Second output of GetPath, which overwrites it on each call.
    ''' </summary>
    Private MStrFolderUrl As String
    ''' <summary>
    ''' Library name that GetPath writes; cmdOk_Click and UpdateToList turn it into the list's
    ''' internal name.
    ''' </summary>
    Private GStrGlobalList As String
    Private MBlnActivated As Boolean = False
    Private MBlnCanCollect As Boolean = False
    ''' <summary>
    ''' Set to True each time UpdateToList adds a row to grdTemp or removes one.
    ''' </summary>
    Private blnIsURLAddedOrRemoved As Boolean = False
#End Region

    Private Sub frmconnect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'POST R2
        If MBAllowMultiSelect Then
            ' Row 0 is the header row; the rows added later hold the title in column 0 and the URL
            ' in column 1.
            grdTemp.Cols = 2
            grdTemp.Rows = 1
        End If
        ' The caption depends on the mode flags, for example blnIsList with GBlnIsWSS True gives
        ' "Select a Windows SharePoint Services List", and neither list nor site gives "Select a
        ' Virtual Server".
        Me.Text = "Select a " & IIf(GObjInputInfo.blnIsList, "" & IIf(GBlnIsWSS, "Windows SharePoint Services", "SharePoint") & " List", IIf(GObjInputInfo.blnIsSite, "" & IIf(GBlnIsWSS, "Windows SharePoint Services Site", "SharePoint Site/Area") & "", "Virtual Server"))
        If GBlnIsWSS Then
            lblOption.Text = "Show Sites by:"
        End If
        ' Cleared so that closing without OK, or an error in cmdOk_Click, hands back an empty
        ' selection.
        GObjInputInfo.Input = ""
        MBlnCanCollect = True
    End Sub

    Private Sub frmConnect_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        ' Activated fires again whenever the dialog regains focus, for example after a message
        ' box. The tree is loaded only while it has no root. Shown starts it as well: under Mono
        ' a window manager without EWMH (or none) never raises Activated.
        If Me.tvTarget.GetNodeCount(False) = 0 Then
            LoadDetails()
            GC.Collect()
        Else
            'NA
        End If
    End Sub

#Region "Load Details"
    ''' <summary>
    ''' Builds the first tree level in two passes. A visible placeholder root with a "Searching
    ''' virtual servers..." child is shown and painted first. A second, detached root is then filled
    ''' with one child per virtual server while updates are suspended, and finally replaces the
    ''' placeholder. Line labels feed Err.Erl, which the error handler uses to choose its message.
    ''' </summary>
    Public Sub LoadDetails()
        Dim TvNode, tmpTvNode As FennodexTreeNode
        Dim web As Microsoft.SharePoint.SPWeb
        Dim siteCollection As Microsoft.SharePoint.Administration.SPVirtualServerCollection
        Dim virtualServer As Microsoft.SharePoint.Administration.SPVirtualServer
        Dim objGlobalAdmin As Microsoft.SharePoint.Administration.SPGlobalAdmin
        On Error GoTo Err_Renamed
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' WSS shows only "Sites"; the portal also shows "/Areas".
        Me.lblOption.Text = "Show Sites" & IIf(Not GBlnIsWSS, "/Areas", "") & " by: "

        ' The refresh forces the label and the placeholder tree to paint before the slow
        ' enumeration starts.
        Me.Refresh()
1:      TvNode = New FennodexTreeNode(System.Environment.MachineName.ToString, 8, "")
2:      TvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
3:      tvTarget.Nodes.Add(TvNode)
4:      tvTarget.SelectedNode = TvNode
5:      tmpTvNode = New FennodexTreeNode("Searching virtual servers...", 5, "")

6:      tmpTvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
7:      TvNode.Nodes.Add(tmpTvNode)
8:      TvNode.Expand()
9:      Me.tvTarget.Refresh()
10:     tvTarget.BeginUpdate()
11:     TvNode = New FennodexTreeNode(System.Environment.MachineName.ToString, 8, "")    'Root node

12:     TvNode.Tag = "Server"
13:
        ' An empty string means the check passed; any other text is shown as a warning and stops
        ' the load.
        Dim errMesg As String = ARKSPSupport.clsInfo.CheckIIS(GObjGlobal)
        If Not errMesg = "" Then
            MessageBox.Show(errMesg, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.BringToFront()
            ' The selected node is still the placeholder root, so this removes its "Searching"
            ' child and leaves a bare machine node.
            Me.tvTarget.SelectedNode.Nodes.Clear()
            ' Balances the BeginUpdate above; without it the tree would stay frozen.
            tvTarget.EndUpdate()
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        SetStatus("Retrieving IIS Configuration")

16:     objGlobalAdmin = New Microsoft.SharePoint.Administration.SPGlobalAdmin

17:     siteCollection = objGlobalAdmin.VirtualServers

18:     MDIform.InitiateProgressBar(siteCollection.Count)
19:     For Each virtualServer In siteCollection
20:         tmpTvNode = New FennodexTreeNode(virtualServer.Description & " [ " & virtualServer.Port.ToString & " ]", 5, "")

21:         If Not virtualServer.State = Microsoft.SharePoint.Administration.SPVirtualServerState.Ready Then
22:             tmpTvNode.Text = virtualServer.Description & " [ " & virtualServer.Port.ToString & " ] (" & virtualServer.State.ToString & ")"

23:             tmpTvNode.ForeColor = Color.FromArgb(255, 128, 128)
            Else
                ' Image 25 is the image the multi-select handlers act on, and it is used only when
                ' the user is choosing virtual servers in multi-select mode.
                If GObjInputInfo.blnIsVirtualServer Then
                    If MBAllowMultiSelect Then
                        tmpTvNode.ImageIndex = 25
                        tmpTvNode.SelectedImageIndex = 25
                    Else
                        tmpTvNode.ImageIndex = 5
                        tmpTvNode.SelectedImageIndex = 5
                    End If
                Else
                    tmpTvNode.ImageIndex = 5
                    tmpTvNode.SelectedImageIndex = 5
                End If
                ' Ready servers carry the SPVirtualServer object as their tag; BeforeExpand,
                ' AfterSelect and cmdOk_Click test it by type. Servers in any other state get no
                ' tag, no child and a pink "(State)" suffix, so they cannot be expanded.
                tmpTvNode.Tag = virtualServer
                ' The dummy child gives the node a plus sign so that BeforeExpand fires;
                ' BeforeExpand clears it before adding the real children.
                tmpTvNode.Nodes.Add(New FennodexTreeNode("Loading...", 5, ""))
            End If
            tmpTvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
            TvNode.Nodes.Add(tmpTvNode)

            ' Advances the bar that was sized to siteCollection.Count before the loop.
            MDIform.UpdateProgressBar()

            tmpTvNode = Nothing
        Next
        objGlobalAdmin.Dispose()
        objGlobalAdmin = Nothing
        siteCollection = Nothing

        ' Only now is the placeholder root replaced by the fully built root, inside the same
        ' BeginUpdate block.
        tvTarget.Nodes.Clear()
        TvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
        tvTarget.Nodes.Add(TvNode)
        TvNode.Expand()
        tvTarget.SelectedNode = TvNode
        TvNode = Nothing
        tmpTvNode = Nothing
        tvTarget.EndUpdate()
        ' Virtual servers are the last level in virtual server mode, so lines and plus signs are
        ' hidden.
        tvTarget.ShowLines = Not GObjInputInfo.blnIsVirtualServer
        tvTarget.ShowPlusMinus = Not GObjInputInfo.blnIsVirtualServer

        ClearStatus()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        GC.Collect()
        Exit Sub
Err_Renamed:
        ' The handler tells apart three failures: this message text, errors raised from label 16
        ' to label 19 (creating SPGlobalAdmin and enumerating its VirtualServers), and everything
        ' else. The first only warns; the other two log the error and close the dialog.
        If InStr(Err.Description, "Failure decoding embedded permission set object.") > 0 Then
            ClearStatus()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MessageBox.Show("ARKSP v4.5 run only on windows server 2003." & vbCrLf & " SharePoint Portal Server 2003/Windows SharePoint Services 2003 should be installed in windows server 2003.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Err.Erl is the last numbered label reached before the error.
        If Err.Erl >= 16 And Err.Erl <= 19 Then
            GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
            MessageBox.Show("Unable to enumerate virtual servers. Ensure the currently logged on user has sufficient rights.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ClearStatus()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.Close()
        Else
            GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
            MessageBox.Show("Unable to enumerate virtual servers." & vbNewLine & Err.Description, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ClearStatus()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.Close()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' In multi-select mode the space bar toggles the selected node through UpdateToList, but only
    ''' for nodes showing image 25 or 26.
    ''' </summary>
    Private Sub tvTarget_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tvTarget.KeyPress
        'POST R2
        On Error GoTo Err_Renamed
        If Not MBAllowMultiSelect Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
1:
        Dim TvNode, TvNode2 As System.Windows.Forms.TreeNode
2:      TvNode = tvTarget.SelectedNode
        If Not TvNode Is Nothing Then
            If (TvNode.ImageIndex = 25 Or TvNode.ImageIndex = 26) AndAlso e.KeyChar = " " Then
                UpdateToList(TvNode)
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' In multi-select mode a left click toggles a node through UpdateToList. The hit area runs
    ''' from 18 pixels left of the text bounds to their right edge, which covers the node image as
    ''' well as the label.
    ''' </summary>
    Private Sub tvTarget_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTarget.MouseDown
        On Error GoTo Err_Renamed
        If Not MBAllowMultiSelect Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
1:
        Dim TvNode As System.Windows.Forms.TreeNode
2:      TvNode = Me.tvTarget.GetNodeAt(New Point(e.X, e.Y))
        If Not TvNode Is Nothing Then
3:          If MouseButtons = Windows.Forms.MouseButtons.Left Then
                Dim rec As System.Drawing.Rectangle = TvNode.Bounds
                If e.X >= rec.Left - 18 Then
                    If e.X <= rec.Right Then
                        If TvNode.ImageIndex = 25 Or TvNode.ImageIndex = 26 Then
                            UpdateToList(TvNode)
                        End If
                    End If
                End If
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a node's children on demand. The dummy children are cleared, then the tag chooses the
    ''' builder: virtual servers get site collections unless virtual servers are the target, "S" and
    ''' "A" URLs get child webs or areas, and in list mode "S", "A" and "DocLib" nodes also get
    ''' libraries. The root is skipped so the virtual server level is never rebuilt.
    ''' </summary>
    Private Sub tvTarget_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTarget.BeforeExpand
        Dim list As Microsoft.SharePoint.SPList
        Dim tvNode As FennodexTreeNode
        On Error GoTo Err_Renamed
        ' The root's virtual server children are built once in LoadDetails and must not be cleared
        ' here.
        If e.Node.Parent Is Nothing Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        e.Node.Nodes.Clear()
        ' In virtual server mode no children are added, so the expanded server ends up empty.
        If e.Node.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" And GObjInputInfo.blnIsVirtualServer Then
1:
        Else
            If e.Node.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
2:              AddWSSSiteCollection(e.Node)
3:
            Else
4:              If e.Node.Tag.ToString.StartsWith("A") Then
                    ModSPS.AddAreas(e.Node, grdTemp, optTitle.Checked, MBAllowMultiSelect)
                End If
5:              If e.Node.Tag.ToString.StartsWith("S") Then
                    AddWebs(e.Node)
                End If
6:              If GObjInputInfo.blnIsList Then
                    ' AddWebs sets GBlnNoPermission when it cannot enumerate child webs; libraries
                    ' are then not added under that node.
                    If Not GBlnNoPermission Then
7:                      If e.Node.Tag = "DocLib" Or e.Node.Tag.ToString.StartsWith("A") Or e.Node.Tag.ToString.StartsWith("S") Then
                            AddLibraries(e)
                        End If
                    End If
8:
                End If
9:
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ClearStatus()
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' On error the failure is logged and expansion carries on with the next statement, so a
        ' partly built level is kept.
        Resume Next
    End Sub

    ''' <summary>
    ''' Replaces the children with one blank placeholder, so the node can still expand and
    ''' BeforeExpand builds its children again. The root is exempt for the same reason as in
    ''' BeforeExpand.
    ''' </summary>
    Private Sub tvTarget_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTarget.BeforeCollapse
        If e.Node.Parent Is Nothing Then Exit Sub

        e.Node.Nodes.Clear()
        e.Node.Nodes.Add("")
    End Sub

    Private Sub tvTarget_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTarget.MouseLeave
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables OK for single-select picks only. The root is never valid. In list mode only "DocLib"
    ''' nodes are valid. Otherwise nodes whose text ends in one of the state suffixes that
    ''' LoadDetails appends to non-Ready servers are rejected. The site-mode block below can then
    ''' overrule either result.
    ''' </summary>
    Private Sub tvTarget_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTarget.AfterSelect
        On Error GoTo Err_Renamed
        If MBAllowMultiSelect Then Exit Sub
1:      If e.Node.Parent Is Nothing Then Me.cmdOk.Enabled = False : Exit Sub
        If GObjInputInfo.blnIsList Then Me.cmdOk.Enabled = e.Node.Tag.ToString = "DocLib" : GoTo LoopForward
        Me.cmdOk.Enabled = Not (e.Node.Text.EndsWith("(NeedExtend)") Or e.Node.Text.EndsWith("(NeedUpgrade)") Or e.Node.Text.EndsWith("(NotAdministrable)"))
' In list mode control jumps here, so the site-mode check still runs.
LoopForward:
12:     If GObjInputInfo.blnIsSite Then
            If Not MObjFrmQuickReports.optAllSitesinVirtualServer.Checked Then
                If e.Node.Tag.ToString = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
                    Me.cmdOk.Enabled = False
                Else
                    Me.cmdOk.Enabled = True
                End If
            End If
        End If
        Exit Sub
Err_Renamed:
        ' The failing node's path is logged as extra detail.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, e.Node.FullPath)
    End Sub

    ''' <summary>
    ''' Shows the node's ToolTipText only while the pointer is inside that node's text bounds;
    ''' anywhere else the tooltip is cleared.
    ''' </summary>
    Private Sub tvTarget_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTarget.MouseMove
        Dim TvNode As FennodexTreeNode
        On Error Resume Next
        ' Blank placeholder children are plain TreeNodes, so this conversion fails for them;
        ' Resume Next leaves TvNode Nothing and the tooltip is cleared.
        TvNode = Me.tvTarget.GetNodeAt(e.X, e.Y)
        If IsNothing(TvNode) Then tltpNode.SetToolTip(Me.tvTarget, "") : Exit Sub
        If Not TvNode.Bounds.Contains(e.X, e.Y) Then tltpNode.SetToolTip(Me.tvTarget, "") : Exit Sub
        tltpNode.SetToolTip(Me.tvTarget, TvNode.ToolTipText)
    End Sub

    ''' <summary>
    ''' Static counters persist between ticks, so the tooltip is applied only on every fifth tick,
    ''' and only when it differs case-insensitively from the last one applied. The timer then stops
    ''' itself and the count is reset.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        Static intTickCount As Integer = 0
        Static strOldToolTip As String = ""
        intTickCount += 1
        If intTickCount <> 5 Then Exit Sub
        If String.Compare(strOldToolTip.Trim, MStrToolTip, True) <> 0 Then
            tltpNode.SetToolTip(Me.tvTarget, MStrToolTip)
        End If
        strOldToolTip = MStrToolTip
        Timer1.Enabled = False
        intTickCount = 0
    End Sub

    ''' <summary>
    ''' In multi-select mode the rows of grdTemp are merged into the frmSpecifyURL grid whose panel
    ''' is visible. In single-select mode the selected node is turned into one URL in
    ''' GObjInputInfo.Input. Only success sets DialogResult and so closes the dialog; an error
    ''' clears Input and leaves the dialog open.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim strList As String, strFolder As String
        Dim site As Microsoft.SharePoint.SPSite
        On Error GoTo Err_1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If MBAllowMultiSelect Then
            Dim intCnt As Integer = 0
            Dim i, j, intRws As Integer
            blnListURLAdded = False
            blnSiteURLAdded = False
            blnVirtualServerURLAdded = False
1:          If MObjFrmSpecifyURL.pnlList.Visible = True Then
2:              For i = 1 To grdTemp.Rows - 1
                    For j = 1 To MObjFrmSpecifyURL.grdListScope.Rows - 1
                        ' Matching is case-insensitive on the URL: grdTemp column 1 against scope
                        ' column 0. Each inner loop stops at the first match, and intCnt counts
                        ' the duplicates.
                        If LCase(MObjFrmSpecifyURL.grdListScope.TextMatrix(j, 0)) = LCase(grdTemp.TextMatrix(i, 1)) Then
                            blnListURLAdded = True
                            intCnt = intCnt + 1
                            Exit For
                        End If
                    Next
                    ' A scope grid with only its header row always gets the URL. Example: grdTemp
                    ' holds two URLs and the first is already listed, so only the second is
                    ' appended, intCnt ends at 1 and blnListURLAdded ends True.
                    If MObjFrmSpecifyURL.grdListScope.Rows = 1 Or Not blnListURLAdded Then
                        MObjFrmSpecifyURL.grdListScope.AddItem("")
                        MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 0) = grdTemp.TextMatrix(i, 1)
                        If MObjFrmSpecifyURL.optAllListsinConnectedandSubSites.Checked Then
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 1) = "All lists in the connected site and its sub-sites"
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 2) = "All"
                        ElseIf MObjFrmSpecifyURL.optAllListsintheConnectedSite.Checked Then
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 1) = "All lists in the connected site"
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 2) = "All"
                        ElseIf MObjFrmSpecifyURL.optConnectedListOnly.Checked Then
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 1) = "Connected list only"
                            MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Rows - 1, 2) = "NA"
                        End If
                    End If
                    ' Reset per URL so that the next row's duplicate test starts clean; the final
                    ' value is taken from intCnt after the loop.
                    blnListURLAdded = False
35:
                Next
                blnListURLAdded = Not intCnt = 0
            ElseIf MObjFrmSpecifyURL.pnlSite.Visible = True Then
                For i = 1 To grdTemp.Rows - 1
                    For j = 1 To MObjFrmSpecifyURL.grdSiteScope.Rows - 1
                        If LCase(MObjFrmSpecifyURL.grdSiteScope.TextMatrix(j, 0)) = LCase(grdTemp.TextMatrix(i, 1)) Then
                            blnSiteURLAdded = True
                            intCnt = intCnt + 1
                            Exit For
                        End If
                    Next
                    ' Same merge as the list branch, with the site scope text chosen from
                    ' frmSpecifyURL's site option buttons.
                    If MObjFrmSpecifyURL.grdSiteScope.Rows = 1 Or Not blnSiteURLAdded Then
                        MObjFrmSpecifyURL.grdSiteScope.AddItem("")
                        MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Rows - 1, 0) = grdTemp.TextMatrix(i, 1)
                        If MObjFrmSpecifyURL.optAllSitesinVirtualServer.Checked Then
                            MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Rows - 1, 1) = "All sites in virtual server"
                        ElseIf MObjFrmSpecifyURL.optConnectedandSubSites.Checked Then
                            MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Rows - 1, 1) = "Connected site and its sub-sites"
                        ElseIf MObjFrmSpecifyURL.optConnectedSiteOnly.Checked Then
                            MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Rows - 1, 1) = "Connected site only"
                        End If
                    End If
                    blnSiteURLAdded = False
                Next
                blnSiteURLAdded = Not intCnt = 0
10:
            ElseIf MObjFrmSpecifyURL.pnlVirtualServer.Visible = True Then
11:             For i = 1 To grdTemp.Rows - 1
12:                 For j = 1 To MObjFrmSpecifyURL.grdVirtualServerScope.Rows - 1
13:                     If LCase(MObjFrmSpecifyURL.grdVirtualServerScope.TextMatrix(j, 0)) = LCase(grdTemp.TextMatrix(i, 1)) Then
14:                         blnVirtualServerURLAdded = True
15:                         intCnt = intCnt + 1
16:                         Exit For
17:
                        End If
18:
                    Next
19:                 If MObjFrmSpecifyURL.grdVirtualServerScope.Rows = 1 Or Not blnVirtualServerURLAdded Then
20:                     MObjFrmSpecifyURL.grdVirtualServerScope.AddItem("")
21:                     MObjFrmSpecifyURL.grdVirtualServerScope.TextMatrix(MObjFrmSpecifyURL.grdVirtualServerScope.Rows - 1, 0) = grdTemp.TextMatrix(i, 1)
23:
                    End If
24:                 blnVirtualServerURLAdded = False
                Next
                ' True when at least one picked virtual server URL was already in the grid.
                blnVirtualServerURLAdded = Not intCnt = 0
            End If
        Else
5:          If GObjInputInfo.blnIsList Then
                ' The library's parent tag is a prefixed site URL; Mid(..., 2) drops the "S" or
                ' "A". The result is that site URL, a slash, and the library's internal name from
                ' GetListInternalName.
                Dim web As Microsoft.SharePoint.SPWeb
6:              If Not tvTarget.SelectedNode.Tag = "DocLib" Then Exit Sub
8:              site = New Microsoft.SharePoint.SPSite(Mid(tvTarget.SelectedNode.Parent.Tag, 2))
                web = site.OpenWeb
9:              GetPath(tvTarget.SelectedNode, GStrGlobalList, MStrFolderUrl, web)
                web.Close()
                web.Dispose()
                site.Dispose()
                web = Nothing
                System.GC.Collect()
                GObjInputInfo.Input = Mid(tvTarget.SelectedNode.Parent.Tag.ToString, 2) & "/"
                strList = GStrGlobalList
                site = New Microsoft.SharePoint.SPSite(GObjInputInfo.Input)
                web = site.OpenWeb

                strFolder = GObjInputInfo.Input & GetListInternalName(strList, web)
                web.Close()
                web.Dispose()
                site.Dispose()
                web = Nothing
                System.GC.Collect()
            ElseIf GObjInputInfo.blnIsSite AndAlso Not TypeOf tvTarget.SelectedNode.Tag Is Microsoft.SharePoint.Administration.SPVirtualServer Then
                ' Site and area tags are the URL with a one-letter prefix, which this strips.
                strFolder = Mid(tvTarget.SelectedNode.Tag.ToString, 2)
            Else
                Dim VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer

                ' The remaining case is a virtual server node; its selection becomes the URL of
                ' the web opened at the server's root.
                VirtualServer = tvTarget.SelectedNode.Tag
                Dim web As Microsoft.SharePoint.SPWeb
                site = New Microsoft.SharePoint.SPSite(VirtualServer.Url.ToString)
                web = site.OpenWeb
                strFolder = web.Url
                web.Close()
                web.Dispose()
                site.Dispose()
                web = Nothing
                System.GC.Collect()
            End If
            GObjInputInfo.Input = strFolder
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Exit Sub
Err_1:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        GObjInputInfo.Input = ""
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub

    ''' <summary>
    ''' Adds one child per site collection of the virtual server held in AObjNode.Tag, using each
    ''' collection's top web. The text is the title when optTitle is checked, otherwise the last URL
    ''' segment. In multi-select mode the image follows grdTemp and then the virtual server node's
    ''' own image. Errors are logged and skipped with Resume Next, so one failing site does not stop
    ''' the rest.
    ''' </summary>
    Private Sub AddWSSSiteCollection(ByRef AObjNode As System.Windows.Forms.TreeNode)
        On Error GoTo Err_1
        Dim intCnt As Integer, i As Integer
        Dim virtualserver As Microsoft.SharePoint.Administration.SPVirtualServer
        Dim site As Microsoft.SharePoint.SPSite
        Dim web As Microsoft.SharePoint.SPWeb
        Dim strTitle As String
        Dim tmpTvNode As FennodexTreeNode, tvNode As System.Windows.Forms.TreeNode
1:      virtualserver = AObjNode.Tag
2:      For Each site In virtualserver.Sites
            web = site.OpenWeb
            If Not web Is Nothing Then
                tvNode = AObjNode
6:              If Not GBlnIsWSS And web.WebTemplate = "SPS" Then
                    strTitle = ModSPS.GetAreaTitle(web.Url)
                Else
                    strTitle = web.Title
                End If
                tmpTvNode = New FennodexTreeNode(IIf(optTitle.Checked, strTitle, Mid(web.Url, web.Url.LastIndexOf("/") + 2)), modFunctions.GetImageIndex(site.RootWeb, ""), IIf(optTitle.Checked, web.Url, strTitle))
                tmpTvNode.ToolTipText = "URL: " & web.Url & vbCrLf & "Title: " & strTitle & vbCrLf & "Name: " & Mid(web.Url, web.Url.LastIndexOf("/") + 2)
                ' The collection at the virtual server's own URL (its URL minus the trailing
                ' slash) is the one node here that gets no explicit regular font.
                If Not web.Url = Mid(virtualserver.Url.ToString, 1, virtualserver.Url.ToString.Length - 1) Then tmpTvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
                ' The prefix tells BeforeExpand whether to call AddWebs ("S") or ModSPS.AddAreas
                ' ("A"), and Mid(..., 2) strips it wherever the URL is needed.
                If GBlnIsWSS Or Not web.WebTemplate = "SPS" Then
7:                  tmpTvNode.Tag = "S" & web.Url   'wss tag
                Else
9:                  tmpTvNode.Tag = "A" & web.Url   'areas tag
                End If
                If MBAllowMultiSelect And Not GObjInputInfo.blnIsList Then
11:                 tmpTvNode.ImageIndex = 25
12:                 tmpTvNode.SelectedImageIndex = 25
                End If
                If MBAllowMultiSelect Then
                    For i = 1 To grdTemp.Rows - 1
                        ' A URL already in grdTemp is shown with image 26 when the tree is
                        ' rebuilt.
                        If grdTemp.TextMatrix(i, 1) = Mid(tmpTvNode.Tag.ToString, 2) Then
                            tmpTvNode.ImageIndex = 26
                            tmpTvNode.SelectedImageIndex = 26
                            Exit For
                        End If
                    Next
                    ' tvNode starts at AObjNode, which BeforeExpand passes only as a virtual
                    ' server node. The first pass therefore tests that node and leaves the loop in
                    ' every branch, copying its 25 or 26 image onto the child.
                    While Not IsNothing(tvNode.Parent)
                        If tvNode.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
                            If tvNode.ImageIndex = 26 Then
                                tmpTvNode.ImageIndex = 26
                                tmpTvNode.SelectedImageIndex = 26
                                Exit While
                            ElseIf tvNode.ImageIndex = 25 Then
                                tmpTvNode.ImageIndex = 25
                                tmpTvNode.SelectedImageIndex = 25
                                Exit While
                            Else
                                Exit While
                            End If
                        End If
                    End While
                End If
19:             AObjNode.Nodes.Add(tmpTvNode)
20:             tmpTvNode.Nodes.Add("")
            End If
            If Not IsNothing(web) Then
                web.Close()
                web.Dispose()
            End If
            web = Nothing
            ' Disposing each site collection and its web inside the loop releases them before the
            ' next one is opened.
            site.Dispose()
            System.GC.Collect()
        Next
        Exit Sub
Err_1:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObjNode.FullPath)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one child node per direct child web of the site whose URL is the tag of AObjNode. Each
    ''' child is tagged "S" plus its URL and gets a blank placeholder child. GBlnNoPermission is
    ''' reset on entry and set only when enumeration is refused, which tells BeforeExpand not to add
    ''' libraries.
    ''' </summary>
    Private Sub AddWebs(ByRef AObjNode As System.Windows.Forms.TreeNode)
        On Error GoTo Err_Renamed
        Dim intCnt As Integer, i As Integer
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As Microsoft.SharePoint.SPSite
        Dim tvNode As FennodexTreeNode
        Dim tmpTvNode As System.Windows.Forms.TreeNode
        GBlnNoPermission = False
        site = New Microsoft.SharePoint.SPSite(Mid(AObjNode.Tag, 2))
        web = site.OpenWeb
        ' Keeps a handle on the parent web, because the loop variable reuses the name web; the
        ' handle is needed to dispose it afterwards.
        Dim rootWeb As Microsoft.SharePoint.SPWeb = web
1:
2:      For Each web In web.Webs
            tmpTvNode = AObjNode
4:          tvNode = New FennodexTreeNode(IIf(optTitle.Checked, web.Title, web.Name), modFunctions.GetImageIndex(web, ""), IIf(optTitle.Checked, web.Url, web.Title))
            tvNode.ToolTipText = "URL: " & web.Url & vbCrLf & "Title: " & web.Title & vbCrLf & "Name: " & Mid(web.Url, web.Url.LastIndexOf("/") + 2)

6:          tvNode.Tag = "S" & web.Url   'wss tag
            If MBAllowMultiSelect And Not GObjInputInfo.blnIsList Then
                tvNode.ImageIndex = 25
                tvNode.SelectedImageIndex = 25
            Else
                ' Outside multi-select, image 4 is used whenever GetImageIndex returns -1.
                If modFunctions.GetImageIndex(web, "") = -1 Then
                    tvNode.ImageIndex = 4
                    tvNode.SelectedImageIndex = 4
                End If
            End If
            If MBAllowMultiSelect Then
                For i = 1 To grdTemp.Rows - 1
                    If grdTemp.TextMatrix(i, 1) = Mid(tvNode.Tag.ToString, 2) Then
                        tvNode.ImageIndex = 26
                        tvNode.SelectedImageIndex = 26
                        Exit For
                    End If
                Next
                ' Climbs from AObjNode up to the level just below the root. A virtual server
                ' ancestor's 25 or 26 image is copied onto the new node, overriding the grdTemp
                ' match above.
                While Not IsNothing(tmpTvNode.Parent.Parent)
                    tmpTvNode = tmpTvNode.Parent
                    If tmpTvNode.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
                        If tmpTvNode.ImageIndex = 26 Then
                            tvNode.ImageIndex = 26
                            tvNode.SelectedImageIndex = 26
                        ElseIf tmpTvNode.ImageIndex = 25 Then
                            tvNode.ImageIndex = 25
                            tvNode.SelectedImageIndex = 25
                        End If
                    End If
                End While
            End If
            tvNode.NodeFont = New Font(Me.tvTarget.Font, FontStyle.Regular)
9:          AObjNode.Nodes.Add(tvNode)
10:         tvNode.Nodes.Add("")
            tvNode = Nothing
            web.Dispose()
            web = Nothing
            System.GC.Collect()
        Next
        ' Each child web is disposed in the loop; the root web and the SPSite are disposed here.
        If Not IsNothing(rootWeb) Then rootWeb.Dispose()
        If Not IsNothing(site) Then
            site.Close()
            site.Dispose()
        End If
        site = Nothing
        System.GC.Collect()
        Exit Sub
Err_Renamed:
        ' Error 5 raised after label 2, while the child webs are being enumerated, is taken as
        ' missing rights: the user is warned, the flag is set, the children are cleared and the
        ' site objects are disposed. Any other error is logged and skipped.
        If Err.Erl = 2 And Err.Number = 5 Then
            MessageBox.Show("Unable to enumerate the sites. Please ensure '" & Environment.UserDomainName & "\" & Environment.UserName & "'" & " has the following rights at virtual server level." & vbCrLf & vbTab & "- Browse Directories", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GBlnNoPermission = True
            GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObjNode.FullPath)
            AObjNode.Nodes.Clear()
            If Not IsNothing(rootWeb) Then rootWeb.Dispose()
            If Not IsNothing(site) Then site.Dispose()
            Exit Sub
        End If
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObjNode.FullPath)
        Resume Next
    End Sub

    ''' <summary>
    ''' Toggles one node in multi-select mode. The node's URL and title are first worked out for the
    ''' current mode by opening the site. Image 25 becomes 26 and the URL is added to grdTemp unless
    ''' it is already there. Image 26 demotes any virtual server ancestor from 26 to 25, removes the
    ''' matching grdTemp row and sets the node back to 25.
    ''' </summary>
    Private Sub UpdateToList(ByRef AObjNode As System.Windows.Forms.TreeNode)
        On Error GoTo Err_1
1:
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As Microsoft.SharePoint.SPSite
        Dim strFolder, strList As String
3:
        Dim cnt, k As Integer
        Dim tmpNode As System.Windows.Forms.TreeNode
5:
        Dim VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer
        Dim url, title As String
        ' In list mode only library nodes count, and the URL is built as in cmdOk_Click; title is
        ' never assigned in this branch.
        If GObjInputInfo.blnIsList Then
6:          If Not AObjNode.Tag = "DocLib" Then Exit Sub
8:          site = New Microsoft.SharePoint.SPSite(Mid(AObjNode.Parent.Tag, 2))
            web = site.OpenWeb
9:          GetPath(AObjNode, GStrGlobalList, MStrFolderUrl, web)
            web.Close()
10:         web.Dispose()
            site.Dispose()
11:         web = Nothing
            System.GC.Collect()
12:         GObjInputInfo.Input = Mid(AObjNode.Parent.Tag.ToString, 2) & "/"
            strList = GStrGlobalList
            site = New Microsoft.SharePoint.SPSite(GObjInputInfo.Input)
            web = site.OpenWeb

17:         strFolder = GObjInputInfo.Input & GetListInternalName(strList, web)
            web.Close()
            web.Dispose()
            site.Dispose()
            web = Nothing
            System.GC.Collect()
        ElseIf GObjInputInfo.blnIsSite Then
19:         strFolder = Mid(AObjNode.Tag.ToString, 2)
20:         site = New Microsoft.SharePoint.SPSite(strFolder)
            web = site.OpenWeb
21:         title = web.Title.ToString
            web.Close()
            web.Dispose()
            site.Dispose()
            web = Nothing
            System.GC.Collect()
        Else
            VirtualServer = AObjNode.Tag
            site = New Microsoft.SharePoint.SPSite(VirtualServer.Url.ToString)
            web = site.OpenWeb
            strFolder = web.Url
            title = web.Title.ToString

            web.Close()
            web.Dispose()
            site.Dispose()
            web = Nothing
            System.GC.Collect()
29:
        End If
31:
        Dim Blnfound As Boolean
        Dim intcn As Integer
        ' grdTemp.Rows = 1 means only the header row exists, so no duplicate check is needed.
        If AObjNode.ImageIndex = 25 Then
32:         Blnfound = False
            AObjNode.ImageIndex = 26    'changein img
            If grdTemp.Rows = 1 Then
CheckAgain:
46:             AObjNode.SelectedImageIndex = AObjNode.ImageIndex
                blnIsURLAddedOrRemoved = True
48:             grdTemp.AddItem("")
49:             grdTemp.TextMatrix(grdTemp.Rows - 1, 0) = title
50:             grdTemp.TextMatrix(grdTemp.Rows - 1, 1) = strFolder
            Else
42:             AObjNode.SelectedImageIndex = AObjNode.ImageIndex
                For intcn = 1 To grdTemp.Rows - 1
                    ' Exact, case-sensitive URL comparison, unlike the merge in cmdOk_Click.
                    If grdTemp.TextMatrix(intcn, 1) = strFolder Then
                        Blnfound = True
                        Exit For
                    End If
                Next
40:             If Blnfound = False Then
                    blnIsURLAddedOrRemoved = True
                    grdTemp.AddItem("")
                    grdTemp.TextMatrix(grdTemp.Rows - 1, 0) = title
                    grdTemp.TextMatrix(grdTemp.Rows - 1, 1) = strFolder
                End If
            End If
        ElseIf AObjNode.ImageIndex = 26 Then
            tmpNode = AObjNode
            ' Stops below the root, so a virtual server node toggled in virtual server mode skips
            ' this loop.
            While Not IsNothing(tmpNode.Parent.Parent)
                tmpNode = tmpNode.Parent
                If tmpNode.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
                    If tmpNode.ImageIndex = 26 Then
                        tmpNode.ImageIndex = 25
                        tmpNode.SelectedImageIndex = 25
                    End If
                End If
            End While
            ' The upper bound is fixed when the loop starts, and RemoveItem shrinks the grid. The
            ' guard below stops the loop once cnt passes the new last row.
            For cnt = 1 To grdTemp.Rows - 1
51:             If cnt > grdTemp.Rows - 1 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If
52:             If grdTemp.TextMatrix(cnt, 1) = strFolder Then
                    blnIsURLAddedOrRemoved = True
53:                 grdTemp.RemoveItem(cnt)
54:                 AObjNode.ImageIndex = 25    'changein img
55:                 AObjNode.SelectedImageIndex = AObjNode.ImageIndex
56:                 System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
57:
                End If
58:
            Next
59:
60:
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
Err_1:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fills AStrLibNam and strNodePath for a tree node. The callers in this form pass only
    ''' "DocLib" nodes, which take the Else branch: the node text is the library name and the path
    ''' is its internal name. For a folder node the loop walks up to the "DocLib" ancestor. For
    ''' example, B under A under Docs builds "A\B", then sets the library to "Docs" and the path to
    ''' the internal name of Docs.
    ''' </summary>
    Private Sub GetPath(ByVal DestNode As System.Windows.Forms.TreeNode, ByRef AStrLibNam As String, ByRef strNodePath As String, ByVal Tmpweb As Microsoft.SharePoint.SPWeb)
        On Error GoTo ErrFind
        Dim selectedNode As System.Windows.Forms.TreeNode

        AStrLibNam = ""
        strNodePath = ""
1:      If Not DestNode.Tag.ToString = "DocLib" Then
2:
3:          strNodePath = DestNode.Text.ToString
4:          selectedNode = DestNode.Parent
5:          If selectedNode.Tag.ToString = "DocLib" Then
6:              AStrLibNam = DestNode.Text
7:              Exit Sub
8:
            End If
9:          While Not selectedNode.Tag.ToString = "DocLib"
10:             strNodePath = selectedNode.Text & "\" & strNodePath
11:             AStrLibNam = selectedNode.Text
12:             selectedNode = selectedNode.Parent
13:             If selectedNode.Tag.ToString = "DocLib" Then Exit While
16:
            End While
17:         If selectedNode.Tag.ToString = "DocLib" Then
18:             AStrLibNam = selectedNode.Text
19:             strNodePath = GetListInternalName(AStrLibNam, Tmpweb)
20:
            End If
21:         Exit Sub
        Else
22:         AStrLibNam = DestNode.Text.ToString
23:         strNodePath = GetListInternalName(AStrLibNam, Tmpweb)
24:         Exit Sub
        End If
        Exit Sub
ErrFind:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' On error the failure is logged and the next statement runs, so the outputs may stay
        ' empty.
        Resume Next
    End Sub

    ''' <summary>
    ''' Collapsing everything makes BeforeCollapse reset each expanded node, so the next expansion
    ''' rebuilds it with the chosen title or name display. Only the root is expanded again, and it
    ''' keeps its virtual servers.
    ''' </summary>
    Private Sub ViewOptionClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTitle.Click, optName.Click
        Me.tvTarget.CollapseAll()
        Me.tvTarget.Nodes(0).Expand()
    End Sub
End Class
