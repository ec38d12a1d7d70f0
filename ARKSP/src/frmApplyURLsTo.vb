' Fills a checkbox tree with report names taken from whichever selection panel is visible on a
' caller form, then tracks the ticks so OK is enabled only while at least one report is checked.
' PrepareForLoad reads the caller's grids late-bound through an Object parameter. It also reads
' the report-name labels on MObjFrmSpecifyURL, so that field must be set before the call. Select
' All, Clear All and the AfterCheck handler all act on the same top-level tree nodes.
Imports VB = Microsoft.VisualBasic

Public Class frmApplyURLsTo
    Inherits System.Windows.Forms.Form

    'Purpose        :   Form to select Reports for each Selected URL

    Public MObjFrmSpecifyURL As frmSpecifyURL

#Region " Constructor "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' frm is late-bound, so the grid and panel members are only resolved at run time. Only the
    ''' first visible panel, in the order virtual server, site area, list, is used.
    ''' </summary>
    Public Sub PrepareForLoad(ByVal frm As Object)
        Dim BlnItemExists As Boolean = False
        Dim Mintrow As Integer
        Dim nodVirtualServerReport As TreeNode
        Dim nodOtherVirtualServerReport As TreeNode
        Dim nodSiteReport As TreeNode
        Dim nodListReport As TreeNode
        'added to refresh the treeview before trying to add values
        tvReports.Nodes.Clear()

        tvReports.CheckBoxes = True
        tvReports.CheckBoxes = True
        cmdSelectAll.Visible = True
        cmdClearAll.Visible = True
        If frm.pnlVirtualServer.Visible = True Then

            ' Row 0 is skipped and column 0 holds the report name. With rows A, B, A and the label
            ' showing B, the tree ends up with the single node A.
            For Mintrow = 1 To frm.grdVirtualServer.Rows() - 1
                ' When the virtual server option is chosen, only rows starting with one of the
                ' three listed prefixes are offered. Otherwise every row except the current report
                ' is offered.
                If MObjFrmSpecifyURL.optSelectVirtualServer.Checked Then
                    If frm.grdVirtualServer.TextMatrix(Mintrow, 0).ToString().StartsWith("Site Collection Summary") Or frm.grdVirtualServer.TextMatrix(Mintrow, 0).ToString().StartsWith("Page Visits") Or frm.grdVirtualServer.TextMatrix(Mintrow, 0).ToString().StartsWith("Disk Quota Limits and Usage") Then
                        If frm.grdVirtualServer.TextMatrix(Mintrow, 0) <> MObjFrmSpecifyURL.lblVirtualServerReportName.Text Then
                            ' The first name goes straight into an empty tree. The duplicate scan
                            ' that follows then finds it, so it is not added twice.
                            If tvReports.GetNodeCount(False) = 0 Then
                                tvReports.Nodes.Add(frm.grdVirtualServer.TextMatrix(Mintrow, 0))
                            End If
                            For Each nodVirtualServerReport In tvReports.Nodes
                                If frm.grdVirtualServer.TextMatrix(Mintrow, 0) = nodVirtualServerReport.Text Then
                                    BlnItemExists = True
                                End If
                            Next
                            If BlnItemExists = False Then
                                tvReports.Nodes.Add(frm.grdVirtualServer.TextMatrix(Mintrow, 0))
                            End If
                        End If
                    End If

                Else

                    If frm.grdVirtualServer.TextMatrix(Mintrow, 0) <> MObjFrmSpecifyURL.lblVirtualServerReportName.Text Then
                        If tvReports.GetNodeCount(False) = 0 Then
                            tvReports.Nodes.Add(frm.grdVirtualServer.TextMatrix(Mintrow, 0))
                        End If
                        For Each nodOtherVirtualServerReport In tvReports.Nodes
                            If frm.grdVirtualServer.TextMatrix(Mintrow, 0) = nodOtherVirtualServerReport.Text Then
                                BlnItemExists = True
                            End If
                        Next
                        If BlnItemExists = False Then
                            tvReports.Nodes.Add(frm.grdVirtualServer.TextMatrix(Mintrow, 0))
                        End If
                    End If

                End If
                ' The flag is reset for every row, or one duplicate would block all later names.
                BlnItemExists = False
            Next

        ElseIf frm.pnlSiteAreaSelection.Visible = True Then

            For Mintrow = 1 To frm.grdSiteURL.Rows() - 1
                ' Rows starting with "List Templates" are left out of both the site and list
                ' choices.
                If Not frm.grdSiteURL.TextMatrix(Mintrow, 0).ToString().StartsWith("List Templates") Then
                    If frm.grdSiteURL.TextMatrix(Mintrow, 0) <> MObjFrmSpecifyURL.lblSiteReportName.Text Then
                        If tvReports.GetNodeCount(False) = 0 Then
                            tvReports.Nodes.Add(frm.grdsiteurl.TextMatrix(Mintrow, 0))
                        End If
                        For Each nodSiteReport In tvReports.Nodes
                            If frm.grdSiteURL.TextMatrix(Mintrow, 0) = nodSiteReport.Text Then
                                BlnItemExists = True
                            End If
                        Next
                        If BlnItemExists = False Then
                            tvReports.Nodes.Add(frm.grdSiteURL.TextMatrix(Mintrow, 0))
                        End If

                    End If
                    ' The reset sits inside the filter, but the flag is only set inside it too, so
                    ' skipped rows never carry a stale value.
                    BlnItemExists = False
                End If
            Next
        ElseIf frm.PnlListSelection.Visible = True Then
            For Mintrow = 1 To frm.grdListURL.Rows() - 1
                If Not frm.grdListURL.TextMatrix(Mintrow, 0).ToString().StartsWith("List Templates") Then
                    If frm.grdListURL.TextMatrix(Mintrow, 0) <> MObjFrmSpecifyURL.lblListReportName.Text Then
                        If tvReports.GetNodeCount(False) = 0 Then
                            tvReports.Nodes.Add(frm.grdListURL.TextMatrix(Mintrow, 0))
                        End If
                        For Each nodListReport In tvReports.Nodes
                            If frm.grdListURL.TextMatrix(Mintrow, 0) = nodListReport.Text Then
                                BlnItemExists = True
                            End If
                        Next
                        If BlnItemExists = False Then
                            tvReports.Nodes.Add(frm.grdListURL.TextMatrix(Mintrow, 0))
                        End If

                    End If
                    BlnItemExists = False
                End If


            Next

        End If

        ' With nothing to offer, a plain placeholder node is shown. Checkboxes are turned off so
        ' it cannot be ticked, and the bulk buttons are hidden.
        If tvReports.GetNodeCount(False) = 0 Then
            tvReports.Nodes.Add("No reports available")
            tvReports.CheckBoxes = False

            cmdSelectAll.Visible = False
            cmdClearAll.Visible = False
        Else
            cmdSelectAll.Visible = True
            cmdClearAll.Visible = True
        End If
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim nodeReports As TreeNode
        For Each nodeReports In tvReports.Nodes
            ' Each Checked change also raises AfterCheck, which leaves OK enabled.
            nodeReports.Checked = True
        Next
        cmdOK.Enabled = True
    End Sub

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        Dim nodeReports As TreeNode
        For Each nodeReports In tvReports.Nodes
            nodeReports.Checked = False
        Next
        ' AfterCheck runs for each cleared node too and reaches the same disabled state.
        cmdOK.Enabled = False
    End Sub

    Private Sub tvReports_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvReports.AfterCheck
        Dim nodeReports As TreeNode
        ' Only root nodes are scanned, which covers every report because PrepareForLoad adds them
        ' all at the root. OK is enabled at the first checked node and disabled when none is
        ' checked.
        For Each nodeReports In tvReports.Nodes
            If nodeReports.Checked = True Then
                cmdOK.Enabled = True
                Exit Sub
            End If
        Next
        cmdOK.Enabled = False
    End Sub
End Class
