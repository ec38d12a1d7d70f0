Partial Class frmCustomReport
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

    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmbReport As System.Windows.Forms.ComboBox
    Friend WithEvents txtReport As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents TvFill_Tabs As System.Windows.Forms.TreeView
    Friend WithEvents TvFill_Fields As System.Windows.Forms.TreeView
    Friend WithEvents PnlHeader As System.Windows.Forms.Panel
    Friend WithEvents PnlTreeview As System.Windows.Forms.Panel
    Friend WithEvents PnlButton As System.Windows.Forms.Panel
    Friend WithEvents CmbReportInfo As System.Windows.Forms.ComboBox
    Public WithEvents GrdSelected As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents GrpSeperator2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LblFields As System.Windows.Forms.Label
    Friend WithEvents LblReport As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustomReport))
        Me.lblReportName = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtReport = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblReportType = New System.Windows.Forms.Label()
        Me.cmbReport = New System.Windows.Forms.ComboBox()
        Me.TvFill_Tabs = New System.Windows.Forms.TreeView()
        Me.TvFill_Fields = New System.Windows.Forms.TreeView()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.CmbReportInfo = New System.Windows.Forms.ComboBox()
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.PnlTreeview = New System.Windows.Forms.Panel()
        Me.LblFields = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblReport = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PnlButton = New System.Windows.Forms.Panel()
        Me.GrdSelected = New AxVSFlex7U.AxVSFlexGrid()
        Me.GrpSeperator2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.PnlHeader.SuspendLayout()
        Me.PnlTreeview.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PnlButton.SuspendLayout()
        CType(Me.GrdSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblReportName
        '
        Me.lblReportName.AccessibleDescription = resources.GetString("lblReportName.AccessibleDescription")
        Me.lblReportName.AccessibleName = resources.GetString("lblReportName.AccessibleName")
        Me.lblReportName.Anchor = CType(resources.GetObject("lblReportName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblReportName.AutoSize = CType(resources.GetObject("lblReportName.AutoSize"), Boolean)
        Me.lblReportName.Dock = CType(resources.GetObject("lblReportName.Dock"), System.Windows.Forms.DockStyle)
        Me.lblReportName.Enabled = CType(resources.GetObject("lblReportName.Enabled"), Boolean)
        Me.lblReportName.Font = CType(resources.GetObject("lblReportName.Font"), System.Drawing.Font)
        Me.lblReportName.Image = CType(resources.GetObject("lblReportName.Image"), System.Drawing.Image)
        Me.lblReportName.ImageAlign = CType(resources.GetObject("lblReportName.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblReportName.ImageIndex = CType(resources.GetObject("lblReportName.ImageIndex"), Integer)
        Me.lblReportName.ImeMode = CType(resources.GetObject("lblReportName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblReportName.Location = CType(resources.GetObject("lblReportName.Location"), System.Drawing.Point)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.RightToLeft = CType(resources.GetObject("lblReportName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblReportName.Size = CType(resources.GetObject("lblReportName.Size"), System.Drawing.Size)
        Me.lblReportName.TabIndex = CType(resources.GetObject("lblReportName.TabIndex"), Integer)
        Me.lblReportName.Text = resources.GetString("lblReportName.Text")
        Me.lblReportName.TextAlign = CType(resources.GetObject("lblReportName.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblReportName.Visible = CType(resources.GetObject("lblReportName.Visible"), Boolean)
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = resources.GetString("lblDescription.AccessibleDescription")
        Me.lblDescription.AccessibleName = resources.GetString("lblDescription.AccessibleName")
        Me.lblDescription.Anchor = CType(resources.GetObject("lblDescription.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoSize = CType(resources.GetObject("lblDescription.AutoSize"), Boolean)
        Me.lblDescription.Dock = CType(resources.GetObject("lblDescription.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDescription.Enabled = CType(resources.GetObject("lblDescription.Enabled"), Boolean)
        Me.lblDescription.Font = CType(resources.GetObject("lblDescription.Font"), System.Drawing.Font)
        Me.lblDescription.Image = CType(resources.GetObject("lblDescription.Image"), System.Drawing.Image)
        Me.lblDescription.ImageAlign = CType(resources.GetObject("lblDescription.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDescription.ImageIndex = CType(resources.GetObject("lblDescription.ImageIndex"), Integer)
        Me.lblDescription.ImeMode = CType(resources.GetObject("lblDescription.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDescription.Location = CType(resources.GetObject("lblDescription.Location"), System.Drawing.Point)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = CType(resources.GetObject("lblDescription.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDescription.Size = CType(resources.GetObject("lblDescription.Size"), System.Drawing.Size)
        Me.lblDescription.TabIndex = CType(resources.GetObject("lblDescription.TabIndex"), Integer)
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        Me.lblDescription.TextAlign = CType(resources.GetObject("lblDescription.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDescription.Visible = CType(resources.GetObject("lblDescription.Visible"), Boolean)
        '
        'txtReport
        '
        Me.txtReport.AccessibleDescription = resources.GetString("txtReport.AccessibleDescription")
        Me.txtReport.AccessibleName = resources.GetString("txtReport.AccessibleName")
        Me.txtReport.Anchor = CType(resources.GetObject("txtReport.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtReport.AutoSize = CType(resources.GetObject("txtReport.AutoSize"), Boolean)
        Me.txtReport.BackgroundImage = CType(resources.GetObject("txtReport.BackgroundImage"), System.Drawing.Image)
        Me.txtReport.Dock = CType(resources.GetObject("txtReport.Dock"), System.Windows.Forms.DockStyle)
        Me.txtReport.Enabled = CType(resources.GetObject("txtReport.Enabled"), Boolean)
        Me.txtReport.Font = CType(resources.GetObject("txtReport.Font"), System.Drawing.Font)
        Me.txtReport.ImeMode = CType(resources.GetObject("txtReport.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtReport.Location = CType(resources.GetObject("txtReport.Location"), System.Drawing.Point)
        Me.txtReport.MaxLength = CType(resources.GetObject("txtReport.MaxLength"), Integer)
        Me.txtReport.Multiline = CType(resources.GetObject("txtReport.Multiline"), Boolean)
        Me.txtReport.Name = "txtReport"
        Me.txtReport.PasswordChar = CType(resources.GetObject("txtReport.PasswordChar"), Char)
        Me.txtReport.RightToLeft = CType(resources.GetObject("txtReport.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtReport.ScrollBars = CType(resources.GetObject("txtReport.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtReport.Size = CType(resources.GetObject("txtReport.Size"), System.Drawing.Size)
        Me.txtReport.TabIndex = CType(resources.GetObject("txtReport.TabIndex"), Integer)
        Me.txtReport.Text = resources.GetString("txtReport.Text")
        Me.txtReport.TextAlign = CType(resources.GetObject("txtReport.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtReport.Visible = CType(resources.GetObject("txtReport.Visible"), Boolean)
        Me.txtReport.WordWrap = CType(resources.GetObject("txtReport.WordWrap"), Boolean)
        '
        'txtDescription
        '
        Me.txtDescription.AccessibleDescription = resources.GetString("txtDescription.AccessibleDescription")
        Me.txtDescription.AccessibleName = resources.GetString("txtDescription.AccessibleName")
        Me.txtDescription.Anchor = CType(resources.GetObject("txtDescription.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.AutoSize = CType(resources.GetObject("txtDescription.AutoSize"), Boolean)
        Me.txtDescription.BackgroundImage = CType(resources.GetObject("txtDescription.BackgroundImage"), System.Drawing.Image)
        Me.txtDescription.Dock = CType(resources.GetObject("txtDescription.Dock"), System.Windows.Forms.DockStyle)
        Me.txtDescription.Enabled = CType(resources.GetObject("txtDescription.Enabled"), Boolean)
        Me.txtDescription.Font = CType(resources.GetObject("txtDescription.Font"), System.Drawing.Font)
        Me.txtDescription.ImeMode = CType(resources.GetObject("txtDescription.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtDescription.Location = CType(resources.GetObject("txtDescription.Location"), System.Drawing.Point)
        Me.txtDescription.MaxLength = CType(resources.GetObject("txtDescription.MaxLength"), Integer)
        Me.txtDescription.Multiline = CType(resources.GetObject("txtDescription.Multiline"), Boolean)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.PasswordChar = CType(resources.GetObject("txtDescription.PasswordChar"), Char)
        Me.txtDescription.RightToLeft = CType(resources.GetObject("txtDescription.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtDescription.ScrollBars = CType(resources.GetObject("txtDescription.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtDescription.Size = CType(resources.GetObject("txtDescription.Size"), System.Drawing.Size)
        Me.txtDescription.TabIndex = CType(resources.GetObject("txtDescription.TabIndex"), Integer)
        Me.txtDescription.Text = resources.GetString("txtDescription.Text")
        Me.txtDescription.TextAlign = CType(resources.GetObject("txtDescription.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtDescription.Visible = CType(resources.GetObject("txtDescription.Visible"), Boolean)
        Me.txtDescription.WordWrap = CType(resources.GetObject("txtDescription.WordWrap"), Boolean)
        '
        'lblReportType
        '
        Me.lblReportType.AccessibleDescription = resources.GetString("lblReportType.AccessibleDescription")
        Me.lblReportType.AccessibleName = resources.GetString("lblReportType.AccessibleName")
        Me.lblReportType.Anchor = CType(resources.GetObject("lblReportType.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblReportType.AutoSize = CType(resources.GetObject("lblReportType.AutoSize"), Boolean)
        Me.lblReportType.Dock = CType(resources.GetObject("lblReportType.Dock"), System.Windows.Forms.DockStyle)
        Me.lblReportType.Enabled = CType(resources.GetObject("lblReportType.Enabled"), Boolean)
        Me.lblReportType.Font = CType(resources.GetObject("lblReportType.Font"), System.Drawing.Font)
        Me.lblReportType.Image = CType(resources.GetObject("lblReportType.Image"), System.Drawing.Image)
        Me.lblReportType.ImageAlign = CType(resources.GetObject("lblReportType.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblReportType.ImageIndex = CType(resources.GetObject("lblReportType.ImageIndex"), Integer)
        Me.lblReportType.ImeMode = CType(resources.GetObject("lblReportType.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblReportType.Location = CType(resources.GetObject("lblReportType.Location"), System.Drawing.Point)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.RightToLeft = CType(resources.GetObject("lblReportType.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblReportType.Size = CType(resources.GetObject("lblReportType.Size"), System.Drawing.Size)
        Me.lblReportType.TabIndex = CType(resources.GetObject("lblReportType.TabIndex"), Integer)
        Me.lblReportType.Text = resources.GetString("lblReportType.Text")
        Me.lblReportType.TextAlign = CType(resources.GetObject("lblReportType.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblReportType.Visible = CType(resources.GetObject("lblReportType.Visible"), Boolean)
        '
        'cmbReport
        '
        Me.cmbReport.AccessibleDescription = resources.GetString("cmbReport.AccessibleDescription")
        Me.cmbReport.AccessibleName = resources.GetString("cmbReport.AccessibleName")
        Me.cmbReport.Anchor = CType(resources.GetObject("cmbReport.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmbReport.BackgroundImage = CType(resources.GetObject("cmbReport.BackgroundImage"), System.Drawing.Image)
        Me.cmbReport.Dock = CType(resources.GetObject("cmbReport.Dock"), System.Windows.Forms.DockStyle)
        Me.cmbReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReport.Enabled = CType(resources.GetObject("cmbReport.Enabled"), Boolean)
        Me.cmbReport.Font = CType(resources.GetObject("cmbReport.Font"), System.Drawing.Font)
        Me.cmbReport.ImeMode = CType(resources.GetObject("cmbReport.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmbReport.IntegralHeight = CType(resources.GetObject("cmbReport.IntegralHeight"), Boolean)
        Me.cmbReport.ItemHeight = CType(resources.GetObject("cmbReport.ItemHeight"), Integer)
        Me.cmbReport.Location = CType(resources.GetObject("cmbReport.Location"), System.Drawing.Point)
        Me.cmbReport.MaxDropDownItems = CType(resources.GetObject("cmbReport.MaxDropDownItems"), Integer)
        Me.cmbReport.MaxLength = CType(resources.GetObject("cmbReport.MaxLength"), Integer)
        Me.cmbReport.Name = "cmbReport"
        Me.cmbReport.RightToLeft = CType(resources.GetObject("cmbReport.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmbReport.Size = CType(resources.GetObject("cmbReport.Size"), System.Drawing.Size)
        Me.cmbReport.TabIndex = CType(resources.GetObject("cmbReport.TabIndex"), Integer)
        Me.cmbReport.Text = resources.GetString("cmbReport.Text")
        Me.cmbReport.Visible = CType(resources.GetObject("cmbReport.Visible"), Boolean)
        '
        'TvFill_Tabs
        '
        Me.TvFill_Tabs.AccessibleDescription = resources.GetString("TvFill_Tabs.AccessibleDescription")
        Me.TvFill_Tabs.AccessibleName = resources.GetString("TvFill_Tabs.AccessibleName")
        Me.TvFill_Tabs.Anchor = CType(resources.GetObject("TvFill_Tabs.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TvFill_Tabs.BackColor = System.Drawing.Color.White
        Me.TvFill_Tabs.BackgroundImage = CType(resources.GetObject("TvFill_Tabs.BackgroundImage"), System.Drawing.Image)
        Me.TvFill_Tabs.CheckBoxes = True
        Me.TvFill_Tabs.Dock = CType(resources.GetObject("TvFill_Tabs.Dock"), System.Windows.Forms.DockStyle)
        Me.TvFill_Tabs.Enabled = CType(resources.GetObject("TvFill_Tabs.Enabled"), Boolean)
        Me.TvFill_Tabs.Font = CType(resources.GetObject("TvFill_Tabs.Font"), System.Drawing.Font)
        Me.TvFill_Tabs.HideSelection = False
        Me.TvFill_Tabs.ImageIndex = CType(resources.GetObject("TvFill_Tabs.ImageIndex"), Integer)
        Me.TvFill_Tabs.ImeMode = CType(resources.GetObject("TvFill_Tabs.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TvFill_Tabs.Indent = CType(resources.GetObject("TvFill_Tabs.Indent"), Integer)
        Me.TvFill_Tabs.ItemHeight = CType(resources.GetObject("TvFill_Tabs.ItemHeight"), Integer)
        Me.TvFill_Tabs.Location = CType(resources.GetObject("TvFill_Tabs.Location"), System.Drawing.Point)
        Me.TvFill_Tabs.Name = "TvFill_Tabs"
        Me.TvFill_Tabs.RightToLeft = CType(resources.GetObject("TvFill_Tabs.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TvFill_Tabs.SelectedImageIndex = CType(resources.GetObject("TvFill_Tabs.SelectedImageIndex"), Integer)
        Me.TvFill_Tabs.ShowLines = False
        Me.TvFill_Tabs.ShowPlusMinus = False
        Me.TvFill_Tabs.ShowRootLines = False
        Me.TvFill_Tabs.Size = CType(resources.GetObject("TvFill_Tabs.Size"), System.Drawing.Size)
        Me.TvFill_Tabs.TabIndex = CType(resources.GetObject("TvFill_Tabs.TabIndex"), Integer)
        Me.TvFill_Tabs.Text = resources.GetString("TvFill_Tabs.Text")
        Me.TvFill_Tabs.Visible = CType(resources.GetObject("TvFill_Tabs.Visible"), Boolean)
        '
        'TvFill_Fields
        '
        Me.TvFill_Fields.AccessibleDescription = resources.GetString("TvFill_Fields.AccessibleDescription")
        Me.TvFill_Fields.AccessibleName = resources.GetString("TvFill_Fields.AccessibleName")
        Me.TvFill_Fields.Anchor = CType(resources.GetObject("TvFill_Fields.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TvFill_Fields.BackColor = System.Drawing.Color.White
        Me.TvFill_Fields.BackgroundImage = CType(resources.GetObject("TvFill_Fields.BackgroundImage"), System.Drawing.Image)
        Me.TvFill_Fields.CheckBoxes = True
        Me.TvFill_Fields.Dock = CType(resources.GetObject("TvFill_Fields.Dock"), System.Windows.Forms.DockStyle)
        Me.TvFill_Fields.Enabled = CType(resources.GetObject("TvFill_Fields.Enabled"), Boolean)
        Me.TvFill_Fields.Font = CType(resources.GetObject("TvFill_Fields.Font"), System.Drawing.Font)
        Me.TvFill_Fields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TvFill_Fields.ImageIndex = CType(resources.GetObject("TvFill_Fields.ImageIndex"), Integer)
        Me.TvFill_Fields.ImeMode = CType(resources.GetObject("TvFill_Fields.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TvFill_Fields.Indent = CType(resources.GetObject("TvFill_Fields.Indent"), Integer)
        Me.TvFill_Fields.ItemHeight = CType(resources.GetObject("TvFill_Fields.ItemHeight"), Integer)
        Me.TvFill_Fields.Location = CType(resources.GetObject("TvFill_Fields.Location"), System.Drawing.Point)
        Me.TvFill_Fields.Name = "TvFill_Fields"
        Me.TvFill_Fields.RightToLeft = CType(resources.GetObject("TvFill_Fields.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TvFill_Fields.SelectedImageIndex = CType(resources.GetObject("TvFill_Fields.SelectedImageIndex"), Integer)
        Me.TvFill_Fields.ShowLines = False
        Me.TvFill_Fields.ShowPlusMinus = False
        Me.TvFill_Fields.ShowRootLines = False
        Me.TvFill_Fields.Size = CType(resources.GetObject("TvFill_Fields.Size"), System.Drawing.Size)
        Me.TvFill_Fields.TabIndex = CType(resources.GetObject("TvFill_Fields.TabIndex"), Integer)
        Me.TvFill_Fields.Text = resources.GetString("TvFill_Fields.Text")
        Me.TvFill_Fields.Visible = CType(resources.GetObject("TvFill_Fields.Visible"), Boolean)
        '
        'cmdSave
        '
        Me.cmdSave.AccessibleDescription = resources.GetString("cmdSave.AccessibleDescription")
        Me.cmdSave.AccessibleName = resources.GetString("cmdSave.AccessibleName")
        Me.cmdSave.Anchor = CType(resources.GetObject("cmdSave.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackgroundImage = CType(resources.GetObject("cmdSave.BackgroundImage"), System.Drawing.Image)
        Me.cmdSave.Dock = CType(resources.GetObject("cmdSave.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdSave.Enabled = CType(resources.GetObject("cmdSave.Enabled"), Boolean)
        Me.cmdSave.FlatStyle = CType(resources.GetObject("cmdSave.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdSave.Font = CType(resources.GetObject("cmdSave.Font"), System.Drawing.Font)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = CType(resources.GetObject("cmdSave.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdSave.ImageIndex = CType(resources.GetObject("cmdSave.ImageIndex"), Integer)
        Me.cmdSave.ImeMode = CType(resources.GetObject("cmdSave.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdSave.Location = CType(resources.GetObject("cmdSave.Location"), System.Drawing.Point)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = CType(resources.GetObject("cmdSave.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdSave.Size = CType(resources.GetObject("cmdSave.Size"), System.Drawing.Size)
        Me.cmdSave.TabIndex = CType(resources.GetObject("cmdSave.TabIndex"), Integer)
        Me.cmdSave.Text = resources.GetString("cmdSave.Text")
        Me.cmdSave.TextAlign = CType(resources.GetObject("cmdSave.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdSave.Visible = CType(resources.GetObject("cmdSave.Visible"), Boolean)
        '
        'cmdClose
        '
        Me.cmdClose.AccessibleDescription = resources.GetString("cmdClose.AccessibleDescription")
        Me.cmdClose.AccessibleName = resources.GetString("cmdClose.AccessibleName")
        Me.cmdClose.Anchor = CType(resources.GetObject("cmdClose.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackgroundImage = CType(resources.GetObject("cmdClose.BackgroundImage"), System.Drawing.Image)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Dock = CType(resources.GetObject("cmdClose.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdClose.Enabled = CType(resources.GetObject("cmdClose.Enabled"), Boolean)
        Me.cmdClose.FlatStyle = CType(resources.GetObject("cmdClose.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdClose.Font = CType(resources.GetObject("cmdClose.Font"), System.Drawing.Font)
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.ImageAlign = CType(resources.GetObject("cmdClose.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdClose.ImageIndex = CType(resources.GetObject("cmdClose.ImageIndex"), Integer)
        Me.cmdClose.ImeMode = CType(resources.GetObject("cmdClose.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdClose.Location = CType(resources.GetObject("cmdClose.Location"), System.Drawing.Point)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = CType(resources.GetObject("cmdClose.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdClose.Size = CType(resources.GetObject("cmdClose.Size"), System.Drawing.Size)
        Me.cmdClose.TabIndex = CType(resources.GetObject("cmdClose.TabIndex"), Integer)
        Me.cmdClose.Text = resources.GetString("cmdClose.Text")
        Me.cmdClose.TextAlign = CType(resources.GetObject("cmdClose.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdClose.Visible = CType(resources.GetObject("cmdClose.Visible"), Boolean)
        '
        'CmbReportInfo
        '
        Me.CmbReportInfo.AccessibleDescription = resources.GetString("CmbReportInfo.AccessibleDescription")
        Me.CmbReportInfo.AccessibleName = resources.GetString("CmbReportInfo.AccessibleName")
        Me.CmbReportInfo.Anchor = CType(resources.GetObject("CmbReportInfo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CmbReportInfo.BackgroundImage = CType(resources.GetObject("CmbReportInfo.BackgroundImage"), System.Drawing.Image)
        Me.CmbReportInfo.Dock = CType(resources.GetObject("CmbReportInfo.Dock"), System.Windows.Forms.DockStyle)
        Me.CmbReportInfo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbReportInfo.Enabled = CType(resources.GetObject("CmbReportInfo.Enabled"), Boolean)
        Me.CmbReportInfo.Font = CType(resources.GetObject("CmbReportInfo.Font"), System.Drawing.Font)
        Me.CmbReportInfo.ImeMode = CType(resources.GetObject("CmbReportInfo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CmbReportInfo.IntegralHeight = CType(resources.GetObject("CmbReportInfo.IntegralHeight"), Boolean)
        Me.CmbReportInfo.ItemHeight = CType(resources.GetObject("CmbReportInfo.ItemHeight"), Integer)
        Me.CmbReportInfo.Location = CType(resources.GetObject("CmbReportInfo.Location"), System.Drawing.Point)
        Me.CmbReportInfo.MaxDropDownItems = CType(resources.GetObject("CmbReportInfo.MaxDropDownItems"), Integer)
        Me.CmbReportInfo.MaxLength = CType(resources.GetObject("CmbReportInfo.MaxLength"), Integer)
        Me.CmbReportInfo.Name = "CmbReportInfo"
        Me.CmbReportInfo.RightToLeft = CType(resources.GetObject("CmbReportInfo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CmbReportInfo.Size = CType(resources.GetObject("CmbReportInfo.Size"), System.Drawing.Size)
        Me.CmbReportInfo.TabIndex = CType(resources.GetObject("CmbReportInfo.TabIndex"), Integer)
        Me.CmbReportInfo.Text = resources.GetString("CmbReportInfo.Text")
        Me.CmbReportInfo.Visible = CType(resources.GetObject("CmbReportInfo.Visible"), Boolean)
        '
        'PnlHeader
        '
        Me.PnlHeader.AccessibleDescription = resources.GetString("PnlHeader.AccessibleDescription")
        Me.PnlHeader.AccessibleName = resources.GetString("PnlHeader.AccessibleName")
        Me.PnlHeader.Anchor = CType(resources.GetObject("PnlHeader.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PnlHeader.AutoScroll = CType(resources.GetObject("PnlHeader.AutoScroll"), Boolean)
        Me.PnlHeader.AutoScrollMargin = CType(resources.GetObject("PnlHeader.AutoScrollMargin"), System.Drawing.Size)
        Me.PnlHeader.AutoScrollMinSize = CType(resources.GetObject("PnlHeader.AutoScrollMinSize"), System.Drawing.Size)
        Me.PnlHeader.BackgroundImage = CType(resources.GetObject("PnlHeader.BackgroundImage"), System.Drawing.Image)
        Me.PnlHeader.Controls.Add(Me.CmbReportInfo)
        Me.PnlHeader.Controls.Add(Me.txtReport)
        Me.PnlHeader.Controls.Add(Me.lblReportName)
        Me.PnlHeader.Controls.Add(Me.txtDescription)
        Me.PnlHeader.Controls.Add(Me.lblDescription)
        Me.PnlHeader.Controls.Add(Me.lblReportType)
        Me.PnlHeader.Controls.Add(Me.cmbReport)
        Me.PnlHeader.Dock = CType(resources.GetObject("PnlHeader.Dock"), System.Windows.Forms.DockStyle)
        Me.PnlHeader.Enabled = CType(resources.GetObject("PnlHeader.Enabled"), Boolean)
        Me.PnlHeader.Font = CType(resources.GetObject("PnlHeader.Font"), System.Drawing.Font)
        Me.PnlHeader.ImeMode = CType(resources.GetObject("PnlHeader.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PnlHeader.Location = CType(resources.GetObject("PnlHeader.Location"), System.Drawing.Point)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.RightToLeft = CType(resources.GetObject("PnlHeader.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PnlHeader.Size = CType(resources.GetObject("PnlHeader.Size"), System.Drawing.Size)
        Me.PnlHeader.TabIndex = CType(resources.GetObject("PnlHeader.TabIndex"), Integer)
        Me.PnlHeader.Text = resources.GetString("PnlHeader.Text")
        Me.PnlHeader.Visible = CType(resources.GetObject("PnlHeader.Visible"), Boolean)
        '
        'PnlTreeview
        '
        Me.PnlTreeview.AccessibleDescription = resources.GetString("PnlTreeview.AccessibleDescription")
        Me.PnlTreeview.AccessibleName = resources.GetString("PnlTreeview.AccessibleName")
        Me.PnlTreeview.Anchor = CType(resources.GetObject("PnlTreeview.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PnlTreeview.AutoScroll = CType(resources.GetObject("PnlTreeview.AutoScroll"), Boolean)
        Me.PnlTreeview.AutoScrollMargin = CType(resources.GetObject("PnlTreeview.AutoScrollMargin"), System.Drawing.Size)
        Me.PnlTreeview.AutoScrollMinSize = CType(resources.GetObject("PnlTreeview.AutoScrollMinSize"), System.Drawing.Size)
        Me.PnlTreeview.BackgroundImage = CType(resources.GetObject("PnlTreeview.BackgroundImage"), System.Drawing.Image)
        Me.PnlTreeview.Controls.Add(Me.TvFill_Fields)
        Me.PnlTreeview.Controls.Add(Me.LblFields)
        Me.PnlTreeview.Controls.Add(Me.Panel1)
        Me.PnlTreeview.Controls.Add(Me.GroupBox1)
        Me.PnlTreeview.Dock = CType(resources.GetObject("PnlTreeview.Dock"), System.Windows.Forms.DockStyle)
        Me.PnlTreeview.Enabled = CType(resources.GetObject("PnlTreeview.Enabled"), Boolean)
        Me.PnlTreeview.Font = CType(resources.GetObject("PnlTreeview.Font"), System.Drawing.Font)
        Me.PnlTreeview.ImeMode = CType(resources.GetObject("PnlTreeview.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PnlTreeview.Location = CType(resources.GetObject("PnlTreeview.Location"), System.Drawing.Point)
        Me.PnlTreeview.Name = "PnlTreeview"
        Me.PnlTreeview.RightToLeft = CType(resources.GetObject("PnlTreeview.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PnlTreeview.Size = CType(resources.GetObject("PnlTreeview.Size"), System.Drawing.Size)
        Me.PnlTreeview.TabIndex = CType(resources.GetObject("PnlTreeview.TabIndex"), Integer)
        Me.PnlTreeview.Text = resources.GetString("PnlTreeview.Text")
        Me.PnlTreeview.Visible = CType(resources.GetObject("PnlTreeview.Visible"), Boolean)
        '
        'LblFields
        '
        Me.LblFields.AccessibleDescription = resources.GetString("LblFields.AccessibleDescription")
        Me.LblFields.AccessibleName = resources.GetString("LblFields.AccessibleName")
        Me.LblFields.Anchor = CType(resources.GetObject("LblFields.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LblFields.AutoSize = CType(resources.GetObject("LblFields.AutoSize"), Boolean)
        Me.LblFields.Dock = CType(resources.GetObject("LblFields.Dock"), System.Windows.Forms.DockStyle)
        Me.LblFields.Enabled = CType(resources.GetObject("LblFields.Enabled"), Boolean)
        Me.LblFields.Font = CType(resources.GetObject("LblFields.Font"), System.Drawing.Font)
        Me.LblFields.Image = CType(resources.GetObject("LblFields.Image"), System.Drawing.Image)
        Me.LblFields.ImageAlign = CType(resources.GetObject("LblFields.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LblFields.ImageIndex = CType(resources.GetObject("LblFields.ImageIndex"), Integer)
        Me.LblFields.ImeMode = CType(resources.GetObject("LblFields.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LblFields.Location = CType(resources.GetObject("LblFields.Location"), System.Drawing.Point)
        Me.LblFields.Name = "LblFields"
        Me.LblFields.RightToLeft = CType(resources.GetObject("LblFields.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LblFields.Size = CType(resources.GetObject("LblFields.Size"), System.Drawing.Size)
        Me.LblFields.TabIndex = CType(resources.GetObject("LblFields.TabIndex"), Integer)
        Me.LblFields.Text = resources.GetString("LblFields.Text")
        Me.LblFields.TextAlign = CType(resources.GetObject("LblFields.TextAlign"), System.Drawing.ContentAlignment)
        Me.LblFields.Visible = CType(resources.GetObject("LblFields.Visible"), Boolean)
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
        Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
        Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
        Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.TvFill_Tabs)
        Me.Panel1.Controls.Add(Me.LblReport)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel1.DockPadding.Right = 2
        Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
        Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
        Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.TabIndex = CType(resources.GetObject("Panel1.TabIndex"), Integer)
        Me.Panel1.Text = resources.GetString("Panel1.Text")
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'LblReport
        '
        Me.LblReport.AccessibleDescription = resources.GetString("LblReport.AccessibleDescription")
        Me.LblReport.AccessibleName = resources.GetString("LblReport.AccessibleName")
        Me.LblReport.Anchor = CType(resources.GetObject("LblReport.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LblReport.AutoSize = CType(resources.GetObject("LblReport.AutoSize"), Boolean)
        Me.LblReport.Dock = CType(resources.GetObject("LblReport.Dock"), System.Windows.Forms.DockStyle)
        Me.LblReport.Enabled = CType(resources.GetObject("LblReport.Enabled"), Boolean)
        Me.LblReport.Font = CType(resources.GetObject("LblReport.Font"), System.Drawing.Font)
        Me.LblReport.Image = CType(resources.GetObject("LblReport.Image"), System.Drawing.Image)
        Me.LblReport.ImageAlign = CType(resources.GetObject("LblReport.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LblReport.ImageIndex = CType(resources.GetObject("LblReport.ImageIndex"), Integer)
        Me.LblReport.ImeMode = CType(resources.GetObject("LblReport.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LblReport.Location = CType(resources.GetObject("LblReport.Location"), System.Drawing.Point)
        Me.LblReport.Name = "LblReport"
        Me.LblReport.RightToLeft = CType(resources.GetObject("LblReport.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LblReport.Size = CType(resources.GetObject("LblReport.Size"), System.Drawing.Size)
        Me.LblReport.TabIndex = CType(resources.GetObject("LblReport.TabIndex"), Integer)
        Me.LblReport.Text = resources.GetString("LblReport.Text")
        Me.LblReport.TextAlign = CType(resources.GetObject("LblReport.TextAlign"), System.Drawing.ContentAlignment)
        Me.LblReport.Visible = CType(resources.GetObject("LblReport.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription")
        Me.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName")
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
        Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
        Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
        Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
        Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
        '
        'PnlButton
        '
        Me.PnlButton.AccessibleDescription = resources.GetString("PnlButton.AccessibleDescription")
        Me.PnlButton.AccessibleName = resources.GetString("PnlButton.AccessibleName")
        Me.PnlButton.Anchor = CType(resources.GetObject("PnlButton.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PnlButton.AutoScroll = CType(resources.GetObject("PnlButton.AutoScroll"), Boolean)
        Me.PnlButton.AutoScrollMargin = CType(resources.GetObject("PnlButton.AutoScrollMargin"), System.Drawing.Size)
        Me.PnlButton.AutoScrollMinSize = CType(resources.GetObject("PnlButton.AutoScrollMinSize"), System.Drawing.Size)
        Me.PnlButton.BackgroundImage = CType(resources.GetObject("PnlButton.BackgroundImage"), System.Drawing.Image)
        Me.PnlButton.Controls.Add(Me.cmdClose)
        Me.PnlButton.Controls.Add(Me.cmdSave)
        Me.PnlButton.Controls.Add(Me.GrdSelected)
        Me.PnlButton.Controls.Add(Me.GrpSeperator2)
        Me.PnlButton.Dock = CType(resources.GetObject("PnlButton.Dock"), System.Windows.Forms.DockStyle)
        Me.PnlButton.Enabled = CType(resources.GetObject("PnlButton.Enabled"), Boolean)
        Me.PnlButton.Font = CType(resources.GetObject("PnlButton.Font"), System.Drawing.Font)
        Me.PnlButton.ImeMode = CType(resources.GetObject("PnlButton.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PnlButton.Location = CType(resources.GetObject("PnlButton.Location"), System.Drawing.Point)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.RightToLeft = CType(resources.GetObject("PnlButton.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PnlButton.Size = CType(resources.GetObject("PnlButton.Size"), System.Drawing.Size)
        Me.PnlButton.TabIndex = CType(resources.GetObject("PnlButton.TabIndex"), Integer)
        Me.PnlButton.Text = resources.GetString("PnlButton.Text")
        Me.PnlButton.Visible = CType(resources.GetObject("PnlButton.Visible"), Boolean)
        '
        'GrdSelected
        '
        Me.GrdSelected.AccessibleDescription = resources.GetString("GrdSelected.AccessibleDescription")
        Me.GrdSelected.AccessibleName = resources.GetString("GrdSelected.AccessibleName")
        Me.GrdSelected.Anchor = CType(resources.GetObject("GrdSelected.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GrdSelected.BackgroundImage = CType(resources.GetObject("GrdSelected.BackgroundImage"), System.Drawing.Image)
        Me.GrdSelected.ContainingControl = Me
        Me.GrdSelected.DataSource = Nothing
        Me.GrdSelected.Dock = CType(resources.GetObject("GrdSelected.Dock"), System.Windows.Forms.DockStyle)
        Me.GrdSelected.ImeMode = CType(resources.GetObject("GrdSelected.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GrdSelected.Location = CType(resources.GetObject("GrdSelected.Location"), System.Drawing.Point)
        Me.GrdSelected.Name = "GrdSelected"
        Me.GrdSelected.OcxState = CType(resources.GetObject("GrdSelected.OcxState"), System.Windows.Forms.AxHost.State)
        ' The grid's saved ActiveX state, not available here, held no rows: the code counts rows
        ' from 0 before the first report type is chosen.
        Me.GrdSelected.Rows = 0
        Me.GrdSelected.RightToLeft = CType(resources.GetObject("GrdSelected.RightToLeft"), Boolean)
        Me.GrdSelected.Size = CType(resources.GetObject("GrdSelected.Size"), System.Drawing.Size)
        Me.GrdSelected.TabIndex = CType(resources.GetObject("GrdSelected.TabIndex"), Integer)
        Me.GrdSelected.Visible = CType(resources.GetObject("GrdSelected.Visible"), Boolean)
        '
        'GrpSeperator2
        '
        Me.GrpSeperator2.AccessibleDescription = resources.GetString("GrpSeperator2.AccessibleDescription")
        Me.GrpSeperator2.AccessibleName = resources.GetString("GrpSeperator2.AccessibleName")
        Me.GrpSeperator2.Anchor = CType(resources.GetObject("GrpSeperator2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GrpSeperator2.BackgroundImage = CType(resources.GetObject("GrpSeperator2.BackgroundImage"), System.Drawing.Image)
        Me.GrpSeperator2.Dock = CType(resources.GetObject("GrpSeperator2.Dock"), System.Windows.Forms.DockStyle)
        Me.GrpSeperator2.Enabled = CType(resources.GetObject("GrpSeperator2.Enabled"), Boolean)
        Me.GrpSeperator2.Font = CType(resources.GetObject("GrpSeperator2.Font"), System.Drawing.Font)
        Me.GrpSeperator2.ImeMode = CType(resources.GetObject("GrpSeperator2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GrpSeperator2.Location = CType(resources.GetObject("GrpSeperator2.Location"), System.Drawing.Point)
        Me.GrpSeperator2.Name = "GrpSeperator2"
        Me.GrpSeperator2.RightToLeft = CType(resources.GetObject("GrpSeperator2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GrpSeperator2.Size = CType(resources.GetObject("GrpSeperator2.Size"), System.Drawing.Size)
        Me.GrpSeperator2.TabIndex = CType(resources.GetObject("GrpSeperator2.TabIndex"), Integer)
        Me.GrpSeperator2.TabStop = False
        Me.GrpSeperator2.Text = resources.GetString("GrpSeperator2.Text")
        Me.GrpSeperator2.Visible = CType(resources.GetObject("GrpSeperator2.Visible"), Boolean)
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = resources.GetString("GroupBox2.AccessibleDescription")
        Me.GroupBox2.AccessibleName = resources.GetString("GroupBox2.AccessibleName")
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Dock = CType(resources.GetObject("GroupBox2.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox2.Enabled = CType(resources.GetObject("GroupBox2.Enabled"), Boolean)
        Me.GroupBox2.Font = CType(resources.GetObject("GroupBox2.Font"), System.Drawing.Font)
        Me.GroupBox2.ImeMode = CType(resources.GetObject("GroupBox2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox2.Location = CType(resources.GetObject("GroupBox2.Location"), System.Drawing.Point)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = CType(resources.GetObject("GroupBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox2.Size = CType(resources.GetObject("GroupBox2.Size"), System.Drawing.Size)
        Me.GroupBox2.TabIndex = CType(resources.GetObject("GroupBox2.TabIndex"), Integer)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = resources.GetString("GroupBox2.Text")
        Me.GroupBox2.Visible = CType(resources.GetObject("GroupBox2.Visible"), Boolean)
        '
        'lblDesc
        '
        Me.lblDesc.AccessibleDescription = resources.GetString("lblDesc.AccessibleDescription")
        Me.lblDesc.AccessibleName = resources.GetString("lblDesc.AccessibleName")
        Me.lblDesc.Anchor = CType(resources.GetObject("lblDesc.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDesc.AutoSize = CType(resources.GetObject("lblDesc.AutoSize"), Boolean)
        Me.lblDesc.BackColor = System.Drawing.Color.White
        Me.lblDesc.Dock = CType(resources.GetObject("lblDesc.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDesc.Enabled = CType(resources.GetObject("lblDesc.Enabled"), Boolean)
        Me.lblDesc.Font = CType(resources.GetObject("lblDesc.Font"), System.Drawing.Font)
        Me.lblDesc.Image = CType(resources.GetObject("lblDesc.Image"), System.Drawing.Image)
        Me.lblDesc.ImageAlign = CType(resources.GetObject("lblDesc.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDesc.ImageIndex = CType(resources.GetObject("lblDesc.ImageIndex"), Integer)
        Me.lblDesc.ImeMode = CType(resources.GetObject("lblDesc.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDesc.Location = CType(resources.GetObject("lblDesc.Location"), System.Drawing.Point)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.RightToLeft = CType(resources.GetObject("lblDesc.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDesc.Size = CType(resources.GetObject("lblDesc.Size"), System.Drawing.Size)
        Me.lblDesc.TabIndex = CType(resources.GetObject("lblDesc.TabIndex"), Integer)
        Me.lblDesc.Text = resources.GetString("lblDesc.Text")
        Me.lblDesc.TextAlign = CType(resources.GetObject("lblDesc.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDesc.Visible = CType(resources.GetObject("lblDesc.Visible"), Boolean)
        '
        'frmCustomReport
        '
        Me.AcceptButton = Me.cmdSave
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.PnlHeader)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PnlTreeview)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.lblDesc)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmCustomReport"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlTreeview.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PnlButton.ResumeLayout(False)
        CType(Me.GrdSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
