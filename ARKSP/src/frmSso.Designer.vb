Option Strict Off
Option Explicit On

Partial Class frmSso
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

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

    Public WithEvents PortalTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents VSFlexGrd As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Panel_Input As System.Windows.Forms.Panel
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSso))
        Me.PortalTab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.VSFlexGrd = New AxVSFlex7U.AxVSFlexGrid
        Me.Panel_Input = New System.Windows.Forms.Panel
        Me.txtReportName = New System.Windows.Forms.TextBox
        Me.lblReportName = New System.Windows.Forms.Label
        Me.PortalTab.SuspendLayout()
        CType(Me.VSFlexGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Input.SuspendLayout()
        Me.SuspendLayout()
        '
        'PortalTab
        '
        Me.PortalTab.Controls.Add(Me.TabPage1)
        Me.PortalTab.Location = New System.Drawing.Point(0, 58)
        Me.PortalTab.Name = "PortalTab"
        Me.PortalTab.SelectedIndex = 0
        Me.PortalTab.Size = New System.Drawing.Size(250, 148)
        Me.PortalTab.TabIndex = 40
        Me.PortalTab.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(242, 122)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        '
        'VSFlexGrd
        '
        Me.VSFlexGrd.DataSource = Nothing
        Me.VSFlexGrd.Location = New System.Drawing.Point(0, 35)
        Me.VSFlexGrd.Name = "VSFlexGrd"
        Me.VSFlexGrd.OcxState = CType(resources.GetObject("VSFlexGrd.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VSFlexGrd.Size = New System.Drawing.Size(75, 22)
        Me.VSFlexGrd.TabIndex = 41
        '
        'Panel_Input
        '
        Me.Panel_Input.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_Input.Controls.Add(Me.txtReportName)
        Me.Panel_Input.Controls.Add(Me.lblReportName)
        Me.Panel_Input.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Input.Name = "Panel_Input"
        Me.Panel_Input.Size = New System.Drawing.Size(272, 33)
        Me.Panel_Input.TabIndex = 42
        '
        'txtReportName
        '
        Me.txtReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReportName.Location = New System.Drawing.Point(56, 8)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.ReadOnly = True
        Me.txtReportName.Size = New System.Drawing.Size(189, 20)
        Me.txtReportName.TabIndex = 6
        Me.txtReportName.Text = ""
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.Location = New System.Drawing.Point(4, 9)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(43, 16)
        Me.lblReportName.TabIndex = 2
        Me.lblReportName.Text = "Report:"
        '
        'frmSso
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(104, 0)
        Me.Controls.Add(Me.Panel_Input)
        Me.Controls.Add(Me.VSFlexGrd)
        Me.Controls.Add(Me.PortalTab)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSso"
        Me.ShowInTaskbar = False
        Me.Text = "Single Sign-on Summary"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PortalTab.ResumeLayout(False)
        CType(Me.VSFlexGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Input.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
