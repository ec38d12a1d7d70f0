Partial Class frmTaskProperties
    Inherits System.Windows.Forms.Form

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
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PnlGrid As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lstsummary As System.Windows.Forms.ListBox
    Friend WithEvents pnlSummaryTask As System.Windows.Forms.Panel
    Friend WithEvents pnlTaskDetails As System.Windows.Forms.Panel
    Friend WithEvents cmdUpTask As System.Windows.Forms.Button
    Friend WithEvents txtNextRunTime As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmddownTask As System.Windows.Forms.Button
    Friend WithEvents lblScheduleType As System.Windows.Forms.Label
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents txtScheduleType As System.Windows.Forms.TextBox
    Friend WithEvents lblLastRunTime As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents lblNextRunTime As System.Windows.Forms.Label
    Friend WithEvents txtLastRunTime As System.Windows.Forms.TextBox
    Friend WithEvents lblRun As System.Windows.Forms.Label
    Friend WithEvents lblTask As System.Windows.Forms.Label
    Friend WithEvents grdProperties As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents GrpSep1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTaskProperties))
        Me.PnlGrid = New System.Windows.Forms.Panel
        Me.grdProperties = New AxVSFlex7U.AxVSFlexGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lstsummary = New System.Windows.Forms.ListBox
        Me.pnlSummaryTask = New System.Windows.Forms.Panel
        Me.pnlTaskDetails = New System.Windows.Forms.Panel
        Me.txtScheduleType = New System.Windows.Forms.TextBox
        Me.txtNextRunTime = New System.Windows.Forms.TextBox
        Me.lblNextRunTime = New System.Windows.Forms.Label
        Me.txtLastRunTime = New System.Windows.Forms.TextBox
        Me.lblLastRunTime = New System.Windows.Forms.Label
        Me.lblScheduleType = New System.Windows.Forms.Label
        Me.cmddownTask = New System.Windows.Forms.Button
        Me.cmdUpTask = New System.Windows.Forms.Button
        Me.txtRunAs = New System.Windows.Forms.TextBox
        Me.txtTaskName = New System.Windows.Forms.TextBox
        Me.lblRun = New System.Windows.Forms.Label
        Me.lblTask = New System.Windows.Forms.Label
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.GrpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.PnlGrid.SuspendLayout()
        CType(Me.grdProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlSummaryTask.SuspendLayout()
        Me.pnlTaskDetails.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlGrid
        '
        Me.PnlGrid.Controls.Add(Me.grdProperties)
        Me.PnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlGrid.Location = New System.Drawing.Point(0, 142)
        Me.PnlGrid.Name = "PnlGrid"
        Me.PnlGrid.Size = New System.Drawing.Size(598, 199)
        Me.PnlGrid.TabIndex = 10
        '
        'grdProperties
        '
        Me.grdProperties.ContainingControl = Me
        Me.grdProperties.DataSource = Nothing
        Me.grdProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdProperties.Location = New System.Drawing.Point(0, 0)
        Me.grdProperties.Name = "grdProperties"
        Me.grdProperties.OcxState = CType(resources.GetObject("grdProperties.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdProperties.Size = New System.Drawing.Size(598, 199)
        Me.grdProperties.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdClose)
        Me.Panel1.Controls.Add(Me.lstsummary)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 341)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(598, 28)
        Me.Panel1.TabIndex = 8
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(520, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = " &Close"
        '
        'lstsummary
        '
        Me.lstsummary.Location = New System.Drawing.Point(8, 0)
        Me.lstsummary.Name = "lstsummary"
        Me.lstsummary.Size = New System.Drawing.Size(120, 17)
        Me.lstsummary.TabIndex = 1
        Me.lstsummary.Visible = False
        '
        'pnlSummaryTask
        '
        Me.pnlSummaryTask.Controls.Add(Me.pnlTaskDetails)
        Me.pnlSummaryTask.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSummaryTask.Location = New System.Drawing.Point(0, 37)
        Me.pnlSummaryTask.Name = "pnlSummaryTask"
        Me.pnlSummaryTask.Size = New System.Drawing.Size(598, 105)
        Me.pnlSummaryTask.TabIndex = 9
        '
        'pnlTaskDetails
        '
        Me.pnlTaskDetails.Controls.Add(Me.txtScheduleType)
        Me.pnlTaskDetails.Controls.Add(Me.txtNextRunTime)
        Me.pnlTaskDetails.Controls.Add(Me.lblNextRunTime)
        Me.pnlTaskDetails.Controls.Add(Me.txtLastRunTime)
        Me.pnlTaskDetails.Controls.Add(Me.lblLastRunTime)
        Me.pnlTaskDetails.Controls.Add(Me.lblScheduleType)
        Me.pnlTaskDetails.Controls.Add(Me.cmddownTask)
        Me.pnlTaskDetails.Controls.Add(Me.cmdUpTask)
        Me.pnlTaskDetails.Controls.Add(Me.txtRunAs)
        Me.pnlTaskDetails.Controls.Add(Me.txtTaskName)
        Me.pnlTaskDetails.Controls.Add(Me.lblRun)
        Me.pnlTaskDetails.Controls.Add(Me.lblTask)
        Me.pnlTaskDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTaskDetails.Location = New System.Drawing.Point(0, 0)
        Me.pnlTaskDetails.Name = "pnlTaskDetails"
        Me.pnlTaskDetails.Size = New System.Drawing.Size(598, 104)
        Me.pnlTaskDetails.TabIndex = 0
        '
        'txtScheduleType
        '
        Me.txtScheduleType.Location = New System.Drawing.Point(78, 45)
        Me.txtScheduleType.Multiline = True
        Me.txtScheduleType.Name = "txtScheduleType"
        Me.txtScheduleType.ReadOnly = True
        Me.txtScheduleType.Size = New System.Drawing.Size(454, 33)
        Me.txtScheduleType.TabIndex = 5
        Me.txtScheduleType.Text = ""
        '
        'txtNextRunTime
        '
        Me.txtNextRunTime.Location = New System.Drawing.Point(332, 80)
        Me.txtNextRunTime.Multiline = True
        Me.txtNextRunTime.Name = "txtNextRunTime"
        Me.txtNextRunTime.ReadOnly = True
        Me.txtNextRunTime.Size = New System.Drawing.Size(200, 22)
        Me.txtNextRunTime.TabIndex = 9
        Me.txtNextRunTime.Text = ""
        '
        'lblNextRunTime
        '
        Me.lblNextRunTime.AutoSize = True
        Me.lblNextRunTime.Location = New System.Drawing.Point(261, 82)
        Me.lblNextRunTime.Name = "lblNextRunTime"
        Me.lblNextRunTime.Size = New System.Drawing.Size(76, 16)
        Me.lblNextRunTime.TabIndex = 8
        Me.lblNextRunTime.Text = "Next Runtime:"
        '
        'txtLastRunTime
        '
        Me.txtLastRunTime.Location = New System.Drawing.Point(78, 80)
        Me.txtLastRunTime.Multiline = True
        Me.txtLastRunTime.Name = "txtLastRunTime"
        Me.txtLastRunTime.ReadOnly = True
        Me.txtLastRunTime.Size = New System.Drawing.Size(183, 22)
        Me.txtLastRunTime.TabIndex = 7
        Me.txtLastRunTime.Text = ""
        '
        'lblLastRunTime
        '
        Me.lblLastRunTime.AutoSize = True
        Me.lblLastRunTime.Location = New System.Drawing.Point(8, 81)
        Me.lblLastRunTime.Name = "lblLastRunTime"
        Me.lblLastRunTime.Size = New System.Drawing.Size(74, 16)
        Me.lblLastRunTime.TabIndex = 6
        Me.lblLastRunTime.Text = "Last Runtime:"
        '
        'lblScheduleType
        '
        Me.lblScheduleType.AutoSize = True
        Me.lblScheduleType.Location = New System.Drawing.Point(8, 47)
        Me.lblScheduleType.Name = "lblScheduleType"
        Me.lblScheduleType.Size = New System.Drawing.Size(55, 16)
        Me.lblScheduleType.TabIndex = 4
        Me.lblScheduleType.Text = "Schedule:"
        '
        'cmddownTask
        '
        Me.cmddownTask.Image = CType(resources.GetObject("cmddownTask.Image"), System.Drawing.Image)
        Me.cmddownTask.Location = New System.Drawing.Point(550, 56)
        Me.cmddownTask.Name = "cmddownTask"
        Me.cmddownTask.Size = New System.Drawing.Size(26, 29)
        Me.cmddownTask.TabIndex = 11
        '
        'cmdUpTask
        '
        Me.cmdUpTask.Image = CType(resources.GetObject("cmdUpTask.Image"), System.Drawing.Image)
        Me.cmdUpTask.Location = New System.Drawing.Point(550, 19)
        Me.cmdUpTask.Name = "cmdUpTask"
        Me.cmdUpTask.Size = New System.Drawing.Size(26, 29)
        Me.cmdUpTask.TabIndex = 10
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(78, 24)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.ReadOnly = True
        Me.txtRunAs.Size = New System.Drawing.Size(454, 20)
        Me.txtRunAs.TabIndex = 3
        Me.txtRunAs.Text = ""
        '
        'txtTaskName
        '
        Me.txtTaskName.Location = New System.Drawing.Point(78, 4)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.ReadOnly = True
        Me.txtTaskName.Size = New System.Drawing.Size(454, 20)
        Me.txtTaskName.TabIndex = 1
        Me.txtTaskName.Text = ""
        '
        'lblRun
        '
        Me.lblRun.AutoSize = True
        Me.lblRun.Location = New System.Drawing.Point(8, 26)
        Me.lblRun.Name = "lblRun"
        Me.lblRun.Size = New System.Drawing.Size(47, 16)
        Me.lblRun.TabIndex = 2
        Me.lblRun.Text = "Run As: "
        '
        'lblTask
        '
        Me.lblTask.AutoSize = True
        Me.lblTask.Location = New System.Drawing.Point(8, 5)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.Size = New System.Drawing.Size(65, 16)
        Me.lblTask.TabIndex = 0
        Me.lblTask.Text = "Task Name:"
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.Controls.Add(Me.GrpSep1)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(598, 37)
        Me.pnlDescription.TabIndex = 11
        '
        'GrpSep1
        '
        Me.GrpSep1.Location = New System.Drawing.Point(-16, 30)
        Me.GrpSep1.Name = "GrpSep1"
        Me.GrpSep1.Size = New System.Drawing.Size(624, 6)
        Me.GrpSep1.TabIndex = 2
        Me.GrpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(2, 5)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(593, 26)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Task properties such as Schedule description, Last Runtime etc., and report detai" & _
            "ls such as URL(s), criteria, delivery options  is given below"
        '
        'frmTaskProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(598, 369)
        Me.Controls.Add(Me.PnlGrid)
        Me.Controls.Add(Me.pnlSummaryTask)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Properties"
        Me.PnlGrid.ResumeLayout(False)
        CType(Me.grdProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnlSummaryTask.ResumeLayout(False)
        Me.pnlTaskDetails.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
