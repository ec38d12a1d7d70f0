Option Strict Off
Option Explicit On

Partial Public Class frmMain
#Region "Windows Form Designer generated code "
    Inherits System.Windows.Forms.Form
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
	Friend WithEvents mnuHelpTopis As System.Windows.Forms.MenuItem
	Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Public WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents pnlImage As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PnlDescription As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlProgress As System.Windows.Forms.StatusBarPanel
    Public WithEvents pgb As System.Windows.Forms.ProgressBar
    Friend WithEvents maintoolbar As System.Windows.Forms.ToolBar
    Friend WithEvents toolCustomize As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents toolPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolExport As System.Windows.Forms.ToolBarButton
    Friend WithEvents Help As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolPP As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuHori As System.Windows.Forms.MenuItem
	Friend WithEvents mnuVer As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCas As System.Windows.Forms.MenuItem
	Friend WithEvents MnuPublish As System.Windows.Forms.MenuItem
	Friend WithEvents ToolRefresh As System.Windows.Forms.ToolBarButton
	Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilter As System.Windows.Forms.MenuItem
	Friend WithEvents mnuWindows As System.Windows.Forms.MenuItem
    Public WithEvents ImgAsc As System.Windows.Forms.PictureBox
    Public WithEvents ImgDesc As System.Windows.Forms.PictureBox
    Friend WithEvents MnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFileSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents ToolReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuSeperator As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolPublish As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolPowerReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolCustomReports As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuCustomReport As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents MnuExport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPowerReports As System.Windows.Forms.MenuItem
    Friend WithEvents pnlErrorMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuErrAlert As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.MnuRefresh = New System.Windows.Forms.MenuItem
        Me.MnuExport = New System.Windows.Forms.MenuItem
        Me.MnuPublish = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuPreview = New System.Windows.Forms.MenuItem
        Me.MnuPrint = New System.Windows.Forms.MenuItem
        Me.MnuFileSep2 = New System.Windows.Forms.MenuItem
        Me.MnuExit = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuReports = New System.Windows.Forms.MenuItem
        Me.mnuCustomReport = New System.Windows.Forms.MenuItem
        Me.mnuPowerReports = New System.Windows.Forms.MenuItem
        Me.mnuSeperator = New System.Windows.Forms.MenuItem
        Me.mnuFilter = New System.Windows.Forms.MenuItem
        Me.mnuErrAlert = New System.Windows.Forms.MenuItem
        Me.mnuWindows = New System.Windows.Forms.MenuItem
        Me.mnuHori = New System.Windows.Forms.MenuItem
        Me.mnuVer = New System.Windows.Forms.MenuItem
        Me.mnuCas = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpTopis = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.Status = New System.Windows.Forms.StatusBar
        Me.pnlErrorMsg = New System.Windows.Forms.StatusBarPanel
        Me.pnlImage = New System.Windows.Forms.StatusBarPanel
        Me.PnlDescription = New System.Windows.Forms.StatusBarPanel
        Me.pnlProgress = New System.Windows.Forms.StatusBarPanel
        Me.pgb = New System.Windows.Forms.ProgressBar
        Me.maintoolbar = New System.Windows.Forms.ToolBar
        Me.ToolReports = New System.Windows.Forms.ToolBarButton
        Me.toolPowerReports = New System.Windows.Forms.ToolBarButton
        Me.toolCustomReports = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.toolCustomize = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolRefresh = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.toolExport = New System.Windows.Forms.ToolBarButton
        Me.toolPublish = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.toolPP = New System.Windows.Forms.ToolBarButton
        Me.toolPrint = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.Help = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImgAsc = New System.Windows.Forms.PictureBox
        Me.ImgDesc = New System.Windows.Forms.PictureBox
        CType(Me.pnlErrorMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PnlDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTools, Me.mnuWindows, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuRefresh, Me.MnuExport, Me.MnuPublish, Me.MenuItem1, Me.MnuPreview, Me.MnuPrint, Me.MnuFileSep2, Me.MnuExit})
        Me.mnuFile.Text = "&File"
        '
        'MnuRefresh
        '
        Me.MnuRefresh.Index = 0
        Me.MnuRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.MnuRefresh.Text = "Re&fresh"
        '
        'MnuExport
        '
        Me.MnuExport.Index = 1
        Me.MnuExport.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.MnuExport.Text = "&Export"
        '
        'MnuPublish
        '
        Me.MnuPublish.Index = 2
        Me.MnuPublish.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.MnuPublish.Text = "P&ublish"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'MnuPreview
        '
        Me.MnuPreview.Index = 4
        Me.MnuPreview.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.MnuPreview.Text = "&Print Preview"
        '
        'MnuPrint
        '
        Me.MnuPrint.Index = 5
        Me.MnuPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MnuPrint.Text = "Pr&int"
        '
        'MnuFileSep2
        '
        Me.MnuFileSep2.Index = 6
        Me.MnuFileSep2.Text = "-"
        '
        'MnuExit
        '
        Me.MnuExit.Index = 7
        Me.MnuExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.MnuExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 1
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReports, Me.mnuCustomReport, Me.mnuPowerReports, Me.mnuSeperator, Me.mnuFilter, Me.mnuErrAlert})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuReports
        '
        Me.mnuReports.Index = 0
        Me.mnuReports.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuReports.Text = "Quick &Reports"
        '
        'mnuCustomReport
        '
        Me.mnuCustomReport.Index = 1
        Me.mnuCustomReport.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuCustomReport.Text = "Cu&stom Reports"
        '
        'mnuPowerReports
        '
        Me.mnuPowerReports.Index = 2
        Me.mnuPowerReports.Shortcut = System.Windows.Forms.Shortcut.CtrlW
        Me.mnuPowerReports.Text = "Po&wer Reports"
        '
        'mnuSeperator
        '
        Me.mnuSeperator.Index = 3
        Me.mnuSeperator.Text = "-"
        '
        'mnuFilter
        '
        Me.mnuFilter.Index = 4
        Me.mnuFilter.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.mnuFilter.Text = "&Filter"
        '
        'mnuErrAlert
        '
        Me.mnuErrAlert.Checked = True
        Me.mnuErrAlert.Index = 5
        Me.mnuErrAlert.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.mnuErrAlert.Text = "Sh&ow Error Alert"
        '
        'mnuWindows
        '
        Me.mnuWindows.Index = 2
        Me.mnuWindows.MdiList = True
        Me.mnuWindows.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHori, Me.mnuVer, Me.mnuCas})
        Me.mnuWindows.Text = "Window"
        '
        'mnuHori
        '
        Me.mnuHori.Index = 0
        Me.mnuHori.Text = "Tile &Horizontally"
        '
        'mnuVer
        '
        Me.mnuVer.Index = 1
        Me.mnuVer.Text = "Tile &Vertically"
        '
        'mnuCas
        '
        Me.mnuCas.Index = 2
        Me.mnuCas.Text = "&Cascade"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpTopis, Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpTopis
        '
        Me.mnuHelpTopis.Index = 0
        Me.mnuHelpTopis.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuHelpTopis.Text = "Help &Topics"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 1
        Me.mnuAbout.Shortcut = System.Windows.Forms.Shortcut.ShiftF1
        Me.mnuAbout.Text = "&About ..."
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 414)
        Me.Status.Name = "Status"
        Me.Status.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlErrorMsg, Me.pnlImage, Me.PnlDescription, Me.pnlProgress})
        Me.Status.ShowPanels = True
        Me.Status.Size = New System.Drawing.Size(750, 22)
        Me.Status.SizingGrip = False
        Me.Status.TabIndex = 6
        '
        'pnlErrorMsg
        '
        Me.pnlErrorMsg.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.pnlErrorMsg.Icon = CType(resources.GetObject("pnlErrorMsg.Icon"), System.Drawing.Icon)
        Me.pnlErrorMsg.MinWidth = 0
        Me.pnlErrorMsg.Text = "Error"
        Me.pnlErrorMsg.Width = 55
        '
        'pnlImage
        '
        Me.pnlImage.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.pnlImage.Icon = CType(resources.GetObject("pnlImage.Icon"), System.Drawing.Icon)
        Me.pnlImage.MinWidth = 0
        Me.pnlImage.Text = "Filtered"
        Me.pnlImage.Width = 65
        '
        'PnlDescription
        '
        Me.PnlDescription.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.PnlDescription.Width = 380
        '
        'pnlProgress
        '
        Me.pnlProgress.Width = 250
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(506, 420)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(244, 18)
        Me.pgb.Step = 1
        Me.pgb.TabIndex = 7
        '
        'maintoolbar
        '
        Me.maintoolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.maintoolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolReports, Me.toolPowerReports, Me.toolCustomReports, Me.ToolBarButton1, Me.toolCustomize, Me.ToolBarButton2, Me.ToolRefresh, Me.ToolBarButton3, Me.toolExport, Me.toolPublish, Me.ToolBarButton4, Me.toolPP, Me.toolPrint, Me.ToolBarButton5, Me.Help})
        Me.maintoolbar.Cursor = System.Windows.Forms.Cursors.Default
        Me.maintoolbar.DropDownArrows = True
        Me.maintoolbar.ImageList = Me.ImageList1
        Me.maintoolbar.Location = New System.Drawing.Point(0, 0)
        Me.maintoolbar.Name = "maintoolbar"
        Me.maintoolbar.ShowToolTips = True
        Me.maintoolbar.Size = New System.Drawing.Size(750, 42)
        Me.maintoolbar.TabIndex = 1
        Me.maintoolbar.Wrappable = False
        '
        'ToolReports
        '
        Me.ToolReports.ImageIndex = 10
        Me.ToolReports.Text = "Quick Reports"
        '
        'toolPowerReports
        '
        Me.toolPowerReports.ImageIndex = 20
        Me.toolPowerReports.Text = "Power Reports"
        '
        'toolCustomReports
        '
        Me.toolCustomReports.ImageIndex = 5
        Me.toolCustomReports.Text = "Custom Reports"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolCustomize
        '
        Me.toolCustomize.ImageIndex = 3
        Me.toolCustomize.Text = "Filter"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolRefresh
        '
        Me.ToolRefresh.ImageIndex = 4
        Me.ToolRefresh.Text = "Refresh"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolExport
        '
        Me.toolExport.ImageIndex = 22
        Me.toolExport.Text = "Export"
        '
        'toolPublish
        '
        Me.toolPublish.ImageIndex = 24
        Me.toolPublish.Text = "Publish"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolPP
        '
        Me.toolPP.ImageIndex = 0
        Me.toolPP.Text = "Preview"
        '
        'toolPrint
        '
        Me.toolPrint.ImageIndex = 6
        Me.toolPrint.Text = "Print"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Help
        '
        Me.Help.ImageIndex = 2
        Me.Help.Text = "Help"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        '
        'ImgAsc
        '
        Me.ImgAsc.Image = CType(resources.GetObject("ImgAsc.Image"), System.Drawing.Image)
        Me.ImgAsc.Location = New System.Drawing.Point(412, 91)
        Me.ImgAsc.Name = "ImgAsc"
        Me.ImgAsc.Size = New System.Drawing.Size(12, 13)
        Me.ImgAsc.TabIndex = 11
        Me.ImgAsc.TabStop = False
        Me.ImgAsc.Visible = False
        '
        'ImgDesc
        '
        Me.ImgDesc.Image = CType(resources.GetObject("ImgDesc.Image"), System.Drawing.Image)
        Me.ImgDesc.Location = New System.Drawing.Point(370, 213)
        Me.ImgDesc.Name = "ImgDesc"
        Me.ImgDesc.Size = New System.Drawing.Size(12, 13)
        Me.ImgDesc.TabIndex = 12
        Me.ImgDesc.TabStop = False
        Me.ImgDesc.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(750, 436)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.ImgDesc)
        Me.Controls.Add(Me.ImgAsc)
        Me.Controls.Add(Me.maintoolbar)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Admin Report Kit for SharePoint (ARKSP) v4.4"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.pnlErrorMsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PnlDescription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
