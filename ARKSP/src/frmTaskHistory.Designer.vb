Partial Class frmTaskHistory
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

    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlTaskHistory As System.Windows.Forms.Panel
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbTasks As System.Windows.Forms.ComboBox
    Friend WithEvents lblShow As System.Windows.Forms.Label
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents lblShowby As System.Windows.Forms.Label
    Friend WithEvents cmbShowby As System.Windows.Forms.ComboBox
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents grdSummary As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Public WithEvents grdTaskHistory As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents lblError As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTaskHistory))
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.CmdClose = New System.Windows.Forms.Button
        Me.pnlTaskHistory = New System.Windows.Forms.Panel
        Me.grdTaskHistory = New AxVSFlex7U.AxVSFlexGrid
        Me.pnltitle = New System.Windows.Forms.Panel
        Me.cmbShowby = New System.Windows.Forms.ComboBox
        Me.lblShowby = New System.Windows.Forms.Label
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.cmbTasks = New System.Windows.Forms.ComboBox
        Me.lblShow = New System.Windows.Forms.Label
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.pnlSummaryDesc = New System.Windows.Forms.Panel
        Me.lblTaskSummary = New System.Windows.Forms.Label
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.grdSummary = New AxVSFlex7U.AxVSFlexGrid
        Me.lblError = New System.Windows.Forms.Label
        Me.pnlDescription.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlTaskHistory.SuspendLayout()
        CType(Me.grdTaskHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnltitle.SuspendLayout()
        Me.pnlSummaryDesc.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        CType(Me.grdSummary, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlDescription.Size = New System.Drawing.Size(598, 30)
        Me.pnlDescription.TabIndex = 0
        '
        'grpSep1
        '
        Me.grpSep1.Location = New System.Drawing.Point(-8, 27)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(632, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.White
        Me.lblDescription.Location = New System.Drawing.Point(3, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(585, 43)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "The task history for all or a selected task is shown below. Select a task from th" & _
            "e top grid to view the reports and its corresponding settings in the bottom grid" & _
            "."
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.CmdClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 339)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(598, 30)
        Me.pnlButtons.TabIndex = 0
        '
        'CmdClose
        '
        Me.CmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CmdClose.Location = New System.Drawing.Point(523, 5)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(71, 23)
        Me.CmdClose.TabIndex = 0
        Me.CmdClose.Text = " &Close"
        '
        'pnlTaskHistory
        '
        Me.pnlTaskHistory.Controls.Add(Me.grdTaskHistory)
        Me.pnlTaskHistory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTaskHistory.Location = New System.Drawing.Point(0, 59)
        Me.pnlTaskHistory.Name = "pnlTaskHistory"
        Me.pnlTaskHistory.Size = New System.Drawing.Size(598, 127)
        Me.pnlTaskHistory.TabIndex = 0
        '
        'grdTaskHistory
        '
        Me.grdTaskHistory.ContainingControl = Me
        Me.grdTaskHistory.DataSource = Nothing
        Me.grdTaskHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTaskHistory.Location = New System.Drawing.Point(0, 0)
        Me.grdTaskHistory.Name = "grdTaskHistory"
        Me.grdTaskHistory.OcxState = CType(resources.GetObject("grdTaskHistory.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdTaskHistory.RightToLeft = False
        Me.grdTaskHistory.Size = New System.Drawing.Size(598, 127)
        Me.grdTaskHistory.TabIndex = 0
        '
        'pnltitle
        '
        Me.pnltitle.BackColor = System.Drawing.SystemColors.Control
        Me.pnltitle.Controls.Add(Me.cmbShowby)
        Me.pnltitle.Controls.Add(Me.lblShowby)
        Me.pnltitle.Controls.Add(Me.cmdRefresh)
        Me.pnltitle.Controls.Add(Me.cmbTasks)
        Me.pnltitle.Controls.Add(Me.lblShow)
        Me.pnltitle.Controls.Add(Me.grpSep2)
        Me.pnltitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltitle.Location = New System.Drawing.Point(0, 30)
        Me.pnltitle.Name = "pnltitle"
        Me.pnltitle.Size = New System.Drawing.Size(598, 29)
        Me.pnltitle.TabIndex = 1
        '
        'cmbShowby
        '
        Me.cmbShowby.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShowby.Items.AddRange(New Object() {"Task Name", "Start Time"})
        Me.cmbShowby.Location = New System.Drawing.Point(344, 4)
        Me.cmbShowby.Name = "cmbShowby"
        Me.cmbShowby.Size = New System.Drawing.Size(112, 21)
        Me.cmbShowby.TabIndex = 3
        '
        'lblShowby
        '
        Me.lblShowby.AutoSize = True
        Me.lblShowby.Location = New System.Drawing.Point(292, 7)
        Me.lblShowby.Name = "lblShowby"
        Me.lblShowby.Size = New System.Drawing.Size(51, 16)
        Me.lblShowby.TabIndex = 2
        Me.lblShowby.Text = "Show &by:"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdRefresh.Location = New System.Drawing.Point(523, 3)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(71, 23)
        Me.cmdRefresh.TabIndex = 4
        Me.cmdRefresh.Text = " &Refresh"
        '
        'cmbTasks
        '
        Me.cmbTasks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTasks.Location = New System.Drawing.Point(91, 4)
        Me.cmbTasks.Name = "cmbTasks"
        Me.cmbTasks.Size = New System.Drawing.Size(192, 21)
        Me.cmbTasks.TabIndex = 1
        '
        'lblShow
        '
        Me.lblShow.AutoSize = True
        Me.lblShow.Location = New System.Drawing.Point(6, 7)
        Me.lblShow.Name = "lblShow"
        Me.lblShow.Size = New System.Drawing.Size(88, 16)
        Me.lblShow.TabIndex = 0
        Me.lblShow.Text = "Show &history for:"
        '
        'grpSep2
        '
        Me.grpSep2.Location = New System.Drawing.Point(0, 27)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(648, 3)
        Me.grpSep2.TabIndex = 5
        Me.grpSep2.TabStop = False
        '
        'pnlSummaryDesc
        '
        Me.pnlSummaryDesc.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSummaryDesc.Controls.Add(Me.lblTaskSummary)
        Me.pnlSummaryDesc.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSummaryDesc.Location = New System.Drawing.Point(0, 183)
        Me.pnlSummaryDesc.Name = "pnlSummaryDesc"
        Me.pnlSummaryDesc.Size = New System.Drawing.Size(598, 30)
        Me.pnlSummaryDesc.TabIndex = 8
        '
        'lblTaskSummary
        '
        Me.lblTaskSummary.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaskSummary.Location = New System.Drawing.Point(4, 8)
        Me.lblTaskSummary.Name = "lblTaskSummary"
        Me.lblTaskSummary.Size = New System.Drawing.Size(608, 64)
        Me.lblTaskSummary.TabIndex = 0
        Me.lblTaskSummary.Text = " Click on Export File hyperlink to launch the exported file."
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.grdSummary)
        Me.pnlReport.Controls.Add(Me.lblError)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlReport.Location = New System.Drawing.Point(0, 213)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(598, 126)
        Me.pnlReport.TabIndex = 6
        '
        'grdSummary
        '
        Me.grdSummary.ContainingControl = Me
        Me.grdSummary.DataSource = Nothing
        Me.grdSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSummary.Location = New System.Drawing.Point(0, 0)
        Me.grdSummary.Name = "grdSummary"
        Me.grdSummary.OcxState = CType(resources.GetObject("grdSummary.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdSummary.Size = New System.Drawing.Size(598, 126)
        Me.grdSummary.TabIndex = 0
        '
        'lblError
        '
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblError.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.Location = New System.Drawing.Point(0, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(598, 126)
        Me.lblError.TabIndex = 1
        Me.lblError.Text = "Unable to retrieve the details"
        Me.lblError.Visible = False
        '
        'frmTaskHistory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(598, 369)
        Me.Controls.Add(Me.pnlTaskHistory)
        Me.Controls.Add(Me.pnlSummaryDesc)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.pnltitle)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlDescription)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTaskHistory"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task History"
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlTaskHistory.ResumeLayout(False)
        CType(Me.grdTaskHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnltitle.ResumeLayout(False)
        Me.pnlSummaryDesc.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        CType(Me.grdSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSummaryDesc As System.Windows.Forms.Panel
    Friend WithEvents pnltitle As System.Windows.Forms.Panel
    Friend WithEvents lblTaskSummary As System.Windows.Forms.Label
End Class
