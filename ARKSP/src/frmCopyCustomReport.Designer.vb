<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyCustomReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents cmdOk As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents lblcopy As System.Windows.Forms.Label
    Private WithEvents lblSaveAs As System.Windows.Forms.Label
    Friend WithEvents txtCopy As System.Windows.Forms.TextBox
    Private WithEvents txtSaveAs As System.Windows.Forms.TextBox
    Private WithEvents lblDescription As System.Windows.Forms.Label
    Private WithEvents txtDescription As System.Windows.Forms.TextBox
    Private WithEvents LblTitle As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblcopy = New System.Windows.Forms.Label
        Me.lblSaveAs = New System.Windows.Forms.Label
        Me.txtCopy = New System.Windows.Forms.TextBox
        Me.txtSaveAs = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.LblTitle = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.cmdOk.Location = New System.Drawing.Point(239, 122)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(67, 23)
        Me.cmdOk.TabIndex = 7
        Me.cmdOk.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(307, 122)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(69, 23)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Cancel"
        '
        'lblcopy
        '
        Me.lblcopy.Location = New System.Drawing.Point(5, 26)
        Me.lblcopy.Name = "lblcopy"
        Me.lblcopy.Size = New System.Drawing.Size(37, 15)
        Me.lblcopy.TabIndex = 9
        Me.lblcopy.Text = "Copy: "
        '
        'lblSaveAs
        '
        Me.lblSaveAs.Location = New System.Drawing.Point(5, 50)
        Me.lblSaveAs.Name = "lblSaveAs"
        Me.lblSaveAs.Size = New System.Drawing.Size(52, 15)
        Me.lblSaveAs.TabIndex = 2
        Me.lblSaveAs.Text = "Save &As: "
        '
        'txtCopy
        '
        Me.txtCopy.Location = New System.Drawing.Point(67, 27)
        Me.txtCopy.Name = "txtCopy"
        Me.txtCopy.ReadOnly = True
        Me.txtCopy.Size = New System.Drawing.Size(308, 20)
        Me.txtCopy.TabIndex = 10
        Me.txtCopy.Text = ""
        '
        'txtSaveAs
        '
        Me.txtSaveAs.Location = New System.Drawing.Point(67, 50)
        Me.txtSaveAs.MaxLength = 50
        Me.txtSaveAs.Name = "txtSaveAs"
        Me.txtSaveAs.Size = New System.Drawing.Size(308, 20)
        Me.txtSaveAs.TabIndex = 3
        Me.txtSaveAs.Text = ""
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(5, 73)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(67, 15)
        Me.lblDescription.TabIndex = 4
        Me.lblDescription.Text = "&Description: "
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(67, 73)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(308, 39)
        Me.txtDescription.TabIndex = 5
        Me.txtDescription.Text = ""
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.LblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblTitle.Location = New System.Drawing.Point(0, 0)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(381, 18)
        Me.LblTitle.TabIndex = 0
        Me.LblTitle.Text = "Enter a new name and description (optional) for the report to be created."
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep1.Location = New System.Drawing.Point(0, 18)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(381, 2)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(0, 116)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(381, 2)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'frmCopyCustomReport
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(379, 147)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Sep1)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.txtSaveAs)
        Me.Controls.Add(Me.txtCopy)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblSaveAs)
        Me.Controls.Add(Me.lblcopy)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.DockPadding.Bottom = 27
        Me.DockPadding.Right = -2
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopyCustomReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Report"
        Me.ResumeLayout(False)

    End Sub

End Class
