<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorMessage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmErrorMessage))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblErrorMsg = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.chkOption = New System.Windows.Forms.CheckBox
        Me.lblError = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(208, 99)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&View"
        '
        'lblErrorMsg
        '
        Me.lblErrorMsg.Location = New System.Drawing.Point(66, 6)
        Me.lblErrorMsg.Name = "lblErrorMsg"
        Me.lblErrorMsg.Size = New System.Drawing.Size(407, 16)
        Me.lblErrorMsg.TabIndex = 1
        Me.lblErrorMsg.Text = "Some errors occured while generating the report information. "
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(18, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(34, 38)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'chkOption
        '
        Me.chkOption.Location = New System.Drawing.Point(66, 55)
        Me.chkOption.Name = "chkOption"
        Me.chkOption.Size = New System.Drawing.Size(195, 16)
        Me.chkOption.TabIndex = 3
        Me.chkOption.Text = "&Do not show this message again"
        '
        'lblError
        '
        Me.lblError.Location = New System.Drawing.Point(66, 24)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(396, 29)
        Me.lblError.TabIndex = 4
        Me.lblError.Text = "Click 'View' to show the errors or click 'Error' button in the status bar to vie" & _
            "w the errors in future."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(66, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(432, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Note: To turn on/off this message, press F2 or click 'Show Error Alert' in Tools " & _
            "menu."
        '
        'frmErrorMessage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 125)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.chkOption)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblErrorMsg)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ARKSP Error"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkOption As System.Windows.Forms.CheckBox
    Friend WithEvents lblErrorMsg As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
