Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents GrdSchedule As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents TimRefresh As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbldescription As System.Windows.Forms.Label
    Friend WithEvents tlbTaskOptions As System.Windows.Forms.ToolBar
    Friend WithEvents tlbNewTask As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbEditTask As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbCopyTask As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbDeleteTask As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbRunNow As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbsep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbsep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tlbTaskProperties As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbTaskHistory As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuOptions As System.Windows.Forms.MainMenu
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHistory As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRunNow As System.Windows.Forms.MenuItem
    Friend WithEvents File As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCleanUpHistory As System.Windows.Forms.MenuItem
    Friend WithEvents tlbSep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbHistory As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSchedule))
        Me.CmdClose = New System.Windows.Forms.Button
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.GrdSchedule = New AxVSFlex7U.AxVSFlexGrid
        Me.TimRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lbldescription = New System.Windows.Forms.Label
        Me.tlbTaskOptions = New System.Windows.Forms.ToolBar
        Me.tlbNewTask = New System.Windows.Forms.ToolBarButton
        Me.tlbEditTask = New System.Windows.Forms.ToolBarButton
        Me.tlbCopyTask = New System.Windows.Forms.ToolBarButton
        Me.tlbDeleteTask = New System.Windows.Forms.ToolBarButton
        Me.tlbsep1 = New System.Windows.Forms.ToolBarButton
        Me.tlbTaskProperties = New System.Windows.Forms.ToolBarButton
        Me.tlbTaskHistory = New System.Windows.Forms.ToolBarButton
        Me.tlbsep2 = New System.Windows.Forms.ToolBarButton
        Me.tlbRunNow = New System.Windows.Forms.ToolBarButton
        Me.tlbSep3 = New System.Windows.Forms.ToolBarButton
        Me.tlbHistory = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuOptions = New System.Windows.Forms.MainMenu
        Me.File = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuProperties = New System.Windows.Forms.MenuItem
        Me.mnuHistory = New System.Windows.Forms.MenuItem
        Me.mnuRunNow = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuCleanUpHistory = New System.Windows.Forms.MenuItem
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.pnlGrid = New System.Windows.Forms.Panel
        Me.pnlButtons.SuspendLayout()
        CType(Me.GrdSchedule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdClose
        '
        Me.CmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CmdClose.Location = New System.Drawing.Point(511, 5)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(83, 23)
        Me.CmdClose.TabIndex = 5
        Me.CmdClose.Text = " &Close"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.CmdClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(1, 318)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(596, 31)
        Me.pnlButtons.TabIndex = 0
        '
        'GrdSchedule
        '
        Me.GrdSchedule.ContainingControl = Me
        Me.GrdSchedule.DataSource = Nothing
        Me.GrdSchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdSchedule.Location = New System.Drawing.Point(0, 0)
        Me.GrdSchedule.Name = "GrdSchedule"
        Me.GrdSchedule.OcxState = CType(resources.GetObject("GrdSchedule.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdSchedule.RightToLeft = False
        Me.GrdSchedule.Size = New System.Drawing.Size(596, 228)
        Me.GrdSchedule.TabIndex = 0
        '
        'TimRefresh
        '
        Me.TimRefresh.Enabled = True
        Me.TimRefresh.Interval = 1500
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.lbldescription)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.DockPadding.Bottom = 1
        Me.Panel1.Location = New System.Drawing.Point(1, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(596, 47)
        Me.Panel1.TabIndex = 5
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(554, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'lbldescription
        '
        Me.lbldescription.BackColor = System.Drawing.SystemColors.Window
        Me.lbldescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbldescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldescription.Location = New System.Drawing.Point(3, 4)
        Me.lbldescription.Name = "lbldescription"
        Me.lbldescription.Size = New System.Drawing.Size(541, 61)
        Me.lbldescription.TabIndex = 5
        Me.lbldescription.Text = "Power Reports Task Manager allows you to manage all reporting tasks created usin" & _
            "g the Power Reports Wizard. Select a task and click 'Task Summary' to view detai" & _
            "led information about the reports selected, applicable URL, report criteria (if " & _
            "any) and export/print settings."
        '
        'tlbTaskOptions
        '
        Me.tlbTaskOptions.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbTaskOptions.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tlbNewTask, Me.tlbEditTask, Me.tlbCopyTask, Me.tlbDeleteTask, Me.tlbsep1, Me.tlbTaskProperties, Me.tlbTaskHistory, Me.tlbsep2, Me.tlbRunNow, Me.tlbSep3, Me.tlbHistory})
        Me.tlbTaskOptions.DropDownArrows = True
        Me.tlbTaskOptions.ImageList = Me.ImageList1
        Me.tlbTaskOptions.Location = New System.Drawing.Point(1, 48)
        Me.tlbTaskOptions.Name = "tlbTaskOptions"
        Me.tlbTaskOptions.ShowToolTips = True
        Me.tlbTaskOptions.Size = New System.Drawing.Size(596, 42)
        Me.tlbTaskOptions.TabIndex = 9
        '
        'tlbNewTask
        '
        Me.tlbNewTask.ImageIndex = 0
        Me.tlbNewTask.Text = "New Task"
        Me.tlbNewTask.ToolTipText = "New Task (Ctrl+N)"
        '
        'tlbEditTask
        '
        Me.tlbEditTask.ImageIndex = 1
        Me.tlbEditTask.Text = "Edit Task"
        Me.tlbEditTask.ToolTipText = "Edit Task (Ctrl+E)"
        '
        'tlbCopyTask
        '
        Me.tlbCopyTask.ImageIndex = 2
        Me.tlbCopyTask.Text = "Copy Task"
        Me.tlbCopyTask.ToolTipText = "Copy Task (Ctrl+O)"
        '
        'tlbDeleteTask
        '
        Me.tlbDeleteTask.ImageIndex = 3
        Me.tlbDeleteTask.Text = "Delete Task"
        Me.tlbDeleteTask.ToolTipText = "Delete Task (Ctrl+D)"
        '
        'tlbsep1
        '
        Me.tlbsep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbTaskProperties
        '
        Me.tlbTaskProperties.ImageIndex = 4
        Me.tlbTaskProperties.Text = "Task Properties"
        Me.tlbTaskProperties.ToolTipText = "Task Properties (Ctrl+R)"
        '
        'tlbTaskHistory
        '
        Me.tlbTaskHistory.ImageIndex = 5
        Me.tlbTaskHistory.Text = "Task History"
        Me.tlbTaskHistory.ToolTipText = "Task History (Ctrl+H)"
        '
        'tlbsep2
        '
        Me.tlbsep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbRunNow
        '
        Me.tlbRunNow.ImageIndex = 6
        Me.tlbRunNow.Text = "Run Now"
        Me.tlbRunNow.ToolTipText = "Run Now (Ctrl+U)"
        '
        'tlbSep3
        '
        Me.tlbSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbHistory
        '
        Me.tlbHistory.ImageIndex = 7
        Me.tlbHistory.Text = "Cleanup History"
        Me.tlbHistory.ToolTipText = "Cleanup History (Ctrl+L)"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.File})
        '
        'File
        '
        Me.File.Index = 0
        Me.File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEdit, Me.mnuCopy, Me.mnuDelete, Me.mnuProperties, Me.mnuHistory, Me.mnuRunNow, Me.mnuNew, Me.mnuCleanUpHistory})
        Me.File.Text = ""
        Me.File.Visible = False
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 0
        Me.mnuEdit.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.mnuEdit.Text = ""
        Me.mnuEdit.Visible = False
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 1
        Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuCopy.Text = ""
        Me.mnuCopy.Visible = False
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 2
        Me.mnuDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuDelete.Text = ""
        Me.mnuDelete.Visible = False
        '
        'mnuProperties
        '
        Me.mnuProperties.Index = 3
        Me.mnuProperties.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuProperties.Text = ""
        Me.mnuProperties.Visible = False
        '
        'mnuHistory
        '
        Me.mnuHistory.Index = 4
        Me.mnuHistory.Shortcut = System.Windows.Forms.Shortcut.CtrlH
        Me.mnuHistory.Text = ""
        Me.mnuHistory.Visible = False
        '
        'mnuRunNow
        '
        Me.mnuRunNow.Index = 5
        Me.mnuRunNow.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.mnuRunNow.Text = ""
        Me.mnuRunNow.Visible = False
        '
        'mnuNew
        '
        Me.mnuNew.Index = 6
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = ""
        Me.mnuNew.Visible = False
        '
        'mnuCleanUpHistory
        '
        Me.mnuCleanUpHistory.Index = 7
        Me.mnuCleanUpHistory.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuCleanUpHistory.Text = ""
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Text = "Clean up Task History"
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.GrdSchedule)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(1, 90)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(596, 228)
        Me.pnlGrid.TabIndex = 10
        '
        'frmSchedule
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(598, 350)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.tlbTaskOptions)
        Me.Controls.Add(Me.Panel1)
        Me.DockPadding.All = 1
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.mnuOptions
        Me.MinimizeBox = False
        Me.Name = "frmSchedule"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ARKSP Power Reports Task Manager"
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.GrdSchedule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
