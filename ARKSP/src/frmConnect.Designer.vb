Partial Class frmConnect
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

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

    Friend WithEvents tvTarget As System.Windows.Forms.TreeView
    Friend WithEvents imgTargettv As System.Windows.Forms.ImageList
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents tltpNode As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents optTitle As System.Windows.Forms.RadioButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblOption As System.Windows.Forms.Label
    Friend WithEvents optName As System.Windows.Forms.RadioButton
    Friend WithEvents pnlBtns As System.Windows.Forms.Panel
    Public WithEvents grdTemp As AxVSFlex7U.AxVSFlexGrid

    'Note: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConnect))
        Me.tvTarget = New System.Windows.Forms.TreeView
        Me.imgTargettv = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.tltpNode = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.optName = New System.Windows.Forms.RadioButton
        Me.optTitle = New System.Windows.Forms.RadioButton
        Me.lblOption = New System.Windows.Forms.Label
        Me.pnlBtns = New System.Windows.Forms.Panel
        Me.grdTemp = New AxVSFlex7U.AxVSFlexGrid
        Me.pnlView.SuspendLayout()
        Me.pnlBtns.SuspendLayout()
        CType(Me.grdTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvTarget
        '
        Me.tvTarget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvTarget.HideSelection = False
        Me.tvTarget.ImageList = Me.imgTargettv
        Me.tvTarget.Indent = 25
        Me.tvTarget.Location = New System.Drawing.Point(0, 39)
        Me.tvTarget.Name = "tvTarget"
        Me.tvTarget.PathSeparator = "/"
        Me.tvTarget.SelectedImageIndex = 1
        Me.tvTarget.Size = New System.Drawing.Size(404, 303)
        Me.tvTarget.Sorted = True
        Me.tvTarget.TabIndex = 0
        '
        'imgTargettv
        '
        Me.imgTargettv.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgTargettv.ImageStream = CType(resources.GetObject("imgTargettv.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTargettv.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(337, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(64, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(270, 5)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(64, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "&OK"
        '
        'pnlView
        '
        Me.pnlView.Controls.Add(Me.lblDescription)
        Me.pnlView.Controls.Add(Me.optName)
        Me.pnlView.Controls.Add(Me.optTitle)
        Me.pnlView.Controls.Add(Me.lblOption)
        Me.pnlView.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlView.Location = New System.Drawing.Point(0, 0)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Size = New System.Drawing.Size(404, 39)
        Me.pnlView.TabIndex = 3
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(3, 20)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(404, 16)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "Move the mouse over the tree node to see the URL, Title and Name in a tool tip."
        '
        'optName
        '
        Me.optName.Location = New System.Drawing.Point(171, 6)
        Me.optName.Name = "optName"
        Me.optName.Size = New System.Drawing.Size(52, 13)
        Me.optName.TabIndex = 2
        Me.optName.Text = "Name"
        '
        'optTitle
        '
        Me.optTitle.Checked = True
        Me.optTitle.Location = New System.Drawing.Point(115, 6)
        Me.optTitle.Name = "optTitle"
        Me.optTitle.Size = New System.Drawing.Size(52, 13)
        Me.optTitle.TabIndex = 1
        Me.optTitle.TabStop = True
        Me.optTitle.Text = "Title"
        '
        'lblOption
        '
        Me.lblOption.AutoSize = True
        Me.lblOption.Location = New System.Drawing.Point(4, 5)
        Me.lblOption.Name = "lblOption"
        Me.lblOption.Size = New System.Drawing.Size(112, 16)
        Me.lblOption.TabIndex = 0
        Me.lblOption.Text = "Show Sites/Areas by:"
        '
        'pnlBtns
        '
        Me.pnlBtns.Controls.Add(Me.cmdOk)
        Me.pnlBtns.Controls.Add(Me.cmdCancel)
        Me.pnlBtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBtns.Location = New System.Drawing.Point(0, 342)
        Me.pnlBtns.Name = "pnlBtns"
        Me.pnlBtns.Size = New System.Drawing.Size(404, 31)
        Me.pnlBtns.TabIndex = 2
        '
        'grdTemp
        '
        Me.grdTemp.DataSource = Nothing
        Me.grdTemp.Location = New System.Drawing.Point(-1, 275)
        Me.grdTemp.Name = "grdTemp"
        Me.grdTemp.OcxState = CType(resources.GetObject("grdTemp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdTemp.RightToLeft = False
        Me.grdTemp.Size = New System.Drawing.Size(406, 213)
        Me.grdTemp.TabIndex = 4
        Me.grdTemp.Visible = False
        '
        'frmConnect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(404, 373)
        Me.ControlBox = False
        Me.Controls.Add(Me.tvTarget)
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlBtns)
        Me.Controls.Add(Me.grdTemp)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "y"
        Me.pnlView.ResumeLayout(False)
        Me.pnlBtns.ResumeLayout(False)
        CType(Me.grdTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
