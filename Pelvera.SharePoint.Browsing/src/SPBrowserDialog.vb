Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Pelvera.Application.Logging
''' <summary>
''' Modal browser of the farm: machine, virtual servers, site collections, sites, lists and
''' document libraries (and their folders when Folder is browsed for). A node's children are read
''' when it is first expanded or selected. OK is enabled only on a node of a kind in BrowseFor;
''' Url then holds that node's URL: web.Url for a site, web.Url & "/" & RootFolder.Url for a list
''' or library, web.Url & "/" & folder.Url for a folder.
''' </summary>
Public Class SPBrowserDialog
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents BannerPanel As Panel
    Friend WithEvents lblBanner As Label
    Friend WithEvents tvFarm As TreeView
    Friend WithEvents FarmSplitter As Splitter
    Friend WithEvents lvItems As ListView
    Friend WithEvents BottomPanel As Panel
    Friend WithEvents lblUrl As Label
    Friend WithEvents txtUrl As TextBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents NodeImages As ImageList

    ''' <summary>
    ''' SPTreeNodeType is combined as flags and tested with And in CanChoose. By default any site or
    ''' web node, list or library can be chosen. Folder is left out, so list and library nodes get
    ''' no folder children.
    ''' </summary>
    Private _browseFor As SPTreeNodeType = SPTreeNodeType.SPWeb Or SPTreeNodeType.SPList Or SPTreeNodeType.SPDocumentLibrary
    Private _url As String = ""
    ''' <summary>
    ''' The node that OK returns. It is Nothing whenever the current tree or list selection is of a
    ''' kind BrowseFor does not name, and OK is disabled at those times.
    ''' </summary>
    Private chosenNode As SPTreeNode
    ''' <summary>
    ''' Created in OnLoad; closed, disposed and cleared in OnClosed. It stays Nothing if creation
    ''' failed.
    ''' </summary>
    Private globalAdmin As SPGlobalAdmin
    ' Site collections read so far; closed with the dialog.
    Private openedSites As New ArrayList
    ' Child of a node whose children are not read yet.
    Private Const PendingNodeText As String = "(reading...)"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only the designer components are released here; the SharePoint objects are released in
    ''' OnClosed.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Properties"
    Public Property BrowseFor() As SPTreeNodeType
        Get
            Return _browseFor
        End Get
        Set(ByVal Value As SPTreeNodeType)
            _browseFor = Value
        End Set
    End Property
    Public Property BannerText() As String
        Get
            Return Me.lblBanner.Text
        End Get
        Set(ByVal Value As String)
            Me.lblBanner.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The chosen node's URL once the dialog closed with OK; "" otherwise.
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return _url
        End Get
    End Property
#End Region

#Region "Layout"
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.NodeImages = New ImageList(Me.components)
        Me.BannerPanel = New Panel
        Me.lblBanner = New Label
        Me.tvFarm = New TreeView
        Me.FarmSplitter = New Splitter
        Me.lvItems = New ListView
        Me.BottomPanel = New Panel
        Me.lblUrl = New Label
        Me.txtUrl = New TextBox
        Me.cmdOK = New Button
        Me.cmdCancel = New Button
        Me.BannerPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()

        Me.NodeImages.ColorDepth = ColorDepth.Depth24Bit
        Me.NodeImages.ImageSize = New Size(16, 16)
        For imageIndex As Integer = 0 To 22
            Me.NodeImages.Images.Add(DrawNodeImage(imageIndex))
        Next

        Me.lblBanner.Dock = DockStyle.Fill
        Me.lblBanner.Padding = New Padding(8, 0, 8, 0)
        Me.lblBanner.TextAlign = ContentAlignment.MiddleLeft
        Me.lblBanner.Text = "Expand a node and select an item"
        Me.BannerPanel.BackColor = Color.White
        Me.BannerPanel.BorderStyle = BorderStyle.FixedSingle
        Me.BannerPanel.Dock = DockStyle.Top
        Me.BannerPanel.Height = 44
        Me.BannerPanel.Controls.Add(Me.lblBanner)

        Me.tvFarm.Dock = DockStyle.Left
        Me.tvFarm.Width = 260
        Me.tvFarm.HideSelection = False
        Me.tvFarm.ImageList = Me.NodeImages
        Me.tvFarm.TabIndex = 0

        Me.FarmSplitter.Dock = DockStyle.Left
        Me.FarmSplitter.Width = 4

        Me.lvItems.Dock = DockStyle.Fill
        Me.lvItems.View = View.Details
        Me.lvItems.FullRowSelect = True
        Me.lvItems.MultiSelect = False
        Me.lvItems.HideSelection = False
        Me.lvItems.SmallImageList = Me.NodeImages
        Me.lvItems.Columns.Add("Name", 200, HorizontalAlignment.Left)
        Me.lvItems.Columns.Add("Type", 100, HorizontalAlignment.Left)
        Me.lvItems.TabIndex = 1

        Me.lblUrl.AutoSize = True
        Me.lblUrl.Location = New Point(8, 12)
        Me.lblUrl.Text = "URL:"
        Me.txtUrl.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.txtUrl.Location = New Point(44, 9)
        Me.txtUrl.Size = New Size(380, 20)
        Me.txtUrl.ReadOnly = True
        Me.txtUrl.TabIndex = 2
        Me.cmdOK.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.cmdOK.Location = New Point(432, 7)
        Me.cmdOK.Size = New Size(75, 23)
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Enabled = False
        Me.cmdOK.TabIndex = 3
        Me.cmdCancel.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.cmdCancel.DialogResult = DialogResult.Cancel
        Me.cmdCancel.Location = New Point(513, 7)
        Me.cmdCancel.Size = New Size(75, 23)
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.TabIndex = 4
        ' Sized to the form before the anchored controls go in, so they keep their places.
        Me.BottomPanel.Size = New Size(596, 38)
        Me.BottomPanel.Dock = DockStyle.Bottom
        Me.BottomPanel.Controls.Add(Me.lblUrl)
        Me.BottomPanel.Controls.Add(Me.txtUrl)
        Me.BottomPanel.Controls.Add(Me.cmdOK)
        Me.BottomPanel.Controls.Add(Me.cmdCancel)

        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New Size(596, 400)
        Me.Controls.Add(Me.lvItems)
        Me.Controls.Add(Me.FarmSplitter)
        Me.Controls.Add(Me.tvFarm)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New Size(480, 300)
        Me.Name = "SPBrowserDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Browse SharePoint"
        Me.BannerPanel.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Icons of the image indices SPTreeNode uses: globe for sites (0-4, 9), box for areas (8),
    ''' shelf for libraries (10), magnifier for search (12), folder (13), machine (17), server (18),
    ''' page for files (22) and lists (5).
    ''' </summary>
    Private Shared Function DrawNodeImage(ByVal imageIndex As Integer) As Bitmap
        ' The layout loop draws indices 0 to 22, so each image's position in NodeImages equals the
        ' index GetImageIndex returns. Indices with no case of their own (5, 6, 7, 11, 14 to 16,
        ' 19 to 22) all get the page icon.
        Dim image As New Bitmap(16, 16)
        Dim g As Graphics = Graphics.FromImage(image)
        g.Clear(Color.Transparent)
        Select Case imageIndex
            Case 0, 1, 2, 3, 4, 9
                Dim fill As Color = Color.SteelBlue
                ' Globes share one shape and differ only by fill: 2 and 4 are green, 9 is purple,
                ' and 0, 1 and 3 are blue.
                If imageIndex = 2 OrElse imageIndex = 4 Then fill = Color.SeaGreen
                If imageIndex = 9 Then fill = Color.MediumPurple
                g.FillEllipse(New SolidBrush(fill), 1, 1, 13, 13)
                g.DrawEllipse(Pens.Navy, 1, 1, 13, 13)
                g.DrawLine(Pens.White, 1, 8, 14, 8)
                g.DrawEllipse(Pens.White, 5, 1, 5, 13)
            Case 8
                g.FillRectangle(Brushes.Orange, 2, 3, 12, 10)
                g.DrawRectangle(Pens.SaddleBrown, 2, 3, 12, 10)
            Case 10
                g.FillRectangle(Brushes.Goldenrod, 1, 2, 4, 12)
                g.FillRectangle(Brushes.IndianRed, 6, 2, 4, 12)
                g.FillRectangle(Brushes.SteelBlue, 11, 2, 4, 12)
                g.DrawLine(Pens.DimGray, 0, 14, 15, 14)
            Case 12
                g.DrawEllipse(New Pen(Color.Navy, 2), 2, 2, 8, 8)
                g.DrawLine(New Pen(Color.Navy, 2), 9, 9, 14, 14)
            Case 13
                g.FillRectangle(Brushes.Khaki, 1, 4, 14, 10)
                g.FillRectangle(Brushes.Khaki, 1, 2, 6, 3)
                g.DrawRectangle(Pens.DarkGoldenrod, 1, 4, 14, 10)
            Case 17
                g.FillRectangle(Brushes.LightSteelBlue, 1, 2, 14, 9)
                g.DrawRectangle(Pens.Navy, 1, 2, 14, 9)
                g.FillRectangle(Brushes.DimGray, 5, 12, 6, 2)
            Case 18
                g.FillRectangle(Brushes.Gainsboro, 3, 1, 10, 14)
                g.DrawRectangle(Pens.DimGray, 3, 1, 10, 14)
                g.DrawLine(Pens.DimGray, 5, 4, 11, 4)
                g.DrawLine(Pens.DimGray, 5, 7, 11, 7)
                g.FillRectangle(Brushes.LimeGreen, 5, 11, 2, 2)
            Case Else
                g.FillRectangle(Brushes.White, 3, 1, 10, 14)
                g.DrawRectangle(Pens.DimGray, 3, 1, 10, 14)
                ' Draws the text lines of the page at y = 4, 7 and 10; the next step, 13, is past
                ' 12.
                For lineY As Integer = 4 To 12 Step 3
                    g.DrawLine(Pens.SteelBlue, 5, lineY, 11, lineY)
                Next
        End Select
        g.Dispose()
        Return image
    End Function
#End Region

#Region "Farm"
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The root is not added through AddNode, so it gets no pending child. Its children are
        ' added directly below, and EnsureChildren then finds either no children or a first child
        ' that is an SPTreeNode, and leaves it alone.
        Dim rootNode As New SPTreeNode(SPTreeNodeType.Root, Environment.MachineName)
        Me.tvFarm.Nodes.Add(rootNode)
        Try
            Me.Cursor = Cursors.WaitCursor
            globalAdmin = New SPGlobalAdmin
            For Each virtualServer As SPVirtualServer In globalAdmin.VirtualServers
                Dim virtualServerUrl As String = virtualServer.Url.ToString()
                If virtualServerUrl.EndsWith("/") Then
                    virtualServerUrl = virtualServerUrl.Substring(0, virtualServerUrl.Length - 1)
                End If
                AddNode(rootNode, New SPTreeNode(SPTreeNodeType.VirtualServer, virtualServerUrl, System.Guid.Empty, virtualServerUrl), virtualServer, True)
            Next
        Catch ex As Exception
            ' If reading the farm fails, the servers read so far stay in the tree, and the root is
            ' still expanded and selected below.
            WriteToLog("OnLoad", ex)
            MessageBox.Show(Me, "The SharePoint farm cannot be read: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
        rootNode.Expand()
        ' Selecting the root raises AfterSelect, which fills the list view with the virtual
        ' servers and sets the OK state for the root.
        Me.tvFarm.SelectedNode = rootNode
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        Try
            ' Closes every site collection that EnsureChildren opened, and then the admin object.
            ' A failure is only logged, so the form still completes its close.
            For Each site As SPSite In openedSites
                site.Close()
            Next
            openedSites.Clear()
            If Not globalAdmin Is Nothing Then
                globalAdmin.Close()
                globalAdmin.Dispose()
                globalAdmin = Nothing
            End If
        Catch ex As Exception
            WriteToLog("OnClosed", ex)
        End Try
        MyBase.OnClosed(e)
    End Sub

    ''' <summary>
    ''' The SharePoint object goes in the node's Tag; a node that can have children gets a pending
    ''' child so that it shows as expandable.
    ''' </summary>
    Private Sub AddNode(ByVal parentNode As TreeNode, ByVal node As SPTreeNode, ByVal spObject As Object, ByVal canHaveChildren As Boolean)
        ' EnsureChildren casts Tag back by node Type: SPVirtualServer, SPWeb, SPList or SPFolder.
        ' The object passed here must match the node's kind.
        node.Tag = spObject
        If canHaveChildren Then
            ' The pending child is a plain TreeNode, not an SPTreeNode; EnsureChildren relies on
            ' that difference to tell an unread node.
            node.Nodes.Add(New TreeNode(PendingNodeText))
        End If
        parentNode.Nodes.Add(node)
    End Sub

    ''' <summary>
    ''' Reads the node's children from the farm the first time; later calls do nothing.
    ''' </summary>
    Private Sub EnsureChildren(ByVal node As SPTreeNode)
        ' Proceeds only when the single child is the placeholder. The placeholder is cleared
        ' before reading, so a read that fails leaves the node empty or partial and is never
        ' retried.
        If node.Nodes.Count <> 1 OrElse TypeOf node.Nodes(0) Is SPTreeNode Then Exit Sub
        node.Nodes.Clear()
        ' Without Folder in BrowseFor, list and library nodes get no placeholder and so show as
        ' leaves.
        Dim folderNodes As Boolean = (Me.BrowseFor And SPTreeNodeType.Folder) <> 0
        Try
            Me.Cursor = Cursors.WaitCursor
            Select Case node.Type
                Case SPTreeNodeType.VirtualServer
                    Dim virtualServer As SPVirtualServer = node.Tag
                    For Each site As SPSite In virtualServer.Sites
                        ' Each SPSite is kept so OnClosed can close it.
                        openedSites.Add(site)
                        Dim web As SPWeb = site.RootWeb
                        ' A site collection appears as its root web; the node's Tag and Url are
                        ' those of that SPWeb.
                        AddNode(node, New SPTreeNode(SPTreeNodeType.Site, web.Title, web.ID, web.Url), web, True)
                    Next
                Case SPTreeNodeType.Site, SPTreeNodeType.Web
                    Dim web As SPWeb = node.Tag
                    For Each subWeb As SPWeb In web.Webs
                        AddNode(node, New SPTreeNode(SPTreeNodeType.Web, subWeb.Title, subWeb.ID, subWeb.Url), subWeb, True)
                    Next
                    For Each list As SPList In web.Lists
                        ' Galleries of list, Web Part and site templates are not browsed.
                        If list.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or list.BaseTemplate = SPListTemplateType.WebPartCatalog Or list.BaseTemplate = SPListTemplateType.WebTemplateCatalog Then
                            Continue For
                        End If
                        Dim listType As SPTreeNodeType = SPTreeNodeType.List
                        ' Document, XML form and picture libraries become Library nodes. They get
                        ' the shelf icon and are matched by SPDocumentLibrary in CanChoose.
                        If list.BaseTemplate = SPListTemplateType.DocumentLibrary Or list.BaseTemplate = SPListTemplateType.XMLForm Or list.BaseTemplate = SPListTemplateType.PictureLibrary Then
                            listType = SPTreeNodeType.Library
                        End If
                        AddNode(node, New SPTreeNode(listType, list.Title, System.Guid.Empty, web.Url & "/" & list.RootFolder.Url), list, folderNodes)
                    Next
                Case SPTreeNodeType.List, SPTreeNodeType.Library
                    Dim list As SPList = node.Tag
                    AddFolderNodes(node, list.RootFolder)
                Case SPTreeNodeType.Folder
                    ' A folder node's Tag is its SPFolder.
                    AddFolderNodes(node, node.Tag)
            End Select
        Catch ex As Exception
            ' The node's URL goes into the procedure field of the log line.
            WriteToLog("EnsureChildren", ex, node.Url)
            MessageBox.Show(Me, "'" & node.Text & "' cannot be read: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Folder urls are relative to the web, whose url is that of the nearest site node above.
    ''' The Forms folder of a library holds its templates and views, not content, so it is left out.
    ''' </summary>
    Private Sub AddFolderNodes(ByVal node As SPTreeNode, ByVal folder As SPFolder)
        ' Starts at the list, library or folder node itself and climbs through its parents until
        ' it reaches a Site or Web node. Nodes passed here are built only beneath such a node.
        Dim webNode As TreeNode = node
        Do Until CType(webNode, SPTreeNode).Type = SPTreeNodeType.Site Or CType(webNode, SPTreeNode).Type = SPTreeNodeType.Web
            webNode = webNode.Parent
        Loop
        For Each subFolder As SPFolder In folder.SubFolders
            ' Applies only to folders directly under a library node. A "Forms" folder under a
            ' plain list, or deeper inside a library, is kept.
            If node.Type = SPTreeNodeType.Library And subFolder.Name = "Forms" Then
                Continue For
            End If
            AddNode(node, New SPTreeNode(SPTreeNodeType.Folder, subFolder.Name, System.Guid.Empty, CType(webNode, SPTreeNode).Url & "/" & subFolder.Url), subFolder, True)
        Next
    End Sub

    ''' <summary>
    ''' A node can be chosen when BrowseFor holds a kind that names it: a site or web node is named
    ''' by Site, Web and SPWeb (any web), an area by Area and PortalArea, a list by List and SPList,
    ''' a document library by Library and SPDocumentLibrary, and by List and SPList too, since a
    ''' library is a list.
    ''' </summary>
    Private Function CanChoose(ByVal node As SPTreeNode) As Boolean
        ' Kinds without a case, such as Root, VirtualServer and Folder, match only their own flag.
        ' With the default BrowseFor, a Folder node gives 0 and cannot be chosen, while a Library
        ' node matches through SPDocumentLibrary.
        Dim matchingTypes As SPTreeNodeType = node.Type
        Select Case node.Type
            Case SPTreeNodeType.Site, SPTreeNodeType.Web
                matchingTypes = SPTreeNodeType.Site Or SPTreeNodeType.Web Or SPTreeNodeType.SPWeb
            Case SPTreeNodeType.Area
                matchingTypes = SPTreeNodeType.Area Or SPTreeNodeType.PortalArea
            Case SPTreeNodeType.List
                matchingTypes = SPTreeNodeType.List Or SPTreeNodeType.SPList
            Case SPTreeNodeType.Library
                matchingTypes = SPTreeNodeType.Library Or SPTreeNodeType.SPDocumentLibrary Or SPTreeNodeType.List Or SPTreeNodeType.SPList
        End Select
        Return (Me.BrowseFor And matchingTypes) <> 0
    End Function

    Private Sub WriteToLog(ByVal procedure As String, ByVal ex As Exception, Optional ByVal url As String = "")
        ' When no writer is active, the error is dropped silently. A logged line reads like
        ' "SPBrowserDialog.EnsureChildren(url)" followed by the message.
        If Not ErrorLogger.ActiveErrorLogWriter Is Nothing Then
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPBrowserDialog", procedure, url, ex.Message)
        End If
    End Sub
#End Region

#Region "Selection"
    Private Sub SetChosenNode(ByVal node As SPTreeNode)
        ' Nothing, or a node of a kind not in BrowseFor, clears the choice and the URL box.
        If Not node Is Nothing AndAlso CanChoose(node) Then
            chosenNode = node
            Me.txtUrl.Text = node.Url
            Me.cmdOK.Enabled = True
        Else
            chosenNode = Nothing
            Me.txtUrl.Text = ""
            Me.cmdOK.Enabled = False
        End If
    End Sub

    Private Sub tvFarm_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvFarm.BeforeExpand
        If TypeOf e.Node Is SPTreeNode Then
            ' The children are read before the tree expands, so the expansion shows them in place
            ' of the placeholder.
            EnsureChildren(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' The list view shows the selected node's children.
    ''' </summary>
    Private Sub tvFarm_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvFarm.AfterSelect
        Dim node As SPTreeNode = TryCast(e.Node, SPTreeNode)
        ' The pending placeholder is not an SPTreeNode, so selecting it changes nothing.
        If node Is Nothing Then Exit Sub
        EnsureChildren(node)
        Me.lvItems.BeginUpdate()
        Me.lvItems.Items.Clear()
        ' Reads children first, then lists only SPTreeNode children, skipping any placeholder. The
        ' selection handlers read each item's Tag back as an SPTreeNode.
        For Each childNode As TreeNode In node.Nodes
            If TypeOf childNode Is SPTreeNode Then
                Me.lvItems.Items.Add(New SPListViewItem(childNode))
            End If
        Next
        Me.lvItems.EndUpdate()
        ' The tree node itself becomes the choice; picking an item in the list view can later
        ' replace it.
        SetChosenNode(node)
    End Sub

    Private Sub lvItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvItems.SelectedIndexChanged
        ' When the list selection is cleared, the choice falls back to the node selected in the
        ' tree.
        If Me.lvItems.SelectedItems.Count = 1 Then
            SetChosenNode(Me.lvItems.SelectedItems(0).Tag)
        ElseIf TypeOf Me.tvFarm.SelectedNode Is SPTreeNode Then
            SetChosenNode(Me.tvFarm.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking an item opens it in the tree.
    ''' </summary>
    Private Sub lvItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvItems.DoubleClick
        If Me.lvItems.SelectedItems.Count = 1 Then
            Dim node As SPTreeNode = Me.lvItems.SelectedItems(0).Tag
            ' Expanding the parent first makes the node visible. Selecting it runs AfterSelect,
            ' which reads its children and refreshes the list view before the node expands.
            node.Parent.Expand()
            Me.tvFarm.SelectedNode = node
            node.Expand()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Nothing is returned and the dialog stays open when no choosable node is current.
        If chosenNode Is Nothing Then Exit Sub
        _url = chosenNode.Url
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' The dialog then closes through the button's DialogResult of Cancel, leaving Url empty.
        _url = ""
    End Sub
#End Region
End Class
