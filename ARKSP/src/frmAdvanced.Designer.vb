Partial Public Class frmAdvanced
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.FrameRepeatTask = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.UpDownMinute = New System.Windows.Forms.NumericUpDown
        Me.UpDownHour = New System.Windows.Forms.NumericUpDown
        Me.UpDownEvery = New System.Windows.Forms.NumericUpDown
        Me.chkTask = New System.Windows.Forms.CheckBox
        Me.ChkRepeatTask = New System.Windows.Forms.CheckBox
        Me.cboEvery = New System.Windows.Forms.ComboBox
        Me.LblUntil = New System.Windows.Forms.Label
        Me.LblEvery = New System.Windows.Forms.Label
        Me.LblHours = New System.Windows.Forms.Label
        Me.LblMinutes = New System.Windows.Forms.Label
        Me.ChkEndDate = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.DtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.FrameRepeatTask.SuspendLayout()
        CType(Me.UpDownMinute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDownHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDownEvery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(265, 196)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Location = New System.Drawing.Point(188, 195)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(73, 24)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "OK"
        '
        'FrameRepeatTask
        '
        Me.FrameRepeatTask.Controls.Add(Me.Label1)
        Me.FrameRepeatTask.Controls.Add(Me.UpDownMinute)
        Me.FrameRepeatTask.Controls.Add(Me.UpDownHour)
        Me.FrameRepeatTask.Controls.Add(Me.UpDownEvery)
        Me.FrameRepeatTask.Controls.Add(Me.chkTask)
        Me.FrameRepeatTask.Controls.Add(Me.ChkRepeatTask)
        Me.FrameRepeatTask.Controls.Add(Me.cboEvery)
        Me.FrameRepeatTask.Controls.Add(Me.LblUntil)
        Me.FrameRepeatTask.Controls.Add(Me.LblEvery)
        Me.FrameRepeatTask.Controls.Add(Me.LblHours)
        Me.FrameRepeatTask.Controls.Add(Me.LblMinutes)
        Me.FrameRepeatTask.Location = New System.Drawing.Point(6, 60)
        Me.FrameRepeatTask.Name = "FrameRepeatTask"
        Me.FrameRepeatTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameRepeatTask.Size = New System.Drawing.Size(334, 129)
        Me.FrameRepeatTask.TabIndex = 4
        Me.FrameRepeatTask.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(55, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 14)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = " Duration:"
        '
        'UpDownMinute
        '
        Me.UpDownMinute.Location = New System.Drawing.Point(215, 62)
        Me.UpDownMinute.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.UpDownMinute.Name = "UpDownMinute"
        Me.UpDownMinute.Size = New System.Drawing.Size(48, 20)
        Me.UpDownMinute.TabIndex = 8
        Me.UpDownMinute.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'UpDownHour
        '
        Me.UpDownHour.Location = New System.Drawing.Point(111, 62)
        Me.UpDownHour.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.UpDownHour.Name = "UpDownHour"
        Me.UpDownHour.Size = New System.Drawing.Size(53, 20)
        Me.UpDownHour.TabIndex = 6
        Me.UpDownHour.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'UpDownEvery
        '
        Me.UpDownEvery.Location = New System.Drawing.Point(54, 25)
        Me.UpDownEvery.Name = "UpDownEvery"
        Me.UpDownEvery.Size = New System.Drawing.Size(48, 20)
        Me.UpDownEvery.TabIndex = 2
        Me.UpDownEvery.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTask
        '
        Me.chkTask.BackColor = System.Drawing.SystemColors.Control
        Me.chkTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTask.Enabled = False
        Me.chkTask.Location = New System.Drawing.Point(54, 94)
        Me.chkTask.Name = "chkTask"
        Me.chkTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTask.Size = New System.Drawing.Size(250, 17)
        Me.chkTask.TabIndex = 10
        Me.chkTask.Text = "If the task is &still running, stop it at this time."
        '
        'ChkRepeatTask
        '
        Me.ChkRepeatTask.BackColor = System.Drawing.SystemColors.Control
        Me.ChkRepeatTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkRepeatTask.Location = New System.Drawing.Point(9, 0)
        Me.ChkRepeatTask.Name = "ChkRepeatTask"
        Me.ChkRepeatTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkRepeatTask.Size = New System.Drawing.Size(87, 17)
        Me.ChkRepeatTask.TabIndex = 0
        Me.ChkRepeatTask.Text = "Re&peat task"
        '
        'cboEvery
        '
        Me.cboEvery.BackColor = System.Drawing.SystemColors.Window
        Me.cboEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboEvery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEvery.Enabled = False
        Me.cboEvery.Items.AddRange(New Object() {"Minutes", "Hours"})
        Me.cboEvery.Location = New System.Drawing.Point(108, 24)
        Me.cboEvery.Name = "cboEvery"
        Me.cboEvery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboEvery.Size = New System.Drawing.Size(97, 21)
        Me.cboEvery.TabIndex = 3
        '
        'LblUntil
        '
        Me.LblUntil.AutoSize = True
        Me.LblUntil.BackColor = System.Drawing.SystemColors.Control
        Me.LblUntil.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblUntil.Location = New System.Drawing.Point(14, 64)
        Me.LblUntil.Name = "LblUntil"
        Me.LblUntil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblUntil.Size = New System.Drawing.Size(36, 16)
        Me.LblUntil.TabIndex = 4
        Me.LblUntil.Text = "&Until : "
        '
        'LblEvery
        '
        Me.LblEvery.BackColor = System.Drawing.SystemColors.Control
        Me.LblEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblEvery.Enabled = False
        Me.LblEvery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblEvery.Location = New System.Drawing.Point(14, 27)
        Me.LblEvery.Name = "LblEvery"
        Me.LblEvery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblEvery.Size = New System.Drawing.Size(33, 17)
        Me.LblEvery.TabIndex = 1
        Me.LblEvery.Text = "E&very : "
        '
        'LblHours
        '
        Me.LblHours.BackColor = System.Drawing.SystemColors.Control
        Me.LblHours.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblHours.Enabled = False
        Me.LblHours.Location = New System.Drawing.Point(166, 64)
        Me.LblHours.Name = "LblHours"
        Me.LblHours.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblHours.Size = New System.Drawing.Size(42, 17)
        Me.LblHours.TabIndex = 7
        Me.LblHours.Text = "H&our(s)"
        '
        'LblMinutes
        '
        Me.LblMinutes.AutoSize = True
        Me.LblMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.LblMinutes.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblMinutes.Enabled = False
        Me.LblMinutes.Location = New System.Drawing.Point(267, 64)
        Me.LblMinutes.Name = "LblMinutes"
        Me.LblMinutes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblMinutes.Size = New System.Drawing.Size(51, 16)
        Me.LblMinutes.TabIndex = 9
        Me.LblMinutes.Text = "M&inute(s)"
        '
        'ChkEndDate
        '
        Me.ChkEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.ChkEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkEndDate.Location = New System.Drawing.Point(14, 32)
        Me.ChkEndDate.Name = "ChkEndDate"
        Me.ChkEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkEndDate.Size = New System.Drawing.Size(74, 17)
        Me.ChkEndDate.TabIndex = 2
        Me.ChkEndDate.Text = "&End Date"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Location = New System.Drawing.Point(30, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(66, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "St&art Date"
        '
        'DtpStartDate
        '
        Me.DtpStartDate.Location = New System.Drawing.Point(126, 8)
        Me.DtpStartDate.Name = "DtpStartDate"
        Me.DtpStartDate.Size = New System.Drawing.Size(185, 20)
        Me.DtpStartDate.TabIndex = 1
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(126, 32)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(185, 20)
        Me.dtpEndDate.TabIndex = 3
        '
        'frmAdvanced
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(343, 222)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.FrameRepeatTask)
        Me.Controls.Add(Me.ChkEndDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DtpStartDate)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvanced"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Schedule Options"
        Me.FrameRepeatTask.ResumeLayout(False)
        CType(Me.UpDownMinute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDownHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDownEvery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents chkTask As System.Windows.Forms.CheckBox
	Public WithEvents ChkRepeatTask As System.Windows.Forms.CheckBox
	Public WithEvents cboEvery As System.Windows.Forms.ComboBox
	Public WithEvents LblUntil As System.Windows.Forms.Label
	Public WithEvents LblEvery As System.Windows.Forms.Label
	Public WithEvents LblHours As System.Windows.Forms.Label
	Public WithEvents LblMinutes As System.Windows.Forms.Label
	Public WithEvents ChkEndDate As System.Windows.Forms.CheckBox
	Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents UpDownEvery As System.Windows.Forms.NumericUpDown
    Friend WithEvents UpDownHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents UpDownMinute As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents FrameRepeatTask As System.Windows.Forms.GroupBox
#End Region 
End Class
