<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPassword
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblPassword = New System.Windows.Forms.Label
		Me.lblcfmpassword = New System.Windows.Forms.Label
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.Txtcfmpassword = New System.Windows.Forms.TextBox
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lblPassword
		'
		Me.lblPassword.AutoSize = True
		Me.lblPassword.Location = New System.Drawing.Point(15, 17)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(60, 16)
		Me.lblPassword.TabIndex = 0
		Me.lblPassword.Text = "Password :"
		'
		'lblcfmpassword
		'
		Me.lblcfmpassword.AutoSize = True
		Me.lblcfmpassword.Location = New System.Drawing.Point(14, 39)
		Me.lblcfmpassword.Name = "lblcfmpassword"
		Me.lblcfmpassword.Size = New System.Drawing.Size(103, 16)
		Me.lblcfmpassword.TabIndex = 1
		Me.lblcfmpassword.Text = "Confirm Password :"
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(118, 13)
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(206, 20)
		Me.txtPassword.TabIndex = 2
		Me.txtPassword.Text = ""
		'
		'Txtcfmpassword
		'
		Me.Txtcfmpassword.Location = New System.Drawing.Point(118, 35)
		Me.Txtcfmpassword.Name = "Txtcfmpassword"
		Me.Txtcfmpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.Txtcfmpassword.Size = New System.Drawing.Size(206, 20)
		Me.Txtcfmpassword.TabIndex = 3
		Me.Txtcfmpassword.Text = ""
		'
		'cmdOk
		'
		Me.cmdOk.Location = New System.Drawing.Point(170, 67)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.TabIndex = 4
		Me.cmdOk.Text = "&OK"
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(248, 67)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = " &Cancel"
		'
		'frmPassword
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(336, 96)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.Txtcfmpassword)
		Me.Controls.Add(Me.txtPassword)
		Me.Controls.Add(Me.lblcfmpassword)
		Me.Controls.Add(Me.lblPassword)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPassword"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Set Password"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lblPassword As System.Windows.Forms.Label
	Friend WithEvents lblcfmpassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Txtcfmpassword As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
#End Region 
End Class
