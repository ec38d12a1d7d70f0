Partial Public Class frmCriteria
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdApplyTo As System.Windows.Forms.Button
    Friend WithEvents cmbtmpURL As System.Windows.Forms.ComboBox
    Friend WithEvents LblTab As System.Windows.Forms.Label
    Friend WithEvents LblRepName As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents lblTabname As System.Windows.Forms.Label
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents cmbValue As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOR As System.Windows.Forms.Button
    Friend WithEvents cmdAND As System.Windows.Forms.Button
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents cmdClr As System.Windows.Forms.Button
    Friend WithEvents cmdclsDel As System.Windows.Forms.Button
    Friend WithEvents cmdOpenDel As System.Windows.Forms.Button
    Friend WithEvents cmdCls As System.Windows.Forms.Button
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents pnlGroupBy As System.Windows.Forms.Panel
    Friend WithEvents cmbGrpBy As System.Windows.Forms.ComboBox
    Friend WithEvents lstCriteria As System.Windows.Forms.ListBox
    Friend WithEvents pnlTopRank As System.Windows.Forms.Panel
    Friend WithEvents txtRankTop As System.Windows.Forms.TextBox
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents pnlStale As System.Windows.Forms.Panel
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents cmbStaleOperator As System.Windows.Forms.ComboBox
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents LblValue As System.Windows.Forms.Label
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents grpSep As System.Windows.Forms.GroupBox
    Friend WithEvents pnlLast_N_Days As System.Windows.Forms.Panel
    Friend WithEvents txt_N_Days As System.Windows.Forms.TextBox
    Friend WithEvents pnlNameAndURL As System.Windows.Forms.Panel
    Friend WithEvents pnlOperatorsAndValues As System.Windows.Forms.Panel
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents lblGroupBy As System.Windows.Forms.Label
    Friend WithEvents lblRecords As System.Windows.Forms.Label
    Friend WithEvents lblRankTop As System.Windows.Forms.Label
    Friend WithEvents lblStaleDays As System.Windows.Forms.Label
    Friend WithEvents lblStaleLists As System.Windows.Forms.Label
    Friend WithEvents lblInLast As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents pnlOtherOptions As System.Windows.Forms.Panel
    Friend WithEvents pnlSubOptions As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCriteria))
    Me.pnlbuttons = New System.Windows.Forms.Panel()
    Me.cmdApplyTo = New System.Windows.Forms.Button()
    Me.cmdClose = New System.Windows.Forms.Button()
    Me.cmdOk = New System.Windows.Forms.Button()
    Me.pnlNameAndURL = New System.Windows.Forms.Panel()
    Me.txtURL = New System.Windows.Forms.TextBox()
    Me.cmbtmpURL = New System.Windows.Forms.ComboBox()
    Me.LblTab = New System.Windows.Forms.Label()
    Me.LblRepName = New System.Windows.Forms.Label()
    Me.lblURL = New System.Windows.Forms.Label()
    Me.lblTabname = New System.Windows.Forms.Label()
    Me.lblReport = New System.Windows.Forms.Label()
    Me.pnlOperatorsAndValues = New System.Windows.Forms.Panel()
    Me.cmdOR = New System.Windows.Forms.Button()
    Me.cmdAND = New System.Windows.Forms.Button()
    Me.cmdOpen = New System.Windows.Forms.Button()
    Me.cmdCls = New System.Windows.Forms.Button()
    Me.cmdOpenDel = New System.Windows.Forms.Button()
    Me.cmdclsDel = New System.Windows.Forms.Button()
    Me.cmdDel = New System.Windows.Forms.Button()
    Me.cmdClr = New System.Windows.Forms.Button()
    Me.cmbValue = New System.Windows.Forms.ComboBox()
    Me.LblValue = New System.Windows.Forms.Label()
    Me.lblOperator = New System.Windows.Forms.Label()
    Me.lblField = New System.Windows.Forms.Label()
    Me.cmbOperator = New System.Windows.Forms.ComboBox()
    Me.cmbField = New System.Windows.Forms.ComboBox()
    Me.pnlGroupBy = New System.Windows.Forms.Panel()
    Me.lblGroupBy = New System.Windows.Forms.Label()
    Me.cmbGrpBy = New System.Windows.Forms.ComboBox()
    Me.pnlList = New System.Windows.Forms.Panel()
    Me.lstCriteria = New System.Windows.Forms.ListBox()
    Me.pnlTopRank = New System.Windows.Forms.Panel()
    Me.lblRecords = New System.Windows.Forms.Label()
    Me.txtRankTop = New System.Windows.Forms.TextBox()
    Me.lblRankTop = New System.Windows.Forms.Label()
    Me.pnlStale = New System.Windows.Forms.Panel()
    Me.cmbStaleOperator = New System.Windows.Forms.ComboBox()
    Me.lblStaleDays = New System.Windows.Forms.Label()
    Me.lblStaleLists = New System.Windows.Forms.Label()
    Me.txtDays = New System.Windows.Forms.TextBox()
    Me.pnlDescription = New System.Windows.Forms.Panel()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.lblDescription = New System.Windows.Forms.Label()
    Me.grpSep = New System.Windows.Forms.GroupBox()
    Me.pnlLast_N_Days = New System.Windows.Forms.Panel()
    Me.lblDays = New System.Windows.Forms.Label()
    Me.txt_N_Days = New System.Windows.Forms.TextBox()
    Me.lblInLast = New System.Windows.Forms.Label()
    Me.pnlOtherOptions = New System.Windows.Forms.Panel()
    Me.pnlSubOptions = New System.Windows.Forms.Panel()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.pnlbuttons.SuspendLayout()
    Me.pnlNameAndURL.SuspendLayout()
    Me.pnlOperatorsAndValues.SuspendLayout()
    Me.pnlGroupBy.SuspendLayout()
    Me.pnlList.SuspendLayout()
    Me.pnlTopRank.SuspendLayout()
    Me.pnlStale.SuspendLayout()
    Me.pnlDescription.SuspendLayout()
    Me.pnlLast_N_Days.SuspendLayout()
    Me.pnlOtherOptions.SuspendLayout()
    Me.pnlSubOptions.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlbuttons
    '
    Me.pnlbuttons.Controls.Add(Me.cmdApplyTo)
    Me.pnlbuttons.Controls.Add(Me.cmdClose)
    Me.pnlbuttons.Controls.Add(Me.cmdOk)
    Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlbuttons.Location = New System.Drawing.Point(0, 327)
    Me.pnlbuttons.Name = "pnlbuttons"
    Me.pnlbuttons.Size = New System.Drawing.Size(490, 24)
    Me.pnlbuttons.TabIndex = 6
    Me.pnlbuttons.TabStop = True
    '
    'cmdApplyTo
    '
    Me.cmdApplyTo.Location = New System.Drawing.Point(4, 0)
    Me.cmdApplyTo.Name = "cmdApplyTo"
    Me.cmdApplyTo.Size = New System.Drawing.Size(70, 23)
    Me.cmdApplyTo.TabIndex = 0
    Me.cmdApplyTo.Text = "Apply &to..."
    '
    'cmdClose
    '
    Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdClose.Location = New System.Drawing.Point(418, 0)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.Size = New System.Drawing.Size(70, 23)
    Me.cmdClose.TabIndex = 2
    Me.cmdClose.Text = "&Cancel"
    '
    'cmdOk
    '
    Me.cmdOk.Location = New System.Drawing.Point(345, 0)
    Me.cmdOk.Name = "cmdOk"
    Me.cmdOk.Size = New System.Drawing.Size(70, 23)
    Me.cmdOk.TabIndex = 1
    Me.cmdOk.Text = "&OK"
    '
    'pnlNameAndURL
    '
    Me.pnlNameAndURL.Controls.Add(Me.txtURL)
    Me.pnlNameAndURL.Controls.Add(Me.cmbtmpURL)
    Me.pnlNameAndURL.Controls.Add(Me.LblTab)
    Me.pnlNameAndURL.Controls.Add(Me.LblRepName)
    Me.pnlNameAndURL.Controls.Add(Me.lblURL)
    Me.pnlNameAndURL.Controls.Add(Me.lblTabname)
    Me.pnlNameAndURL.Controls.Add(Me.lblReport)
    Me.pnlNameAndURL.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlNameAndURL.Location = New System.Drawing.Point(0, 48)
    Me.pnlNameAndURL.Name = "pnlNameAndURL"
    Me.pnlNameAndURL.Size = New System.Drawing.Size(490, 66)
    Me.pnlNameAndURL.TabIndex = 0
    '
    'txtURL
    '
    Me.txtURL.Location = New System.Drawing.Point(96, 44)
    Me.txtURL.MaxLength = 255
    Me.txtURL.Name = "txtURL"
    Me.txtURL.ReadOnly = True
    Me.txtURL.Size = New System.Drawing.Size(333, 20)
    Me.txtURL.TabIndex = 6
    Me.txtURL.Text = ""
    '
    'cmbtmpURL
    '
    Me.cmbtmpURL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbtmpURL.Location = New System.Drawing.Point(96, 16)
    Me.cmbtmpURL.Name = "cmbtmpURL"
    Me.cmbtmpURL.Size = New System.Drawing.Size(241, 21)
    Me.cmbtmpURL.TabIndex = 34
    Me.cmbtmpURL.Visible = False
    '
    'LblTab
    '
    Me.LblTab.AutoSize = True
    Me.LblTab.Location = New System.Drawing.Point(96, 27)
    Me.LblTab.Name = "LblTab"
    Me.LblTab.Size = New System.Drawing.Size(0, 16)
    Me.LblTab.TabIndex = 3
    '
    'LblRepName
    '
    Me.LblRepName.AutoSize = True
    Me.LblRepName.Location = New System.Drawing.Point(96, 6)
    Me.LblRepName.Name = "LblRepName"
    Me.LblRepName.Size = New System.Drawing.Size(0, 16)
    Me.LblRepName.TabIndex = 1
    '
    'lblURL
    '
    Me.lblURL.AutoSize = True
    Me.lblURL.Location = New System.Drawing.Point(4, 49)
    Me.lblURL.Name = "lblURL"
    Me.lblURL.Size = New System.Drawing.Size(36, 16)
    Me.lblURL.TabIndex = 4
    Me.lblURL.Text = "URL : "
    '
    'lblTabname
    '
    Me.lblTabname.Location = New System.Drawing.Point(4, 27)
    Me.lblTabname.Name = "lblTabname"
    Me.lblTabname.Size = New System.Drawing.Size(84, 15)
    Me.lblTabname.TabIndex = 2
    Me.lblTabname.Text = "Report Name:"
    '
    'lblReport
    '
    Me.lblReport.Location = New System.Drawing.Point(4, 6)
    Me.lblReport.Name = "lblReport"
    Me.lblReport.Size = New System.Drawing.Size(90, 15)
    Me.lblReport.TabIndex = 0
    Me.lblReport.Text = "Report Category:"
    '
    'pnlOperatorsAndValues
    '
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdOR)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdAND)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdOpen)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdCls)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdOpenDel)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdclsDel)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdDel)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmdClr)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmbValue)
    Me.pnlOperatorsAndValues.Controls.Add(Me.LblValue)
    Me.pnlOperatorsAndValues.Controls.Add(Me.lblOperator)
    Me.pnlOperatorsAndValues.Controls.Add(Me.lblField)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmbOperator)
    Me.pnlOperatorsAndValues.Controls.Add(Me.cmbField)
    Me.pnlOperatorsAndValues.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlOperatorsAndValues.Location = New System.Drawing.Point(0, 149)
    Me.pnlOperatorsAndValues.Name = "pnlOperatorsAndValues"
    Me.pnlOperatorsAndValues.Size = New System.Drawing.Size(490, 80)
    Me.pnlOperatorsAndValues.TabIndex = 4
    '
    'cmdOR
    '
    Me.cmdOR.Location = New System.Drawing.Point(130, 48)
    Me.cmdOR.Name = "cmdOR"
    Me.cmdOR.Size = New System.Drawing.Size(120, 23)
    Me.cmdOR.TabIndex = 7
    Me.cmdOR.Text = " 'O&R' to Filter"
    '
    'cmdAND
    '
    Me.cmdAND.Location = New System.Drawing.Point(4, 48)
    Me.cmdAND.Name = "cmdAND"
    Me.cmdAND.Size = New System.Drawing.Size(124, 23)
    Me.cmdAND.TabIndex = 6
    Me.cmdAND.Text = " &Add to Filter"
    '
    'cmdOpen
    '
    Me.cmdOpen.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
    Me.cmdOpen.Location = New System.Drawing.Point(339, 48)
    Me.cmdOpen.Name = "cmdOpen"
    Me.cmdOpen.Size = New System.Drawing.Size(24, 21)
    Me.cmdOpen.TabIndex = 8
    '
    'cmdCls
    '
    Me.cmdCls.Image = CType(resources.GetObject("cmdCls.Image"), System.Drawing.Image)
    Me.cmdCls.Location = New System.Drawing.Point(363, 48)
    Me.cmdCls.Name = "cmdCls"
    Me.cmdCls.Size = New System.Drawing.Size(24, 21)
    Me.cmdCls.TabIndex = 9
    '
    'cmdOpenDel
    '
    Me.cmdOpenDel.Image = CType(resources.GetObject("cmdOpenDel.Image"), System.Drawing.Image)
    Me.cmdOpenDel.Location = New System.Drawing.Point(387, 48)
    Me.cmdOpenDel.Name = "cmdOpenDel"
    Me.cmdOpenDel.Size = New System.Drawing.Size(24, 21)
    Me.cmdOpenDel.TabIndex = 10
    '
    'cmdclsDel
    '
    Me.cmdclsDel.Image = CType(resources.GetObject("cmdclsDel.Image"), System.Drawing.Image)
    Me.cmdclsDel.Location = New System.Drawing.Point(411, 48)
    Me.cmdclsDel.Name = "cmdclsDel"
    Me.cmdclsDel.Size = New System.Drawing.Size(24, 21)
    Me.cmdclsDel.TabIndex = 11
    '
    'cmdDel
    '
    Me.cmdDel.Image = CType(resources.GetObject("cmdDel.Image"), System.Drawing.Image)
    Me.cmdDel.Location = New System.Drawing.Point(435, 48)
    Me.cmdDel.Name = "cmdDel"
    Me.cmdDel.Size = New System.Drawing.Size(24, 21)
    Me.cmdDel.TabIndex = 12
    '
    'cmdClr
    '
    Me.cmdClr.Image = CType(resources.GetObject("cmdClr.Image"), System.Drawing.Image)
    Me.cmdClr.Location = New System.Drawing.Point(459, 48)
    Me.cmdClr.Name = "cmdClr"
    Me.cmdClr.Size = New System.Drawing.Size(24, 21)
    Me.cmdClr.TabIndex = 13
    '
    'cmbValue
    '
    Me.cmbValue.ItemHeight = 13
    Me.cmbValue.Location = New System.Drawing.Point(324, 21)
    Me.cmbValue.Name = "cmbValue"
    Me.cmbValue.Size = New System.Drawing.Size(159, 21)
    Me.cmbValue.TabIndex = 5
    '
    'LblValue
    '
    Me.LblValue.AutoSize = True
    Me.LblValue.Location = New System.Drawing.Point(326, 5)
    Me.LblValue.Name = "LblValue"
    Me.LblValue.Size = New System.Drawing.Size(36, 16)
    Me.LblValue.TabIndex = 4
    Me.LblValue.Text = "&Value "
    '
    'lblOperator
    '
    Me.lblOperator.AutoSize = True
    Me.lblOperator.Location = New System.Drawing.Point(163, 5)
    Me.lblOperator.Name = "lblOperator"
    Me.lblOperator.Size = New System.Drawing.Size(52, 16)
    Me.lblOperator.TabIndex = 2
    Me.lblOperator.Text = "O&perator "
    '
    'lblField
    '
    Me.lblField.AutoSize = True
    Me.lblField.Location = New System.Drawing.Point(5, 5)
    Me.lblField.Name = "lblField"
    Me.lblField.Size = New System.Drawing.Size(32, 16)
    Me.lblField.TabIndex = 0
    Me.lblField.Text = "&Field "
    '
    'cmbOperator
    '
    Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbOperator.DropDownWidth = 120
    Me.cmbOperator.ItemHeight = 13
    Me.cmbOperator.Location = New System.Drawing.Point(164, 21)
    Me.cmbOperator.Name = "cmbOperator"
    Me.cmbOperator.Size = New System.Drawing.Size(152, 21)
    Me.cmbOperator.TabIndex = 3
    '
    'cmbField
    '
    Me.cmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbField.DropDownWidth = 140
    Me.cmbField.ItemHeight = 13
    Me.cmbField.Location = New System.Drawing.Point(4, 21)
    Me.cmbField.Name = "cmbField"
    Me.cmbField.Size = New System.Drawing.Size(152, 21)
    Me.cmbField.TabIndex = 1
    '
    'pnlGroupBy
    '
    Me.pnlGroupBy.Controls.Add(Me.lblGroupBy)
    Me.pnlGroupBy.Controls.Add(Me.cmbGrpBy)
    Me.pnlGroupBy.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlGroupBy.Location = New System.Drawing.Point(0, 0)
    Me.pnlGroupBy.Name = "pnlGroupBy"
    Me.pnlGroupBy.Size = New System.Drawing.Size(280, 28)
    Me.pnlGroupBy.TabIndex = 2
    '
    'lblGroupBy
    '
    Me.lblGroupBy.AutoSize = True
    Me.lblGroupBy.Location = New System.Drawing.Point(4, 4)
    Me.lblGroupBy.Name = "lblGroupBy"
    Me.lblGroupBy.Size = New System.Drawing.Size(55, 16)
    Me.lblGroupBy.TabIndex = 0
    Me.lblGroupBy.Text = "Group By:"
    '
    'cmbGrpBy
    '
    Me.cmbGrpBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbGrpBy.Location = New System.Drawing.Point(95, 3)
    Me.cmbGrpBy.Name = "cmbGrpBy"
    Me.cmbGrpBy.Size = New System.Drawing.Size(177, 21)
    Me.cmbGrpBy.TabIndex = 1
    '
    'pnlList
    '
    Me.pnlList.Controls.Add(Me.lstCriteria)
    Me.pnlList.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlList.DockPadding.Bottom = 4
    Me.pnlList.DockPadding.Left = 3
    Me.pnlList.DockPadding.Right = 3
    Me.pnlList.Location = New System.Drawing.Point(0, 229)
    Me.pnlList.Name = "pnlList"
    Me.pnlList.Size = New System.Drawing.Size(490, 98)
    Me.pnlList.TabIndex = 5
    '
    'lstCriteria
    '
    Me.lstCriteria.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lstCriteria.HorizontalExtent = 2
    Me.lstCriteria.IntegralHeight = False
    Me.lstCriteria.Location = New System.Drawing.Point(3, 0)
    Me.lstCriteria.Name = "lstCriteria"
    Me.lstCriteria.Size = New System.Drawing.Size(484, 94)
    Me.lstCriteria.TabIndex = 0
    '
    'pnlTopRank
    '
    Me.pnlTopRank.Controls.Add(Me.lblRecords)
    Me.pnlTopRank.Controls.Add(Me.txtRankTop)
    Me.pnlTopRank.Controls.Add(Me.lblRankTop)
    Me.pnlTopRank.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlTopRank.Location = New System.Drawing.Point(0, 0)
    Me.pnlTopRank.Name = "pnlTopRank"
    Me.pnlTopRank.Size = New System.Drawing.Size(210, 28)
    Me.pnlTopRank.TabIndex = 1
    '
    'lblRecords
    '
    Me.lblRecords.AutoSize = True
    Me.lblRecords.Location = New System.Drawing.Point(104, 4)
    Me.lblRecords.Name = "lblRecords"
    Me.lblRecords.Size = New System.Drawing.Size(42, 16)
    Me.lblRecords.TabIndex = 2
    Me.lblRecords.Text = "records"
    '
    'txtRankTop
    '
    Me.txtRankTop.Location = New System.Drawing.Point(54, 3)
    Me.txtRankTop.MaxLength = 4
    Me.txtRankTop.Name = "txtRankTop"
    Me.txtRankTop.Size = New System.Drawing.Size(43, 20)
    Me.txtRankTop.TabIndex = 1
    Me.txtRankTop.Text = ""
    '
    'lblRankTop
    '
    Me.lblRankTop.AutoSize = True
    Me.lblRankTop.Location = New System.Drawing.Point(7, 4)
    Me.lblRankTop.Name = "lblRankTop"
    Me.lblRankTop.Size = New System.Drawing.Size(45, 16)
    Me.lblRankTop.TabIndex = 0
    Me.lblRankTop.Text = "Display:"
    '
    'pnlStale
    '
    Me.pnlStale.Controls.Add(Me.cmbStaleOperator)
    Me.pnlStale.Controls.Add(Me.lblStaleDays)
    Me.pnlStale.Controls.Add(Me.lblStaleLists)
    Me.pnlStale.Controls.Add(Me.txtDays)
    Me.pnlStale.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlStale.Location = New System.Drawing.Point(0, 0)
    Me.pnlStale.Name = "pnlStale"
    Me.pnlStale.Size = New System.Drawing.Size(210, 28)
    Me.pnlStale.TabIndex = 0
    '
    'cmbStaleOperator
    '
    Me.cmbStaleOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbStaleOperator.Items.AddRange(New Object() {">", ">=", "="})
    Me.cmbStaleOperator.Location = New System.Drawing.Point(52, 3)
    Me.cmbStaleOperator.Name = "cmbStaleOperator"
    Me.cmbStaleOperator.Size = New System.Drawing.Size(53, 21)
    Me.cmbStaleOperator.TabIndex = 1
    '
    'lblStaleDays
    '
    Me.lblStaleDays.AutoSize = True
    Me.lblStaleDays.Location = New System.Drawing.Point(148, 4)
    Me.lblStaleDays.Name = "lblStaleDays"
    Me.lblStaleDays.Size = New System.Drawing.Size(28, 16)
    Me.lblStaleDays.TabIndex = 3
    Me.lblStaleDays.Text = "days"
    '
    'lblStaleLists
    '
    Me.lblStaleLists.AutoSize = True
    Me.lblStaleLists.Location = New System.Drawing.Point(4, 4)
    Me.lblStaleLists.Name = "lblStaleLists"
    Me.lblStaleLists.Size = New System.Drawing.Size(45, 16)
    Me.lblStaleLists.TabIndex = 0
    Me.lblStaleLists.Text = "Display:"
    '
    'txtDays
    '
    Me.txtDays.Location = New System.Drawing.Point(108, 3)
    Me.txtDays.Name = "txtDays"
    Me.txtDays.Size = New System.Drawing.Size(34, 20)
    Me.txtDays.TabIndex = 2
    Me.txtDays.Text = ""
    '
    'pnlDescription
    '
    Me.pnlDescription.BackColor = System.Drawing.Color.White
    Me.pnlDescription.Controls.Add(Me.GroupBox3)
    Me.pnlDescription.Controls.Add(Me.lblDescription)
    Me.pnlDescription.Controls.Add(Me.grpSep)
    Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
    Me.pnlDescription.Name = "pnlDescription"
    Me.pnlDescription.Size = New System.Drawing.Size(490, 48)
    Me.pnlDescription.TabIndex = 41
    '
    'GroupBox3
    '
    Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.GroupBox3.Location = New System.Drawing.Point(0, 41)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(490, 7)
    Me.GroupBox3.TabIndex = 44
    Me.GroupBox3.TabStop = False
    '
    'lblDescription
    '
    Me.lblDescription.BackColor = System.Drawing.Color.White
    Me.lblDescription.Location = New System.Drawing.Point(0, 4)
    Me.lblDescription.Name = "lblDescription"
    Me.lblDescription.Size = New System.Drawing.Size(492, 40)
    Me.lblDescription.TabIndex = 0
    Me.lblDescription.Text = "Specify conditions for filtering the report data. Choose a field name from the dr" & _
        "opdown, select an operator and specify a value in the value dropdown. You can us" & _
        "e 'AND' to filter, 'OR' to filter, parenthesis buttons to build enhanced filter " & _
        "condition."
    '
    'grpSep
    '
    Me.grpSep.Location = New System.Drawing.Point(-11, 41)
    Me.grpSep.Name = "grpSep"
    Me.grpSep.Size = New System.Drawing.Size(496, 3)
    Me.grpSep.TabIndex = 43
    Me.grpSep.TabStop = False
    Me.grpSep.Text = "GroupBox1"
    '
    'pnlLast_N_Days
    '
    Me.pnlLast_N_Days.Controls.Add(Me.lblDays)
    Me.pnlLast_N_Days.Controls.Add(Me.txt_N_Days)
    Me.pnlLast_N_Days.Controls.Add(Me.lblInLast)
    Me.pnlLast_N_Days.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlLast_N_Days.Location = New System.Drawing.Point(0, 0)
    Me.pnlLast_N_Days.Name = "pnlLast_N_Days"
    Me.pnlLast_N_Days.Size = New System.Drawing.Size(210, 28)
    Me.pnlLast_N_Days.TabIndex = 42
    '
    'lblDays
    '
    Me.lblDays.AutoSize = True
    Me.lblDays.Location = New System.Drawing.Point(134, 4)
    Me.lblDays.Name = "lblDays"
    Me.lblDays.Size = New System.Drawing.Size(28, 16)
    Me.lblDays.TabIndex = 5
    Me.lblDays.Text = "days"
    '
    'txt_N_Days
    '
    Me.txt_N_Days.Location = New System.Drawing.Point(95, 4)
    Me.txt_N_Days.Name = "txt_N_Days"
    Me.txt_N_Days.Size = New System.Drawing.Size(34, 20)
    Me.txt_N_Days.TabIndex = 4
    Me.txt_N_Days.Text = ""
    '
    'lblInLast
    '
    Me.lblInLast.AutoSize = True
    Me.lblInLast.Location = New System.Drawing.Point(4, 4)
    Me.lblInLast.Name = "lblInLast"
    Me.lblInLast.Size = New System.Drawing.Size(82, 16)
    Me.lblInLast.TabIndex = 0
    Me.lblInLast.Text = "Display for last:"
    '
    'pnlOtherOptions
    '
    Me.pnlOtherOptions.Controls.Add(Me.pnlSubOptions)
    Me.pnlOtherOptions.Controls.Add(Me.pnlGroupBy)
    Me.pnlOtherOptions.Controls.Add(Me.GroupBox2)
    Me.pnlOtherOptions.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlOtherOptions.Location = New System.Drawing.Point(0, 114)
    Me.pnlOtherOptions.Name = "pnlOtherOptions"
    Me.pnlOtherOptions.Size = New System.Drawing.Size(490, 35)
    Me.pnlOtherOptions.TabIndex = 43
    '
    'pnlSubOptions
    '
    Me.pnlSubOptions.Controls.Add(Me.pnlLast_N_Days)
    Me.pnlSubOptions.Controls.Add(Me.pnlStale)
    Me.pnlSubOptions.Controls.Add(Me.pnlTopRank)
    Me.pnlSubOptions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlSubOptions.Location = New System.Drawing.Point(280, 0)
    Me.pnlSubOptions.Name = "pnlSubOptions"
    Me.pnlSubOptions.Size = New System.Drawing.Size(210, 28)
    Me.pnlSubOptions.TabIndex = 3
    '
    'GroupBox2
    '
    Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.GroupBox2.Location = New System.Drawing.Point(0, 28)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(490, 7)
    Me.GroupBox2.TabIndex = 37
    Me.GroupBox2.TabStop = False
    '
    'frmCriteria
    '
    Me.AcceptButton = Me.cmdOk
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.cmdClose
    Me.ClientSize = New System.Drawing.Size(490, 351)
    Me.Controls.Add(Me.pnlList)
    Me.Controls.Add(Me.pnlOperatorsAndValues)
    Me.Controls.Add(Me.pnlbuttons)
    Me.Controls.Add(Me.pnlOtherOptions)
    Me.Controls.Add(Me.pnlNameAndURL)
    Me.Controls.Add(Me.pnlDescription)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmCriteria"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Report Criteria"
    Me.pnlbuttons.ResumeLayout(False)
    Me.pnlNameAndURL.ResumeLayout(False)
    Me.pnlOperatorsAndValues.ResumeLayout(False)
    Me.pnlGroupBy.ResumeLayout(False)
    Me.pnlList.ResumeLayout(False)
    Me.pnlTopRank.ResumeLayout(False)
    Me.pnlStale.ResumeLayout(False)
    Me.pnlDescription.ResumeLayout(False)
    Me.pnlLast_N_Days.ResumeLayout(False)
    Me.pnlOtherOptions.ResumeLayout(False)
    Me.pnlSubOptions.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
