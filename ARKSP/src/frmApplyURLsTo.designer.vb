Partial Class frmApplyURLsTo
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
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlSelection As System.Windows.Forms.Panel
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents tvReports As System.Windows.Forms.TreeView
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdClearAll = New System.Windows.Forms.Button
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlSelection = New System.Windows.Forms.Panel
        Me.tvReports = New System.Windows.Forms.TreeView
        Me.pnlDescription.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDescription.Controls.Add(Me.grpSep1)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(362, 22)
        Me.pnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 19)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(362, 3)
        Me.grpSep1.TabIndex = 2
        Me.grpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(0, 3)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(362, 30)
        Me.lblDescription.TabIndex = 1
        Me.lblDescription.Text = "Select Reports for which you want to collect data for the specified URLs"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdClearAll)
        Me.pnlButtons.Controls.Add(Me.cmdSelectAll)
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 211)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(362, 40)
        Me.pnlButtons.TabIndex = 1
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(82, 10)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.TabIndex = 5
        Me.cmdClearAll.Text = "C&lear All"
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Location = New System.Drawing.Point(4, 10)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.TabIndex = 4
        Me.cmdSelectAll.Text = "Select &All"
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(362, 3)
        Me.grpSep2.TabIndex = 3
        Me.grpSep2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(283, 10)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(204, 10)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'pnlSelection
        '
        Me.pnlSelection.Controls.Add(Me.tvReports)
        Me.pnlSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSelection.Location = New System.Drawing.Point(0, 22)
        Me.pnlSelection.Name = "pnlSelection"
        Me.pnlSelection.Size = New System.Drawing.Size(362, 189)
        Me.pnlSelection.TabIndex = 3
        '
        'tvReports
        '
        Me.tvReports.CheckBoxes = True
        Me.tvReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvReports.ImageIndex = -1
        Me.tvReports.Location = New System.Drawing.Point(0, 0)
        Me.tvReports.Name = "tvReports"
        Me.tvReports.SelectedImageIndex = -1
        Me.tvReports.ShowLines = False
        Me.tvReports.ShowPlusMinus = False
        Me.tvReports.ShowRootLines = False
        Me.tvReports.Size = New System.Drawing.Size(362, 189)
        Me.tvReports.TabIndex = 0
        '
        'frmApplyURLsTo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 251)
        Me.Controls.Add(Me.pnlSelection)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmApplyURLsTo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Reports"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
