Partial Class frmPublish
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtExportFileName As System.Windows.Forms.TextBox
    Friend WithEvents txtExportTo As System.Windows.Forms.TextBox
    Friend WithEvents PnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdPublish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileAlreadyExists As System.Windows.Forms.Label
    Friend WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateNewVersion As System.Windows.Forms.RadioButton
    Friend WithEvents optDontOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents lblLibraryonly As System.Windows.Forms.Label
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents cmbFileType As System.Windows.Forms.ComboBox
    Friend WithEvents lblPublishFileName As System.Windows.Forms.Label
    Friend WithEvents lblPublishTo As System.Windows.Forms.Label
    Friend WithEvents lblFiletype As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtExportFileName = New System.Windows.Forms.TextBox
        Me.lblPublishFileName = New System.Windows.Forms.Label
        Me.lblPublishTo = New System.Windows.Forms.Label
        Me.txtExportTo = New System.Windows.Forms.TextBox
        Me.PnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdPublish = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblFileAlreadyExists = New System.Windows.Forms.Label
        Me.optOverwrite = New System.Windows.Forms.RadioButton
        Me.optCreateNewVersion = New System.Windows.Forms.RadioButton
        Me.optDontOverwrite = New System.Windows.Forms.RadioButton
        Me.lblLibraryonly = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.lblTableName = New System.Windows.Forms.Label
        Me.lblFiletype = New System.Windows.Forms.Label
        Me.cmbFileType = New System.Windows.Forms.ComboBox
        Me.PnlDescription.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtExportFileName
        '
        Me.txtExportFileName.Location = New System.Drawing.Point(97, 37)
        Me.txtExportFileName.Name = "txtExportFileName"
        Me.txtExportFileName.Size = New System.Drawing.Size(311, 20)
        Me.txtExportFileName.TabIndex = 2
        Me.txtExportFileName.Text = ""
        '
        'lblPublishFileName
        '
        Me.lblPublishFileName.AutoSize = True
        Me.lblPublishFileName.Location = New System.Drawing.Point(3, 37)
        Me.lblPublishFileName.Name = "lblPublishFileName"
        Me.lblPublishFileName.Size = New System.Drawing.Size(94, 16)
        Me.lblPublishFileName.TabIndex = 1
        Me.lblPublishFileName.Text = "Publish &file name:"
        '
        'lblPublishTo
        '
        Me.lblPublishTo.AutoSize = True
        Me.lblPublishTo.Location = New System.Drawing.Point(3, 61)
        Me.lblPublishTo.Name = "lblPublishTo"
        Me.lblPublishTo.Size = New System.Drawing.Size(57, 16)
        Me.lblPublishTo.TabIndex = 3
        Me.lblPublishTo.Text = "Publish &to:"
        '
        'txtExportTo
        '
        Me.txtExportTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtExportTo.Location = New System.Drawing.Point(97, 61)
        Me.txtExportTo.Name = "txtExportTo"
        Me.txtExportTo.Size = New System.Drawing.Size(284, 20)
        Me.txtExportTo.TabIndex = 4
        Me.txtExportTo.Text = ""
        '
        'PnlDescription
        '
        Me.PnlDescription.BackColor = System.Drawing.Color.White
        Me.PnlDescription.Controls.Add(Me.grpSep1)
        Me.PnlDescription.Controls.Add(Me.GroupBox1)
        Me.PnlDescription.Controls.Add(Me.lblDescription)
        Me.PnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.PnlDescription.Name = "PnlDescription"
        Me.PnlDescription.Size = New System.Drawing.Size(412, 32)
        Me.PnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 29)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(412, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(106, -33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(800, 17)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(4, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(404, 26)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Specify a file name and a library URL to publish this report. Click '...' button " & _
            "to specify the library URL"
        '
        'cmdPublish
        '
        Me.cmdPublish.Location = New System.Drawing.Point(257, 7)
        Me.cmdPublish.Name = "cmdPublish"
        Me.cmdPublish.TabIndex = 1
        Me.cmdPublish.Text = "&Publish"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(334, 7)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Cancel"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.Location = New System.Drawing.Point(384, 60)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(26, 22)
        Me.cmdBrowse.TabIndex = 5
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.GroupBox2)
        Me.pnlButtons.Controls.Add(Me.cmdPublish)
        Me.pnlButtons.Controls.Add(Me.cmdClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 189)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(412, 32)
        Me.pnlButtons.TabIndex = 15
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(412, 3)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'lblFileAlreadyExists
        '
        Me.lblFileAlreadyExists.AutoSize = True
        Me.lblFileAlreadyExists.Location = New System.Drawing.Point(3, 150)
        Me.lblFileAlreadyExists.Name = "lblFileAlreadyExists"
        Me.lblFileAlreadyExists.Size = New System.Drawing.Size(122, 16)
        Me.lblFileAlreadyExists.TabIndex = 11
        Me.lblFileAlreadyExists.Text = "If the file already exists:"
        '
        'optOverwrite
        '
        Me.optOverwrite.Location = New System.Drawing.Point(153, 170)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.Size = New System.Drawing.Size(94, 16)
        Me.optOverwrite.TabIndex = 13
        Me.optOverwrite.Text = "O&verwrite file"
        '
        'optCreateNewVersion
        '
        Me.optCreateNewVersion.Location = New System.Drawing.Point(262, 170)
        Me.optCreateNewVersion.Name = "optCreateNewVersion"
        Me.optCreateNewVersion.Size = New System.Drawing.Size(132, 17)
        Me.optCreateNewVersion.TabIndex = 14
        Me.optCreateNewVersion.Text = "Create a &new version"
        '
        'optDontOverwrite
        '
        Me.optDontOverwrite.Checked = True
        Me.optDontOverwrite.Location = New System.Drawing.Point(40, 170)
        Me.optDontOverwrite.Name = "optDontOverwrite"
        Me.optDontOverwrite.Size = New System.Drawing.Size(104, 16)
        Me.optDontOverwrite.TabIndex = 12
        Me.optDontOverwrite.TabStop = True
        Me.optDontOverwrite.Text = "&Don't overwrite"
        '
        'lblLibraryonly
        '
        Me.lblLibraryonly.AutoSize = True
        Me.lblLibraryonly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLibraryonly.Location = New System.Drawing.Point(98, 82)
        Me.lblLibraryonly.Name = "lblLibraryonly"
        Me.lblLibraryonly.Size = New System.Drawing.Size(261, 16)
        Me.lblLibraryonly.TabIndex = 6
        Me.lblLibraryonly.Text = "(e.g. http://server.example:9000/Shared Documents/Folder1)"
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(97, 124)
        Me.txtTableName.MaxLength = 60
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(284, 20)
        Me.txtTableName.TabIndex = 10
        Me.txtTableName.Text = ""
        '
        'lblTableName
        '
        Me.lblTableName.AutoSize = True
        Me.lblTableName.Location = New System.Drawing.Point(3, 124)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(70, 16)
        Me.lblTableName.TabIndex = 9
        Me.lblTableName.Text = "Ta&ble name: "
        '
        'lblFiletype
        '
        Me.lblFiletype.AutoSize = True
        Me.lblFiletype.Location = New System.Drawing.Point(3, 101)
        Me.lblFiletype.Name = "lblFiletype"
        Me.lblFiletype.Size = New System.Drawing.Size(72, 16)
        Me.lblFiletype.TabIndex = 7
        Me.lblFiletype.Text = "Publish typ&e: "
        '
        'cmbFileType
        '
        Me.cmbFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileType.Items.AddRange(New Object() {"HTML", "XML", "CSV", "MDB"})
        Me.cmbFileType.Location = New System.Drawing.Point(97, 99)
        Me.cmbFileType.Name = "cmbFileType"
        Me.cmbFileType.Size = New System.Drawing.Size(96, 21)
        Me.cmbFileType.TabIndex = 8
        '
        'frmPublish
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(412, 221)
        Me.Controls.Add(Me.txtTableName)
        Me.Controls.Add(Me.lblTableName)
        Me.Controls.Add(Me.lblFiletype)
        Me.Controls.Add(Me.cmbFileType)
        Me.Controls.Add(Me.lblLibraryonly)
        Me.Controls.Add(Me.lblFileAlreadyExists)
        Me.Controls.Add(Me.txtExportTo)
        Me.Controls.Add(Me.lblPublishTo)
        Me.Controls.Add(Me.lblPublishFileName)
        Me.Controls.Add(Me.txtExportFileName)
        Me.Controls.Add(Me.optDontOverwrite)
        Me.Controls.Add(Me.optCreateNewVersion)
        Me.Controls.Add(Me.optOverwrite)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.PnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPublish"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish"
        Me.PnlDescription.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
