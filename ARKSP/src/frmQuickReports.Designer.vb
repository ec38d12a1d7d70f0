Partial Class frmQuickReports
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlCommandButtons = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.pnlReportMenu = New System.Windows.Forms.Panel
        Me.PanelTv = New System.Windows.Forms.Panel
        Me.Tvw_Reports = New System.Windows.Forms.TreeView
        Me.PanelProperties = New System.Windows.Forms.Panel
        Me.PanelFields = New System.Windows.Forms.Panel
        Me.TvFields = New System.Windows.Forms.TreeView
        Me.lblField = New System.Windows.Forms.Label
        Me.PanelSeperater = New System.Windows.Forms.Panel
        Me.PanelDescription = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblReportDesc = New System.Windows.Forms.Label
        Me.pnlVirtualServerScope = New System.Windows.Forms.Panel
        Me.cmbVirtualServer = New System.Windows.Forms.ComboBox
        Me.lblVirtualServerReportName = New System.Windows.Forms.Label
        Me.lblVirtualServerReport = New System.Windows.Forms.Label
        Me.lblVSScope = New System.Windows.Forms.Label
        Me.lblExVirtualServer = New System.Windows.Forms.Label
        Me.optAllVirtualServers = New System.Windows.Forms.RadioButton
        Me.cmdBrowseVS = New System.Windows.Forms.Button
        Me.lblVirtualServerURL = New System.Windows.Forms.Label
        Me.optSelectVirtualServer = New System.Windows.Forms.RadioButton
        Me.pnlSiteScope = New System.Windows.Forms.Panel
        Me.cmbSiteURL = New System.Windows.Forms.ComboBox
        Me.lblSiteReportName = New System.Windows.Forms.Label
        Me.lblSiteReport = New System.Windows.Forms.Label
        Me.optConnectedandSubSites = New System.Windows.Forms.RadioButton
        Me.optConnectedSiteOnly = New System.Windows.Forms.RadioButton
        Me.lblSiteScope = New System.Windows.Forms.Label
        Me.lblSiteEx = New System.Windows.Forms.Label
        Me.optAllSitesinVirtualServer = New System.Windows.Forms.RadioButton
        Me.cmdBrowseSite = New System.Windows.Forms.Button
        Me.lblSiteURL = New System.Windows.Forms.Label
        Me.pnlLibrary = New System.Windows.Forms.Panel
        Me.cmbListURL = New System.Windows.Forms.ComboBox
        Me.lblListReportName = New System.Windows.Forms.Label
        Me.lblListReport = New System.Windows.Forms.Label
        Me.cmdListTypes = New System.Windows.Forms.Button
        Me.cmbListTypes = New System.Windows.Forms.ComboBox
        Me.lblListType = New System.Windows.Forms.Label
        Me.optAllListsinConnectedandSubSites = New System.Windows.Forms.RadioButton
        Me.optAllListsintheConnectedSite = New System.Windows.Forms.RadioButton
        Me.lblListScope = New System.Windows.Forms.Label
        Me.lblListEx = New System.Windows.Forms.Label
        Me.optConnectedListOnly = New System.Windows.Forms.RadioButton
        Me.cmdBrowseList = New System.Windows.Forms.Button
        Me.lblListURL = New System.Windows.Forms.Label
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.lblStepDescription = New System.Windows.Forms.Label
        Me.GrpSep2 = New System.Windows.Forms.GroupBox
        Me.lblWizardDesc = New System.Windows.Forms.Label
        Me.pnlCommandButtons.SuspendLayout()
        Me.pnlReportMenu.SuspendLayout()
        Me.PanelTv.SuspendLayout()
        Me.PanelProperties.SuspendLayout()
        Me.PanelFields.SuspendLayout()
        Me.PanelDescription.SuspendLayout()
        Me.pnlVirtualServerScope.SuspendLayout()
        Me.pnlSiteScope.SuspendLayout()
        Me.pnlLibrary.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCommandButtons
        '
        Me.pnlCommandButtons.Controls.Add(Me.grpSep1)
        Me.pnlCommandButtons.Controls.Add(Me.cmdCancel)
        Me.pnlCommandButtons.Controls.Add(Me.cmdNext)
        Me.pnlCommandButtons.Controls.Add(Me.cmdBack)
        Me.pnlCommandButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommandButtons.Location = New System.Drawing.Point(0, 266)
        Me.pnlCommandButtons.Name = "pnlCommandButtons"
        Me.pnlCommandButtons.Size = New System.Drawing.Size(508, 39)
        Me.pnlCommandButtons.TabIndex = 2
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep1.Location = New System.Drawing.Point(0, 0)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(508, 3)
        Me.grpSep1.TabIndex = 0
        Me.grpSep1.TabStop = False
        Me.grpSep1.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(428, 9)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.Location = New System.Drawing.Point(344, 9)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.TabIndex = 1
        Me.cmdNext.Text = "&Next >"
        '
        'cmdBack
        '
        Me.cmdBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBack.Enabled = False
        Me.cmdBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.Location = New System.Drawing.Point(266, 9)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.TabIndex = 0
        Me.cmdBack.Text = "< &Back"
        '
        'pnlReportMenu
        '
        Me.pnlReportMenu.Controls.Add(Me.PanelTv)
        Me.pnlReportMenu.Controls.Add(Me.PanelProperties)
        Me.pnlReportMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReportMenu.Location = New System.Drawing.Point(0, 46)
        Me.pnlReportMenu.Name = "pnlReportMenu"
        Me.pnlReportMenu.Size = New System.Drawing.Size(508, 220)
        Me.pnlReportMenu.TabIndex = 1
        Me.pnlReportMenu.Visible = False
        '
        'PanelTv
        '
        Me.PanelTv.BackColor = System.Drawing.SystemColors.Window
        Me.PanelTv.Controls.Add(Me.Tvw_Reports)
        Me.PanelTv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTv.DockPadding.All = 1
        Me.PanelTv.Location = New System.Drawing.Point(0, 0)
        Me.PanelTv.Name = "PanelTv"
        Me.PanelTv.Size = New System.Drawing.Size(264, 220)
        Me.PanelTv.TabIndex = 0
        '
        'Tvw_Reports
        '
        Me.Tvw_Reports.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Tvw_Reports.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tvw_Reports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tvw_Reports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tvw_Reports.FullRowSelect = True
        Me.Tvw_Reports.HideSelection = False
        Me.Tvw_Reports.ImageIndex = -1
        Me.Tvw_Reports.ImeMode = System.Windows.Forms.ImeMode.On
        Me.Tvw_Reports.Indent = 19
        Me.Tvw_Reports.ItemHeight = 18
        Me.Tvw_Reports.Location = New System.Drawing.Point(1, 1)
        Me.Tvw_Reports.Name = "Tvw_Reports"
        Me.Tvw_Reports.SelectedImageIndex = -1
        Me.Tvw_Reports.ShowRootLines = False
        Me.Tvw_Reports.Size = New System.Drawing.Size(262, 218)
        Me.Tvw_Reports.TabIndex = 0
        '
        'PanelProperties
        '
        Me.PanelProperties.BackColor = System.Drawing.SystemColors.Window
        Me.PanelProperties.Controls.Add(Me.PanelFields)
        Me.PanelProperties.Controls.Add(Me.PanelSeperater)
        Me.PanelProperties.Controls.Add(Me.PanelDescription)
        Me.PanelProperties.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelProperties.DockPadding.All = 1
        Me.PanelProperties.Location = New System.Drawing.Point(264, 0)
        Me.PanelProperties.Name = "PanelProperties"
        Me.PanelProperties.Size = New System.Drawing.Size(244, 220)
        Me.PanelProperties.TabIndex = 2
        '
        'PanelFields
        '
        Me.PanelFields.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFields.Controls.Add(Me.TvFields)
        Me.PanelFields.Controls.Add(Me.lblField)
        Me.PanelFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFields.DockPadding.All = 1
        Me.PanelFields.Location = New System.Drawing.Point(1, 92)
        Me.PanelFields.Name = "PanelFields"
        Me.PanelFields.Size = New System.Drawing.Size(242, 127)
        Me.PanelFields.TabIndex = 7
        '
        'TvFields
        '
        Me.TvFields.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TvFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TvFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TvFields.FullRowSelect = True
        Me.TvFields.ImageIndex = -1
        Me.TvFields.Indent = 19
        Me.TvFields.ItemHeight = 16
        Me.TvFields.Location = New System.Drawing.Point(1, 16)
        Me.TvFields.Name = "TvFields"
        Me.TvFields.SelectedImageIndex = -1
        Me.TvFields.ShowLines = False
        Me.TvFields.ShowPlusMinus = False
        Me.TvFields.ShowRootLines = False
        Me.TvFields.Size = New System.Drawing.Size(240, 110)
        Me.TvFields.TabIndex = 1
        Me.TvFields.TabStop = False
        '
        'lblField
        '
        Me.lblField.BackColor = System.Drawing.SystemColors.Control
        Me.lblField.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblField.Location = New System.Drawing.Point(1, 1)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(240, 15)
        Me.lblField.TabIndex = 0
        Me.lblField.Text = "Fields: "
        '
        'PanelSeperater
        '
        Me.PanelSeperater.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSeperater.Location = New System.Drawing.Point(1, 86)
        Me.PanelSeperater.Name = "PanelSeperater"
        Me.PanelSeperater.Size = New System.Drawing.Size(242, 6)
        Me.PanelSeperater.TabIndex = 10
        '
        'PanelDescription
        '
        Me.PanelDescription.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDescription.Controls.Add(Me.lblDescription)
        Me.PanelDescription.Controls.Add(Me.lblReportDesc)
        Me.PanelDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDescription.DockPadding.All = 1
        Me.PanelDescription.Location = New System.Drawing.Point(1, 1)
        Me.PanelDescription.Name = "PanelDescription"
        Me.PanelDescription.Size = New System.Drawing.Size(242, 85)
        Me.PanelDescription.TabIndex = 6
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Window
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDescription.Location = New System.Drawing.Point(1, 16)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(240, 68)
        Me.lblDescription.TabIndex = 0
        '
        'lblReportDesc
        '
        Me.lblReportDesc.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportDesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReportDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportDesc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReportDesc.Location = New System.Drawing.Point(1, 1)
        Me.lblReportDesc.Name = "lblReportDesc"
        Me.lblReportDesc.Size = New System.Drawing.Size(240, 15)
        Me.lblReportDesc.TabIndex = 1
        Me.lblReportDesc.Text = "Description: "
        '
        'pnlVirtualServerScope
        '
        Me.pnlVirtualServerScope.Controls.Add(Me.cmbVirtualServer)
        Me.pnlVirtualServerScope.Controls.Add(Me.lblVirtualServerReportName)
        Me.pnlVirtualServerScope.Controls.Add(Me.lblVirtualServerReport)
        Me.pnlVirtualServerScope.Controls.Add(Me.lblVSScope)
        Me.pnlVirtualServerScope.Controls.Add(Me.lblExVirtualServer)
        Me.pnlVirtualServerScope.Controls.Add(Me.optAllVirtualServers)
        Me.pnlVirtualServerScope.Controls.Add(Me.cmdBrowseVS)
        Me.pnlVirtualServerScope.Controls.Add(Me.lblVirtualServerURL)
        Me.pnlVirtualServerScope.Controls.Add(Me.optSelectVirtualServer)
        Me.pnlVirtualServerScope.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVirtualServerScope.Location = New System.Drawing.Point(0, 46)
        Me.pnlVirtualServerScope.Name = "pnlVirtualServerScope"
        Me.pnlVirtualServerScope.Size = New System.Drawing.Size(508, 220)
        Me.pnlVirtualServerScope.TabIndex = 1
        Me.pnlVirtualServerScope.Visible = False
        '
        'cmbVirtualServer
        '
        Me.cmbVirtualServer.Location = New System.Drawing.Point(143, 97)
        Me.cmbVirtualServer.Name = "cmbVirtualServer"
        Me.cmbVirtualServer.Size = New System.Drawing.Size(280, 21)
        Me.cmbVirtualServer.TabIndex = 3
        '
        'lblVirtualServerReportName
        '
        Me.lblVirtualServerReportName.AutoSize = True
        Me.lblVirtualServerReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVirtualServerReportName.Location = New System.Drawing.Point(99, 15)
        Me.lblVirtualServerReportName.Name = "lblVirtualServerReportName"
        Me.lblVirtualServerReportName.Size = New System.Drawing.Size(0, 16)
        Me.lblVirtualServerReportName.TabIndex = 1
        '
        'lblVirtualServerReport
        '
        Me.lblVirtualServerReport.AutoSize = True
        Me.lblVirtualServerReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVirtualServerReport.Location = New System.Drawing.Point(23, 15)
        Me.lblVirtualServerReport.Name = "lblVirtualServerReport"
        Me.lblVirtualServerReport.Size = New System.Drawing.Size(75, 16)
        Me.lblVirtualServerReport.TabIndex = 0
        Me.lblVirtualServerReport.Text = "Report Name:"
        '
        'lblVSScope
        '
        Me.lblVSScope.AutoSize = True
        Me.lblVSScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVSScope.Location = New System.Drawing.Point(55, 45)
        Me.lblVSScope.Name = "lblVSScope"
        Me.lblVSScope.Size = New System.Drawing.Size(39, 16)
        Me.lblVSScope.TabIndex = 2
        Me.lblVSScope.Text = "Scope:"
        '
        'lblExVirtualServer
        '
        Me.lblExVirtualServer.AutoSize = True
        Me.lblExVirtualServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExVirtualServer.Location = New System.Drawing.Point(143, 124)
        Me.lblExVirtualServer.Name = "lblExVirtualServer"
        Me.lblExVirtualServer.Size = New System.Drawing.Size(121, 16)
        Me.lblExVirtualServer.TabIndex = 5
        Me.lblExVirtualServer.Text = "e.g. http://Server Name"
        '
        'optAllVirtualServers
        '
        Me.optAllVirtualServers.Checked = True
        Me.optAllVirtualServers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllVirtualServers.Location = New System.Drawing.Point(98, 44)
        Me.optAllVirtualServers.Name = "optAllVirtualServers"
        Me.optAllVirtualServers.Size = New System.Drawing.Size(116, 20)
        Me.optAllVirtualServers.TabIndex = 1
        Me.optAllVirtualServers.TabStop = True
        Me.optAllVirtualServers.Text = "&All virtual servers"
        '
        'cmdBrowseVS
        '
        Me.cmdBrowseVS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseVS.Location = New System.Drawing.Point(427, 97)
        Me.cmdBrowseVS.Name = "cmdBrowseVS"
        Me.cmdBrowseVS.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowseVS.TabIndex = 4
        Me.cmdBrowseVS.Text = "..."
        Me.cmdBrowseVS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVirtualServerURL
        '
        Me.lblVirtualServerURL.AutoSize = True
        Me.lblVirtualServerURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVirtualServerURL.Location = New System.Drawing.Point(113, 97)
        Me.lblVirtualServerURL.Name = "lblVirtualServerURL"
        Me.lblVirtualServerURL.Size = New System.Drawing.Size(30, 16)
        Me.lblVirtualServerURL.TabIndex = 5
        Me.lblVirtualServerURL.Text = "URL:"
        '
        'optSelectVirtualServer
        '
        Me.optSelectVirtualServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelectVirtualServer.Location = New System.Drawing.Point(98, 71)
        Me.optSelectVirtualServer.Name = "optSelectVirtualServer"
        Me.optSelectVirtualServer.Size = New System.Drawing.Size(176, 20)
        Me.optSelectVirtualServer.TabIndex = 2
        Me.optSelectVirtualServer.Text = "&Connected virtual server only"
        '
        'pnlSiteScope
        '
        Me.pnlSiteScope.Controls.Add(Me.cmbSiteURL)
        Me.pnlSiteScope.Controls.Add(Me.lblSiteReportName)
        Me.pnlSiteScope.Controls.Add(Me.lblSiteReport)
        Me.pnlSiteScope.Controls.Add(Me.optConnectedandSubSites)
        Me.pnlSiteScope.Controls.Add(Me.optConnectedSiteOnly)
        Me.pnlSiteScope.Controls.Add(Me.lblSiteScope)
        Me.pnlSiteScope.Controls.Add(Me.lblSiteEx)
        Me.pnlSiteScope.Controls.Add(Me.optAllSitesinVirtualServer)
        Me.pnlSiteScope.Controls.Add(Me.cmdBrowseSite)
        Me.pnlSiteScope.Controls.Add(Me.lblSiteURL)
        Me.pnlSiteScope.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSiteScope.Location = New System.Drawing.Point(0, 46)
        Me.pnlSiteScope.Name = "pnlSiteScope"
        Me.pnlSiteScope.Size = New System.Drawing.Size(508, 220)
        Me.pnlSiteScope.TabIndex = 1
        Me.pnlSiteScope.Visible = False
        '
        'cmbSiteURL
        '
        Me.cmbSiteURL.Location = New System.Drawing.Point(95, 133)
        Me.cmbSiteURL.Name = "cmbSiteURL"
        Me.cmbSiteURL.Size = New System.Drawing.Size(342, 21)
        Me.cmbSiteURL.TabIndex = 6
        '
        'lblSiteReportName
        '
        Me.lblSiteReportName.AutoSize = True
        Me.lblSiteReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteReportName.Location = New System.Drawing.Point(97, 13)
        Me.lblSiteReportName.Name = "lblSiteReportName"
        Me.lblSiteReportName.Size = New System.Drawing.Size(0, 16)
        Me.lblSiteReportName.TabIndex = 1
        '
        'lblSiteReport
        '
        Me.lblSiteReport.AutoSize = True
        Me.lblSiteReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteReport.Location = New System.Drawing.Point(23, 13)
        Me.lblSiteReport.Name = "lblSiteReport"
        Me.lblSiteReport.Size = New System.Drawing.Size(75, 16)
        Me.lblSiteReport.TabIndex = 0
        Me.lblSiteReport.Text = "Report Name:"
        '
        'optConnectedandSubSites
        '
        Me.optConnectedandSubSites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedandSubSites.Location = New System.Drawing.Point(96, 68)
        Me.optConnectedandSubSites.Name = "optConnectedandSubSites"
        Me.optConnectedandSubSites.Size = New System.Drawing.Size(188, 17)
        Me.optConnectedandSubSites.TabIndex = 3
        Me.optConnectedandSubSites.Text = "Connected &site and its sub-sites"
        '
        'optConnectedSiteOnly
        '
        Me.optConnectedSiteOnly.Checked = True
        Me.optConnectedSiteOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedSiteOnly.Location = New System.Drawing.Point(96, 94)
        Me.optConnectedSiteOnly.Name = "optConnectedSiteOnly"
        Me.optConnectedSiteOnly.Size = New System.Drawing.Size(123, 17)
        Me.optConnectedSiteOnly.TabIndex = 4
        Me.optConnectedSiteOnly.TabStop = True
        Me.optConnectedSiteOnly.Text = "Connected site &only"
        '
        'lblSiteScope
        '
        Me.lblSiteScope.AutoSize = True
        Me.lblSiteScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteScope.Location = New System.Drawing.Point(55, 45)
        Me.lblSiteScope.Name = "lblSiteScope"
        Me.lblSiteScope.Size = New System.Drawing.Size(39, 16)
        Me.lblSiteScope.TabIndex = 1
        Me.lblSiteScope.Text = "Scope:"
        '
        'lblSiteEx
        '
        Me.lblSiteEx.AutoSize = True
        Me.lblSiteEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteEx.Location = New System.Drawing.Point(93, 159)
        Me.lblSiteEx.Name = "lblSiteEx"
        Me.lblSiteEx.Size = New System.Drawing.Size(174, 16)
        Me.lblSiteEx.TabIndex = 8
        Me.lblSiteEx.Text = "e.g. http://Server Name/SiteName"
        '
        'optAllSitesinVirtualServer
        '
        Me.optAllSitesinVirtualServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllSitesinVirtualServer.Location = New System.Drawing.Point(96, 44)
        Me.optAllSitesinVirtualServer.Name = "optAllSitesinVirtualServer"
        Me.optAllSitesinVirtualServer.Size = New System.Drawing.Size(145, 18)
        Me.optAllSitesinVirtualServer.TabIndex = 2
        Me.optAllSitesinVirtualServer.Text = "&All sites in virtual server"
        '
        'cmdBrowseSite
        '
        Me.cmdBrowseSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseSite.Location = New System.Drawing.Point(441, 133)
        Me.cmdBrowseSite.Name = "cmdBrowseSite"
        Me.cmdBrowseSite.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowseSite.TabIndex = 7
        Me.cmdBrowseSite.Text = "..."
        Me.cmdBrowseSite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSiteURL
        '
        Me.lblSiteURL.AutoSize = True
        Me.lblSiteURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteURL.Location = New System.Drawing.Point(43, 134)
        Me.lblSiteURL.Name = "lblSiteURL"
        Me.lblSiteURL.Size = New System.Drawing.Size(53, 16)
        Me.lblSiteURL.TabIndex = 5
        Me.lblSiteURL.Text = "Site URL:"
        '
        'pnlLibrary
        '
        Me.pnlLibrary.Controls.Add(Me.cmbListURL)
        Me.pnlLibrary.Controls.Add(Me.lblListReportName)
        Me.pnlLibrary.Controls.Add(Me.lblListReport)
        Me.pnlLibrary.Controls.Add(Me.cmdListTypes)
        Me.pnlLibrary.Controls.Add(Me.cmbListTypes)
        Me.pnlLibrary.Controls.Add(Me.lblListType)
        Me.pnlLibrary.Controls.Add(Me.optAllListsinConnectedandSubSites)
        Me.pnlLibrary.Controls.Add(Me.optAllListsintheConnectedSite)
        Me.pnlLibrary.Controls.Add(Me.lblListScope)
        Me.pnlLibrary.Controls.Add(Me.lblListEx)
        Me.pnlLibrary.Controls.Add(Me.optConnectedListOnly)
        Me.pnlLibrary.Controls.Add(Me.cmdBrowseList)
        Me.pnlLibrary.Controls.Add(Me.lblListURL)
        Me.pnlLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLibrary.Location = New System.Drawing.Point(0, 46)
        Me.pnlLibrary.Name = "pnlLibrary"
        Me.pnlLibrary.Size = New System.Drawing.Size(508, 220)
        Me.pnlLibrary.TabIndex = 13
        Me.pnlLibrary.Visible = False
        '
        'cmbListURL
        '
        Me.cmbListURL.Location = New System.Drawing.Point(92, 123)
        Me.cmbListURL.Name = "cmbListURL"
        Me.cmbListURL.Size = New System.Drawing.Size(364, 21)
        Me.cmbListURL.TabIndex = 7
        '
        'lblListReportName
        '
        Me.lblListReportName.AutoSize = True
        Me.lblListReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListReportName.Location = New System.Drawing.Point(93, 9)
        Me.lblListReportName.Name = "lblListReportName"
        Me.lblListReportName.Size = New System.Drawing.Size(0, 16)
        Me.lblListReportName.TabIndex = 1
        '
        'lblListReport
        '
        Me.lblListReport.AutoSize = True
        Me.lblListReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListReport.Location = New System.Drawing.Point(21, 9)
        Me.lblListReport.Name = "lblListReport"
        Me.lblListReport.Size = New System.Drawing.Size(75, 16)
        Me.lblListReport.TabIndex = 0
        Me.lblListReport.Text = "Report Name:"
        '
        'cmdListTypes
        '
        Me.cmdListTypes.Enabled = False
        Me.cmdListTypes.Location = New System.Drawing.Point(304, 169)
        Me.cmdListTypes.Name = "cmdListTypes"
        Me.cmdListTypes.Size = New System.Drawing.Size(110, 24)
        Me.cmdListTypes.TabIndex = 11
        Me.cmdListTypes.Text = "&Get List Types"
        '
        'cmbListTypes
        '
        Me.cmbListTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbListTypes.Enabled = False
        Me.cmbListTypes.Items.AddRange(New Object() {"All"})
        Me.cmbListTypes.Location = New System.Drawing.Point(94, 171)
        Me.cmbListTypes.Name = "cmbListTypes"
        Me.cmbListTypes.Size = New System.Drawing.Size(204, 21)
        Me.cmbListTypes.TabIndex = 10
        '
        'lblListType
        '
        Me.lblListType.AutoSize = True
        Me.lblListType.Enabled = False
        Me.lblListType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListType.Location = New System.Drawing.Point(41, 173)
        Me.lblListType.Name = "lblListType"
        Me.lblListType.Size = New System.Drawing.Size(49, 16)
        Me.lblListType.TabIndex = 10
        Me.lblListType.Text = "List type:"
        '
        'optAllListsinConnectedandSubSites
        '
        Me.optAllListsinConnectedandSubSites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllListsinConnectedandSubSites.Location = New System.Drawing.Point(92, 39)
        Me.optAllListsinConnectedandSubSites.Name = "optAllListsinConnectedandSubSites"
        Me.optAllListsinConnectedandSubSites.Size = New System.Drawing.Size(260, 17)
        Me.optAllListsinConnectedandSubSites.TabIndex = 3
        Me.optAllListsinConnectedandSubSites.Text = "&All lists in the connected site and its sub-sites"
        '
        'optAllListsintheConnectedSite
        '
        Me.optAllListsintheConnectedSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllListsintheConnectedSite.Location = New System.Drawing.Point(92, 64)
        Me.optAllListsintheConnectedSite.Name = "optAllListsintheConnectedSite"
        Me.optAllListsintheConnectedSite.Size = New System.Drawing.Size(174, 17)
        Me.optAllListsintheConnectedSite.TabIndex = 4
        Me.optAllListsintheConnectedSite.Text = "All lists in the connected &site"
        '
        'lblListScope
        '
        Me.lblListScope.AutoSize = True
        Me.lblListScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListScope.Location = New System.Drawing.Point(53, 39)
        Me.lblListScope.Name = "lblListScope"
        Me.lblListScope.Size = New System.Drawing.Size(39, 16)
        Me.lblListScope.TabIndex = 2
        Me.lblListScope.Text = "Scope:"
        '
        'lblListEx
        '
        Me.lblListEx.AutoSize = True
        Me.lblListEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListEx.Location = New System.Drawing.Point(94, 147)
        Me.lblListEx.Name = "lblListEx"
        Me.lblListEx.Size = New System.Drawing.Size(231, 16)
        Me.lblListEx.TabIndex = 9
        Me.lblListEx.Text = "e.g. http://Server Name/Site Name/List Name"
        '
        'optConnectedListOnly
        '
        Me.optConnectedListOnly.Checked = True
        Me.optConnectedListOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optConnectedListOnly.Location = New System.Drawing.Point(92, 89)
        Me.optConnectedListOnly.Name = "optConnectedListOnly"
        Me.optConnectedListOnly.Size = New System.Drawing.Size(118, 18)
        Me.optConnectedListOnly.TabIndex = 5
        Me.optConnectedListOnly.TabStop = True
        Me.optConnectedListOnly.Text = "Connected list &only"
        '
        'cmdBrowseList
        '
        Me.cmdBrowseList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseList.Location = New System.Drawing.Point(460, 123)
        Me.cmdBrowseList.Name = "cmdBrowseList"
        Me.cmdBrowseList.Size = New System.Drawing.Size(22, 20)
        Me.cmdBrowseList.TabIndex = 8
        Me.cmdBrowseList.Text = "..."
        Me.cmdBrowseList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblListURL
        '
        Me.lblListURL.AutoSize = True
        Me.lblListURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListURL.Location = New System.Drawing.Point(42, 124)
        Me.lblListURL.Name = "lblListURL"
        Me.lblListURL.Size = New System.Drawing.Size(51, 16)
        Me.lblListURL.TabIndex = 6
        Me.lblListURL.Text = "List URL:"
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDescription.Controls.Add(Me.lblStepDescription)
        Me.pnlDescription.Controls.Add(Me.GrpSep2)
        Me.pnlDescription.Controls.Add(Me.lblWizardDesc)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(508, 46)
        Me.pnlDescription.TabIndex = 0
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepDescription.Location = New System.Drawing.Point(27, 22)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(459, 13)
        Me.lblStepDescription.TabIndex = 1
        Me.lblStepDescription.Text = "Select a report for which you want to collect data."
        '
        'GrpSep2
        '
        Me.GrpSep2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GrpSep2.Location = New System.Drawing.Point(0, 43)
        Me.GrpSep2.Name = "GrpSep2"
        Me.GrpSep2.Size = New System.Drawing.Size(508, 3)
        Me.GrpSep2.TabIndex = 2
        Me.GrpSep2.TabStop = False
        '
        'lblWizardDesc
        '
        Me.lblWizardDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWizardDesc.Location = New System.Drawing.Point(9, 5)
        Me.lblWizardDesc.Name = "lblWizardDesc"
        Me.lblWizardDesc.Size = New System.Drawing.Size(204, 13)
        Me.lblWizardDesc.TabIndex = 0
        Me.lblWizardDesc.Text = "Step 1 of 1: Select report scope"
        '
        'frmQuickReports
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(508, 305)
        Me.Controls.Add(Me.pnlVirtualServerScope)
        Me.Controls.Add(Me.pnlLibrary)
        Me.Controls.Add(Me.pnlSiteScope)
        Me.Controls.Add(Me.pnlReportMenu)
        Me.Controls.Add(Me.pnlDescription)
        Me.Controls.Add(Me.pnlCommandButtons)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQuickReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ARKSP Quick Reports"
        Me.pnlCommandButtons.ResumeLayout(False)
        Me.pnlReportMenu.ResumeLayout(False)
        Me.PanelTv.ResumeLayout(False)
        Me.PanelProperties.ResumeLayout(False)
        Me.PanelFields.ResumeLayout(False)
        Me.PanelDescription.ResumeLayout(False)
        Me.pnlVirtualServerScope.ResumeLayout(False)
        Me.pnlSiteScope.ResumeLayout(False)
        Me.pnlLibrary.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlCommandButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents pnlReportMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlVirtualServerScope As System.Windows.Forms.Panel
    Friend WithEvents lblExVirtualServer As System.Windows.Forms.Label
    Friend WithEvents lblSiteScope As System.Windows.Forms.Label
    Friend WithEvents optAllVirtualServers As System.Windows.Forms.RadioButton
    Friend WithEvents lblVirtualServerURL As System.Windows.Forms.Label
    Friend WithEvents Tvw_Reports As System.Windows.Forms.TreeView
    Friend WithEvents optSelectVirtualServer As System.Windows.Forms.RadioButton
    Friend WithEvents lblVSScope As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseVS As System.Windows.Forms.Button
    Friend WithEvents pnlSiteScope As System.Windows.Forms.Panel
    Friend WithEvents optConnectedandSubSites As System.Windows.Forms.RadioButton
    Friend WithEvents optConnectedSiteOnly As System.Windows.Forms.RadioButton
    Friend WithEvents lblSiteEx As System.Windows.Forms.Label
    Friend WithEvents optAllSitesinVirtualServer As System.Windows.Forms.RadioButton
    Friend WithEvents cmdBrowseSite As System.Windows.Forms.Button
    Friend WithEvents lblSiteURL As System.Windows.Forms.Label
    Friend WithEvents pnlLibrary As System.Windows.Forms.Panel
    Friend WithEvents optAllListsinConnectedandSubSites As System.Windows.Forms.RadioButton
    Friend WithEvents optAllListsintheConnectedSite As System.Windows.Forms.RadioButton
    Friend WithEvents lblListScope As System.Windows.Forms.Label
    Friend WithEvents lblListEx As System.Windows.Forms.Label
    Friend WithEvents optConnectedListOnly As System.Windows.Forms.RadioButton
    Friend WithEvents cmdBrowseList As System.Windows.Forms.Button
    Friend WithEvents lblListURL As System.Windows.Forms.Label
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents PanelProperties As System.Windows.Forms.Panel
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents TvFields As System.Windows.Forms.TreeView
    Friend WithEvents PanelSeperater As System.Windows.Forms.Panel
    Friend WithEvents PanelDescription As System.Windows.Forms.Panel
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents lblWizardDesc As System.Windows.Forms.Label
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelTv As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblReportDesc As System.Windows.Forms.Label
    Friend WithEvents lblListType As System.Windows.Forms.Label
    Friend WithEvents cmbListTypes As System.Windows.Forms.ComboBox
    Friend WithEvents lblStepDescription As System.Windows.Forms.Label
    Friend WithEvents cmdListTypes As System.Windows.Forms.Button
    Friend WithEvents lblListReport As System.Windows.Forms.Label
    Friend WithEvents lblListReportName As System.Windows.Forms.Label
    Friend WithEvents lblSiteReport As System.Windows.Forms.Label
    Friend WithEvents lblSiteReportName As System.Windows.Forms.Label
    Friend WithEvents lblVirtualServerReportName As System.Windows.Forms.Label
    Friend WithEvents lblVirtualServerReport As System.Windows.Forms.Label
    Friend WithEvents cmbListURL As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSiteURL As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVirtualServer As System.Windows.Forms.ComboBox
End Class
