Partial Class frmCustomize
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
    Friend WithEvents LblColumns As System.Windows.Forms.Label
    Friend WithEvents chk_selectall As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chk_RowSel As System.Windows.Forms.CheckBox
    Friend WithEvents Panel_CheckBoxes As System.Windows.Forms.Panel
    Friend WithEvents Panel_Fields As System.Windows.Forms.Panel
    Friend WithEvents Panel_Rows As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdcancel As System.Windows.Forms.Button
    Friend WithEvents cmdok As System.Windows.Forms.Button
    Friend WithEvents GrpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents TvFields As System.Windows.Forms.TreeView
    Friend WithEvents ImgChkState As System.Windows.Forms.ImageList
    Friend WithEvents TvRows As System.Windows.Forms.TreeView
    Friend WithEvents LblDescription As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustomize))
        Me.Panel_CheckBoxes = New System.Windows.Forms.Panel
        Me.Panel_Rows = New System.Windows.Forms.Panel
        Me.TvRows = New System.Windows.Forms.TreeView
        Me.ImgChkState = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.chk_RowSel = New System.Windows.Forms.CheckBox
        Me.Panel_Fields = New System.Windows.Forms.Panel
        Me.TvFields = New System.Windows.Forms.TreeView
        Me.LblColumns = New System.Windows.Forms.Label
        Me.chk_selectall = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GrpSep1 = New System.Windows.Forms.GroupBox
        Me.LblDescription = New System.Windows.Forms.Label
        Me.cmdcancel = New System.Windows.Forms.Button
        Me.cmdok = New System.Windows.Forms.Button
        Me.Panel_CheckBoxes.SuspendLayout()
        Me.Panel_Rows.SuspendLayout()
        Me.Panel_Fields.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_CheckBoxes
        '
        Me.Panel_CheckBoxes.Controls.Add(Me.Panel_Rows)
        Me.Panel_CheckBoxes.Controls.Add(Me.Panel_Fields)
        Me.Panel_CheckBoxes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_CheckBoxes.DockPadding.Right = 2
        Me.Panel_CheckBoxes.Location = New System.Drawing.Point(0, 0)
        Me.Panel_CheckBoxes.Name = "Panel_CheckBoxes"
        Me.Panel_CheckBoxes.Size = New System.Drawing.Size(516, 279)
        Me.Panel_CheckBoxes.TabIndex = 0
        '
        'Panel_Rows
        '
        Me.Panel_Rows.Controls.Add(Me.TvRows)
        Me.Panel_Rows.Controls.Add(Me.Label1)
        Me.Panel_Rows.Controls.Add(Me.chk_RowSel)
        Me.Panel_Rows.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Rows.DockPadding.All = 1
        Me.Panel_Rows.Location = New System.Drawing.Point(254, 0)
        Me.Panel_Rows.Name = "Panel_Rows"
        Me.Panel_Rows.Size = New System.Drawing.Size(260, 279)
        Me.Panel_Rows.TabIndex = 1
        '
        'TvRows
        '
        Me.TvRows.Dock = System.Windows.Forms.DockStyle.Top
        Me.TvRows.ImageList = Me.ImgChkState
        Me.TvRows.Location = New System.Drawing.Point(2, 16)
        Me.TvRows.Name = "TvRows"
        Me.TvRows.ShowLines = False
        Me.TvRows.ShowPlusMinus = False
        Me.TvRows.ShowRootLines = False
        Me.TvRows.Size = New System.Drawing.Size(256, 243)
        Me.TvRows.TabIndex = 2
        '
        'ImgChkState
        '
        Me.ImgChkState.ImageSize = New System.Drawing.Size(15, 15)
        Me.ImgChkState.ImageStream = CType(resources.GetObject("ImgChkState.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgChkState.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(2, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select the rows to be displayed in the report"
        '
        'chk_RowSel
        '
        Me.chk_RowSel.Location = New System.Drawing.Point(2, 262)
        Me.chk_RowSel.Name = "chk_RowSel"
        Me.chk_RowSel.Size = New System.Drawing.Size(256, 17)
        Me.chk_RowSel.TabIndex = 3
        Me.chk_RowSel.Text = "Select all &rows"
        '
        'Panel_Fields
        '
        Me.Panel_Fields.Controls.Add(Me.TvFields)
        Me.Panel_Fields.Controls.Add(Me.LblColumns)
        Me.Panel_Fields.Controls.Add(Me.chk_selectall)
        Me.Panel_Fields.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel_Fields.DockPadding.Bottom = 1
        Me.Panel_Fields.DockPadding.Left = 2
        Me.Panel_Fields.DockPadding.Top = 1
        Me.Panel_Fields.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Fields.Name = "Panel_Fields"
        Me.Panel_Fields.Size = New System.Drawing.Size(252, 279)
        Me.Panel_Fields.TabIndex = 0
        '
        'TvFields
        '
        Me.TvFields.Dock = System.Windows.Forms.DockStyle.Top
        Me.TvFields.ImageList = Me.ImgChkState
        Me.TvFields.Location = New System.Drawing.Point(2, 16)
        Me.TvFields.Name = "TvFields"
        Me.TvFields.ShowLines = False
        Me.TvFields.ShowPlusMinus = False
        Me.TvFields.ShowRootLines = False
        Me.TvFields.Size = New System.Drawing.Size(250, 243)
        Me.TvFields.TabIndex = 2
        '
        'LblColumns
        '
        Me.LblColumns.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblColumns.Location = New System.Drawing.Point(2, 1)
        Me.LblColumns.Name = "LblColumns"
        Me.LblColumns.Size = New System.Drawing.Size(250, 15)
        Me.LblColumns.TabIndex = 1
        Me.LblColumns.Text = "Select the columns to be displayed in the report"
        '
        'chk_selectall
        '
        Me.chk_selectall.Location = New System.Drawing.Point(2, 262)
        Me.chk_selectall.Name = "chk_selectall"
        Me.chk_selectall.Size = New System.Drawing.Size(250, 17)
        Me.chk_selectall.TabIndex = 3
        Me.chk_selectall.Text = "Select &all columns"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GrpSep1)
        Me.Panel1.Controls.Add(Me.LblDescription)
        Me.Panel1.Controls.Add(Me.cmdcancel)
        Me.Panel1.Controls.Add(Me.cmdok)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 279)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(516, 28)
        Me.Panel1.TabIndex = 2
        '
        'GrpSep1
        '
        Me.GrpSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpSep1.Location = New System.Drawing.Point(0, 0)
        Me.GrpSep1.Name = "GrpSep1"
        Me.GrpSep1.Size = New System.Drawing.Size(516, 3)
        Me.GrpSep1.TabIndex = 14
        Me.GrpSep1.TabStop = False
        '
        'LblDescription
        '
        Me.LblDescription.AutoSize = True
        Me.LblDescription.Location = New System.Drawing.Point(2, 9)
        Me.LblDescription.Name = "LblDescription"
        Me.LblDescription.Size = New System.Drawing.Size(199, 16)
        Me.LblDescription.TabIndex = 13
        Me.LblDescription.Text = "Note : Grayed out fields are mandatory"
        '
        'cmdcancel
        '
        Me.cmdcancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.Location = New System.Drawing.Point(450, 5)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.Size = New System.Drawing.Size(64, 23)
        Me.cmdcancel.TabIndex = 2
        Me.cmdcancel.Text = "&Cancel"
        '
        'cmdok
        '
        Me.cmdok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdok.Location = New System.Drawing.Point(384, 5)
        Me.cmdok.Name = "cmdok"
        Me.cmdok.Size = New System.Drawing.Size(64, 23)
        Me.cmdok.TabIndex = 1
        Me.cmdok.Text = "&OK"
        '
        'frmCustomize
        '
        Me.AcceptButton = Me.cmdok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(516, 307)
        Me.Controls.Add(Me.Panel_CheckBoxes)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomize"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter"
        Me.Panel_CheckBoxes.ResumeLayout(False)
        Me.Panel_Rows.ResumeLayout(False)
        Me.Panel_Fields.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
