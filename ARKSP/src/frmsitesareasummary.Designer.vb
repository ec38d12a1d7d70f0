<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmsitesareasummary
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
    Public WithEvents PortalTab As System.Windows.Forms.TabControl
    Public WithEvents vsFlexgrd As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Panel_Input As System.Windows.Forms.Panel
    Public WithEvents CmbGrpBy As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents lblGroupBy As System.Windows.Forms.Label
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblScope As System.Windows.Forms.Label
    Friend WithEvents txtScope As System.Windows.Forms.TextBox
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Public WithEvents txtURL As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PortalTab = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.vsFlexgrd = New AxVSFlex7U.AxVSFlexGrid()
        Me.Panel_Input = New System.Windows.Forms.Panel()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.lblReportName = New System.Windows.Forms.Label()
        Me.txtScope = New System.Windows.Forms.TextBox()
        Me.lblScope = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.CmbGrpBy = New System.Windows.Forms.ComboBox()
        Me.lblGroupBy = New System.Windows.Forms.Label()
        Me.PortalTab.SuspendLayout()
        CType(Me.vsFlexgrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Input.SuspendLayout()
        Me.SuspendLayout()
        '
        'PortalTab
        '
        Me.PortalTab.Controls.Add(Me.TabPage1)
        Me.PortalTab.Location = New System.Drawing.Point(6, 71)
        Me.PortalTab.Name = "PortalTab"
        Me.PortalTab.SelectedIndex = 0
        Me.PortalTab.Size = New System.Drawing.Size(584, 243)
        Me.PortalTab.TabIndex = 0
        Me.PortalTab.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(576, 217)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        '
        'vsFlexgrd
        '
        Me.vsFlexgrd.DataSource = Nothing
        Me.vsFlexgrd.Location = New System.Drawing.Point(4, 36)
        Me.vsFlexgrd.Name = "vsFlexgrd"
        Me.vsFlexgrd.Size = New System.Drawing.Size(588, 34)
        Me.vsFlexgrd.TabIndex = 1
        '
        'Panel_Input
        '
        Me.Panel_Input.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_Input.Controls.Add(Me.txtReportName)
        Me.Panel_Input.Controls.Add(Me.lblReportName)
        Me.Panel_Input.Controls.Add(Me.txtScope)
        Me.Panel_Input.Controls.Add(Me.lblScope)
        Me.Panel_Input.Controls.Add(Me.txtURL)
        Me.Panel_Input.Controls.Add(Me.lblURL)
        Me.Panel_Input.Controls.Add(Me.CmbGrpBy)
        Me.Panel_Input.Controls.Add(Me.lblGroupBy)
        Me.Panel_Input.Location = New System.Drawing.Point(2, 2)
        Me.Panel_Input.Name = "Panel_Input"
        Me.Panel_Input.Size = New System.Drawing.Size(764, 63)
        Me.Panel_Input.TabIndex = 2
        '
        'txtReportName
        '
        Me.txtReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReportName.Location = New System.Drawing.Point(57, 7)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.ReadOnly = True
        Me.txtReportName.Size = New System.Drawing.Size(200, 20)
        Me.txtReportName.TabIndex = 6
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.Location = New System.Drawing.Point(7, 9)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(43, 16)
        Me.lblReportName.TabIndex = 2
        Me.lblReportName.Text = "Report:"
        '
        'txtScope
        '
        Me.txtScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtScope.Location = New System.Drawing.Point(57, 36)
        Me.txtScope.Name = "txtScope"
        Me.txtScope.ReadOnly = True
        Me.txtScope.Size = New System.Drawing.Size(220, 20)
        Me.txtScope.TabIndex = 8
        '
        'lblScope
        '
        Me.lblScope.AutoSize = True
        Me.lblScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScope.Location = New System.Drawing.Point(7, 38)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(41, 16)
        Me.lblScope.TabIndex = 3
        Me.lblScope.Text = "Scope:"
        '
        'txtURL
        '
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtURL.Location = New System.Drawing.Point(314, 7)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.ReadOnly = True
        Me.txtURL.Size = New System.Drawing.Size(400, 20)
        Me.txtURL.TabIndex = 9
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL.Location = New System.Drawing.Point(266, 9)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(31, 16)
        Me.lblURL.TabIndex = 4
        Me.lblURL.Text = "URL:"
        '
        'CmbGrpBy
        '
        Me.CmbGrpBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbGrpBy.Location = New System.Drawing.Point(355, 36)
        Me.CmbGrpBy.Name = "CmbGrpBy"
        Me.CmbGrpBy.Size = New System.Drawing.Size(140, 21)
        Me.CmbGrpBy.TabIndex = 7
        '
        'lblGroupBy
        '
        Me.lblGroupBy.AutoSize = True
        Me.lblGroupBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupBy.Location = New System.Drawing.Point(290, 38)
        Me.lblGroupBy.Name = "lblGroupBy"
        Me.lblGroupBy.Size = New System.Drawing.Size(59, 16)
        Me.lblGroupBy.TabIndex = 0
        Me.lblGroupBy.Text = "Group by: "
        '
        'frmsitesareasummary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(104, 0)
        Me.Controls.Add(Me.PortalTab)
        Me.Controls.Add(Me.Panel_Input)
        Me.Controls.Add(Me.vsFlexgrd)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmsitesareasummary"
        Me.ShowInTaskbar = False
        Me.Text = "Site Summary"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PortalTab.ResumeLayout(False)
        CType(Me.vsFlexgrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Input.ResumeLayout(False)
        Me.Panel_Input.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
