<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyTask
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
    Friend WithEvents lblCopyTaskName As System.Windows.Forms.Label
    Friend WithEvents lblSaveAs As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtSaveAs As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents txtCopyTask As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PanTitle As System.Windows.Forms.Panel
    Friend WithEvents LblTitle As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCopyTaskName = New System.Windows.Forms.Label
        Me.lblSaveAs = New System.Windows.Forms.Label
        Me.txtSaveAs = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRunAs = New System.Windows.Forms.TextBox
        Me.txtCopyTask = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtpassword = New System.Windows.Forms.TextBox
        Me.PanTitle = New System.Windows.Forms.Panel
        Me.LblTitle = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.PanTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCopyTaskName
        '
        Me.lblCopyTaskName.AutoSize = True
        Me.lblCopyTaskName.Location = New System.Drawing.Point(7, 41)
        Me.lblCopyTaskName.Name = "lblCopyTaskName"
        Me.lblCopyTaskName.Size = New System.Drawing.Size(37, 16)
        Me.lblCopyTaskName.TabIndex = 11
        Me.lblCopyTaskName.Text = "Cop&y :"
        '
        'lblSaveAs
        '
        Me.lblSaveAs.AutoSize = True
        Me.lblSaveAs.Location = New System.Drawing.Point(6, 64)
        Me.lblSaveAs.Name = "lblSaveAs"
        Me.lblSaveAs.Size = New System.Drawing.Size(52, 16)
        Me.lblSaveAs.TabIndex = 2
        Me.lblSaveAs.Text = "Save &As :"
        '
        'txtSaveAs
        '
        Me.txtSaveAs.Location = New System.Drawing.Point(64, 62)
        Me.txtSaveAs.MaxLength = 100
        Me.txtSaveAs.Name = "txtSaveAs"
        Me.txtSaveAs.Size = New System.Drawing.Size(262, 20)
        Me.txtSaveAs.TabIndex = 3
        Me.txtSaveAs.Text = ""
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(192, 137)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(67, 23)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = " &OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(260, 137)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(67, 23)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = " &Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "&Run As :"
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(63, 85)
        Me.txtRunAs.MaxLength = 50
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.Size = New System.Drawing.Size(262, 20)
        Me.txtRunAs.TabIndex = 5
        Me.txtRunAs.Text = ""
        '
        'txtCopyTask
        '
        Me.txtCopyTask.Location = New System.Drawing.Point(64, 39)
        Me.txtCopyTask.MaxLength = 50
        Me.txtCopyTask.Name = "txtCopyTask"
        Me.txtCopyTask.ReadOnly = True
        Me.txtCopyTask.Size = New System.Drawing.Size(262, 20)
        Me.txtCopyTask.TabIndex = 12
        Me.txtCopyTask.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "&Password :"
        '
        'txtpassword
        '
        Me.txtpassword.Location = New System.Drawing.Point(63, 108)
        Me.txtpassword.MaxLength = 50
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(262, 20)
        Me.txtpassword.TabIndex = 7
        Me.txtpassword.Text = ""
        '
        'PanTitle
        '
        Me.PanTitle.BackColor = System.Drawing.Color.White
        Me.PanTitle.Controls.Add(Me.LblTitle)
        Me.PanTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanTitle.Location = New System.Drawing.Point(0, 0)
        Me.PanTitle.Name = "PanTitle"
        Me.PanTitle.Size = New System.Drawing.Size(330, 33)
        Me.PanTitle.TabIndex = 0
        '
        'LblTitle
        '
        Me.LblTitle.Location = New System.Drawing.Point(4, 2)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(322, 28)
        Me.LblTitle.TabIndex = 0
        Me.LblTitle.Text = "Enter a new name for the task to be created and also the password for the corres" & _
        "ponding user."
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(1, 132)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(335, 2)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Sep1
        '
        Me.Sep1.Location = New System.Drawing.Point(-3, 34)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(335, 3)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        '
        'frmCopyTask
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(330, 163)
        Me.Controls.Add(Me.Sep1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PanTitle)
        Me.Controls.Add(Me.txtpassword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCopyTask)
        Me.Controls.Add(Me.txtRunAs)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSaveAs)
        Me.Controls.Add(Me.lblSaveAs)
        Me.Controls.Add(Me.lblCopyTaskName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopyTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Task"
        Me.PanTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
End Class
