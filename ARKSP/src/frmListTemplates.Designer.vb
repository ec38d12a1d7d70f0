<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListTemplates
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
  Friend WithEvents pnlListBox As System.Windows.Forms.Panel
  Friend WithEvents pnlButtons As System.Windows.Forms.Panel
  Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
  Friend WithEvents cmdOK As System.Windows.Forms.Button
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
  Friend WithEvents lstListTemplates As System.Windows.Forms.ListBox
  Friend WithEvents pnlDescription As System.Windows.Forms.Panel
  Friend WithEvents lblDescription As System.Windows.Forms.Label
  Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.pnlListBox = New System.Windows.Forms.Panel
    Me.lstListTemplates = New System.Windows.Forms.ListBox
    Me.pnlButtons = New System.Windows.Forms.Panel
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdOK = New System.Windows.Forms.Button
    Me.grpSep1 = New System.Windows.Forms.GroupBox
    Me.pnlDescription = New System.Windows.Forms.Panel
    Me.grpSep2 = New System.Windows.Forms.GroupBox
    Me.lblDescription = New System.Windows.Forms.Label
    Me.pnlListBox.SuspendLayout()
    Me.pnlButtons.SuspendLayout()
    Me.pnlDescription.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlListBox
    '
    Me.pnlListBox.Controls.Add(Me.lstListTemplates)
    Me.pnlListBox.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlListBox.Location = New System.Drawing.Point(0, 26)
    Me.pnlListBox.Name = "pnlListBox"
    Me.pnlListBox.Size = New System.Drawing.Size(332, 213)
    Me.pnlListBox.TabIndex = 0
    '
    'lstListTemplates
    '
    Me.lstListTemplates.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lstListTemplates.Location = New System.Drawing.Point(0, 0)
    Me.lstListTemplates.Name = "lstListTemplates"
    Me.lstListTemplates.Size = New System.Drawing.Size(332, 212)
    Me.lstListTemplates.TabIndex = 0
    '
    'pnlButtons
    '
    Me.pnlButtons.Controls.Add(Me.cmdCancel)
    Me.pnlButtons.Controls.Add(Me.cmdOK)
    Me.pnlButtons.Controls.Add(Me.grpSep1)
    Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlButtons.Location = New System.Drawing.Point(0, 239)
    Me.pnlButtons.Name = "pnlButtons"
    Me.pnlButtons.Size = New System.Drawing.Size(332, 38)
    Me.pnlButtons.TabIndex = 1
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Location = New System.Drawing.Point(253, 9)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.TabIndex = 2
    Me.cmdCancel.Text = "Cancel"
    '
    'cmdOK
    '
    Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.cmdOK.Location = New System.Drawing.Point(174, 10)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.TabIndex = 1
    Me.cmdOK.Text = "&OK"
    '
    'grpSep1
    '
    Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
    Me.grpSep1.Location = New System.Drawing.Point(0, 0)
    Me.grpSep1.Name = "grpSep1"
    Me.grpSep1.Size = New System.Drawing.Size(332, 4)
    Me.grpSep1.TabIndex = 0
    Me.grpSep1.TabStop = False
    Me.grpSep1.Text = "GroupBox1"
    '
    'pnlDescription
    '
    Me.pnlDescription.Controls.Add(Me.grpSep2)
    Me.pnlDescription.Controls.Add(Me.lblDescription)
    Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
    Me.pnlDescription.Name = "pnlDescription"
    Me.pnlDescription.Size = New System.Drawing.Size(332, 26)
    Me.pnlDescription.TabIndex = 2
    '
    'grpSep2
    '
    Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.grpSep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpSep2.Location = New System.Drawing.Point(0, 22)
    Me.grpSep2.Name = "grpSep2"
    Me.grpSep2.Size = New System.Drawing.Size(332, 4)
    Me.grpSep2.TabIndex = 2
    Me.grpSep2.TabStop = False
    Me.grpSep2.Text = "GroupBox1"
    '
    'lblDescription
    '
    Me.lblDescription.Location = New System.Drawing.Point(4, 6)
    Me.lblDescription.Name = "lblDescription"
    Me.lblDescription.Size = New System.Drawing.Size(329, 26)
    Me.lblDescription.TabIndex = 1
    Me.lblDescription.Text = "Select a template for which you want to collect report. Click 'OK'."
    '
    'frmListTemplates
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(332, 277)
    Me.Controls.Add(Me.pnlListBox)
    Me.Controls.Add(Me.pnlDescription)
    Me.Controls.Add(Me.pnlButtons)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmListTemplates"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "List Templates"
    Me.pnlListBox.ResumeLayout(False)
    Me.pnlButtons.ResumeLayout(False)
    Me.pnlDescription.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
