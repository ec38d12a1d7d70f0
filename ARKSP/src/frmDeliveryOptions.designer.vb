<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeliveryOptions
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents DeliveryOptionsContainer As System.Windows.Forms.TabControl
    Friend WithEvents ExportSettingsPage As System.Windows.Forms.TabPage
    Friend WithEvents PrintSettingsPage As System.Windows.Forms.TabPage
    Friend WithEvents FileOptionsPage As System.Windows.Forms.TabPage
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents PublishSettingsPage As System.Windows.Forms.TabPage
    Friend WithEvents chkExport As System.Windows.Forms.CheckBox
    Friend WithEvents lblExportPath As System.Windows.Forms.Label
    Friend WithEvents lblExportAs As System.Windows.Forms.Label
    Friend WithEvents txtExportPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowsePath As System.Windows.Forms.Button
    Friend WithEvents optHTML As System.Windows.Forms.RadioButton
    Friend WithEvents optXML As System.Windows.Forms.RadioButton
    Friend WithEvents optCSV As System.Windows.Forms.RadioButton
    Friend WithEvents optMDB As System.Windows.Forms.RadioButton
    Friend WithEvents chkPublish As System.Windows.Forms.CheckBox
    Friend WithEvents lblPublishURL As System.Windows.Forms.Label
    Friend WithEvents txtPublishURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseURL As System.Windows.Forms.Button
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents optDontoverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents optCreatenewversion As System.Windows.Forms.RadioButton
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinterName As System.Windows.Forms.Label
    Friend WithEvents cmdApplyTo As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblCreate As System.Windows.Forms.Label
    Friend WithEvents lblFilenamemasking As System.Windows.Forms.Label
    Friend WithEvents optSeperate As System.Windows.Forms.RadioButton
    Friend WithEvents optSingle As System.Windows.Forms.RadioButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lstTempRepURL As System.Windows.Forms.ListView
    Friend WithEvents cmbFileNames As System.Windows.Forms.ComboBox
    Friend WithEvents lblSingleEx As System.Windows.Forms.Label
    Friend WithEvents lblSeperateEx As System.Windows.Forms.Label
    Friend WithEvents lblPublishAs As System.Windows.Forms.Label
    Friend WithEvents optHTMLPublish As System.Windows.Forms.RadioButton
    Friend WithEvents optCSVPublish As System.Windows.Forms.RadioButton
    Friend WithEvents optXMLPublish As System.Windows.Forms.RadioButton
    Friend WithEvents optMDBPublish As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOptionButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlFile As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.DeliveryOptionsContainer = New System.Windows.Forms.TabControl
        Me.ExportSettingsPage = New System.Windows.Forms.TabPage
        Me.lstTempRepURL = New System.Windows.Forms.ListView
        Me.optMDB = New System.Windows.Forms.RadioButton
        Me.optCSV = New System.Windows.Forms.RadioButton
        Me.optXML = New System.Windows.Forms.RadioButton
        Me.optHTML = New System.Windows.Forms.RadioButton
        Me.cmdBrowsePath = New System.Windows.Forms.Button
        Me.txtExportPath = New System.Windows.Forms.TextBox
        Me.lblExportAs = New System.Windows.Forms.Label
        Me.lblExportPath = New System.Windows.Forms.Label
        Me.chkExport = New System.Windows.Forms.CheckBox
        Me.PublishSettingsPage = New System.Windows.Forms.TabPage
        Me.pnlFile = New System.Windows.Forms.Panel
        Me.optOverwrite = New System.Windows.Forms.RadioButton
        Me.optDontoverwrite = New System.Windows.Forms.RadioButton
        Me.lblQuestion = New System.Windows.Forms.Label
        Me.optCreatenewversion = New System.Windows.Forms.RadioButton
        Me.pnlOptionButtons = New System.Windows.Forms.Panel
        Me.optHTMLPublish = New System.Windows.Forms.RadioButton
        Me.optXMLPublish = New System.Windows.Forms.RadioButton
        Me.lblPublishAs = New System.Windows.Forms.Label
        Me.optCSVPublish = New System.Windows.Forms.RadioButton
        Me.optMDBPublish = New System.Windows.Forms.RadioButton
        Me.cmdBrowseURL = New System.Windows.Forms.Button
        Me.txtPublishURL = New System.Windows.Forms.TextBox
        Me.lblPublishURL = New System.Windows.Forms.Label
        Me.chkPublish = New System.Windows.Forms.CheckBox
        Me.PrintSettingsPage = New System.Windows.Forms.TabPage
        Me.cmbPrinter = New System.Windows.Forms.ComboBox
        Me.lblPrinterName = New System.Windows.Forms.Label
        Me.chkPrint = New System.Windows.Forms.CheckBox
        Me.FileOptionsPage = New System.Windows.Forms.TabPage
        Me.lblSeperateEx = New System.Windows.Forms.Label
        Me.lblSingleEx = New System.Windows.Forms.Label
        Me.cmbFileNames = New System.Windows.Forms.ComboBox
        Me.lblFilenamemasking = New System.Windows.Forms.Label
        Me.lblCreate = New System.Windows.Forms.Label
        Me.optSeperate = New System.Windows.Forms.RadioButton
        Me.optSingle = New System.Windows.Forms.RadioButton
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdApplyTo = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlDescription.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.DeliveryOptionsContainer.SuspendLayout()
        Me.ExportSettingsPage.SuspendLayout()
        Me.PublishSettingsPage.SuspendLayout()
        Me.pnlFile.SuspendLayout()
        Me.pnlOptionButtons.SuspendLayout()
        Me.PrintSettingsPage.SuspendLayout()
        Me.FileOptionsPage.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.Controls.Add(Me.grpSep1)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(480, 32)
        Me.pnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 29)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(480, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        Me.grpSep1.Text = "GroupBox1"
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(480, 41)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Specify delivery options - Export report to a file, Publish to a sharepoint library and Print"
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.DeliveryOptionsContainer)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOptions.Location = New System.Drawing.Point(0, 32)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(480, 152)
        Me.pnlOptions.TabIndex = 2
        '
        'DeliveryOptionsContainer
        '
        Me.DeliveryOptionsContainer.Controls.Add(Me.ExportSettingsPage)
        Me.DeliveryOptionsContainer.Controls.Add(Me.PublishSettingsPage)
        Me.DeliveryOptionsContainer.Controls.Add(Me.PrintSettingsPage)
        Me.DeliveryOptionsContainer.Controls.Add(Me.FileOptionsPage)
        Me.DeliveryOptionsContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeliveryOptionsContainer.Location = New System.Drawing.Point(0, 0)
        Me.DeliveryOptionsContainer.Name = "DeliveryOptionsContainer"
        Me.DeliveryOptionsContainer.SelectedIndex = 0
        Me.DeliveryOptionsContainer.Size = New System.Drawing.Size(480, 152)
        Me.DeliveryOptionsContainer.TabIndex = 0
        '
        'ExportSettingsPage
        '
        Me.ExportSettingsPage.Controls.Add(Me.lstTempRepURL)
        Me.ExportSettingsPage.Controls.Add(Me.optMDB)
        Me.ExportSettingsPage.Controls.Add(Me.optCSV)
        Me.ExportSettingsPage.Controls.Add(Me.optXML)
        Me.ExportSettingsPage.Controls.Add(Me.optHTML)
        Me.ExportSettingsPage.Controls.Add(Me.cmdBrowsePath)
        Me.ExportSettingsPage.Controls.Add(Me.txtExportPath)
        Me.ExportSettingsPage.Controls.Add(Me.lblExportAs)
        Me.ExportSettingsPage.Controls.Add(Me.lblExportPath)
        Me.ExportSettingsPage.Controls.Add(Me.chkExport)
        Me.ExportSettingsPage.Location = New System.Drawing.Point(4, 22)
        Me.ExportSettingsPage.Name = "ExportSettingsPage"
        Me.ExportSettingsPage.Size = New System.Drawing.Size(472, 126)
        Me.ExportSettingsPage.TabIndex = 0
        Me.ExportSettingsPage.Text = "Export"
        '
        'lstTempRepURL
        '
        Me.lstTempRepURL.Location = New System.Drawing.Point(94, 92)
        Me.lstTempRepURL.Name = "lstTempRepURL"
        Me.lstTempRepURL.Size = New System.Drawing.Size(121, 22)
        Me.lstTempRepURL.TabIndex = 9
        Me.lstTempRepURL.Visible = False
        '
        'optMDB
        '
        Me.optMDB.Location = New System.Drawing.Point(290, 65)
        Me.optMDB.Name = "optMDB"
        Me.optMDB.Size = New System.Drawing.Size(56, 22)
        Me.optMDB.TabIndex = 8
        Me.optMDB.Text = "&MDB"
        '
        'optCSV
        '
        Me.optCSV.Location = New System.Drawing.Point(158, 65)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(56, 22)
        Me.optCSV.TabIndex = 7
        Me.optCSV.Text = "C&SV"
        '
        'optXML
        '
        Me.optXML.Location = New System.Drawing.Point(224, 65)
        Me.optXML.Name = "optXML"
        Me.optXML.Size = New System.Drawing.Size(56, 22)
        Me.optXML.TabIndex = 6
        Me.optXML.Text = "&XML"
        '
        'optHTML
        '
        Me.optHTML.Checked = True
        Me.optHTML.Location = New System.Drawing.Point(92, 65)
        Me.optHTML.Name = "optHTML"
        Me.optHTML.Size = New System.Drawing.Size(56, 22)
        Me.optHTML.TabIndex = 5
        Me.optHTML.TabStop = True
        Me.optHTML.Text = "&HTML"
        '
        'cmdBrowsePath
        '
        Me.cmdBrowsePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowsePath.Location = New System.Drawing.Point(445, 38)
        Me.cmdBrowsePath.Name = "cmdBrowsePath"
        Me.cmdBrowsePath.Size = New System.Drawing.Size(24, 21)
        Me.cmdBrowsePath.TabIndex = 4
        Me.cmdBrowsePath.Text = "..."
        Me.cmdBrowsePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtExportPath
        '
        Me.txtExportPath.BackColor = System.Drawing.Color.White
        Me.txtExportPath.Location = New System.Drawing.Point(93, 39)
        Me.txtExportPath.Name = "txtExportPath"
        Me.txtExportPath.ReadOnly = True
        Me.txtExportPath.Size = New System.Drawing.Size(349, 20)
        Me.txtExportPath.TabIndex = 3
        Me.txtExportPath.Text = ""
        '
        'lblExportAs
        '
        Me.lblExportAs.AutoSize = True
        Me.lblExportAs.Location = New System.Drawing.Point(24, 69)
        Me.lblExportAs.Name = "lblExportAs"
        Me.lblExportAs.Size = New System.Drawing.Size(55, 16)
        Me.lblExportAs.TabIndex = 2
        Me.lblExportAs.Text = "Export as:"
        '
        'lblExportPath
        '
        Me.lblExportPath.AutoSize = True
        Me.lblExportPath.Location = New System.Drawing.Point(24, 41)
        Me.lblExportPath.Name = "lblExportPath"
        Me.lblExportPath.Size = New System.Drawing.Size(66, 16)
        Me.lblExportPath.TabIndex = 1
        Me.lblExportPath.Text = "E&xport Path:"
        '
        'chkExport
        '
        Me.chkExport.Location = New System.Drawing.Point(8, 9)
        Me.chkExport.Name = "chkExport"
        Me.chkExport.Size = New System.Drawing.Size(58, 23)
        Me.chkExport.TabIndex = 0
        Me.chkExport.Text = "&Export"
        '
        'PublishSettingsPage
        '
        Me.PublishSettingsPage.Controls.Add(Me.pnlFile)
        Me.PublishSettingsPage.Controls.Add(Me.pnlOptionButtons)
        Me.PublishSettingsPage.Controls.Add(Me.cmdBrowseURL)
        Me.PublishSettingsPage.Controls.Add(Me.txtPublishURL)
        Me.PublishSettingsPage.Controls.Add(Me.lblPublishURL)
        Me.PublishSettingsPage.Controls.Add(Me.chkPublish)
        Me.PublishSettingsPage.Location = New System.Drawing.Point(4, 22)
        Me.PublishSettingsPage.Name = "PublishSettingsPage"
        Me.PublishSettingsPage.Size = New System.Drawing.Size(472, 126)
        Me.PublishSettingsPage.TabIndex = 1
        Me.PublishSettingsPage.Text = "Publish"
        '
        'pnlFile
        '
        Me.pnlFile.Controls.Add(Me.optOverwrite)
        Me.pnlFile.Controls.Add(Me.optDontoverwrite)
        Me.pnlFile.Controls.Add(Me.lblQuestion)
        Me.pnlFile.Controls.Add(Me.optCreatenewversion)
        Me.pnlFile.Location = New System.Drawing.Point(2, 82)
        Me.pnlFile.Name = "pnlFile"
        Me.pnlFile.Size = New System.Drawing.Size(470, 44)
        Me.pnlFile.TabIndex = 5
        '
        'optOverwrite
        '
        Me.optOverwrite.Location = New System.Drawing.Point(212, 22)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.Size = New System.Drawing.Size(80, 19)
        Me.optOverwrite.TabIndex = 2
        Me.optOverwrite.Text = "O&verwrite"
        '
        'optDontoverwrite
        '
        Me.optDontoverwrite.Checked = True
        Me.optDontoverwrite.Location = New System.Drawing.Point(88, 22)
        Me.optDontoverwrite.Name = "optDontoverwrite"
        Me.optDontoverwrite.Size = New System.Drawing.Size(108, 19)
        Me.optDontoverwrite.TabIndex = 1
        Me.optDontoverwrite.TabStop = True
        Me.optDontoverwrite.Text = "&Don't overwrite"
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(20, 4)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(132, 19)
        Me.lblQuestion.TabIndex = 0
        Me.lblQuestion.Text = "If the file already exists:"
        '
        'optCreatenewversion
        '
        Me.optCreatenewversion.Location = New System.Drawing.Point(308, 22)
        Me.optCreatenewversion.Name = "optCreatenewversion"
        Me.optCreatenewversion.Size = New System.Drawing.Size(140, 19)
        Me.optCreatenewversion.TabIndex = 3
        Me.optCreatenewversion.Text = "Create a  &new version"
        '
        'pnlOptionButtons
        '
        Me.pnlOptionButtons.Controls.Add(Me.optHTMLPublish)
        Me.pnlOptionButtons.Controls.Add(Me.optXMLPublish)
        Me.pnlOptionButtons.Controls.Add(Me.lblPublishAs)
        Me.pnlOptionButtons.Controls.Add(Me.optCSVPublish)
        Me.pnlOptionButtons.Controls.Add(Me.optMDBPublish)
        Me.pnlOptionButtons.Location = New System.Drawing.Point(0, 56)
        Me.pnlOptionButtons.Name = "pnlOptionButtons"
        Me.pnlOptionButtons.Size = New System.Drawing.Size(474, 28)
        Me.pnlOptionButtons.TabIndex = 4
        '
        'optHTMLPublish
        '
        Me.optHTMLPublish.Checked = True
        Me.optHTMLPublish.Location = New System.Drawing.Point(91, 3)
        Me.optHTMLPublish.Name = "optHTMLPublish"
        Me.optHTMLPublish.Size = New System.Drawing.Size(58, 22)
        Me.optHTMLPublish.TabIndex = 1
        Me.optHTMLPublish.TabStop = True
        Me.optHTMLPublish.Text = "&HTML"
        '
        'optXMLPublish
        '
        Me.optXMLPublish.Location = New System.Drawing.Point(211, 3)
        Me.optXMLPublish.Name = "optXMLPublish"
        Me.optXMLPublish.Size = New System.Drawing.Size(50, 22)
        Me.optXMLPublish.TabIndex = 3
        Me.optXMLPublish.Text = "&XML"
        '
        'lblPublishAs
        '
        Me.lblPublishAs.AutoSize = True
        Me.lblPublishAs.Location = New System.Drawing.Point(23, 6)
        Me.lblPublishAs.Name = "lblPublishAs"
        Me.lblPublishAs.Size = New System.Drawing.Size(60, 16)
        Me.lblPublishAs.TabIndex = 0
        Me.lblPublishAs.Text = "Pu&blish as:"
        '
        'optCSVPublish
        '
        Me.optCSVPublish.Location = New System.Drawing.Point(153, 3)
        Me.optCSVPublish.Name = "optCSVPublish"
        Me.optCSVPublish.Size = New System.Drawing.Size(52, 22)
        Me.optCSVPublish.TabIndex = 2
        Me.optCSVPublish.Text = "&CSV"
        '
        'optMDBPublish
        '
        Me.optMDBPublish.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMDBPublish.Location = New System.Drawing.Point(271, 3)
        Me.optMDBPublish.Name = "optMDBPublish"
        Me.optMDBPublish.Size = New System.Drawing.Size(48, 22)
        Me.optMDBPublish.TabIndex = 4
        Me.optMDBPublish.Text = "&MDB"
        '
        'cmdBrowseURL
        '
        Me.cmdBrowseURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseURL.Location = New System.Drawing.Point(445, 32)
        Me.cmdBrowseURL.Name = "cmdBrowseURL"
        Me.cmdBrowseURL.Size = New System.Drawing.Size(24, 21)
        Me.cmdBrowseURL.TabIndex = 3
        Me.cmdBrowseURL.Text = "..."
        Me.cmdBrowseURL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPublishURL
        '
        Me.txtPublishURL.BackColor = System.Drawing.Color.White
        Me.txtPublishURL.Location = New System.Drawing.Point(93, 32)
        Me.txtPublishURL.Name = "txtPublishURL"
        Me.txtPublishURL.Size = New System.Drawing.Size(349, 20)
        Me.txtPublishURL.TabIndex = 2
        Me.txtPublishURL.Text = ""
        '
        'lblPublishURL
        '
        Me.lblPublishURL.AutoSize = True
        Me.lblPublishURL.Location = New System.Drawing.Point(24, 34)
        Me.lblPublishURL.Name = "lblPublishURL"
        Me.lblPublishURL.Size = New System.Drawing.Size(70, 16)
        Me.lblPublishURL.TabIndex = 1
        Me.lblPublishURL.Text = "Publish &URL:"
        '
        'chkPublish
        '
        Me.chkPublish.Location = New System.Drawing.Point(8, 9)
        Me.chkPublish.Name = "chkPublish"
        Me.chkPublish.Size = New System.Drawing.Size(68, 23)
        Me.chkPublish.TabIndex = 0
        Me.chkPublish.Text = "P&ublish"
        '
        'PrintSettingsPage
        '
        Me.PrintSettingsPage.Controls.Add(Me.cmbPrinter)
        Me.PrintSettingsPage.Controls.Add(Me.lblPrinterName)
        Me.PrintSettingsPage.Controls.Add(Me.chkPrint)
        Me.PrintSettingsPage.Location = New System.Drawing.Point(4, 22)
        Me.PrintSettingsPage.Name = "PrintSettingsPage"
        Me.PrintSettingsPage.Size = New System.Drawing.Size(472, 126)
        Me.PrintSettingsPage.TabIndex = 2
        Me.PrintSettingsPage.Text = "Print"
        '
        'cmbPrinter
        '
        Me.cmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinter.Location = New System.Drawing.Point(93, 37)
        Me.cmbPrinter.MaxDropDownItems = 10
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(343, 21)
        Me.cmbPrinter.TabIndex = 13
        '
        'lblPrinterName
        '
        Me.lblPrinterName.AutoSize = True
        Me.lblPrinterName.Location = New System.Drawing.Point(22, 41)
        Me.lblPrinterName.Name = "lblPrinterName"
        Me.lblPrinterName.Size = New System.Drawing.Size(74, 16)
        Me.lblPrinterName.TabIndex = 12
        Me.lblPrinterName.Text = "Printer &Name:"
        '
        'chkPrint
        '
        Me.chkPrint.Location = New System.Drawing.Point(8, 9)
        Me.chkPrint.Name = "chkPrint"
        Me.chkPrint.Size = New System.Drawing.Size(76, 23)
        Me.chkPrint.TabIndex = 0
        Me.chkPrint.Text = "&Print"
        '
        'FileOptionsPage
        '
        Me.FileOptionsPage.Controls.Add(Me.lblSeperateEx)
        Me.FileOptionsPage.Controls.Add(Me.lblSingleEx)
        Me.FileOptionsPage.Controls.Add(Me.cmbFileNames)
        Me.FileOptionsPage.Controls.Add(Me.lblFilenamemasking)
        Me.FileOptionsPage.Controls.Add(Me.lblCreate)
        Me.FileOptionsPage.Controls.Add(Me.optSeperate)
        Me.FileOptionsPage.Controls.Add(Me.optSingle)
        Me.FileOptionsPage.Location = New System.Drawing.Point(4, 22)
        Me.FileOptionsPage.Name = "FileOptionsPage"
        Me.FileOptionsPage.Size = New System.Drawing.Size(472, 126)
        Me.FileOptionsPage.TabIndex = 3
        Me.FileOptionsPage.Text = "File settings"
        '
        'lblSeperateEx
        '
        Me.lblSeperateEx.AutoSize = True
        Me.lblSeperateEx.Location = New System.Drawing.Point(154, 108)
        Me.lblSeperateEx.Name = "lblSeperateEx"
        Me.lblSeperateEx.Size = New System.Drawing.Size(267, 16)
        Me.lblSeperateEx.TabIndex = 34
        Me.lblSeperateEx.Text = "e.g. 'List - Summary - http_rd60_Shared Documents'"
        '
        'lblSingleEx
        '
        Me.lblSingleEx.AutoSize = True
        Me.lblSingleEx.Location = New System.Drawing.Point(62, 41)
        Me.lblSingleEx.Name = "lblSingleEx"
        Me.lblSingleEx.Size = New System.Drawing.Size(259, 16)
        Me.lblSingleEx.TabIndex = 33
        Me.lblSingleEx.Text = "File naming mask: Report Name - Report Category"
        '
        'cmbFileNames
        '
        Me.cmbFileNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileNames.Items.AddRange(New Object() {"Report Category - Report Name - URL", "Report Category - URL - Report Name ", "Report Name - URL - Report Category", "Report Name - Report Category - URL", "URL - Report Category - Report Name", "URL - Report Name - Report Category"})
        Me.cmbFileNames.Location = New System.Drawing.Point(156, 85)
        Me.cmbFileNames.Name = "cmbFileNames"
        Me.cmbFileNames.Size = New System.Drawing.Size(214, 21)
        Me.cmbFileNames.TabIndex = 32
        '
        'lblFilenamemasking
        '
        Me.lblFilenamemasking.AutoSize = True
        Me.lblFilenamemasking.Location = New System.Drawing.Point(64, 85)
        Me.lblFilenamemasking.Name = "lblFilenamemasking"
        Me.lblFilenamemasking.Size = New System.Drawing.Size(96, 16)
        Me.lblFilenamemasking.TabIndex = 31
        Me.lblFilenamemasking.Text = "&File naming mask:"
        '
        'lblCreate
        '
        Me.lblCreate.AutoSize = True
        Me.lblCreate.Location = New System.Drawing.Point(8, 9)
        Me.lblCreate.Name = "lblCreate"
        Me.lblCreate.Size = New System.Drawing.Size(38, 16)
        Me.lblCreate.TabIndex = 30
        Me.lblCreate.Text = "Create"
        '
        'optSeperate
        '
        Me.optSeperate.Checked = True
        Me.optSeperate.Location = New System.Drawing.Point(48, 64)
        Me.optSeperate.Name = "optSeperate"
        Me.optSeperate.Size = New System.Drawing.Size(204, 17)
        Me.optSeperate.TabIndex = 29
        Me.optSeperate.TabStop = True
        Me.optSeperate.Text = "se&parate file for each selected URL"
        '
        'optSingle
        '
        Me.optSingle.Location = New System.Drawing.Point(48, 24)
        Me.optSingle.Name = "optSingle"
        Me.optSingle.Size = New System.Drawing.Size(188, 16)
        Me.optSingle.TabIndex = 28
        Me.optSingle.Text = "&single file for all selected URLs"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdApplyTo)
        Me.pnlButtons.Controls.Add(Me.cmdOk)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 183)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(480, 33)
        Me.pnlButtons.TabIndex = 2
        '
        'cmdApplyTo
        '
        Me.cmdApplyTo.Location = New System.Drawing.Point(4, 7)
        Me.cmdApplyTo.Name = "cmdApplyTo"
        Me.cmdApplyTo.TabIndex = 1
        Me.cmdApplyTo.Text = "Apply &to..."
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(338, 7)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(68, 23)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = " &OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(409, 7)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = " &Cancel"
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(480, 3)
        Me.grpSep2.TabIndex = 3
        Me.grpSep2.TabStop = False
        Me.grpSep2.Text = "GroupBox1"
        '
        'frmDeliveryOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 216)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeliveryOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delivery Options"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.DeliveryOptionsContainer.ResumeLayout(False)
        Me.ExportSettingsPage.ResumeLayout(False)
        Me.PublishSettingsPage.ResumeLayout(False)
        Me.pnlFile.ResumeLayout(False)
        Me.pnlOptionButtons.ResumeLayout(False)
        Me.PrintSettingsPage.ResumeLayout(False)
        Me.FileOptionsPage.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
