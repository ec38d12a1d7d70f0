Partial Class frmSpecifyURL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents GrpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlCommandButton As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GrpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlVirtualServer As System.Windows.Forms.Panel
    Friend WithEvents lblVirtualServerReport As System.Windows.Forms.Label
    Friend WithEvents lblVirtualServerReportName As System.Windows.Forms.Label
    Friend WithEvents lblVSScope As System.Windows.Forms.Label
    Friend WithEvents optAllVirtualServers As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectVirtualServer As System.Windows.Forms.RadioButton
    Friend WithEvents txtVSURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdRemoveVS As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseVS As System.Windows.Forms.Button
    Friend WithEvents lblVSURL As System.Windows.Forms.Label
    Friend WithEvents cmdAddVS As System.Windows.Forms.Button
    Friend WithEvents pnlSite As System.Windows.Forms.Panel
    Friend WithEvents lblSiteScope As System.Windows.Forms.Label
    Friend WithEvents lblSiteReportName As System.Windows.Forms.Label
    Friend WithEvents lblSiteReport As System.Windows.Forms.Label
    Friend WithEvents optConnectedandSubSites As System.Windows.Forms.RadioButton
    Friend WithEvents optConnectedSiteOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optAllSitesinVirtualServer As System.Windows.Forms.RadioButton
    Friend WithEvents lblSiteURL As System.Windows.Forms.Label
    Friend WithEvents txtSiteURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdAddSite As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseSite As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveSite As System.Windows.Forms.Button
    Friend WithEvents lblListScope As System.Windows.Forms.Label
    Friend WithEvents lblListReportName As System.Windows.Forms.Label
    Friend WithEvents lblListReport As System.Windows.Forms.Label
    Friend WithEvents optAllListsinConnectedandSubSites As System.Windows.Forms.RadioButton
    Friend WithEvents optAllListsintheConnectedSite As System.Windows.Forms.RadioButton
    Friend WithEvents optConnectedListOnly As System.Windows.Forms.RadioButton
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents lblListURL As System.Windows.Forms.Label
    Friend WithEvents cmdRemoveList As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseList As System.Windows.Forms.Button
    Friend WithEvents cmdAddList As System.Windows.Forms.Button
    Friend WithEvents cmdApplyTo As System.Windows.Forms.Button
    Friend WithEvents grdVirtualServerScope As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents grdListScope As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents grdSiteScope As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents cmdSelectListType As System.Windows.Forms.Button
    Friend WithEvents HiddenLstSite As System.Windows.Forms.ListBox
    Friend WithEvents HiddenLstList As System.Windows.Forms.ListBox
    Friend WithEvents HiddenlstVirtualServer As System.Windows.Forms.ListBox
    Friend WithEvents txtListURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdChangeListScope As System.Windows.Forms.Button
    Friend WithEvents cmdChangeSiteScope As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSpecifyURL))
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.GrpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlCommandButton = New System.Windows.Forms.Panel
        Me.cmdApplyTo = New System.Windows.Forms.Button
        Me.GrpSep2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlVirtualServer = New System.Windows.Forms.Panel
        Me.HiddenlstVirtualServer = New System.Windows.Forms.ListBox
        Me.grdVirtualServerScope = New AxVSFlex7U.AxVSFlexGrid
        Me.cmdRemoveVS = New System.Windows.Forms.Button
        Me.cmdBrowseVS = New System.Windows.Forms.Button
        Me.txtVSURL = New System.Windows.Forms.TextBox
        Me.lblVSURL = New System.Windows.Forms.Label
        Me.lblVSScope = New System.Windows.Forms.Label
        Me.optAllVirtualServers = New System.Windows.Forms.RadioButton
        Me.optSelectVirtualServer = New System.Windows.Forms.RadioButton
        Me.lblVirtualServerReportName = New System.Windows.Forms.Label
        Me.lblVirtualServerReport = New System.Windows.Forms.Label
        Me.cmdAddVS = New System.Windows.Forms.Button
        Me.pnlSite = New System.Windows.Forms.Panel
        Me.cmdChangeSiteScope = New System.Windows.Forms.Button
        Me.HiddenLstSite = New System.Windows.Forms.ListBox
        Me.grdSiteScope = New AxVSFlex7U.AxVSFlexGrid
        Me.cmdRemoveSite = New System.Windows.Forms.Button
        Me.cmdBrowseSite = New System.Windows.Forms.Button
        Me.cmdAddSite = New System.Windows.Forms.Button
        Me.txtSiteURL = New System.Windows.Forms.TextBox
        Me.lblSiteURL = New System.Windows.Forms.Label
        Me.optConnectedandSubSites = New System.Windows.Forms.RadioButton
        Me.optConnectedSiteOnly = New System.Windows.Forms.RadioButton
        Me.optAllSitesinVirtualServer = New System.Windows.Forms.RadioButton
        Me.lblSiteScope = New System.Windows.Forms.Label
        Me.lblSiteReportName = New System.Windows.Forms.Label
        Me.lblSiteReport = New System.Windows.Forms.Label
        Me.pnlList = New System.Windows.Forms.Panel
        Me.cmdChangeListScope = New System.Windows.Forms.Button
        Me.HiddenLstList = New System.Windows.Forms.ListBox
        Me.cmdSelectListType = New System.Windows.Forms.Button
        Me.grdListScope = New AxVSFlex7U.AxVSFlexGrid
        Me.optAllListsinConnectedandSubSites = New System.Windows.Forms.RadioButton
        Me.optAllListsintheConnectedSite = New System.Windows.Forms.RadioButton
        Me.optConnectedListOnly = New System.Windows.Forms.RadioButton
        Me.cmdRemoveList = New System.Windows.Forms.Button
        Me.cmdBrowseList = New System.Windows.Forms.Button
        Me.cmdAddList = New System.Windows.Forms.Button
        Me.txtListURL = New System.Windows.Forms.TextBox
        Me.lblListURL = New System.Windows.Forms.Label
        Me.lblListScope = New System.Windows.Forms.Label
        Me.lblListReportName = New System.Windows.Forms.Label
        Me.lblListReport = New System.Windows.Forms.Label
        Me.pnlDescription.SuspendLayout()
        Me.pnlCommandButton.SuspendLayout()
        Me.pnlVirtualServer.SuspendLayout()
        CType(Me.grdVirtualServerScope, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSite.SuspendLayout()
        CType(Me.grdSiteScope, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlList.SuspendLayout()
        CType(Me.grdListScope, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.Controls.Add(Me.GrpSep1)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(522, 33)
        Me.pnlDescription.TabIndex = 0
        '
        'GrpSep1
        '
        Me.GrpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GrpSep1.Location = New System.Drawing.Point(0, 26)
        Me.GrpSep1.Name = "GrpSep1"
        Me.GrpSep1.Size = New System.Drawing.Size(522, 7)
        Me.GrpSep1.TabIndex = 1
        Me.GrpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(4, 2)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(526, 26)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Select a scope. Enter a valid URL and click 'Add' button to add the URL or click 'Browse' button to select URL's."
        '
        'pnlCommandButton
        '
        Me.pnlCommandButton.Controls.Add(Me.cmdApplyTo)
        Me.pnlCommandButton.Controls.Add(Me.GrpSep2)
        Me.pnlCommandButton.Controls.Add(Me.cmdCancel)
        Me.pnlCommandButton.Controls.Add(Me.cmdOK)
        Me.pnlCommandButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommandButton.Location = New System.Drawing.Point(0, 291)
        Me.pnlCommandButton.Name = "pnlCommandButton"
        Me.pnlCommandButton.Size = New System.Drawing.Size(522, 33)
        Me.pnlCommandButton.TabIndex = 2
        '
        'cmdApplyTo
        '
        Me.cmdApplyTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdApplyTo.Location = New System.Drawing.Point(5, 7)
        Me.cmdApplyTo.Name = "cmdApplyTo"
        Me.cmdApplyTo.TabIndex = 1
        Me.cmdApplyTo.Text = "Apply &to..."
        '
        'GrpSep2
        '
        Me.GrpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpSep2.Location = New System.Drawing.Point(0, 0)
        Me.GrpSep2.Name = "GrpSep2"
        Me.GrpSep2.Size = New System.Drawing.Size(522, 3)
        Me.GrpSep2.TabIndex = 0
        Me.GrpSep2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(440, 7)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(362, 7)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'pnlVirtualServer
        '
        Me.pnlVirtualServer.Controls.Add(Me.HiddenlstVirtualServer)
        Me.pnlVirtualServer.Controls.Add(Me.grdVirtualServerScope)
        Me.pnlVirtualServer.Controls.Add(Me.cmdRemoveVS)
        Me.pnlVirtualServer.Controls.Add(Me.cmdBrowseVS)
        Me.pnlVirtualServer.Controls.Add(Me.txtVSURL)
        Me.pnlVirtualServer.Controls.Add(Me.lblVSURL)
        Me.pnlVirtualServer.Controls.Add(Me.lblVSScope)
        Me.pnlVirtualServer.Controls.Add(Me.optAllVirtualServers)
        Me.pnlVirtualServer.Controls.Add(Me.optSelectVirtualServer)
        Me.pnlVirtualServer.Controls.Add(Me.lblVirtualServerReportName)
        Me.pnlVirtualServer.Controls.Add(Me.lblVirtualServerReport)
        Me.pnlVirtualServer.Controls.Add(Me.cmdAddVS)
        Me.pnlVirtualServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVirtualServer.Location = New System.Drawing.Point(0, 33)
        Me.pnlVirtualServer.Name = "pnlVirtualServer"
        Me.pnlVirtualServer.Size = New System.Drawing.Size(522, 258)
        Me.pnlVirtualServer.TabIndex = 1
        '
        'HiddenlstVirtualServer
        '
        Me.HiddenlstVirtualServer.Location = New System.Drawing.Point(350, 13)
        Me.HiddenlstVirtualServer.Name = "HiddenlstVirtualServer"
        Me.HiddenlstVirtualServer.Size = New System.Drawing.Size(140, 17)
        Me.HiddenlstVirtualServer.TabIndex = 19
        Me.HiddenlstVirtualServer.Visible = False
        '
        'grdVirtualServerScope
        '
        Me.grdVirtualServerScope.ContainingControl = Me
        Me.grdVirtualServerScope.DataSource = Nothing
        Me.grdVirtualServerScope.Location = New System.Drawing.Point(96, 111)
        Me.grdVirtualServerScope.Name = "grdVirtualServerScope"
        Me.grdVirtualServerScope.OcxState = CType(resources.GetObject("grdVirtualServerScope.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdVirtualServerScope.Size = New System.Drawing.Size(417, 117)
        Me.grdVirtualServerScope.TabIndex = 9
        '
        'cmdRemoveVS
        '
        Me.cmdRemoveVS.Location = New System.Drawing.Point(438, 232)
        Me.cmdRemoveVS.Name = "cmdRemoveVS"
        Me.cmdRemoveVS.TabIndex = 10
        Me.cmdRemoveVS.Text = "&Remove"
        '
        'cmdBrowseVS
        '
        Me.cmdBrowseVS.Location = New System.Drawing.Point(438, 85)
        Me.cmdBrowseVS.Name = "cmdBrowseVS"
        Me.cmdBrowseVS.TabIndex = 8
        Me.cmdBrowseVS.Text = "&Browse..."
        '
        'txtVSURL
        '
        Me.txtVSURL.Location = New System.Drawing.Point(96, 85)
        Me.txtVSURL.Name = "txtVSURL"
        Me.txtVSURL.Size = New System.Drawing.Size(258, 20)
        Me.txtVSURL.TabIndex = 6
        Me.txtVSURL.Text = ""
        '
        'lblVSURL
        '
        Me.lblVSURL.AutoSize = True
        Me.lblVSURL.Location = New System.Drawing.Point(66, 87)
        Me.lblVSURL.Name = "lblVSURL"
        Me.lblVSURL.Size = New System.Drawing.Size(30, 16)
        Me.lblVSURL.TabIndex = 5
        Me.lblVSURL.Text = "URL:"
        '
        'lblVSScope
        '
        Me.lblVSScope.AutoSize = True
        Me.lblVSScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVSScope.Location = New System.Drawing.Point(6, 42)
        Me.lblVSScope.Name = "lblVSScope"
        Me.lblVSScope.Size = New System.Drawing.Size(39, 16)
        Me.lblVSScope.TabIndex = 2
        Me.lblVSScope.Text = "Scope:"
        '
        'optAllVirtualServers
        '
        Me.optAllVirtualServers.Checked = True
        Me.optAllVirtualServers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllVirtualServers.Location = New System.Drawing.Point(50, 40)
        Me.optAllVirtualServers.Name = "optAllVirtualServers"
        Me.optAllVirtualServers.Size = New System.Drawing.Size(116, 20)
        Me.optAllVirtualServers.TabIndex = 3
        Me.optAllVirtualServers.TabStop = True
        Me.optAllVirtualServers.Text = "A&ll virtual servers"
        '
        'optSelectVirtualServer
        '
        Me.optSelectVirtualServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelectVirtualServer.Location = New System.Drawing.Point(50, 62)
        Me.optSelectVirtualServer.Name = "optSelectVirtualServer"
        Me.optSelectVirtualServer.Size = New System.Drawing.Size(176, 21)
        Me.optSelectVirtualServer.TabIndex = 4
        Me.optSelectVirtualServer.Text = "Co&nnected virtual server only"
        '
        'lblVirtualServerReportName
        '
        Me.lblVirtualServerReportName.AutoSize = True
        Me.lblVirtualServerReportName.Location = New System.Drawing.Point(52, 11)
        Me.lblVirtualServerReportName.Name = "lblVirtualServerReportName"
        Me.lblVirtualServerReportName.Size = New System.Drawing.Size(128, 16)
        Me.lblVirtualServerReportName.TabIndex = 1
        Me.lblVirtualServerReportName.Text = "Site Collection Summary"
        '
        'lblVirtualServerReport
        '
        Me.lblVirtualServerReport.AutoSize = True
        Me.lblVirtualServerReport.Location = New System.Drawing.Point(5, 11)
        Me.lblVirtualServerReport.Name = "lblVirtualServerReport"
        Me.lblVirtualServerReport.Size = New System.Drawing.Size(41, 16)
        Me.lblVirtualServerReport.TabIndex = 0
        Me.lblVirtualServerReport.Text = "Report:"
        '
        'cmdAddVS
        '
        Me.cmdAddVS.Location = New System.Drawing.Point(360, 85)
        Me.cmdAddVS.Name = "cmdAddVS"
        Me.cmdAddVS.TabIndex = 7
        Me.cmdAddVS.Text = "&Add"
        '
        'pnlSite
        '
        Me.pnlSite.Controls.Add(Me.cmdChangeSiteScope)
        Me.pnlSite.Controls.Add(Me.HiddenLstSite)
        Me.pnlSite.Controls.Add(Me.grdSiteScope)
        Me.pnlSite.Controls.Add(Me.cmdRemoveSite)
        Me.pnlSite.Controls.Add(Me.cmdBrowseSite)
        Me.pnlSite.Controls.Add(Me.cmdAddSite)
        Me.pnlSite.Controls.Add(Me.txtSiteURL)
        Me.pnlSite.Controls.Add(Me.lblSiteURL)
        Me.pnlSite.Controls.Add(Me.optConnectedandSubSites)
        Me.pnlSite.Controls.Add(Me.optConnectedSiteOnly)
        Me.pnlSite.Controls.Add(Me.optAllSitesinVirtualServer)
        Me.pnlSite.Controls.Add(Me.lblSiteScope)
        Me.pnlSite.Controls.Add(Me.lblSiteReportName)
        Me.pnlSite.Controls.Add(Me.lblSiteReport)
        Me.pnlSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSite.Location = New System.Drawing.Point(0, 33)
        Me.pnlSite.Name = "pnlSite"
        Me.pnlSite.Size = New System.Drawing.Size(522, 258)
        Me.pnlSite.TabIndex = 1
        '
        'cmdChangeSiteScope
        '
        Me.cmdChangeSiteScope.Location = New System.Drawing.Point(350, 232)
        Me.cmdChangeSiteScope.Name = "cmdChangeSiteScope"
        Me.cmdChangeSiteScope.Size = New System.Drawing.Size(88, 23)
        Me.cmdChangeSiteScope.TabIndex = 10
        Me.cmdChangeSiteScope.Text = "C&hange Scope"
        '
        'HiddenLstSite
        '
        Me.HiddenLstSite.Location = New System.Drawing.Point(376, 4)
        Me.HiddenLstSite.Name = "HiddenLstSite"
        Me.HiddenLstSite.Size = New System.Drawing.Size(140, 17)
        Me.HiddenLstSite.TabIndex = 18
        Me.HiddenLstSite.Visible = False
        '
        'grdSiteScope
        '
        Me.grdSiteScope.ContainingControl = Me
        Me.grdSiteScope.DataSource = Nothing
        Me.grdSiteScope.Location = New System.Drawing.Point(50, 106)
        Me.grdSiteScope.Name = "grdSiteScope"
        Me.grdSiteScope.OcxState = CType(resources.GetObject("grdSiteScope.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdSiteScope.Size = New System.Drawing.Size(464, 120)
        Me.grdSiteScope.TabIndex = 9
        '
        'cmdRemoveSite
        '
        Me.cmdRemoveSite.Location = New System.Drawing.Point(440, 232)
        Me.cmdRemoveSite.Name = "cmdRemoveSite"
        Me.cmdRemoveSite.TabIndex = 11
        Me.cmdRemoveSite.Text = "&Remove"
        '
        'cmdBrowseSite
        '
        Me.cmdBrowseSite.Location = New System.Drawing.Point(440, 79)
        Me.cmdBrowseSite.Name = "cmdBrowseSite"
        Me.cmdBrowseSite.TabIndex = 8
        Me.cmdBrowseSite.Text = "&Browse..."
        '
        'cmdAddSite
        '
        Me.cmdAddSite.Location = New System.Drawing.Point(362, 79)
        Me.cmdAddSite.Name = "cmdAddSite"
        Me.cmdAddSite.TabIndex = 7
        Me.cmdAddSite.Text = "&Add"
        '
        'txtSiteURL
        '
        Me.txtSiteURL.Location = New System.Drawing.Point(50, 81)
        Me.txtSiteURL.Name = "txtSiteURL"
        Me.txtSiteURL.Size = New System.Drawing.Size(307, 20)
        Me.txtSiteURL.TabIndex = 6
        Me.txtSiteURL.Text = ""
        '
        'lblSiteURL
        '
        Me.lblSiteURL.AutoSize = True
        Me.lblSiteURL.Location = New System.Drawing.Point(6, 84)
        Me.lblSiteURL.Name = "lblSiteURL"
        Me.lblSiteURL.Size = New System.Drawing.Size(30, 16)
        Me.lblSiteURL.TabIndex = 10
        Me.lblSiteURL.Text = "URL:"
        '
        'optConnectedandSubSites
        '
        Me.optConnectedandSubSites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedandSubSites.Location = New System.Drawing.Point(208, 34)
        Me.optConnectedandSubSites.Name = "optConnectedandSubSites"
        Me.optConnectedandSubSites.Size = New System.Drawing.Size(188, 18)
        Me.optConnectedandSubSites.TabIndex = 4
        Me.optConnectedandSubSites.Text = "Connected &site and its sub-sites"
        '
        'optConnectedSiteOnly
        '
        Me.optConnectedSiteOnly.Checked = True
        Me.optConnectedSiteOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedSiteOnly.Location = New System.Drawing.Point(50, 57)
        Me.optConnectedSiteOnly.Name = "optConnectedSiteOnly"
        Me.optConnectedSiteOnly.Size = New System.Drawing.Size(123, 17)
        Me.optConnectedSiteOnly.TabIndex = 5
        Me.optConnectedSiteOnly.TabStop = True
        Me.optConnectedSiteOnly.Text = "Co&nnected site only"
        '
        'optAllSitesinVirtualServer
        '
        Me.optAllSitesinVirtualServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllSitesinVirtualServer.Location = New System.Drawing.Point(50, 34)
        Me.optAllSitesinVirtualServer.Name = "optAllSitesinVirtualServer"
        Me.optAllSitesinVirtualServer.Size = New System.Drawing.Size(145, 19)
        Me.optAllSitesinVirtualServer.TabIndex = 3
        Me.optAllSitesinVirtualServer.Text = "A&ll sites in virtual server"
        '
        'lblSiteScope
        '
        Me.lblSiteScope.AutoSize = True
        Me.lblSiteScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteScope.Location = New System.Drawing.Point(6, 34)
        Me.lblSiteScope.Name = "lblSiteScope"
        Me.lblSiteScope.Size = New System.Drawing.Size(39, 16)
        Me.lblSiteScope.TabIndex = 2
        Me.lblSiteScope.Text = "Scope:"
        '
        'lblSiteReportName
        '
        Me.lblSiteReportName.AutoSize = True
        Me.lblSiteReportName.Location = New System.Drawing.Point(52, 12)
        Me.lblSiteReportName.Name = "lblSiteReportName"
        Me.lblSiteReportName.Size = New System.Drawing.Size(75, 16)
        Me.lblSiteReportName.TabIndex = 1
        Me.lblSiteReportName.Text = "Site Summary"
        '
        'lblSiteReport
        '
        Me.lblSiteReport.AutoSize = True
        Me.lblSiteReport.Location = New System.Drawing.Point(5, 11)
        Me.lblSiteReport.Name = "lblSiteReport"
        Me.lblSiteReport.Size = New System.Drawing.Size(41, 16)
        Me.lblSiteReport.TabIndex = 0
        Me.lblSiteReport.Text = "Report:"
        '
        'pnlList
        '
        Me.pnlList.Controls.Add(Me.cmdChangeListScope)
        Me.pnlList.Controls.Add(Me.HiddenLstList)
        Me.pnlList.Controls.Add(Me.cmdSelectListType)
        Me.pnlList.Controls.Add(Me.grdListScope)
        Me.pnlList.Controls.Add(Me.optAllListsinConnectedandSubSites)
        Me.pnlList.Controls.Add(Me.optAllListsintheConnectedSite)
        Me.pnlList.Controls.Add(Me.optConnectedListOnly)
        Me.pnlList.Controls.Add(Me.cmdRemoveList)
        Me.pnlList.Controls.Add(Me.cmdBrowseList)
        Me.pnlList.Controls.Add(Me.cmdAddList)
        Me.pnlList.Controls.Add(Me.txtListURL)
        Me.pnlList.Controls.Add(Me.lblListURL)
        Me.pnlList.Controls.Add(Me.lblListScope)
        Me.pnlList.Controls.Add(Me.lblListReportName)
        Me.pnlList.Controls.Add(Me.lblListReport)
        Me.pnlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlList.Location = New System.Drawing.Point(0, 33)
        Me.pnlList.Name = "pnlList"
        Me.pnlList.Size = New System.Drawing.Size(522, 258)
        Me.pnlList.TabIndex = 1
        '
        'cmdChangeListScope
        '
        Me.cmdChangeListScope.Location = New System.Drawing.Point(190, 231)
        Me.cmdChangeListScope.Name = "cmdChangeListScope"
        Me.cmdChangeListScope.Size = New System.Drawing.Size(98, 23)
        Me.cmdChangeListScope.TabIndex = 11
        Me.cmdChangeListScope.Text = "C&hange Scope"
        '
        'HiddenLstList
        '
        Me.HiddenLstList.Location = New System.Drawing.Point(356, 4)
        Me.HiddenLstList.Name = "HiddenLstList"
        Me.HiddenLstList.Size = New System.Drawing.Size(140, 17)
        Me.HiddenLstList.TabIndex = 21
        Me.HiddenLstList.Visible = False
        '
        'cmdSelectListType
        '
        Me.cmdSelectListType.Location = New System.Drawing.Point(291, 231)
        Me.cmdSelectListType.Name = "cmdSelectListType"
        Me.cmdSelectListType.Size = New System.Drawing.Size(146, 24)
        Me.cmdSelectListType.TabIndex = 12
        Me.cmdSelectListType.Text = "Change List Te&mplate"
        '
        'grdListScope
        '
        Me.grdListScope.ContainingControl = Me
        Me.grdListScope.DataSource = Nothing
        Me.grdListScope.Location = New System.Drawing.Point(50, 107)
        Me.grdListScope.Name = "grdListScope"
        Me.grdListScope.OcxState = CType(resources.GetObject("grdListScope.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdListScope.Size = New System.Drawing.Size(464, 119)
        Me.grdListScope.TabIndex = 10
        '
        'optAllListsinConnectedandSubSites
        '
        Me.optAllListsinConnectedandSubSites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllListsinConnectedandSubSites.Location = New System.Drawing.Point(50, 35)
        Me.optAllListsinConnectedandSubSites.Name = "optAllListsinConnectedandSubSites"
        Me.optAllListsinConnectedandSubSites.Size = New System.Drawing.Size(252, 16)
        Me.optAllListsinConnectedandSubSites.TabIndex = 3
        Me.optAllListsinConnectedandSubSites.Text = "A&ll lists in the connected site and its sub-sites"
        '
        'optAllListsintheConnectedSite
        '
        Me.optAllListsintheConnectedSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllListsintheConnectedSite.Location = New System.Drawing.Point(320, 35)
        Me.optAllListsintheConnectedSite.Name = "optAllListsintheConnectedSite"
        Me.optAllListsintheConnectedSite.Size = New System.Drawing.Size(174, 17)
        Me.optAllListsintheConnectedSite.TabIndex = 4
        Me.optAllListsintheConnectedSite.Text = "All lists in the connected &site"
        '
        'optConnectedListOnly
        '
        Me.optConnectedListOnly.Checked = True
        Me.optConnectedListOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedListOnly.Location = New System.Drawing.Point(50, 56)
        Me.optConnectedListOnly.Name = "optConnectedListOnly"
        Me.optConnectedListOnly.Size = New System.Drawing.Size(128, 16)
        Me.optConnectedListOnly.TabIndex = 5
        Me.optConnectedListOnly.TabStop = True
        Me.optConnectedListOnly.Text = "Co&nnected list only"
        '
        'cmdRemoveList
        '
        Me.cmdRemoveList.Location = New System.Drawing.Point(440, 231)
        Me.cmdRemoveList.Name = "cmdRemoveList"
        Me.cmdRemoveList.TabIndex = 13
        Me.cmdRemoveList.Text = "&Remove"
        '
        'cmdBrowseList
        '
        Me.cmdBrowseList.Location = New System.Drawing.Point(440, 78)
        Me.cmdBrowseList.Name = "cmdBrowseList"
        Me.cmdBrowseList.TabIndex = 9
        Me.cmdBrowseList.Text = "&Browse..."
        '
        'cmdAddList
        '
        Me.cmdAddList.Location = New System.Drawing.Point(362, 78)
        Me.cmdAddList.Name = "cmdAddList"
        Me.cmdAddList.TabIndex = 8
        Me.cmdAddList.Text = "&Add"
        '
        'txtListURL
        '
        Me.txtListURL.Location = New System.Drawing.Point(50, 80)
        Me.txtListURL.Name = "txtListURL"
        Me.txtListURL.Size = New System.Drawing.Size(307, 20)
        Me.txtListURL.TabIndex = 7
        Me.txtListURL.Text = ""
        '
        'lblListURL
        '
        Me.lblListURL.AutoSize = True
        Me.lblListURL.Location = New System.Drawing.Point(6, 82)
        Me.lblListURL.Name = "lblListURL"
        Me.lblListURL.Size = New System.Drawing.Size(30, 16)
        Me.lblListURL.TabIndex = 6
        Me.lblListURL.Text = "URL:"
        '
        'lblListScope
        '
        Me.lblListScope.AutoSize = True
        Me.lblListScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListScope.Location = New System.Drawing.Point(6, 35)
        Me.lblListScope.Name = "lblListScope"
        Me.lblListScope.Size = New System.Drawing.Size(39, 16)
        Me.lblListScope.TabIndex = 2
        Me.lblListScope.Text = "Scope:"
        '
        'lblListReportName
        '
        Me.lblListReportName.AutoSize = True
        Me.lblListReportName.Location = New System.Drawing.Point(52, 11)
        Me.lblListReportName.Name = "lblListReportName"
        Me.lblListReportName.Size = New System.Drawing.Size(73, 16)
        Me.lblListReportName.TabIndex = 1
        Me.lblListReportName.Text = "List Summary"
        '
        'lblListReport
        '
        Me.lblListReport.AutoSize = True
        Me.lblListReport.Location = New System.Drawing.Point(5, 11)
        Me.lblListReport.Name = "lblListReport"
        Me.lblListReport.Size = New System.Drawing.Size(41, 16)
        Me.lblListReport.TabIndex = 0
        Me.lblListReport.Text = "Report:"
        '
        'frmSpecifyURL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 324)
        Me.Controls.Add(Me.pnlList)
        Me.Controls.Add(Me.pnlVirtualServer)
        Me.Controls.Add(Me.pnlSite)
        Me.Controls.Add(Me.pnlCommandButton)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpecifyURL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Specify Scope and URL"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlCommandButton.ResumeLayout(False)
        Me.pnlVirtualServer.ResumeLayout(False)
        CType(Me.grdVirtualServerScope, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSite.ResumeLayout(False)
        CType(Me.grdSiteScope, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlList.ResumeLayout(False)
        CType(Me.grdListScope, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
