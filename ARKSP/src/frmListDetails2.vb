Option Explicit On
Imports Microsoft.SharePoint
Partial Public Class frmlistdetails
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer.
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmlistdetails))
        Me.PortalTab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.PanelInput = New System.Windows.Forms.Panel
        Me.pnlItems = New System.Windows.Forms.Panel
        Me.lblItems = New System.Windows.Forms.Label
        Me.cmdGoItems = New System.Windows.Forms.Button
        Me.lblDays = New System.Windows.Forms.Label
        Me.txtItems = New System.Windows.Forms.TextBox
        Me.pnlTopItems = New System.Windows.Forms.Panel
        Me.lblRecords = New System.Windows.Forms.Label
        Me.lblTop = New System.Windows.Forms.Label
        Me.cmdGo = New System.Windows.Forms.Button
        Me.txtNumrec = New System.Windows.Forms.TextBox
        Me.cmbGrpBy = New System.Windows.Forms.ComboBox
        Me.lblGroupBy = New System.Windows.Forms.Label
        Me.txtScope = New System.Windows.Forms.TextBox
        Me.lblScope = New System.Windows.Forms.Label
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.txtReportName = New System.Windows.Forms.TextBox
        Me.lblReportName = New System.Windows.Forms.Label
        Me.lblURL = New System.Windows.Forms.Label
        Me.pnlStale = New System.Windows.Forms.Panel
        Me.btnGo = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.txttop = New System.Windows.Forms.TextBox
        Me.lblStaleList = New System.Windows.Forms.Label
        Me.cmbopr = New System.Windows.Forms.ComboBox
        Me.VSFlexGrd = New AxVSFlex7U.AxVSFlexGrid
        Me.PortalTab.SuspendLayout()
        Me.PanelInput.SuspendLayout()
        Me.pnlItems.SuspendLayout()
        Me.pnlTopItems.SuspendLayout()
        Me.pnlStale.SuspendLayout()
        CType(Me.VSFlexGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PortalTab
        '
        Me.PortalTab.Controls.Add(Me.TabPage1)
        Me.PortalTab.Location = New System.Drawing.Point(2, 95)
        Me.PortalTab.Name = "PortalTab"
        Me.PortalTab.SelectedIndex = 0
        Me.PortalTab.Size = New System.Drawing.Size(250, 93)
        Me.PortalTab.TabIndex = 39
        Me.PortalTab.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(242, 67)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        '
        'PanelInput
        '
        Me.PanelInput.BackColor = System.Drawing.SystemColors.Control
        Me.PanelInput.Controls.Add(Me.pnlItems)
        Me.PanelInput.Controls.Add(Me.pnlTopItems)
        Me.PanelInput.Controls.Add(Me.cmbGrpBy)
        Me.PanelInput.Controls.Add(Me.lblGroupBy)
        Me.PanelInput.Controls.Add(Me.txtScope)
        Me.PanelInput.Controls.Add(Me.lblScope)
        Me.PanelInput.Controls.Add(Me.txtURL)
        Me.PanelInput.Controls.Add(Me.txtReportName)
        Me.PanelInput.Controls.Add(Me.lblReportName)
        Me.PanelInput.Controls.Add(Me.lblURL)
        Me.PanelInput.Controls.Add(Me.pnlStale)
        Me.PanelInput.Location = New System.Drawing.Point(0, 2)
        Me.PanelInput.Name = "PanelInput"
        Me.PanelInput.Size = New System.Drawing.Size(764, 63)
        Me.PanelInput.TabIndex = 48
        '
        'pnlItems
        '
        Me.pnlItems.Controls.Add(Me.lblItems)
        Me.pnlItems.Controls.Add(Me.cmdGoItems)
        Me.pnlItems.Controls.Add(Me.lblDays)
        Me.pnlItems.Controls.Add(Me.txtItems)
        Me.pnlItems.Location = New System.Drawing.Point(488, 31)
        Me.pnlItems.Name = "pnlItems"
        Me.pnlItems.Size = New System.Drawing.Size(176, 28)
        Me.pnlItems.TabIndex = 36
        '
        'lblItems
        '
        Me.lblItems.AutoSize = True
        Me.lblItems.Location = New System.Drawing.Point(5, 4)
        Me.lblItems.Name = "lblItems"
        Me.lblItems.Size = New System.Drawing.Size(26, 16)
        Me.lblItems.TabIndex = 59
        Me.lblItems.Text = "Last"
        '
        'cmdGoItems
        '
        Me.cmdGoItems.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGoItems.Image = CType(resources.GetObject("cmdGoItems.Image"), System.Drawing.Image)
        Me.cmdGoItems.Location = New System.Drawing.Point(122, 2)
        Me.cmdGoItems.Name = "cmdGoItems"
        Me.cmdGoItems.Size = New System.Drawing.Size(40, 22)
        Me.cmdGoItems.TabIndex = 58
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Location = New System.Drawing.Point(84, 4)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(30, 16)
        Me.lblDays.TabIndex = 57
        Me.lblDays.Text = "Days"
        '
        'txtItems
        '
        Me.txtItems.Location = New System.Drawing.Point(41, 3)
        Me.txtItems.MaxLength = 4
        Me.txtItems.Name = "txtItems"
        Me.txtItems.Size = New System.Drawing.Size(40, 20)
        Me.txtItems.TabIndex = 56
        Me.txtItems.Text = ""
        '
        'pnlTopItems
        '
        Me.pnlTopItems.Controls.Add(Me.lblRecords)
        Me.pnlTopItems.Controls.Add(Me.lblTop)
        Me.pnlTopItems.Controls.Add(Me.cmdGo)
        Me.pnlTopItems.Controls.Add(Me.txtNumrec)
        Me.pnlTopItems.Location = New System.Drawing.Point(488, 31)
        Me.pnlTopItems.Name = "pnlTopItems"
        Me.pnlTopItems.Size = New System.Drawing.Size(184, 28)
        Me.pnlTopItems.TabIndex = 34
        '
        'lblRecords
        '
        Me.lblRecords.AutoSize = True
        Me.lblRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecords.Location = New System.Drawing.Point(80, 6)
        Me.lblRecords.Name = "lblRecords"
        Me.lblRecords.Size = New System.Drawing.Size(46, 16)
        Me.lblRecords.TabIndex = 31
        Me.lblRecords.Text = "Records"
        '
        'lblTop
        '
        Me.lblTop.AutoSize = True
        Me.lblTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTop.Location = New System.Drawing.Point(8, 5)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(24, 16)
        Me.lblTop.TabIndex = 29
        Me.lblTop.Text = "Top"
        '
        'cmdGo
        '
        Me.cmdGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGo.Image = CType(resources.GetObject("cmdGo.Image"), System.Drawing.Image)
        Me.cmdGo.Location = New System.Drawing.Point(129, 4)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(40, 22)
        Me.cmdGo.TabIndex = 32
        '
        'txtNumrec
        '
        Me.txtNumrec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumrec.Location = New System.Drawing.Point(35, 5)
        Me.txtNumrec.MaxLength = 4
        Me.txtNumrec.Name = "txtNumrec"
        Me.txtNumrec.Size = New System.Drawing.Size(40, 20)
        Me.txtNumrec.TabIndex = 30
        Me.txtNumrec.Text = ""
        '
        'cmbGrpBy
        '
        Me.cmbGrpBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGrpBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbGrpBy.Items.AddRange(New Object() {"Web URL", "Base Template", "List Name"})
        Me.cmbGrpBy.Location = New System.Drawing.Point(356, 32)
        Me.cmbGrpBy.Name = "cmbGrpBy"
        Me.cmbGrpBy.Size = New System.Drawing.Size(118, 21)
        Me.cmbGrpBy.TabIndex = 19
        '
        'lblGroupBy
        '
        Me.lblGroupBy.AutoSize = True
        Me.lblGroupBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupBy.Location = New System.Drawing.Point(290, 34)
        Me.lblGroupBy.Name = "lblGroupBy"
        Me.lblGroupBy.Size = New System.Drawing.Size(59, 16)
        Me.lblGroupBy.TabIndex = 18
        Me.lblGroupBy.Text = "Group by: "
        '
        'txtScope
        '
        Me.txtScope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtScope.Location = New System.Drawing.Point(56, 34)
        Me.txtScope.Name = "txtScope"
        Me.txtScope.ReadOnly = True
        Me.txtScope.Size = New System.Drawing.Size(224, 20)
        Me.txtScope.TabIndex = 17
        Me.txtScope.Text = ""
        '
        'lblScope
        '
        Me.lblScope.AutoSize = True
        Me.lblScope.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScope.Location = New System.Drawing.Point(6, 36)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(41, 16)
        Me.lblScope.TabIndex = 16
        Me.lblScope.Text = "Scope:"
        '
        'txtURL
        '
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtURL.Location = New System.Drawing.Point(331, 7)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.ReadOnly = True
        Me.txtURL.Size = New System.Drawing.Size(374, 20)
        Me.txtURL.TabIndex = 15
        Me.txtURL.Text = ""
        '
        'txtReportName
        '
        Me.txtReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReportName.Location = New System.Drawing.Point(56, 7)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.ReadOnly = True
        Me.txtReportName.Size = New System.Drawing.Size(224, 20)
        Me.txtReportName.TabIndex = 14
        Me.txtReportName.Text = ""
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.Location = New System.Drawing.Point(6, 9)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(43, 16)
        Me.lblReportName.TabIndex = 13
        Me.lblReportName.Text = "Report:"
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblURL.Location = New System.Drawing.Point(291, 9)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(31, 16)
        Me.lblURL.TabIndex = 12
        Me.lblURL.Text = "URL:"
        '
        'pnlStale
        '
        Me.pnlStale.Controls.Add(Me.btnGo)
        Me.pnlStale.Controls.Add(Me.Label5)
        Me.pnlStale.Controls.Add(Me.txttop)
        Me.pnlStale.Controls.Add(Me.lblStaleList)
        Me.pnlStale.Controls.Add(Me.cmbopr)
        Me.pnlStale.Location = New System.Drawing.Point(488, 31)
        Me.pnlStale.Name = "pnlStale"
        Me.pnlStale.Size = New System.Drawing.Size(248, 28)
        Me.pnlStale.TabIndex = 35
        '
        'btnGo
        '
        Me.btnGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGo.Image = CType(resources.GetObject("btnGo.Image"), System.Drawing.Image)
        Me.btnGo.Location = New System.Drawing.Point(199, 2)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(40, 22)
        Me.btnGo.TabIndex = 58
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(164, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 16)
        Me.Label5.TabIndex = 57
        Me.Label5.Text = "Days"
        '
        'txttop
        '
        Me.txttop.Location = New System.Drawing.Point(116, 2)
        Me.txttop.MaxLength = 4
        Me.txttop.Name = "txttop"
        Me.txttop.Size = New System.Drawing.Size(40, 20)
        Me.txttop.TabIndex = 56
        Me.txttop.Text = ""
        '
        'lblStaleList
        '
        Me.lblStaleList.AutoSize = True
        Me.lblStaleList.Location = New System.Drawing.Point(8, 3)
        Me.lblStaleList.Name = "lblStaleList"
        Me.lblStaleList.Size = New System.Drawing.Size(51, 16)
        Me.lblStaleList.TabIndex = 54
        Me.lblStaleList.Text = "Stale List"
        '
        'cmbopr
        '
        Me.cmbopr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbopr.ItemHeight = 13
        Me.cmbopr.Items.AddRange(New Object() {">", ">=", "="})
        Me.cmbopr.Location = New System.Drawing.Point(60, 2)
        Me.cmbopr.Name = "cmbopr"
        Me.cmbopr.Size = New System.Drawing.Size(48, 21)
        Me.cmbopr.TabIndex = 55
        '
        'VSFlexGrd
        '
        Me.VSFlexGrd.DataSource = Nothing
        Me.VSFlexGrd.Location = New System.Drawing.Point(2, 69)
        Me.VSFlexGrd.Name = "VSFlexGrd"
        Me.VSFlexGrd.OcxState = CType(resources.GetObject("VSFlexGrd.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VSFlexGrd.Size = New System.Drawing.Size(75, 21)
        Me.VSFlexGrd.TabIndex = 47
        '
        'frmlistdetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(104, 0)
        Me.Controls.Add(Me.VSFlexGrd)
        Me.Controls.Add(Me.PanelInput)
        Me.Controls.Add(Me.PortalTab)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmlistdetails"
        Me.ShowInTaskbar = False
        Me.Text = "List Details"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PortalTab.ResumeLayout(False)
        Me.PanelInput.ResumeLayout(False)
        Me.pnlItems.ResumeLayout(False)
        Me.pnlTopItems.ResumeLayout(False)
        Me.pnlStale.ResumeLayout(False)
        CType(Me.VSFlexGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Sets the form up from GObjInputInfo.Input: strips its one-letter prefix, shows the URL and
    ''' scope, and, for the connected-list scope only, resolves the list's display and internal
    ''' names from that URL.
    ''' </summary>
    Private Sub frmlistdetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Handler
        Cursor.Current = Cursors.WaitCursor
        ' Only the first character is checked, and it must be read here before the prefix is
        ' stripped below.
        MBlnIsArea = Mid$(GObjInputInfo.Input, 1, 1) = "A"
        If GObjInputInfo.Input.StartsWith("A") Or GObjInputInfo.Input.StartsWith("S") Then
            GObjInputInfo.Input = Mid$(GObjInputInfo.Input, 2)
        End If
        ' MStrUrl and Path both hold the stripped URL from here on.
        MStrUrl = GObjInputInfo.Input
        Path = GObjInputInfo.Input
        Me.Text = MStrRepName & " - [" & Path & "]"
        PanelInput.Dock = System.Windows.Forms.DockStyle.Top
        ' Bringing the fill-docked grid to the front makes it lay out last, so it takes only the
        ' space left under the top-docked panel.
        VSFlexGrd.Dock = DockStyle.Fill
        VSFlexGrd.BringToFront()

        txtURL.Text = Path
        ' Scope flags are checked in this order and only the first true one counts. The tag set
        ' here (1 to 4) is read just below.
        If GBIsConnectedList Then
            txtScope.Text = "Connected list only"
            txtURL.Tag = 1
        ElseIf GBIsListInConnectedSiteOnly Then
            txtScope.Text = "All lists in the connected site"
            txtURL.Tag = 2
        ElseIf GBIsListInConnectedSiteAndSubsites Then
            txtScope.Text = "All lists in the connected site and its sub-sites"
            txtURL.Tag = 3
        Else
            txtScope.Text = "All sites in virtual server"
            txtURL.Tag = 4
        End If

        ' Only the connected-list scope names a single list. The display name comes from the URL,
        ' and the internal name is looked up in the web opened from that same URL.
        If txtURL.Tag = 1 Then
            MStrListName = GetDisplayName(Path)
            Dim SPSiteObj As SPSite = New SPSite(Path)
            Dim SPWebObj As SPWeb = SPSiteObj.OpenWeb
            MStrListInternalName = GetListInternalName(MStrListName, SPWebObj)
            ' Only the text after the first "/" is kept, so "Lists/Tasks" becomes "Tasks".
            If InStr(MStrListInternalName, "/") > 0 Then
                MStrListInternalName = Mid(MStrListInternalName, InStr(MStrListInternalName, "/") + 1)
            End If
            ' The web and site are released before the method goes on to the array setup.
            SPWebObj.Close()
            SPWebObj.Dispose()
            SPWebObj = Nothing
            SPSiteObj.Dispose()
            SPSiteObj = Nothing
            GC.Collect()
        Else
            ' Every scope except the connected list clears both names.
            MStrListName = ""
            MStrListInternalName = ""
        End If

4:                ReDim FileTypeinfo(0)
5:             FileTypeinfo(0).strFileType = ""
6:             FileTypeinfo(0).lngTypeCount = 0

        ' The error handler resumes at the next statement, so the cursor is reset here even after
        ' a logged failure.
        Cursor.Current = Cursors.Default


        Exit Sub
Err_Handler:
        ' Err.Erl gives the last numbered label passed, so errors in the array setup report 4, 5
        ' or 6. Resume Next logs the error and carries on, so the wait cursor is still reset.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub
    Private Sub frmlistdetails_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Closing the form hides the status panel and the filter toolbars again.
        MDIform.Status.Panels(0).Width = 0
        ' Both panels are passed False when the form closes.
        ShowPanel(False, False)
        EnableToolbars(False, 0, blnCanFilter, blnFiltered, False)
    End Sub
End Class
