Partial Class frmChangeScope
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

    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents pnlCommandButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlScope As System.Windows.Forms.Panel
    Friend WithEvents lblScope As System.Windows.Forms.Label
    Friend WithEvents cmbScope As System.Windows.Forms.ComboBox
    Friend WithEvents pnlURLs As System.Windows.Forms.Panel
    Friend WithEvents lblApplyTo As System.Windows.Forms.Label
    Friend WithEvents tvApplyTo As System.Windows.Forms.TreeView
    Friend WithEvents cmdClearAll As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlCommandButtons = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlScope = New System.Windows.Forms.Panel
        Me.cmbScope = New System.Windows.Forms.ComboBox
        Me.lblScope = New System.Windows.Forms.Label
        Me.pnlURLs = New System.Windows.Forms.Panel
        Me.cmdClearAll = New System.Windows.Forms.Button
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.tvApplyTo = New System.Windows.Forms.TreeView
        Me.lblApplyTo = New System.Windows.Forms.Label
        Me.pnlDescription.SuspendLayout()
        Me.pnlCommandButtons.SuspendLayout()
        Me.pnlScope.SuspendLayout()
        Me.pnlURLs.SuspendLayout()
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
        Me.pnlDescription.Size = New System.Drawing.Size(404, 32)
        Me.pnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 29)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(404, 3)
        Me.grpSep1.TabIndex = 2
        Me.grpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(404, 32)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Select a scope. Choose the URLs for which you want to apply the scope. Click 'Sel" & _
            "ect All' to choose all the URLs"
        '
        'pnlCommandButtons
        '
        Me.pnlCommandButtons.Controls.Add(Me.GroupBox1)
        Me.pnlCommandButtons.Controls.Add(Me.cmdCancel)
        Me.pnlCommandButtons.Controls.Add(Me.cmdOK)
        Me.pnlCommandButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommandButtons.Location = New System.Drawing.Point(0, 200)
        Me.pnlCommandButtons.Name = "pnlCommandButtons"
        Me.pnlCommandButtons.Size = New System.Drawing.Size(404, 37)
        Me.pnlCommandButtons.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(404, 3)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(322, 9)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(244, 9)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'pnlScope
        '
        Me.pnlScope.Controls.Add(Me.cmbScope)
        Me.pnlScope.Controls.Add(Me.lblScope)
        Me.pnlScope.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlScope.Location = New System.Drawing.Point(0, 32)
        Me.pnlScope.Name = "pnlScope"
        Me.pnlScope.Size = New System.Drawing.Size(404, 32)
        Me.pnlScope.TabIndex = 2
        '
        'cmbScope
        '
        Me.cmbScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScope.Location = New System.Drawing.Point(60, 5)
        Me.cmbScope.Name = "cmbScope"
        Me.cmbScope.Size = New System.Drawing.Size(244, 21)
        Me.cmbScope.TabIndex = 1
        '
        'lblScope
        '
        Me.lblScope.AutoSize = True
        Me.lblScope.Location = New System.Drawing.Point(4, 7)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(39, 16)
        Me.lblScope.TabIndex = 0
        Me.lblScope.Text = "Scope:"
        '
        'pnlURLs
        '
        Me.pnlURLs.Controls.Add(Me.cmdClearAll)
        Me.pnlURLs.Controls.Add(Me.cmdSelectAll)
        Me.pnlURLs.Controls.Add(Me.tvApplyTo)
        Me.pnlURLs.Controls.Add(Me.lblApplyTo)
        Me.pnlURLs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlURLs.Location = New System.Drawing.Point(0, 64)
        Me.pnlURLs.Name = "pnlURLs"
        Me.pnlURLs.Size = New System.Drawing.Size(404, 136)
        Me.pnlURLs.TabIndex = 3
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(138, 109)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.TabIndex = 7
        Me.cmdClearAll.Text = "C&lear All"
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Location = New System.Drawing.Point(60, 109)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.TabIndex = 6
        Me.cmdSelectAll.Text = "Select &All"
        '
        'tvApplyTo
        '
        Me.tvApplyTo.CheckBoxes = True
        Me.tvApplyTo.ImageIndex = -1
        Me.tvApplyTo.Location = New System.Drawing.Point(60, 6)
        Me.tvApplyTo.Name = "tvApplyTo"
        Me.tvApplyTo.SelectedImageIndex = -1
        Me.tvApplyTo.ShowLines = False
        Me.tvApplyTo.ShowPlusMinus = False
        Me.tvApplyTo.ShowRootLines = False
        Me.tvApplyTo.Size = New System.Drawing.Size(338, 96)
        Me.tvApplyTo.TabIndex = 1
        '
        'lblApplyTo
        '
        Me.lblApplyTo.AutoSize = True
        Me.lblApplyTo.Location = New System.Drawing.Point(4, 6)
        Me.lblApplyTo.Name = "lblApplyTo"
        Me.lblApplyTo.Size = New System.Drawing.Size(52, 16)
        Me.lblApplyTo.TabIndex = 0
        Me.lblApplyTo.Text = "Apply To:"
        '
        'frmChangeScope
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(404, 237)
        Me.Controls.Add(Me.pnlURLs)
        Me.Controls.Add(Me.pnlScope)
        Me.Controls.Add(Me.pnlCommandButtons)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeScope"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Scope"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlCommandButtons.ResumeLayout(False)
        Me.pnlScope.ResumeLayout(False)
        Me.pnlURLs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
