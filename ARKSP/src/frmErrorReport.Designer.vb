Partial Class frmErrorReport
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Friend WithEvents pnlButton As System.Windows.Forms.Panel
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents lblReport As System.Windows.Forms.Label
	Friend WithEvents lblRepCategory As System.Windows.Forms.Label
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents pnlLabel As System.Windows.Forms.Panel
	Friend WithEvents grdErrorReports As AxVSFlex7U.AxVSFlexGrid
	Friend WithEvents lblDescription As System.Windows.Forms.Label
	Friend WithEvents lblNote As System.Windows.Forms.Label
	Friend WithEvents lblErrorNote As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmErrorReport))
		Me.pnlButton = New System.Windows.Forms.Panel
		Me.lblErrorNote = New System.Windows.Forms.Label
		Me.lblNote = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.pnlLabel = New System.Windows.Forms.Panel
		Me.lblRepCategory = New System.Windows.Forms.Label
		Me.lblReport = New System.Windows.Forms.Label
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.grdErrorReports = New AxVSFlex7U.AxVSFlexGrid
		Me.lblDescription = New System.Windows.Forms.Label
		Me.pnlButton.SuspendLayout()
		Me.pnlLabel.SuspendLayout()
		Me.Panel2.SuspendLayout()
		CType(Me.grdErrorReports, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'pnlButton
		'
		Me.pnlButton.Controls.Add(Me.lblErrorNote)
		Me.pnlButton.Controls.Add(Me.lblNote)
		Me.pnlButton.Controls.Add(Me.cmdOK)
		Me.pnlButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlButton.Location = New System.Drawing.Point(0, 304)
		Me.pnlButton.Name = "pnlButton"
		Me.pnlButton.Size = New System.Drawing.Size(616, 29)
		Me.pnlButton.TabIndex = 2
		'
		'lblErrorNote
		'
		Me.lblErrorNote.AutoSize = True
		Me.lblErrorNote.Location = New System.Drawing.Point(39, 8)
		Me.lblErrorNote.Name = "lblErrorNote"
		Me.lblErrorNote.Size = New System.Drawing.Size(279, 16)
		Me.lblErrorNote.TabIndex = 2
		Me.lblErrorNote.Text = "Some report information may be incorrect/not collected"
		'
		'lblNote
		'
		Me.lblNote.AutoSize = True
		Me.lblNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNote.Location = New System.Drawing.Point(4, 8)
		Me.lblNote.Name = "lblNote"
		Me.lblNote.Size = New System.Drawing.Size(32, 16)
		Me.lblNote.TabIndex = 1
		Me.lblNote.Text = "Note:"
		'
		'cmdOK
		'
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.Location = New System.Drawing.Point(539, 5)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "&Close"
		'
		'pnlLabel
		'
		Me.pnlLabel.Controls.Add(Me.lblRepCategory)
		Me.pnlLabel.Controls.Add(Me.lblReport)
		Me.pnlLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.pnlLabel.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlLabel.Location = New System.Drawing.Point(0, 0)
		Me.pnlLabel.Name = "pnlLabel"
		Me.pnlLabel.Size = New System.Drawing.Size(616, 37)
		Me.pnlLabel.TabIndex = 4
		'
		'lblRepCategory
		'
		Me.lblRepCategory.AutoSize = True
		Me.lblRepCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRepCategory.Location = New System.Drawing.Point(53, 19)
		Me.lblRepCategory.Name = "lblRepCategory"
		Me.lblRepCategory.Size = New System.Drawing.Size(0, 16)
		Me.lblRepCategory.TabIndex = 1
		'
		'lblReport
		'
		Me.lblReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReport.Location = New System.Drawing.Point(2, 19)
		Me.lblReport.Name = "lblReport"
		Me.lblReport.Size = New System.Drawing.Size(57, 12)
		Me.lblReport.TabIndex = 0
		Me.lblReport.Text = "Report:"
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.grdErrorReports)
		Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(0, 37)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(616, 267)
		Me.Panel2.TabIndex = 5
		'
		'grdErrorReports
		'
		Me.grdErrorReports.ContainingControl = Me
		Me.grdErrorReports.DataSource = Nothing
		Me.grdErrorReports.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grdErrorReports.Location = New System.Drawing.Point(0, 0)
		Me.grdErrorReports.Name = "grdErrorReports"
		Me.grdErrorReports.OcxState = CType(resources.GetObject("grdErrorReports.OcxState"), System.Windows.Forms.AxHost.State)
		Me.grdErrorReports.Size = New System.Drawing.Size(616, 267)
		Me.grdErrorReports.TabIndex = 1
		'
		'lblDescription
		'
		Me.lblDescription.AutoSize = True
		Me.lblDescription.Location = New System.Drawing.Point(2, 4)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(297, 16)
		Me.lblDescription.TabIndex = 6
		Me.lblDescription.Text = "Unable to retrieve some informations for the specified URL"
		'
		'frmErrorReport
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(616, 333)
		Me.Controls.Add(Me.lblDescription)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.pnlLabel)
		Me.Controls.Add(Me.pnlButton)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmErrorReport"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "ARKSP Error Report"
		Me.pnlButton.ResumeLayout(False)
		Me.pnlLabel.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		CType(Me.grdErrorReports, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
