Partial Public Class frmTask
	Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTask))
        Me.PnlButton = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.PnlDescription = New System.Windows.Forms.Panel
        Me.PanPictBack = New System.Windows.Forms.Panel
        Me.PictSchedule = New System.Windows.Forms.PictureBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblStep = New System.Windows.Forms.Label
        Me.FrmScheduleInfo = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me._FrmScheduleInfo_2 = New System.Windows.Forms.GroupBox
        Me.cmdMonths = New System.Windows.Forms.Button
        Me.OptDay = New System.Windows.Forms.RadioButton
        Me.OptThe = New System.Windows.Forms.RadioButton
        Me.cboWeek = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.UDMonthDay = New System.Windows.Forms.NumericUpDown
        Me.cboday = New System.Windows.Forms.ComboBox
        Me._FrmScheduleInfo_1 = New System.Windows.Forms.GroupBox
        Me.UDWeek = New System.Windows.Forms.NumericUpDown
        Me._chkday_2 = New System.Windows.Forms.CheckBox
        Me._chkday_3 = New System.Windows.Forms.CheckBox
        Me._chkday_4 = New System.Windows.Forms.CheckBox
        Me._chkday_5 = New System.Windows.Forms.CheckBox
        Me._chkday_6 = New System.Windows.Forms.CheckBox
        Me._chkday_0 = New System.Windows.Forms.CheckBox
        Me._chkday_1 = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me._FrmScheduleInfo_0 = New System.Windows.Forms.GroupBox
        Me.UdDay = New System.Windows.Forms.NumericUpDown
        Me.lblEvery = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me._FrmScheduleInfo_4 = New System.Windows.Forms.GroupBox
        Me.UDMin = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me._FrmScheduleInfo_3 = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.DtpOnce = New System.Windows.Forms.DateTimePicker
        Me.PnlListSelection = New System.Windows.Forms.Panel
        Me.GrdListUrl = New AxVSFlex7U.AxVSFlexGrid
        Me.LstList = New System.Windows.Forms.ListBox
        Me.pnlSiteAreaSelection = New System.Windows.Forms.Panel
        Me.grdSiteUrl = New AxVSFlex7U.AxVSFlexGrid
        Me.LstSite = New System.Windows.Forms.ListBox
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.grdSummary = New AxVSFlex7U.AxVSFlexGrid
        Me.grdTempExport = New AxVSFlex7U.AxVSFlexGrid
        Me.GrdExport = New AxVSFlex7U.AxVSFlexGrid
        Me.PnlExportOptions = New System.Windows.Forms.Panel
        Me.PnlReportCriteria = New System.Windows.Forms.Panel
        Me.grdCriteria = New AxVSFlex7U.AxVSFlexGrid
        Me.Tv_ReportSelection = New System.Windows.Forms.TreeView
        Me.PnlReportSelection = New System.Windows.Forms.Panel
        Me.GrpSep1 = New System.Windows.Forms.GroupBox
        Me.tlpCriteria = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlWelcomeStep = New System.Windows.Forms.Panel
        Me.lblContinue = New System.Windows.Forms.Label
        Me.rtWizardDescription = New System.Windows.Forms.RichTextBox
        Me.pnlVirtualServer = New System.Windows.Forms.Panel
        Me.grdVirtualServer = New AxVSFlex7U.AxVSFlexGrid
        Me.lstVirtualServer = New System.Windows.Forms.ListBox
        Me.LblNoPassword = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker
        Me.lblRunAs = New System.Windows.Forms.Label
        Me.lblSelected = New System.Windows.Forms.TextBox
        Me.TxtTaskName = New System.Windows.Forms.TextBox
        Me.LblTaskName = New System.Windows.Forms.Label
        Me.txtRunas = New System.Windows.Forms.TextBox
        Me.cmdSetpassword = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.cboScheduleTask = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdAdvanced = New System.Windows.Forms.Button
        Me.PnlScheduleSettings = New System.Windows.Forms.Panel
        Me.cmdSpecifyScopeAndURL = New System.Windows.Forms.Button
        Me.cmdRemoveURL = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlAddRemove = New System.Windows.Forms.Panel
        Me.cmdRemoveReport = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.PnlEdit = New System.Windows.Forms.Panel
        Me.chkday = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.PnlButton.SuspendLayout()
        Me.PnlDescription.SuspendLayout()
        Me.PanPictBack.SuspendLayout()
        CType(Me.FrmScheduleInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FrmScheduleInfo_2.SuspendLayout()
        CType(Me.UDMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FrmScheduleInfo_1.SuspendLayout()
        CType(Me.UDWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FrmScheduleInfo_0.SuspendLayout()
        CType(Me.UdDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FrmScheduleInfo_4.SuspendLayout()
        CType(Me.UDMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FrmScheduleInfo_3.SuspendLayout()
        Me.PnlListSelection.SuspendLayout()
        CType(Me.GrdListUrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSiteAreaSelection.SuspendLayout()
        CType(Me.grdSiteUrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSummary.SuspendLayout()
        CType(Me.grdSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdTempExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlExportOptions.SuspendLayout()
        Me.PnlReportCriteria.SuspendLayout()
        CType(Me.grdCriteria, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlReportSelection.SuspendLayout()
        Me.pnlWelcomeStep.SuspendLayout()
        Me.pnlVirtualServer.SuspendLayout()
        CType(Me.grdVirtualServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlScheduleSettings.SuspendLayout()
        Me.pnlAddRemove.SuspendLayout()
        Me.PnlEdit.SuspendLayout()
        CType(Me.chkday, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlButton
        '
        Me.PnlButton.Controls.Add(Me.GroupBox2)
        Me.PnlButton.Controls.Add(Me.cmdNext)
        Me.PnlButton.Controls.Add(Me.cmdBack)
        Me.PnlButton.Controls.Add(Me.cmdCancel)
        Me.PnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlButton.Location = New System.Drawing.Point(1, 292)
        Me.PnlButton.Name = "PnlButton"
        Me.PnlButton.Size = New System.Drawing.Size(542, 31)
        Me.PnlButton.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(542, 2)
        Me.GroupBox2.TabIndex = 87
        Me.GroupBox2.TabStop = False
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.Location = New System.Drawing.Point(374, 6)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(76, 23)
        Me.cmdNext.TabIndex = 75
        Me.cmdNext.Text = "&Next >"
        Me.cmdNext.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdBack
        '
        Me.cmdBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBack.Location = New System.Drawing.Point(288, 6)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(76, 23)
        Me.cmdBack.TabIndex = 74
        Me.cmdBack.Text = "< &Back"
        Me.cmdBack.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(460, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 23)
        Me.cmdCancel.TabIndex = 76
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PnlDescription
        '
        Me.PnlDescription.BackColor = System.Drawing.Color.White
        Me.PnlDescription.Controls.Add(Me.PanPictBack)
        Me.PnlDescription.Controls.Add(Me.lblDescription)
        Me.PnlDescription.Controls.Add(Me.lblStep)
        Me.PnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDescription.DockPadding.Bottom = 1
        Me.PnlDescription.DockPadding.Left = 2
        Me.PnlDescription.DockPadding.Top = 1
        Me.PnlDescription.Location = New System.Drawing.Point(1, 1)
        Me.PnlDescription.Name = "PnlDescription"
        Me.PnlDescription.Size = New System.Drawing.Size(542, 56)
        Me.PnlDescription.TabIndex = 14
        '
        'PanPictBack
        '
        Me.PanPictBack.BackColor = System.Drawing.SystemColors.Window
        Me.PanPictBack.Controls.Add(Me.PictSchedule)
        Me.PanPictBack.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanPictBack.Location = New System.Drawing.Point(486, 1)
        Me.PanPictBack.Name = "PanPictBack"
        Me.PanPictBack.Size = New System.Drawing.Size(56, 54)
        Me.PanPictBack.TabIndex = 17
        '
        'PictSchedule
        '
        Me.PictSchedule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictSchedule.BackColor = System.Drawing.Color.Transparent
        Me.PictSchedule.Image = CType(resources.GetObject("PictSchedule.Image"), System.Drawing.Image)
        Me.PictSchedule.Location = New System.Drawing.Point(13, 13)
        Me.PictSchedule.Name = "PictSchedule"
        Me.PictSchedule.Size = New System.Drawing.Size(32, 32)
        Me.PictSchedule.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictSchedule.TabIndex = 65
        Me.PictSchedule.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.White
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(22, 17)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(454, 35)
        Me.lblDescription.TabIndex = 16
        Me.lblDescription.Text = "Click Add to select the Site/Area URL(s) for the selected reports. Click 'Edit' to change the scope option.                                                             Select an item and click 'Remove' to remove the URL(s)."
        '
        'lblStep
        '
        Me.lblStep.AutoSize = True
        Me.lblStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep.Location = New System.Drawing.Point(2, 2)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.Size = New System.Drawing.Size(45, 16)
        Me.lblStep.TabIndex = 15
        Me.lblStep.Text = "Step 1: "
        '
        '_FrmScheduleInfo_2
        '
        Me._FrmScheduleInfo_2.BackColor = System.Drawing.SystemColors.Control
        Me._FrmScheduleInfo_2.Controls.Add(Me.cmdMonths)
        Me._FrmScheduleInfo_2.Controls.Add(Me.OptDay)
        Me._FrmScheduleInfo_2.Controls.Add(Me.OptThe)
        Me._FrmScheduleInfo_2.Controls.Add(Me.cboWeek)
        Me._FrmScheduleInfo_2.Controls.Add(Me.Label2)
        Me._FrmScheduleInfo_2.Controls.Add(Me.Label3)
        Me._FrmScheduleInfo_2.Controls.Add(Me.UDMonthDay)
        Me._FrmScheduleInfo_2.Controls.Add(Me.cboday)
        Me._FrmScheduleInfo_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FrmScheduleInfo_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScheduleInfo.SetIndex(Me._FrmScheduleInfo_2, CType(2, Short))
        Me._FrmScheduleInfo_2.Location = New System.Drawing.Point(14, 111)
        Me._FrmScheduleInfo_2.Name = "_FrmScheduleInfo_2"
        Me._FrmScheduleInfo_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrmScheduleInfo_2.Size = New System.Drawing.Size(402, 91)
        Me._FrmScheduleInfo_2.TabIndex = 59
        Me._FrmScheduleInfo_2.TabStop = False
        Me._FrmScheduleInfo_2.Text = "Schedule Task Monthly"
        Me._FrmScheduleInfo_2.Visible = False
        '
        'cmdMonths
        '
        Me.cmdMonths.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMonths.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMonths.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMonths.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMonths.Location = New System.Drawing.Point(286, 63)
        Me.cmdMonths.Name = "cmdMonths"
        Me.cmdMonths.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMonths.Size = New System.Drawing.Size(104, 22)
        Me.cmdMonths.TabIndex = 45
        Me.cmdMonths.Text = "Select &Months..."
        '
        'OptDay
        '
        Me.OptDay.BackColor = System.Drawing.SystemColors.Control
        Me.OptDay.Checked = True
        Me.OptDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDay.Location = New System.Drawing.Point(24, 20)
        Me.OptDay.Name = "OptDay"
        Me.OptDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDay.Size = New System.Drawing.Size(45, 18)
        Me.OptDay.TabIndex = 38
        Me.OptDay.TabStop = True
        Me.OptDay.Text = "Da&y"
        '
        'OptThe
        '
        Me.OptThe.BackColor = System.Drawing.SystemColors.Control
        Me.OptThe.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptThe.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptThe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptThe.Location = New System.Drawing.Point(24, 42)
        Me.OptThe.Name = "OptThe"
        Me.OptThe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptThe.Size = New System.Drawing.Size(45, 17)
        Me.OptThe.TabIndex = 41
        Me.OptThe.Text = "Th&e"
        '
        'cboWeek
        '
        Me.cboWeek.BackColor = System.Drawing.SystemColors.Window
        Me.cboWeek.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWeek.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWeek.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboWeek.ItemHeight = 14
        Me.cboWeek.Items.AddRange(New Object() {"first", "second", "third", "fourth", "last"})
        Me.cboWeek.Location = New System.Drawing.Point(72, 42)
        Me.cboWeek.Name = "cboWeek"
        Me.cboWeek.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboWeek.Size = New System.Drawing.Size(77, 22)
        Me.cboWeek.TabIndex = 42
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(296, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(78, 16)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "of the month(s)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(120, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(78, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "of the month(s)"
        '
        'UDMonthDay
        '
        Me.UDMonthDay.Location = New System.Drawing.Point(72, 20)
        Me.UDMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.UDMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDMonthDay.Name = "UDMonthDay"
        Me.UDMonthDay.Size = New System.Drawing.Size(40, 20)
        Me.UDMonthDay.TabIndex = 39
        Me.UDMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboday
        '
        Me.cboday.BackColor = System.Drawing.SystemColors.Window
        Me.cboday.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboday.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboday.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboday.ItemHeight = 14
        Me.cboday.Items.AddRange(New Object() {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"})
        Me.cboday.Location = New System.Drawing.Point(152, 42)
        Me.cboday.Name = "cboday"
        Me.cboday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboday.Size = New System.Drawing.Size(133, 22)
        Me.cboday.TabIndex = 43
        '
        '_FrmScheduleInfo_1
        '
        Me._FrmScheduleInfo_1.BackColor = System.Drawing.SystemColors.Control
        Me._FrmScheduleInfo_1.Controls.Add(Me.UDWeek)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_2)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_3)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_4)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_5)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_6)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_0)
        Me._FrmScheduleInfo_1.Controls.Add(Me._chkday_1)
        Me._FrmScheduleInfo_1.Controls.Add(Me.Label6)
        Me._FrmScheduleInfo_1.Controls.Add(Me.Label11)
        Me._FrmScheduleInfo_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FrmScheduleInfo_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScheduleInfo.SetIndex(Me._FrmScheduleInfo_1, CType(1, Short))
        Me._FrmScheduleInfo_1.Location = New System.Drawing.Point(14, 111)
        Me._FrmScheduleInfo_1.Name = "_FrmScheduleInfo_1"
        Me._FrmScheduleInfo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrmScheduleInfo_1.Size = New System.Drawing.Size(402, 91)
        Me._FrmScheduleInfo_1.TabIndex = 60
        Me._FrmScheduleInfo_1.TabStop = False
        Me._FrmScheduleInfo_1.Text = "Schedule Task Weekly"
        Me._FrmScheduleInfo_1.Visible = False
        '
        'UDWeek
        '
        Me.UDWeek.Location = New System.Drawing.Point(62, 19)
        Me.UDWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.UDWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDWeek.Name = "UDWeek"
        Me.UDWeek.Size = New System.Drawing.Size(64, 20)
        Me.UDWeek.TabIndex = 47
        Me.UDWeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_chkday_2
        '
        Me._chkday_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_2, CType(2, Short))
        Me._chkday_2.Location = New System.Drawing.Point(214, 39)
        Me._chkday_2.Name = "_chkday_2"
        Me._chkday_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_2.Size = New System.Drawing.Size(51, 16)
        Me._chkday_2.TabIndex = 50
        Me._chkday_2.Text = "Tue"
        '
        '_chkday_3
        '
        Me._chkday_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_3, CType(3, Short))
        Me._chkday_3.Location = New System.Drawing.Point(214, 57)
        Me._chkday_3.Name = "_chkday_3"
        Me._chkday_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_3.Size = New System.Drawing.Size(51, 15)
        Me._chkday_3.TabIndex = 51
        Me._chkday_3.Text = "Wed"
        '
        '_chkday_4
        '
        Me._chkday_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_4, CType(4, Short))
        Me._chkday_4.Location = New System.Drawing.Point(278, 21)
        Me._chkday_4.Name = "_chkday_4"
        Me._chkday_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_4.Size = New System.Drawing.Size(51, 16)
        Me._chkday_4.TabIndex = 52
        Me._chkday_4.Text = "Thu"
        '
        '_chkday_5
        '
        Me._chkday_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_5, CType(5, Short))
        Me._chkday_5.Location = New System.Drawing.Point(278, 39)
        Me._chkday_5.Name = "_chkday_5"
        Me._chkday_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_5.Size = New System.Drawing.Size(51, 16)
        Me._chkday_5.TabIndex = 53
        Me._chkday_5.Text = "Fri"
        '
        '_chkday_6
        '
        Me._chkday_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_6, CType(6, Short))
        Me._chkday_6.Location = New System.Drawing.Point(278, 57)
        Me._chkday_6.Name = "_chkday_6"
        Me._chkday_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_6.Size = New System.Drawing.Size(51, 15)
        Me._chkday_6.TabIndex = 54
        Me._chkday_6.Text = "Sat"
        '
        '_chkday_0
        '
        Me._chkday_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_0, CType(0, Short))
        Me._chkday_0.Location = New System.Drawing.Point(342, 22)
        Me._chkday_0.Name = "_chkday_0"
        Me._chkday_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_0.Size = New System.Drawing.Size(51, 16)
        Me._chkday_0.TabIndex = 55
        Me._chkday_0.Text = "Sun"
        '
        '_chkday_1
        '
        Me._chkday_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkday_1.Checked = True
        Me._chkday_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkday_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkday_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkday_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkday.SetIndex(Me._chkday_1, CType(1, Short))
        Me._chkday_1.Location = New System.Drawing.Point(214, 21)
        Me._chkday_1.Name = "_chkday_1"
        Me._chkday_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkday_1.Size = New System.Drawing.Size(51, 16)
        Me._chkday_1.TabIndex = 49
        Me._chkday_1.Text = "Mon"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(126, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "week(s) on: "
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(22, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(32, 16)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "&Every"
        '
        '_FrmScheduleInfo_0
        '
        Me._FrmScheduleInfo_0.BackColor = System.Drawing.SystemColors.Control
        Me._FrmScheduleInfo_0.Controls.Add(Me.UdDay)
        Me._FrmScheduleInfo_0.Controls.Add(Me.lblEvery)
        Me._FrmScheduleInfo_0.Controls.Add(Me.lblDays)
        Me._FrmScheduleInfo_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FrmScheduleInfo_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScheduleInfo.SetIndex(Me._FrmScheduleInfo_0, CType(0, Short))
        Me._FrmScheduleInfo_0.Location = New System.Drawing.Point(14, 111)
        Me._FrmScheduleInfo_0.Name = "_FrmScheduleInfo_0"
        Me._FrmScheduleInfo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrmScheduleInfo_0.Size = New System.Drawing.Size(402, 91)
        Me._FrmScheduleInfo_0.TabIndex = 29
        Me._FrmScheduleInfo_0.TabStop = False
        Me._FrmScheduleInfo_0.Text = "Schedule Task Daily"
        '
        'UdDay
        '
        Me.UdDay.Location = New System.Drawing.Point(64, 19)
        Me.UdDay.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.UdDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UdDay.Name = "UdDay"
        Me.UdDay.Size = New System.Drawing.Size(64, 20)
        Me.UdDay.TabIndex = 31
        Me.UdDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.BackColor = System.Drawing.Color.Transparent
        Me.lblEvery.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEvery.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEvery.Location = New System.Drawing.Point(22, 20)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEvery.Size = New System.Drawing.Size(32, 16)
        Me.lblEvery.TabIndex = 30
        Me.lblEvery.Text = "&Every"
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.BackColor = System.Drawing.Color.Transparent
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(128, 20)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(35, 16)
        Me.lblDays.TabIndex = 32
        Me.lblDays.Text = "day(s)"
        '
        '_FrmScheduleInfo_4
        '
        Me._FrmScheduleInfo_4.BackColor = System.Drawing.SystemColors.Control
        Me._FrmScheduleInfo_4.Controls.Add(Me.UDMin)
        Me._FrmScheduleInfo_4.Controls.Add(Me.Label12)
        Me._FrmScheduleInfo_4.Controls.Add(Me.Label13)
        Me._FrmScheduleInfo_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FrmScheduleInfo_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScheduleInfo.SetIndex(Me._FrmScheduleInfo_4, CType(4, Short))
        Me._FrmScheduleInfo_4.Location = New System.Drawing.Point(14, 111)
        Me._FrmScheduleInfo_4.Name = "_FrmScheduleInfo_4"
        Me._FrmScheduleInfo_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrmScheduleInfo_4.Size = New System.Drawing.Size(401, 91)
        Me._FrmScheduleInfo_4.TabIndex = 58
        Me._FrmScheduleInfo_4.TabStop = False
        Me._FrmScheduleInfo_4.Text = "Schedule Task When Idle"
        Me._FrmScheduleInfo_4.Visible = False
        '
        'UDMin
        '
        Me.UDMin.Location = New System.Drawing.Point(208, 19)
        Me.UDMin.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.UDMin.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDMin.Name = "UDMin"
        Me.UDMin.Size = New System.Drawing.Size(64, 20)
        Me.UDMin.TabIndex = 34
        Me.UDMin.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(22, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(187, 16)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "&When the computer has been idle for:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(272, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(50, 16)
        Me.Label13.TabIndex = 35
        Me.Label13.Text = "minute(s)"
        '
        '_FrmScheduleInfo_3
        '
        Me._FrmScheduleInfo_3.BackColor = System.Drawing.SystemColors.Control
        Me._FrmScheduleInfo_3.Controls.Add(Me.Label15)
        Me._FrmScheduleInfo_3.Controls.Add(Me.DtpOnce)
        Me._FrmScheduleInfo_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._FrmScheduleInfo_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrmScheduleInfo.SetIndex(Me._FrmScheduleInfo_3, CType(3, Short))
        Me._FrmScheduleInfo_3.Location = New System.Drawing.Point(14, 111)
        Me._FrmScheduleInfo_3.Name = "_FrmScheduleInfo_3"
        Me._FrmScheduleInfo_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._FrmScheduleInfo_3.Size = New System.Drawing.Size(401, 91)
        Me._FrmScheduleInfo_3.TabIndex = 56
        Me._FrmScheduleInfo_3.TabStop = False
        Me._FrmScheduleInfo_3.Text = "Schedule Task Once"
        Me._FrmScheduleInfo_3.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(22, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(43, 16)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "&Run on:"
        '
        'DtpOnce
        '
        Me.DtpOnce.Location = New System.Drawing.Point(72, 19)
        Me.DtpOnce.Name = "DtpOnce"
        Me.DtpOnce.Size = New System.Drawing.Size(224, 20)
        Me.DtpOnce.TabIndex = 37
        Me.DtpOnce.Value = New Date(2006, 8, 31, 16, 48, 0, 234)
        '
        'PnlListSelection
        '
        Me.PnlListSelection.Controls.Add(Me.GrdListUrl)
        Me.PnlListSelection.Controls.Add(Me.LstList)
        Me.PnlListSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlListSelection.DockPadding.Bottom = 3
        Me.PnlListSelection.DockPadding.Left = 4
        Me.PnlListSelection.DockPadding.Right = 2
        Me.PnlListSelection.DockPadding.Top = 3
        Me.PnlListSelection.Location = New System.Drawing.Point(1, 59)
        Me.PnlListSelection.Name = "PnlListSelection"
        Me.PnlListSelection.Size = New System.Drawing.Size(542, 179)
        Me.PnlListSelection.TabIndex = 62
        Me.PnlListSelection.Tag = "LIST"
        Me.PnlListSelection.Visible = False
        '
        'GrdListUrl
        '
        Me.GrdListUrl.ContainingControl = Me
        Me.GrdListUrl.DataSource = Nothing
        Me.GrdListUrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdListUrl.Location = New System.Drawing.Point(4, 33)
        Me.GrdListUrl.Name = "GrdListUrl"
        Me.GrdListUrl.OcxState = CType(resources.GetObject("GrdListUrl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdListUrl.RightToLeft = False
        Me.GrdListUrl.Size = New System.Drawing.Size(536, 143)
        Me.GrdListUrl.TabIndex = 72
        '
        'LstList
        '
        Me.LstList.Dock = System.Windows.Forms.DockStyle.Top
        Me.LstList.Location = New System.Drawing.Point(4, 3)
        Me.LstList.Name = "LstList"
        Me.LstList.Size = New System.Drawing.Size(536, 30)
        Me.LstList.TabIndex = 71
        Me.LstList.Visible = False
        '
        'pnlSiteAreaSelection
        '
        Me.pnlSiteAreaSelection.Controls.Add(Me.grdSiteUrl)
        Me.pnlSiteAreaSelection.Controls.Add(Me.LstSite)
        Me.pnlSiteAreaSelection.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlSiteAreaSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSiteAreaSelection.DockPadding.Bottom = 3
        Me.pnlSiteAreaSelection.DockPadding.Left = 4
        Me.pnlSiteAreaSelection.DockPadding.Right = 2
        Me.pnlSiteAreaSelection.DockPadding.Top = 3
        Me.pnlSiteAreaSelection.Location = New System.Drawing.Point(1, 59)
        Me.pnlSiteAreaSelection.Name = "pnlSiteAreaSelection"
        Me.pnlSiteAreaSelection.Size = New System.Drawing.Size(542, 179)
        Me.pnlSiteAreaSelection.TabIndex = 58
        Me.pnlSiteAreaSelection.Tag = "SITE"
        Me.pnlSiteAreaSelection.Visible = False
        '
        'grdSiteUrl
        '
        Me.grdSiteUrl.ContainingControl = Me
        Me.grdSiteUrl.DataSource = Nothing
        Me.grdSiteUrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSiteUrl.Location = New System.Drawing.Point(4, 33)
        Me.grdSiteUrl.Name = "grdSiteUrl"
        Me.grdSiteUrl.OcxState = CType(resources.GetObject("grdSiteUrl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdSiteUrl.RightToLeft = False
        Me.grdSiteUrl.Size = New System.Drawing.Size(536, 143)
        Me.grdSiteUrl.TabIndex = 69
        '
        'LstSite
        '
        Me.LstSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.LstSite.Location = New System.Drawing.Point(4, 3)
        Me.LstSite.MultiColumn = True
        Me.LstSite.Name = "LstSite"
        Me.LstSite.Size = New System.Drawing.Size(536, 30)
        Me.LstSite.TabIndex = 72
        Me.LstSite.Visible = False
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.grdSummary)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSummary.DockPadding.Bottom = 3
        Me.pnlSummary.DockPadding.Left = 4
        Me.pnlSummary.DockPadding.Right = 2
        Me.pnlSummary.DockPadding.Top = 3
        Me.pnlSummary.Location = New System.Drawing.Point(1, 59)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(542, 179)
        Me.pnlSummary.TabIndex = 73
        Me.pnlSummary.Visible = False
        '
        'grdSummary
        '
        Me.grdSummary.ContainingControl = Me
        Me.grdSummary.DataSource = Nothing
        Me.grdSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSummary.Location = New System.Drawing.Point(4, 3)
        Me.grdSummary.Name = "grdSummary"
        Me.grdSummary.OcxState = CType(resources.GetObject("grdSummary.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdSummary.RightToLeft = False
        Me.grdSummary.Size = New System.Drawing.Size(536, 173)
        Me.grdSummary.TabIndex = 68
        '
        'grdTempExport
        '
        Me.grdTempExport.ContainingControl = Me
        Me.grdTempExport.DataSource = Nothing
        Me.grdTempExport.Location = New System.Drawing.Point(16, 15)
        Me.grdTempExport.Name = "grdTempExport"
        Me.grdTempExport.OcxState = CType(resources.GetObject("grdTempExport.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdTempExport.RightToLeft = False
        Me.grdTempExport.Size = New System.Drawing.Size(388, 108)
        Me.grdTempExport.TabIndex = 71
        Me.grdTempExport.Visible = False
        '
        'GrdExport
        '
        Me.GrdExport.ContainingControl = Me
        Me.GrdExport.DataSource = Nothing
        Me.GrdExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdExport.Location = New System.Drawing.Point(4, 3)
        Me.GrdExport.Name = "GrdExport"
        Me.GrdExport.OcxState = CType(resources.GetObject("GrdExport.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdExport.RightToLeft = False
        Me.GrdExport.Size = New System.Drawing.Size(536, 173)
        Me.GrdExport.TabIndex = 0
        '
        'PnlExportOptions
        '
        Me.PnlExportOptions.Controls.Add(Me.GrdExport)
        Me.PnlExportOptions.Controls.Add(Me.grdTempExport)
        Me.PnlExportOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlExportOptions.DockPadding.Bottom = 3
        Me.PnlExportOptions.DockPadding.Left = 4
        Me.PnlExportOptions.DockPadding.Right = 2
        Me.PnlExportOptions.DockPadding.Top = 3
        Me.PnlExportOptions.Location = New System.Drawing.Point(1, 59)
        Me.PnlExportOptions.Name = "PnlExportOptions"
        Me.PnlExportOptions.Size = New System.Drawing.Size(542, 179)
        Me.PnlExportOptions.TabIndex = 69
        Me.PnlExportOptions.Visible = False
        '
        'PnlReportCriteria
        '
        Me.PnlReportCriteria.Controls.Add(Me.grdCriteria)
        Me.PnlReportCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlReportCriteria.DockPadding.Bottom = 3
        Me.PnlReportCriteria.DockPadding.Left = 4
        Me.PnlReportCriteria.DockPadding.Right = 2
        Me.PnlReportCriteria.DockPadding.Top = 3
        Me.PnlReportCriteria.Location = New System.Drawing.Point(1, 59)
        Me.PnlReportCriteria.Name = "PnlReportCriteria"
        Me.PnlReportCriteria.Size = New System.Drawing.Size(542, 179)
        Me.PnlReportCriteria.TabIndex = 66
        Me.PnlReportCriteria.Visible = False
        '
        'grdCriteria
        '
        Me.grdCriteria.ContainingControl = Me
        Me.grdCriteria.DataSource = Nothing
        Me.grdCriteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCriteria.Location = New System.Drawing.Point(4, 3)
        Me.grdCriteria.Name = "grdCriteria"
        Me.grdCriteria.OcxState = CType(resources.GetObject("grdCriteria.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdCriteria.RightToLeft = False
        Me.grdCriteria.Size = New System.Drawing.Size(536, 173)
        Me.grdCriteria.TabIndex = 67
        '
        'Tv_ReportSelection
        '
        Me.Tv_ReportSelection.BackColor = System.Drawing.SystemColors.Window
        Me.Tv_ReportSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tv_ReportSelection.ImageIndex = -1
        Me.Tv_ReportSelection.Indent = 23
        Me.Tv_ReportSelection.Location = New System.Drawing.Point(4, 3)
        Me.Tv_ReportSelection.Name = "Tv_ReportSelection"
        Me.Tv_ReportSelection.SelectedImageIndex = -1
        Me.Tv_ReportSelection.ShowLines = False
        Me.Tv_ReportSelection.ShowRootLines = False
        Me.Tv_ReportSelection.Size = New System.Drawing.Size(536, 173)
        Me.Tv_ReportSelection.TabIndex = 57
        '
        'PnlReportSelection
        '
        Me.PnlReportSelection.Controls.Add(Me.Tv_ReportSelection)
        Me.PnlReportSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlReportSelection.DockPadding.Bottom = 3
        Me.PnlReportSelection.DockPadding.Left = 4
        Me.PnlReportSelection.DockPadding.Right = 2
        Me.PnlReportSelection.DockPadding.Top = 3
        Me.PnlReportSelection.Location = New System.Drawing.Point(1, 59)
        Me.PnlReportSelection.Name = "PnlReportSelection"
        Me.PnlReportSelection.Size = New System.Drawing.Size(542, 179)
        Me.PnlReportSelection.TabIndex = 56
        Me.PnlReportSelection.Visible = False
        '
        'GrpSep1
        '
        Me.GrpSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpSep1.Location = New System.Drawing.Point(1, 57)
        Me.GrpSep1.Name = "GrpSep1"
        Me.GrpSep1.Size = New System.Drawing.Size(542, 2)
        Me.GrpSep1.TabIndex = 77
        Me.GrpSep1.TabStop = False
        '
        'tlpCriteria
        '
        Me.tlpCriteria.AutoPopDelay = 5000
        Me.tlpCriteria.InitialDelay = 1000
        Me.tlpCriteria.ReshowDelay = 15000
        '
        'pnlWelcomeStep
        '
        Me.pnlWelcomeStep.BackColor = System.Drawing.SystemColors.Control
        Me.pnlWelcomeStep.Controls.Add(Me.lblContinue)
        Me.pnlWelcomeStep.Controls.Add(Me.rtWizardDescription)
        Me.pnlWelcomeStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWelcomeStep.DockPadding.Bottom = 3
        Me.pnlWelcomeStep.DockPadding.Left = 4
        Me.pnlWelcomeStep.DockPadding.Right = 2
        Me.pnlWelcomeStep.DockPadding.Top = 3
        Me.pnlWelcomeStep.Location = New System.Drawing.Point(1, 1)
        Me.pnlWelcomeStep.Name = "pnlWelcomeStep"
        Me.pnlWelcomeStep.Size = New System.Drawing.Size(542, 322)
        Me.pnlWelcomeStep.TabIndex = 78
        Me.pnlWelcomeStep.Visible = False
        '
        'lblContinue
        '
        Me.lblContinue.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblContinue.Location = New System.Drawing.Point(4, 297)
        Me.lblContinue.Name = "lblContinue"
        Me.lblContinue.Size = New System.Drawing.Size(536, 22)
        Me.lblContinue.TabIndex = 1
        Me.lblContinue.Text = "To continue, click 'Next'"
        '
        'rtWizardDescription
        '
        Me.rtWizardDescription.BackColor = System.Drawing.SystemColors.Control
        Me.rtWizardDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtWizardDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtWizardDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtWizardDescription.Location = New System.Drawing.Point(4, 3)
        Me.rtWizardDescription.Name = "rtWizardDescription"
        Me.rtWizardDescription.ReadOnly = True
        Me.rtWizardDescription.Size = New System.Drawing.Size(536, 316)
        Me.rtWizardDescription.TabIndex = 0
        Me.rtWizardDescription.Text = ""
        '
        'pnlVirtualServer
        '
        Me.pnlVirtualServer.Controls.Add(Me.grdVirtualServer)
        Me.pnlVirtualServer.Controls.Add(Me.lstVirtualServer)
        Me.pnlVirtualServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlVirtualServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVirtualServer.DockPadding.Bottom = 3
        Me.pnlVirtualServer.DockPadding.Left = 4
        Me.pnlVirtualServer.DockPadding.Right = 2
        Me.pnlVirtualServer.DockPadding.Top = 3
        Me.pnlVirtualServer.Location = New System.Drawing.Point(1, 59)
        Me.pnlVirtualServer.Name = "pnlVirtualServer"
        Me.pnlVirtualServer.Size = New System.Drawing.Size(542, 179)
        Me.pnlVirtualServer.TabIndex = 79
        Me.pnlVirtualServer.Tag = "VIRTUALSERVER"
        Me.pnlVirtualServer.Visible = False
        '
        'grdVirtualServer
        '
        Me.grdVirtualServer.ContainingControl = Me
        Me.grdVirtualServer.DataSource = Nothing
        Me.grdVirtualServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdVirtualServer.Location = New System.Drawing.Point(4, 33)
        Me.grdVirtualServer.Name = "grdVirtualServer"
        Me.grdVirtualServer.OcxState = CType(resources.GetObject("grdVirtualServer.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdVirtualServer.RightToLeft = False
        Me.grdVirtualServer.Size = New System.Drawing.Size(536, 143)
        Me.grdVirtualServer.TabIndex = 69
        '
        'lstVirtualServer
        '
        Me.lstVirtualServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstVirtualServer.Location = New System.Drawing.Point(4, 3)
        Me.lstVirtualServer.MultiColumn = True
        Me.lstVirtualServer.Name = "lstVirtualServer"
        Me.lstVirtualServer.Size = New System.Drawing.Size(536, 30)
        Me.lstVirtualServer.TabIndex = 72
        Me.lstVirtualServer.Visible = False
        '
        'LblNoPassword
        '
        Me.LblNoPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNoPassword.Image = CType(resources.GetObject("LblNoPassword.Image"), System.Drawing.Image)
        Me.LblNoPassword.Location = New System.Drawing.Point(520, 33)
        Me.LblNoPassword.Name = "LblNoPassword"
        Me.LblNoPassword.Size = New System.Drawing.Size(16, 15)
        Me.LblNoPassword.TabIndex = 62
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 67)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(608, 3)
        Me.GroupBox1.TabIndex = 61
        Me.GroupBox1.TabStop = False
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CalendarFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpStartTime.CustomFormat = "hh:mm tt"
        Me.dtpStartTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime.Location = New System.Drawing.Point(326, 82)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(88, 20)
        Me.dtpStartTime.TabIndex = 27
        Me.dtpStartTime.Value = New Date(1999, 1, 13, 0, 0, 0, 0)
        '
        'lblRunAs
        '
        Me.lblRunAs.AutoSize = True
        Me.lblRunAs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunAs.Location = New System.Drawing.Point(15, 32)
        Me.lblRunAs.Name = "lblRunAs"
        Me.lblRunAs.Size = New System.Drawing.Size(46, 16)
        Me.lblRunAs.TabIndex = 21
        Me.lblRunAs.Text = "&Run as :"
        '
        'lblSelected
        '
        Me.lblSelected.AcceptsReturn = True
        Me.lblSelected.AutoSize = False
        Me.lblSelected.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelected.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSelected.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblSelected.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelected.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSelected.Location = New System.Drawing.Point(14, 205)
        Me.lblSelected.MaxLength = 0
        Me.lblSelected.Multiline = True
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.ReadOnly = True
        Me.lblSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelected.Size = New System.Drawing.Size(522, 27)
        Me.lblSelected.TabIndex = 20
        Me.lblSelected.TabStop = False
        Me.lblSelected.Text = "Schedule description"
        '
        'TxtTaskName
        '
        Me.TxtTaskName.AcceptsReturn = True
        Me.TxtTaskName.AutoSize = False
        Me.TxtTaskName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtTaskName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtTaskName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTaskName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtTaskName.Location = New System.Drawing.Point(84, 6)
        Me.TxtTaskName.MaxLength = 100
        Me.TxtTaskName.Name = "TxtTaskName"
        Me.TxtTaskName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtTaskName.Size = New System.Drawing.Size(332, 19)
        Me.TxtTaskName.TabIndex = 19
        Me.TxtTaskName.Text = ""
        '
        'LblTaskName
        '
        Me.LblTaskName.AutoSize = True
        Me.LblTaskName.BackColor = System.Drawing.Color.Transparent
        Me.LblTaskName.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblTaskName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTaskName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblTaskName.Location = New System.Drawing.Point(14, 6)
        Me.LblTaskName.Name = "LblTaskName"
        Me.LblTaskName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblTaskName.Size = New System.Drawing.Size(68, 16)
        Me.LblTaskName.TabIndex = 18
        Me.LblTaskName.Text = "Tas&k name : "
        '
        'txtRunas
        '
        Me.txtRunas.AcceptsReturn = True
        Me.txtRunas.AutoSize = False
        Me.txtRunas.BackColor = System.Drawing.SystemColors.Window
        Me.txtRunas.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRunas.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRunas.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRunas.Location = New System.Drawing.Point(84, 30)
        Me.txtRunas.MaxLength = 0
        Me.txtRunas.Name = "txtRunas"
        Me.txtRunas.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRunas.Size = New System.Drawing.Size(332, 19)
        Me.txtRunas.TabIndex = 22
        Me.txtRunas.Text = ""
        '
        'cmdSetpassword
        '
        Me.cmdSetpassword.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSetpassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSetpassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetpassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetpassword.Location = New System.Drawing.Point(419, 30)
        Me.cmdSetpassword.Name = "cmdSetpassword"
        Me.cmdSetpassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSetpassword.Size = New System.Drawing.Size(99, 24)
        Me.cmdSetpassword.TabIndex = 23
        Me.cmdSetpassword.Text = "Set &Password..."
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(82, 52)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(143, 16)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "(Domain Name\ User Name)"
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.BackColor = System.Drawing.Color.Transparent
        Me.lblStartTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartTime.Location = New System.Drawing.Point(268, 84)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartTime.Size = New System.Drawing.Size(54, 16)
        Me.lblStartTime.TabIndex = 26
        Me.lblStartTime.Text = "S&tart time:"
        '
        'cboScheduleTask
        '
        Me.cboScheduleTask.BackColor = System.Drawing.SystemColors.Window
        Me.cboScheduleTask.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboScheduleTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScheduleTask.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboScheduleTask.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboScheduleTask.ItemHeight = 14
        Me.cboScheduleTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle"})
        Me.cboScheduleTask.Location = New System.Drawing.Point(98, 82)
        Me.cboScheduleTask.Name = "cboScheduleTask"
        Me.cboScheduleTask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboScheduleTask.Size = New System.Drawing.Size(162, 22)
        Me.cboScheduleTask.TabIndex = 25
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(14, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(76, 16)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "&Schedule task:"
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdvanced.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdvanced.Location = New System.Drawing.Point(419, 80)
        Me.cmdAdvanced.Name = "cmdAdvanced"
        Me.cmdAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdvanced.Size = New System.Drawing.Size(99, 24)
        Me.cmdAdvanced.TabIndex = 28
        Me.cmdAdvanced.Text = "Ad&vanced..."
        '
        'PnlScheduleSettings
        '
        Me.PnlScheduleSettings.Controls.Add(Me._FrmScheduleInfo_1)
        Me.PnlScheduleSettings.Controls.Add(Me._FrmScheduleInfo_0)
        Me.PnlScheduleSettings.Controls.Add(Me.LblNoPassword)
        Me.PnlScheduleSettings.Controls.Add(Me.GroupBox1)
        Me.PnlScheduleSettings.Controls.Add(Me.dtpStartTime)
        Me.PnlScheduleSettings.Controls.Add(Me.lblRunAs)
        Me.PnlScheduleSettings.Controls.Add(Me.lblSelected)
        Me.PnlScheduleSettings.Controls.Add(Me.TxtTaskName)
        Me.PnlScheduleSettings.Controls.Add(Me.LblTaskName)
        Me.PnlScheduleSettings.Controls.Add(Me.txtRunas)
        Me.PnlScheduleSettings.Controls.Add(Me.cmdSetpassword)
        Me.PnlScheduleSettings.Controls.Add(Me.Label17)
        Me.PnlScheduleSettings.Controls.Add(Me.lblStartTime)
        Me.PnlScheduleSettings.Controls.Add(Me.cboScheduleTask)
        Me.PnlScheduleSettings.Controls.Add(Me.Label9)
        Me.PnlScheduleSettings.Controls.Add(Me.cmdAdvanced)
        Me.PnlScheduleSettings.Controls.Add(Me._FrmScheduleInfo_2)
        Me.PnlScheduleSettings.Controls.Add(Me._FrmScheduleInfo_4)
        Me.PnlScheduleSettings.Controls.Add(Me._FrmScheduleInfo_3)
        Me.PnlScheduleSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlScheduleSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlScheduleSettings.Location = New System.Drawing.Point(1, 59)
        Me.PnlScheduleSettings.Name = "PnlScheduleSettings"
        Me.PnlScheduleSettings.Size = New System.Drawing.Size(542, 179)
        Me.PnlScheduleSettings.TabIndex = 2
        Me.PnlScheduleSettings.Visible = False
        '
        'cmdSpecifyScopeAndURL
        '
        Me.cmdSpecifyScopeAndURL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSpecifyScopeAndURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpecifyScopeAndURL.Location = New System.Drawing.Point(288, 2)
        Me.cmdSpecifyScopeAndURL.Name = "cmdSpecifyScopeAndURL"
        Me.cmdSpecifyScopeAndURL.Size = New System.Drawing.Size(76, 23)
        Me.cmdSpecifyScopeAndURL.TabIndex = 66
        Me.cmdSpecifyScopeAndURL.Text = "&Add / Edit"
        '
        'cmdRemoveURL
        '
        Me.cmdRemoveURL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveURL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRemoveURL.ImageIndex = 0
        Me.cmdRemoveURL.ImageList = Me.ImageList1
        Me.cmdRemoveURL.Location = New System.Drawing.Point(374, 2)
        Me.cmdRemoveURL.Name = "cmdRemoveURL"
        Me.cmdRemoveURL.Size = New System.Drawing.Size(76, 23)
        Me.cmdRemoveURL.TabIndex = 64
        Me.cmdRemoveURL.Text = "&URL"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlAddRemove
        '
        Me.pnlAddRemove.Controls.Add(Me.cmdRemoveReport)
        Me.pnlAddRemove.Controls.Add(Me.cmdSpecifyScopeAndURL)
        Me.pnlAddRemove.Controls.Add(Me.cmdRemoveURL)
        Me.pnlAddRemove.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAddRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlAddRemove.Location = New System.Drawing.Point(1, 265)
        Me.pnlAddRemove.Name = "pnlAddRemove"
        Me.pnlAddRemove.Size = New System.Drawing.Size(542, 27)
        Me.pnlAddRemove.TabIndex = 76
        Me.pnlAddRemove.Visible = False
        '
        'cmdRemoveReport
        '
        Me.cmdRemoveReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemoveReport.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdRemoveReport.ImageIndex = 0
        Me.cmdRemoveReport.ImageList = Me.ImageList1
        Me.cmdRemoveReport.Location = New System.Drawing.Point(460, 2)
        Me.cmdRemoveReport.Name = "cmdRemoveReport"
        Me.cmdRemoveReport.Size = New System.Drawing.Size(76, 23)
        Me.cmdRemoveReport.TabIndex = 67
        Me.cmdRemoveReport.Text = "&Report"
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.Location = New System.Drawing.Point(475, 1)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(61, 23)
        Me.cmdEdit.TabIndex = 72
        Me.cmdEdit.Text = "&Edit..."
        '
        'PnlEdit
        '
        Me.PnlEdit.Controls.Add(Me.cmdEdit)
        Me.PnlEdit.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PnlEdit.Location = New System.Drawing.Point(1, 238)
        Me.PnlEdit.Name = "PnlEdit"
        Me.PnlEdit.Size = New System.Drawing.Size(542, 27)
        Me.PnlEdit.TabIndex = 74
        Me.PnlEdit.Visible = False
        '
        'frmTask
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 324)
        Me.Controls.Add(Me.PnlExportOptions)
        Me.Controls.Add(Me.PnlScheduleSettings)
        Me.Controls.Add(Me.pnlSummary)
        Me.Controls.Add(Me.pnlVirtualServer)
        Me.Controls.Add(Me.pnlSiteAreaSelection)
        Me.Controls.Add(Me.PnlReportSelection)
        Me.Controls.Add(Me.PnlListSelection)
        Me.Controls.Add(Me.PnlReportCriteria)
        Me.Controls.Add(Me.PnlEdit)
        Me.Controls.Add(Me.pnlAddRemove)
        Me.Controls.Add(Me.GrpSep1)
        Me.Controls.Add(Me.PnlDescription)
        Me.Controls.Add(Me.PnlButton)
        Me.Controls.Add(Me.pnlWelcomeStep)
        Me.DockPadding.All = 1
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Power Reports Wizard"
        Me.PnlButton.ResumeLayout(False)
        Me.PnlDescription.ResumeLayout(False)
        Me.PanPictBack.ResumeLayout(False)
        CType(Me.FrmScheduleInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FrmScheduleInfo_2.ResumeLayout(False)
        CType(Me.UDMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FrmScheduleInfo_1.ResumeLayout(False)
        CType(Me.UDWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FrmScheduleInfo_0.ResumeLayout(False)
        CType(Me.UdDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FrmScheduleInfo_4.ResumeLayout(False)
        CType(Me.UDMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FrmScheduleInfo_3.ResumeLayout(False)
        Me.PnlListSelection.ResumeLayout(False)
        CType(Me.GrdListUrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSiteAreaSelection.ResumeLayout(False)
        CType(Me.grdSiteUrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSummary.ResumeLayout(False)
        CType(Me.grdSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdTempExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlExportOptions.ResumeLayout(False)
        Me.PnlReportCriteria.ResumeLayout(False)
        CType(Me.grdCriteria, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlReportSelection.ResumeLayout(False)
        Me.pnlWelcomeStep.ResumeLayout(False)
        Me.pnlVirtualServer.ResumeLayout(False)
        CType(Me.grdVirtualServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlScheduleSettings.ResumeLayout(False)
        Me.pnlAddRemove.ResumeLayout(False)
        Me.PnlEdit.ResumeLayout(False)
        CType(Me.chkday, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
