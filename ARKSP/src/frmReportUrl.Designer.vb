<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmReportUrl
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
    Friend WithEvents Pnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents LstURL As System.Windows.Forms.ListView
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents pnlListURL As System.Windows.Forms.Panel
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Pnlbuttons = New System.Windows.Forms.Panel
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.LstURL = New System.Windows.Forms.ListView
        Me.pnlListURL = New System.Windows.Forms.Panel
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.Pnlbuttons.SuspendLayout()
        Me.pnlListURL.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pnlbuttons
        '
        Me.Pnlbuttons.Controls.Add(Me.chkSelectAll)
        Me.Pnlbuttons.Controls.Add(Me.cmdCancel)
        Me.Pnlbuttons.Controls.Add(Me.cmdOk)
        Me.Pnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Pnlbuttons.Location = New System.Drawing.Point(0, 215)
        Me.Pnlbuttons.Name = "Pnlbuttons"
        Me.Pnlbuttons.Size = New System.Drawing.Size(353, 30)
        Me.Pnlbuttons.TabIndex = 0
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Location = New System.Drawing.Point(4, 10)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(73, 13)
        Me.chkSelectAll.TabIndex = 2
        Me.chkSelectAll.Text = "&Select All"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(282, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(214, 5)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(68, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "&OK"
        '
        'LstURL
        '
        Me.LstURL.CheckBoxes = True
        Me.LstURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstURL.GridLines = True
        Me.LstURL.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LstURL.Location = New System.Drawing.Point(0, 0)
        Me.LstURL.Name = "LstURL"
        Me.LstURL.Size = New System.Drawing.Size(353, 182)
        Me.LstURL.TabIndex = 1
        '
        'pnlListURL
        '
        Me.pnlListURL.Controls.Add(Me.LstURL)
        Me.pnlListURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlListURL.Location = New System.Drawing.Point(0, 33)
        Me.pnlListURL.Name = "pnlListURL"
        Me.pnlListURL.Size = New System.Drawing.Size(353, 182)
        Me.pnlListURL.TabIndex = 2
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(353, 33)
        Me.pnlDescription.TabIndex = 43
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Location = New System.Drawing.Point(2, 3)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(345, 48)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Specified criteria will be applied to the selected URL(s) given below. You may cl" & _
            "ick 'Select All' to choose all the URL(s)."
        '
        'frmReportUrl
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(353, 245)
        Me.Controls.Add(Me.pnlListURL)
        Me.Controls.Add(Me.pnlDescription)
        Me.Controls.Add(Me.Pnlbuttons)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportUrl"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Reports"
        Me.Pnlbuttons.ResumeLayout(False)
        Me.pnlListURL.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
