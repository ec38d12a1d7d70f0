Partial Class frmreportmenu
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

    Friend WithEvents PanelTv As System.Windows.Forms.Panel
    Friend WithEvents LblDescription As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelProperties As System.Windows.Forms.Panel
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents PanelDescription As System.Windows.Forms.Panel
    Friend WithEvents PanelSeperater As System.Windows.Forms.Panel
    Friend WithEvents TvFields As System.Windows.Forms.TreeView
    Friend WithEvents Tvw_Reports As System.Windows.Forms.TreeView
    Friend WithEvents pnlCustomButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmreportmenu))
        Me.PanelTv = New System.Windows.Forms.Panel
        Me.Tvw_Reports = New System.Windows.Forms.TreeView
        Me.PanelProperties = New System.Windows.Forms.Panel
        Me.PanelFields = New System.Windows.Forms.Panel
        Me.TvFields = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.PanelSeperater = New System.Windows.Forms.Panel
        Me.PanelDescription = New System.Windows.Forms.Panel
        Me.LblDescription = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlCustomButtons = New System.Windows.Forms.Panel
        Me.cmdCreate = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.PanelTv.SuspendLayout()
        Me.PanelProperties.SuspendLayout()
        Me.PanelFields.SuspendLayout()
        Me.PanelDescription.SuspendLayout()
        Me.pnlCustomButtons.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTv
        '
        Me.PanelTv.AccessibleDescription = resources.GetString("PanelTv.AccessibleDescription")
        Me.PanelTv.AccessibleName = resources.GetString("PanelTv.AccessibleName")
        Me.PanelTv.Anchor = CType(resources.GetObject("PanelTv.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelTv.AutoScroll = CType(resources.GetObject("PanelTv.AutoScroll"), Boolean)
        Me.PanelTv.AutoScrollMargin = CType(resources.GetObject("PanelTv.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelTv.AutoScrollMinSize = CType(resources.GetObject("PanelTv.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelTv.BackColor = System.Drawing.SystemColors.Window
        Me.PanelTv.BackgroundImage = CType(resources.GetObject("PanelTv.BackgroundImage"), System.Drawing.Image)
        Me.PanelTv.Controls.Add(Me.Tvw_Reports)
        Me.PanelTv.Dock = CType(resources.GetObject("PanelTv.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelTv.DockPadding.All = 1
        Me.PanelTv.Enabled = CType(resources.GetObject("PanelTv.Enabled"), Boolean)
        Me.PanelTv.Font = CType(resources.GetObject("PanelTv.Font"), System.Drawing.Font)
        Me.PanelTv.ImeMode = CType(resources.GetObject("PanelTv.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelTv.Location = CType(resources.GetObject("PanelTv.Location"), System.Drawing.Point)
        Me.PanelTv.Name = "PanelTv"
        Me.PanelTv.RightToLeft = CType(resources.GetObject("PanelTv.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelTv.Size = CType(resources.GetObject("PanelTv.Size"), System.Drawing.Size)
        Me.PanelTv.TabIndex = CType(resources.GetObject("PanelTv.TabIndex"), Integer)
        Me.PanelTv.Text = resources.GetString("PanelTv.Text")
        Me.PanelTv.Visible = CType(resources.GetObject("PanelTv.Visible"), Boolean)
        '
        'Tvw_Reports
        '
        Me.Tvw_Reports.AccessibleDescription = resources.GetString("Tvw_Reports.AccessibleDescription")
        Me.Tvw_Reports.AccessibleName = resources.GetString("Tvw_Reports.AccessibleName")
        Me.Tvw_Reports.Anchor = CType(resources.GetObject("Tvw_Reports.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Tvw_Reports.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Tvw_Reports.BackgroundImage = CType(resources.GetObject("Tvw_Reports.BackgroundImage"), System.Drawing.Image)
        Me.Tvw_Reports.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tvw_Reports.Dock = CType(resources.GetObject("Tvw_Reports.Dock"), System.Windows.Forms.DockStyle)
        Me.Tvw_Reports.Enabled = CType(resources.GetObject("Tvw_Reports.Enabled"), Boolean)
        Me.Tvw_Reports.Font = CType(resources.GetObject("Tvw_Reports.Font"), System.Drawing.Font)
        Me.Tvw_Reports.FullRowSelect = True
        Me.Tvw_Reports.HideSelection = False
        Me.Tvw_Reports.ImageIndex = CType(resources.GetObject("Tvw_Reports.ImageIndex"), Integer)
        Me.Tvw_Reports.ImeMode = CType(resources.GetObject("Tvw_Reports.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Tvw_Reports.Indent = CType(resources.GetObject("Tvw_Reports.Indent"), Integer)
        Me.Tvw_Reports.ItemHeight = CType(resources.GetObject("Tvw_Reports.ItemHeight"), Integer)
        Me.Tvw_Reports.Location = CType(resources.GetObject("Tvw_Reports.Location"), System.Drawing.Point)
        Me.Tvw_Reports.Name = "Tvw_Reports"
        Me.Tvw_Reports.RightToLeft = CType(resources.GetObject("Tvw_Reports.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Tvw_Reports.SelectedImageIndex = CType(resources.GetObject("Tvw_Reports.SelectedImageIndex"), Integer)
        Me.Tvw_Reports.ShowRootLines = False
        Me.Tvw_Reports.Size = CType(resources.GetObject("Tvw_Reports.Size"), System.Drawing.Size)
        Me.Tvw_Reports.TabIndex = CType(resources.GetObject("Tvw_Reports.TabIndex"), Integer)
        Me.Tvw_Reports.Text = resources.GetString("Tvw_Reports.Text")
        Me.Tvw_Reports.Visible = CType(resources.GetObject("Tvw_Reports.Visible"), Boolean)
        '
        'PanelProperties
        '
        Me.PanelProperties.AccessibleDescription = resources.GetString("PanelProperties.AccessibleDescription")
        Me.PanelProperties.AccessibleName = resources.GetString("PanelProperties.AccessibleName")
        Me.PanelProperties.Anchor = CType(resources.GetObject("PanelProperties.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties.AutoScroll = CType(resources.GetObject("PanelProperties.AutoScroll"), Boolean)
        Me.PanelProperties.AutoScrollMargin = CType(resources.GetObject("PanelProperties.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelProperties.AutoScrollMinSize = CType(resources.GetObject("PanelProperties.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelProperties.BackColor = System.Drawing.SystemColors.Window
        Me.PanelProperties.BackgroundImage = CType(resources.GetObject("PanelProperties.BackgroundImage"), System.Drawing.Image)
        Me.PanelProperties.Controls.Add(Me.PanelFields)
        Me.PanelProperties.Controls.Add(Me.PanelSeperater)
        Me.PanelProperties.Controls.Add(Me.PanelDescription)
        Me.PanelProperties.Dock = CType(resources.GetObject("PanelProperties.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelProperties.DockPadding.All = 1
        Me.PanelProperties.Enabled = CType(resources.GetObject("PanelProperties.Enabled"), Boolean)
        Me.PanelProperties.Font = CType(resources.GetObject("PanelProperties.Font"), System.Drawing.Font)
        Me.PanelProperties.ImeMode = CType(resources.GetObject("PanelProperties.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelProperties.Location = CType(resources.GetObject("PanelProperties.Location"), System.Drawing.Point)
        Me.PanelProperties.Name = "PanelProperties"
        Me.PanelProperties.RightToLeft = CType(resources.GetObject("PanelProperties.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelProperties.Size = CType(resources.GetObject("PanelProperties.Size"), System.Drawing.Size)
        Me.PanelProperties.TabIndex = CType(resources.GetObject("PanelProperties.TabIndex"), Integer)
        Me.PanelProperties.Text = resources.GetString("PanelProperties.Text")
        Me.PanelProperties.Visible = CType(resources.GetObject("PanelProperties.Visible"), Boolean)
        '
        'PanelFields
        '
        Me.PanelFields.AccessibleDescription = resources.GetString("PanelFields.AccessibleDescription")
        Me.PanelFields.AccessibleName = resources.GetString("PanelFields.AccessibleName")
        Me.PanelFields.Anchor = CType(resources.GetObject("PanelFields.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelFields.AutoScroll = CType(resources.GetObject("PanelFields.AutoScroll"), Boolean)
        Me.PanelFields.AutoScrollMargin = CType(resources.GetObject("PanelFields.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelFields.AutoScrollMinSize = CType(resources.GetObject("PanelFields.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelFields.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFields.BackgroundImage = CType(resources.GetObject("PanelFields.BackgroundImage"), System.Drawing.Image)
        Me.PanelFields.Controls.Add(Me.TvFields)
        Me.PanelFields.Controls.Add(Me.Label2)
        Me.PanelFields.Dock = CType(resources.GetObject("PanelFields.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelFields.DockPadding.All = 1
        Me.PanelFields.Enabled = CType(resources.GetObject("PanelFields.Enabled"), Boolean)
        Me.PanelFields.Font = CType(resources.GetObject("PanelFields.Font"), System.Drawing.Font)
        Me.PanelFields.ImeMode = CType(resources.GetObject("PanelFields.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelFields.Location = CType(resources.GetObject("PanelFields.Location"), System.Drawing.Point)
        Me.PanelFields.Name = "PanelFields"
        Me.PanelFields.RightToLeft = CType(resources.GetObject("PanelFields.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelFields.Size = CType(resources.GetObject("PanelFields.Size"), System.Drawing.Size)
        Me.PanelFields.TabIndex = CType(resources.GetObject("PanelFields.TabIndex"), Integer)
        Me.PanelFields.Text = resources.GetString("PanelFields.Text")
        Me.PanelFields.Visible = CType(resources.GetObject("PanelFields.Visible"), Boolean)
        '
        'TvFields
        '
        Me.TvFields.AccessibleDescription = resources.GetString("TvFields.AccessibleDescription")
        Me.TvFields.AccessibleName = resources.GetString("TvFields.AccessibleName")
        Me.TvFields.Anchor = CType(resources.GetObject("TvFields.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TvFields.BackgroundImage = CType(resources.GetObject("TvFields.BackgroundImage"), System.Drawing.Image)
        Me.TvFields.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TvFields.Dock = CType(resources.GetObject("TvFields.Dock"), System.Windows.Forms.DockStyle)
        Me.TvFields.Enabled = CType(resources.GetObject("TvFields.Enabled"), Boolean)
        Me.TvFields.Font = CType(resources.GetObject("TvFields.Font"), System.Drawing.Font)
        Me.TvFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TvFields.FullRowSelect = True
        Me.TvFields.ImageIndex = CType(resources.GetObject("TvFields.ImageIndex"), Integer)
        Me.TvFields.ImeMode = CType(resources.GetObject("TvFields.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TvFields.Indent = CType(resources.GetObject("TvFields.Indent"), Integer)
        Me.TvFields.ItemHeight = CType(resources.GetObject("TvFields.ItemHeight"), Integer)
        Me.TvFields.Location = CType(resources.GetObject("TvFields.Location"), System.Drawing.Point)
        Me.TvFields.Name = "TvFields"
        Me.TvFields.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("TvFields.Nodes"), System.Windows.Forms.TreeNode)})
        Me.TvFields.RightToLeft = CType(resources.GetObject("TvFields.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TvFields.SelectedImageIndex = CType(resources.GetObject("TvFields.SelectedImageIndex"), Integer)
        Me.TvFields.ShowLines = False
        Me.TvFields.ShowPlusMinus = False
        Me.TvFields.ShowRootLines = False
        Me.TvFields.Size = CType(resources.GetObject("TvFields.Size"), System.Drawing.Size)
        Me.TvFields.TabIndex = CType(resources.GetObject("TvFields.TabIndex"), Integer)
        Me.TvFields.TabStop = False
        Me.TvFields.Text = resources.GetString("TvFields.Text")
        Me.TvFields.Visible = CType(resources.GetObject("TvFields.Visible"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
        Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
        Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
        Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'PanelSeperater
        '
        Me.PanelSeperater.AccessibleDescription = resources.GetString("PanelSeperater.AccessibleDescription")
        Me.PanelSeperater.AccessibleName = resources.GetString("PanelSeperater.AccessibleName")
        Me.PanelSeperater.Anchor = CType(resources.GetObject("PanelSeperater.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelSeperater.AutoScroll = CType(resources.GetObject("PanelSeperater.AutoScroll"), Boolean)
        Me.PanelSeperater.AutoScrollMargin = CType(resources.GetObject("PanelSeperater.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelSeperater.AutoScrollMinSize = CType(resources.GetObject("PanelSeperater.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelSeperater.BackgroundImage = CType(resources.GetObject("PanelSeperater.BackgroundImage"), System.Drawing.Image)
        Me.PanelSeperater.Dock = CType(resources.GetObject("PanelSeperater.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelSeperater.Enabled = CType(resources.GetObject("PanelSeperater.Enabled"), Boolean)
        Me.PanelSeperater.Font = CType(resources.GetObject("PanelSeperater.Font"), System.Drawing.Font)
        Me.PanelSeperater.ImeMode = CType(resources.GetObject("PanelSeperater.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelSeperater.Location = CType(resources.GetObject("PanelSeperater.Location"), System.Drawing.Point)
        Me.PanelSeperater.Name = "PanelSeperater"
        Me.PanelSeperater.RightToLeft = CType(resources.GetObject("PanelSeperater.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelSeperater.Size = CType(resources.GetObject("PanelSeperater.Size"), System.Drawing.Size)
        Me.PanelSeperater.TabIndex = CType(resources.GetObject("PanelSeperater.TabIndex"), Integer)
        Me.PanelSeperater.Text = resources.GetString("PanelSeperater.Text")
        Me.PanelSeperater.Visible = CType(resources.GetObject("PanelSeperater.Visible"), Boolean)
        '
        'PanelDescription
        '
        Me.PanelDescription.AccessibleDescription = resources.GetString("PanelDescription.AccessibleDescription")
        Me.PanelDescription.AccessibleName = resources.GetString("PanelDescription.AccessibleName")
        Me.PanelDescription.Anchor = CType(resources.GetObject("PanelDescription.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelDescription.AutoScroll = CType(resources.GetObject("PanelDescription.AutoScroll"), Boolean)
        Me.PanelDescription.AutoScrollMargin = CType(resources.GetObject("PanelDescription.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelDescription.AutoScrollMinSize = CType(resources.GetObject("PanelDescription.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelDescription.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDescription.BackgroundImage = CType(resources.GetObject("PanelDescription.BackgroundImage"), System.Drawing.Image)
        Me.PanelDescription.Controls.Add(Me.LblDescription)
        Me.PanelDescription.Controls.Add(Me.Label1)
        Me.PanelDescription.Dock = CType(resources.GetObject("PanelDescription.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelDescription.DockPadding.All = 1
        Me.PanelDescription.Enabled = CType(resources.GetObject("PanelDescription.Enabled"), Boolean)
        Me.PanelDescription.Font = CType(resources.GetObject("PanelDescription.Font"), System.Drawing.Font)
        Me.PanelDescription.ImeMode = CType(resources.GetObject("PanelDescription.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelDescription.Location = CType(resources.GetObject("PanelDescription.Location"), System.Drawing.Point)
        Me.PanelDescription.Name = "PanelDescription"
        Me.PanelDescription.RightToLeft = CType(resources.GetObject("PanelDescription.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelDescription.Size = CType(resources.GetObject("PanelDescription.Size"), System.Drawing.Size)
        Me.PanelDescription.TabIndex = CType(resources.GetObject("PanelDescription.TabIndex"), Integer)
        Me.PanelDescription.Text = resources.GetString("PanelDescription.Text")
        Me.PanelDescription.Visible = CType(resources.GetObject("PanelDescription.Visible"), Boolean)
        '
        'LblDescription
        '
        Me.LblDescription.AccessibleDescription = resources.GetString("LblDescription.AccessibleDescription")
        Me.LblDescription.AccessibleName = resources.GetString("LblDescription.AccessibleName")
        Me.LblDescription.Anchor = CType(resources.GetObject("LblDescription.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LblDescription.AutoSize = CType(resources.GetObject("LblDescription.AutoSize"), Boolean)
        Me.LblDescription.BackColor = System.Drawing.SystemColors.Window
        Me.LblDescription.Dock = CType(resources.GetObject("LblDescription.Dock"), System.Windows.Forms.DockStyle)
        Me.LblDescription.Enabled = CType(resources.GetObject("LblDescription.Enabled"), Boolean)
        Me.LblDescription.Font = CType(resources.GetObject("LblDescription.Font"), System.Drawing.Font)
        Me.LblDescription.Image = CType(resources.GetObject("LblDescription.Image"), System.Drawing.Image)
        Me.LblDescription.ImageAlign = CType(resources.GetObject("LblDescription.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LblDescription.ImageIndex = CType(resources.GetObject("LblDescription.ImageIndex"), Integer)
        Me.LblDescription.ImeMode = CType(resources.GetObject("LblDescription.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LblDescription.Location = CType(resources.GetObject("LblDescription.Location"), System.Drawing.Point)
        Me.LblDescription.Name = "LblDescription"
        Me.LblDescription.RightToLeft = CType(resources.GetObject("LblDescription.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LblDescription.Size = CType(resources.GetObject("LblDescription.Size"), System.Drawing.Size)
        Me.LblDescription.TabIndex = CType(resources.GetObject("LblDescription.TabIndex"), Integer)
        Me.LblDescription.Text = resources.GetString("LblDescription.Text")
        Me.LblDescription.TextAlign = CType(resources.GetObject("LblDescription.TextAlign"), System.Drawing.ContentAlignment)
        Me.LblDescription.Visible = CType(resources.GetObject("LblDescription.Visible"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
        Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
        Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
        Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'pnlCustomButtons
        '
        Me.pnlCustomButtons.AccessibleDescription = resources.GetString("pnlCustomButtons.AccessibleDescription")
        Me.pnlCustomButtons.AccessibleName = resources.GetString("pnlCustomButtons.AccessibleName")
        Me.pnlCustomButtons.Anchor = CType(resources.GetObject("pnlCustomButtons.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlCustomButtons.AutoScroll = CType(resources.GetObject("pnlCustomButtons.AutoScroll"), Boolean)
        Me.pnlCustomButtons.AutoScrollMargin = CType(resources.GetObject("pnlCustomButtons.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlCustomButtons.AutoScrollMinSize = CType(resources.GetObject("pnlCustomButtons.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlCustomButtons.BackgroundImage = CType(resources.GetObject("pnlCustomButtons.BackgroundImage"), System.Drawing.Image)
        Me.pnlCustomButtons.Controls.Add(Me.cmdCreate)
        Me.pnlCustomButtons.Controls.Add(Me.cmdCopy)
        Me.pnlCustomButtons.Controls.Add(Me.cmdEdit)
        Me.pnlCustomButtons.Controls.Add(Me.GroupBox1)
        Me.pnlCustomButtons.Controls.Add(Me.cmdDelete)
        Me.pnlCustomButtons.Controls.Add(Me.cmdClose)
        Me.pnlCustomButtons.Dock = CType(resources.GetObject("pnlCustomButtons.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlCustomButtons.Enabled = CType(resources.GetObject("pnlCustomButtons.Enabled"), Boolean)
        Me.pnlCustomButtons.Font = CType(resources.GetObject("pnlCustomButtons.Font"), System.Drawing.Font)
        Me.pnlCustomButtons.ImeMode = CType(resources.GetObject("pnlCustomButtons.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlCustomButtons.Location = CType(resources.GetObject("pnlCustomButtons.Location"), System.Drawing.Point)
        Me.pnlCustomButtons.Name = "pnlCustomButtons"
        Me.pnlCustomButtons.RightToLeft = CType(resources.GetObject("pnlCustomButtons.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlCustomButtons.Size = CType(resources.GetObject("pnlCustomButtons.Size"), System.Drawing.Size)
        Me.pnlCustomButtons.TabIndex = CType(resources.GetObject("pnlCustomButtons.TabIndex"), Integer)
        Me.pnlCustomButtons.Text = resources.GetString("pnlCustomButtons.Text")
        Me.pnlCustomButtons.Visible = CType(resources.GetObject("pnlCustomButtons.Visible"), Boolean)
        '
        'cmdCreate
        '
        Me.cmdCreate.AccessibleDescription = resources.GetString("cmdCreate.AccessibleDescription")
        Me.cmdCreate.AccessibleName = resources.GetString("cmdCreate.AccessibleName")
        Me.cmdCreate.Anchor = CType(resources.GetObject("cmdCreate.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdCreate.BackgroundImage = CType(resources.GetObject("cmdCreate.BackgroundImage"), System.Drawing.Image)
        Me.cmdCreate.Dock = CType(resources.GetObject("cmdCreate.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdCreate.Enabled = CType(resources.GetObject("cmdCreate.Enabled"), Boolean)
        Me.cmdCreate.FlatStyle = CType(resources.GetObject("cmdCreate.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdCreate.Font = CType(resources.GetObject("cmdCreate.Font"), System.Drawing.Font)
        Me.cmdCreate.Image = CType(resources.GetObject("cmdCreate.Image"), System.Drawing.Image)
        Me.cmdCreate.ImageAlign = CType(resources.GetObject("cmdCreate.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdCreate.ImageIndex = CType(resources.GetObject("cmdCreate.ImageIndex"), Integer)
        Me.cmdCreate.ImeMode = CType(resources.GetObject("cmdCreate.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdCreate.Location = CType(resources.GetObject("cmdCreate.Location"), System.Drawing.Point)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.RightToLeft = CType(resources.GetObject("cmdCreate.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdCreate.Size = CType(resources.GetObject("cmdCreate.Size"), System.Drawing.Size)
        Me.cmdCreate.TabIndex = CType(resources.GetObject("cmdCreate.TabIndex"), Integer)
        Me.cmdCreate.Text = resources.GetString("cmdCreate.Text")
        Me.cmdCreate.TextAlign = CType(resources.GetObject("cmdCreate.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdCreate.Visible = CType(resources.GetObject("cmdCreate.Visible"), Boolean)
        '
        'cmdCopy
        '
        Me.cmdCopy.AccessibleDescription = resources.GetString("cmdCopy.AccessibleDescription")
        Me.cmdCopy.AccessibleName = resources.GetString("cmdCopy.AccessibleName")
        Me.cmdCopy.Anchor = CType(resources.GetObject("cmdCopy.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.BackgroundImage = CType(resources.GetObject("cmdCopy.BackgroundImage"), System.Drawing.Image)
        Me.cmdCopy.Dock = CType(resources.GetObject("cmdCopy.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdCopy.Enabled = CType(resources.GetObject("cmdCopy.Enabled"), Boolean)
        Me.cmdCopy.FlatStyle = CType(resources.GetObject("cmdCopy.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdCopy.Font = CType(resources.GetObject("cmdCopy.Font"), System.Drawing.Font)
        Me.cmdCopy.Image = CType(resources.GetObject("cmdCopy.Image"), System.Drawing.Image)
        Me.cmdCopy.ImageAlign = CType(resources.GetObject("cmdCopy.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdCopy.ImageIndex = CType(resources.GetObject("cmdCopy.ImageIndex"), Integer)
        Me.cmdCopy.ImeMode = CType(resources.GetObject("cmdCopy.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdCopy.Location = CType(resources.GetObject("cmdCopy.Location"), System.Drawing.Point)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = CType(resources.GetObject("cmdCopy.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdCopy.Size = CType(resources.GetObject("cmdCopy.Size"), System.Drawing.Size)
        Me.cmdCopy.TabIndex = CType(resources.GetObject("cmdCopy.TabIndex"), Integer)
        Me.cmdCopy.Text = resources.GetString("cmdCopy.Text")
        Me.cmdCopy.TextAlign = CType(resources.GetObject("cmdCopy.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdCopy.Visible = CType(resources.GetObject("cmdCopy.Visible"), Boolean)
        '
        'cmdEdit
        '
        Me.cmdEdit.AccessibleDescription = resources.GetString("cmdEdit.AccessibleDescription")
        Me.cmdEdit.AccessibleName = resources.GetString("cmdEdit.AccessibleName")
        Me.cmdEdit.Anchor = CType(resources.GetObject("cmdEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.BackgroundImage = CType(resources.GetObject("cmdEdit.BackgroundImage"), System.Drawing.Image)
        Me.cmdEdit.Dock = CType(resources.GetObject("cmdEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEdit.Enabled = CType(resources.GetObject("cmdEdit.Enabled"), Boolean)
        Me.cmdEdit.FlatStyle = CType(resources.GetObject("cmdEdit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEdit.Font = CType(resources.GetObject("cmdEdit.Font"), System.Drawing.Font)
        Me.cmdEdit.Image = CType(resources.GetObject("cmdEdit.Image"), System.Drawing.Image)
        Me.cmdEdit.ImageAlign = CType(resources.GetObject("cmdEdit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEdit.ImageIndex = CType(resources.GetObject("cmdEdit.ImageIndex"), Integer)
        Me.cmdEdit.ImeMode = CType(resources.GetObject("cmdEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEdit.Location = CType(resources.GetObject("cmdEdit.Location"), System.Drawing.Point)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = CType(resources.GetObject("cmdEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEdit.Size = CType(resources.GetObject("cmdEdit.Size"), System.Drawing.Size)
        Me.cmdEdit.TabIndex = CType(resources.GetObject("cmdEdit.TabIndex"), Integer)
        Me.cmdEdit.Text = resources.GetString("cmdEdit.Text")
        Me.cmdEdit.TextAlign = CType(resources.GetObject("cmdEdit.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEdit.Visible = CType(resources.GetObject("cmdEdit.Visible"), Boolean)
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
        'cmdDelete
        '
        Me.cmdDelete.AccessibleDescription = resources.GetString("cmdDelete.AccessibleDescription")
        Me.cmdDelete.AccessibleName = resources.GetString("cmdDelete.AccessibleName")
        Me.cmdDelete.Anchor = CType(resources.GetObject("cmdDelete.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackgroundImage = CType(resources.GetObject("cmdDelete.BackgroundImage"), System.Drawing.Image)
        Me.cmdDelete.Dock = CType(resources.GetObject("cmdDelete.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdDelete.Enabled = CType(resources.GetObject("cmdDelete.Enabled"), Boolean)
        Me.cmdDelete.FlatStyle = CType(resources.GetObject("cmdDelete.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdDelete.Font = CType(resources.GetObject("cmdDelete.Font"), System.Drawing.Font)
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageAlign = CType(resources.GetObject("cmdDelete.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdDelete.ImageIndex = CType(resources.GetObject("cmdDelete.ImageIndex"), Integer)
        Me.cmdDelete.ImeMode = CType(resources.GetObject("cmdDelete.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdDelete.Location = CType(resources.GetObject("cmdDelete.Location"), System.Drawing.Point)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = CType(resources.GetObject("cmdDelete.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdDelete.Size = CType(resources.GetObject("cmdDelete.Size"), System.Drawing.Size)
        Me.cmdDelete.TabIndex = CType(resources.GetObject("cmdDelete.TabIndex"), Integer)
        Me.cmdDelete.Text = resources.GetString("cmdDelete.Text")
        Me.cmdDelete.TextAlign = CType(resources.GetObject("cmdDelete.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdDelete.Visible = CType(resources.GetObject("cmdDelete.Visible"), Boolean)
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
        'Panel1
        '
        Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
        Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
        Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
        Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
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
        'ComboBox1
        '
        Me.ComboBox1.AccessibleDescription = resources.GetString("ComboBox1.AccessibleDescription")
        Me.ComboBox1.AccessibleName = resources.GetString("ComboBox1.AccessibleName")
        Me.ComboBox1.Anchor = CType(resources.GetObject("ComboBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.BackgroundImage = CType(resources.GetObject("ComboBox1.BackgroundImage"), System.Drawing.Image)
        Me.ComboBox1.Dock = CType(resources.GetObject("ComboBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.ComboBox1.Enabled = CType(resources.GetObject("ComboBox1.Enabled"), Boolean)
        Me.ComboBox1.Font = CType(resources.GetObject("ComboBox1.Font"), System.Drawing.Font)
        Me.ComboBox1.ImeMode = CType(resources.GetObject("ComboBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ComboBox1.IntegralHeight = CType(resources.GetObject("ComboBox1.IntegralHeight"), Boolean)
        Me.ComboBox1.ItemHeight = CType(resources.GetObject("ComboBox1.ItemHeight"), Integer)
        Me.ComboBox1.Location = CType(resources.GetObject("ComboBox1.Location"), System.Drawing.Point)
        Me.ComboBox1.MaxDropDownItems = CType(resources.GetObject("ComboBox1.MaxDropDownItems"), Integer)
        Me.ComboBox1.MaxLength = CType(resources.GetObject("ComboBox1.MaxLength"), Integer)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.RightToLeft = CType(resources.GetObject("ComboBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ComboBox1.Size = CType(resources.GetObject("ComboBox1.Size"), System.Drawing.Size)
        Me.ComboBox1.TabIndex = CType(resources.GetObject("ComboBox1.TabIndex"), Integer)
        Me.ComboBox1.Text = resources.GetString("ComboBox1.Text")
        Me.ComboBox1.Visible = CType(resources.GetObject("ComboBox1.Visible"), Boolean)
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
        'Button1
        '
        Me.Button1.AccessibleDescription = resources.GetString("Button1.AccessibleDescription")
        Me.Button1.AccessibleName = resources.GetString("Button1.AccessibleName")
        Me.Button1.Anchor = CType(resources.GetObject("Button1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.Dock = CType(resources.GetObject("Button1.Dock"), System.Windows.Forms.DockStyle)
        Me.Button1.Enabled = CType(resources.GetObject("Button1.Enabled"), Boolean)
        Me.Button1.FlatStyle = CType(resources.GetObject("Button1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button1.Font = CType(resources.GetObject("Button1.Font"), System.Drawing.Font)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = CType(resources.GetObject("Button1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button1.ImageIndex = CType(resources.GetObject("Button1.ImageIndex"), Integer)
        Me.Button1.ImeMode = CType(resources.GetObject("Button1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button1.Location = CType(resources.GetObject("Button1.Location"), System.Drawing.Point)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = CType(resources.GetObject("Button1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button1.Size = CType(resources.GetObject("Button1.Size"), System.Drawing.Size)
        Me.Button1.TabIndex = CType(resources.GetObject("Button1.TabIndex"), Integer)
        Me.Button1.Text = resources.GetString("Button1.Text")
        Me.Button1.TextAlign = CType(resources.GetObject("Button1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button1.Visible = CType(resources.GetObject("Button1.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
        Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
        Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
        Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
        Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'frmreportmenu
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelTv)
        Me.Controls.Add(Me.PanelProperties)
        Me.Controls.Add(Me.pnlCustomButtons)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmreportmenu"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PanelTv.ResumeLayout(False)
        Me.PanelProperties.ResumeLayout(False)
        Me.PanelFields.ResumeLayout(False)
        Me.PanelDescription.ResumeLayout(False)
        Me.pnlCustomButtons.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
