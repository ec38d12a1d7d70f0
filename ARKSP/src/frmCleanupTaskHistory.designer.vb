<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCleanupTaskHistory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlInputs As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCleanup As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkRuns As System.Windows.Forms.CheckBox
    Friend WithEvents chkDays As System.Windows.Forms.CheckBox
    Friend WithEvents txtRuns As System.Windows.Forms.TextBox
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents lblRuns As System.Windows.Forms.Label
    Friend WithEvents lbldays As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents CleanupProgress As System.Windows.Forms.ProgressBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlInputs = New System.Windows.Forms.Panel
        Me.CleanupProgress = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lbldays = New System.Windows.Forms.Label
        Me.lblRuns = New System.Windows.Forms.Label
        Me.txtDays = New System.Windows.Forms.TextBox
        Me.txtRuns = New System.Windows.Forms.TextBox
        Me.chkDays = New System.Windows.Forms.CheckBox
        Me.chkRuns = New System.Windows.Forms.CheckBox
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdCleanup = New System.Windows.Forms.Button
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.pnlDescription.SuspendLayout()
        Me.pnlInputs.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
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
        Me.pnlDescription.Size = New System.Drawing.Size(358, 44)
        Me.pnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 40)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(358, 4)
        Me.grpSep1.TabIndex = 2
        Me.grpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(0, 1)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(358, 39)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "This cleanup utility will clear task history and delete the task folder with the " & _
            "corresponding date and time stamp. Specify a value to maintain task history."
        '
        'pnlInputs
        '
        Me.pnlInputs.Controls.Add(Me.CleanupProgress)
        Me.pnlInputs.Controls.Add(Me.lblStatus)
        Me.pnlInputs.Controls.Add(Me.lbldays)
        Me.pnlInputs.Controls.Add(Me.lblRuns)
        Me.pnlInputs.Controls.Add(Me.txtDays)
        Me.pnlInputs.Controls.Add(Me.txtRuns)
        Me.pnlInputs.Controls.Add(Me.chkDays)
        Me.pnlInputs.Controls.Add(Me.chkRuns)
        Me.pnlInputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInputs.Location = New System.Drawing.Point(0, 44)
        Me.pnlInputs.Name = "pnlInputs"
        Me.pnlInputs.Size = New System.Drawing.Size(358, 157)
        Me.pnlInputs.TabIndex = 1
        '
        'CleanupProgress
        '
        Me.CleanupProgress.Location = New System.Drawing.Point(8, 92)
        Me.CleanupProgress.Name = "CleanupProgress"
        Me.CleanupProgress.Size = New System.Drawing.Size(338, 21)
        Me.CleanupProgress.TabIndex = 7
        Me.CleanupProgress.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(13, 62)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(326, 22)
        Me.lblStatus.TabIndex = 6
        '
        'lbldays
        '
        Me.lbldays.AutoSize = True
        Me.lbldays.Location = New System.Drawing.Point(209, 38)
        Me.lbldays.Name = "lbldays"
        Me.lbldays.Size = New System.Drawing.Size(52, 16)
        Me.lbldays.TabIndex = 5
        Me.lbldays.Text = "days only"
        '
        'lblRuns
        '
        Me.lblRuns.AutoSize = True
        Me.lblRuns.Location = New System.Drawing.Point(209, 9)
        Me.lblRuns.Name = "lblRuns"
        Me.lblRuns.Size = New System.Drawing.Size(50, 16)
        Me.lblRuns.TabIndex = 4
        Me.lblRuns.Text = "runs only"
        '
        'txtDays
        '
        Me.txtDays.Location = New System.Drawing.Point(161, 36)
        Me.txtDays.Name = "txtDays"
        Me.txtDays.Size = New System.Drawing.Size(44, 20)
        Me.txtDays.TabIndex = 3
        Me.txtDays.Text = "30"
        '
        'txtRuns
        '
        Me.txtRuns.Location = New System.Drawing.Point(161, 7)
        Me.txtRuns.Name = "txtRuns"
        Me.txtRuns.Size = New System.Drawing.Size(44, 20)
        Me.txtRuns.TabIndex = 2
        Me.txtRuns.Text = "30"
        '
        'chkDays
        '
        Me.chkDays.Checked = True
        Me.chkDays.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDays.Location = New System.Drawing.Point(10, 35)
        Me.chkDays.Name = "chkDays"
        Me.chkDays.Size = New System.Drawing.Size(162, 23)
        Me.chkDays.TabIndex = 1
        Me.chkDays.Text = "&Retain task history for last"
        '
        'chkRuns
        '
        Me.chkRuns.Checked = True
        Me.chkRuns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRuns.Location = New System.Drawing.Point(10, 6)
        Me.chkRuns.Name = "chkRuns"
        Me.chkRuns.Size = New System.Drawing.Size(162, 22)
        Me.chkRuns.TabIndex = 0
        Me.chkRuns.Text = "&Retain task history for last"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdClose)
        Me.pnlButtons.Controls.Add(Me.cmdCleanup)
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 162)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(358, 39)
        Me.pnlButtons.TabIndex = 2
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(276, 11)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Close"
        '
        'cmdCleanup
        '
        Me.cmdCleanup.Location = New System.Drawing.Point(198, 11)
        Me.cmdCleanup.Name = "cmdCleanup"
        Me.cmdCleanup.TabIndex = 4
        Me.cmdCleanup.Text = "&Cleanup"
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(358, 4)
        Me.grpSep2.TabIndex = 3
        Me.grpSep2.TabStop = False
        '
        'frmCleanupTaskHistory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(358, 201)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlInputs)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCleanupTaskHistory"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cleanup History"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlInputs.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
