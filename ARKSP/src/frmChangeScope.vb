' A dialog that picks a scope string for the selected row of one of two grids on a linked
' frmSpecifyURL form, then copies that scope to other rows the user checks in a tree. Whether
' pnlSite or pnlList is visible decides which grid and which three scope choices are used. The
' caller must set MObjFrmSpecifyURL and call PrepareForLoad before showing the form.
' PrepareForLoad fills the combo and tree from the grid, and cmdOK_Click writes the chosen scope
' into column 1 of the matching rows, subject to URL checks.
Option Explicit On 
Public Class frmChangeScope
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PrepareForLoad and cmdOK_Click both read its panels, grids and label, so it must be assigned
    ''' before either runs.
    ''' </summary>
    Public MObjFrmSpecifyURL As frmSpecifyURL

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub PrepareForLoad()
        Dim I As Integer

        ' Clearing first lets one form instance be prepared again without duplicate entries.
        If cmbScope.Items.Count > 0 Then
            cmbScope.Items.Clear()
        End If

        If tvApplyTo.GetNodeCount(False) > 0 Then
            tvApplyTo.Nodes.Clear()
        End If

        If MObjFrmSpecifyURL.pnlSite.Visible Then
            cmbScope.Items.Add("All sites in virtual server")
            cmbScope.Items.Add("Connected site and its sub-sites")
            cmbScope.Items.Add("Connected site only")
            ' Column 1 of the grid's current row holds its stored scope; an empty value falls back
            ' to the first choice.
            cmbScope.Text = MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Row, 1)
            If cmbScope.Text = "" Then
                cmbScope.SelectedIndex = 0
            End If

            ' The loop starts at 1, so row 0 is never listed. Each other row whose column 0 URL
            ' differs from the current row's URL becomes a node. With rows A (current), B, A, the
            ' tree shows only B.
            For I = 1 To MObjFrmSpecifyURL.grdSiteScope.Rows - 1
                If MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 0) <> MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Row, 0) Then
                    tvApplyTo.Nodes.Add(MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 0))
                End If
            Next

        ElseIf MObjFrmSpecifyURL.pnlList.Visible Then
            cmbScope.Items.Add("All lists in the connected site and its sub-sites")
            cmbScope.Items.Add("All lists in the connected site")
            cmbScope.Items.Add("Connected list only")
            cmbScope.Text = MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Row, 1)
            If cmbScope.Text = "" Then
                cmbScope.SelectedIndex = 0
            End If

            For I = 1 To MObjFrmSpecifyURL.grdListScope.Rows - 1
                If MObjFrmSpecifyURL.grdListScope.TextMatrix(I, 0) <> MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Row, 0) Then
                    tvApplyTo.Nodes.Add(MObjFrmSpecifyURL.grdListScope.TextMatrix(I, 0))
                End If
            Next
        End If

        ' With no other rows, the placeholder node has no checkbox and the select buttons are
        ' hidden, so the OK loop finds nothing checked.
        If tvApplyTo.GetNodeCount(False) = 0 Then
            tvApplyTo.Nodes.Add("No URL available")
            tvApplyTo.CheckBoxes = False
            cmdSelectAll.Visible = False
            cmdClearAll.Visible = False
        Else
            tvApplyTo.CheckBoxes = True
            cmdSelectAll.Visible = True
            cmdClearAll.Visible = True
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Any error is logged and execution resumes at the next statement, so a failing lookup or
        ' grid call skips only that step.
        On Error GoTo L0
        Dim I As Integer
        Dim Node As TreeNode
        Dim SPListTemp As Microsoft.SharePoint.SPList
        Dim ListTemp As Microsoft.SharePoint.SPList

        If MObjFrmSpecifyURL.pnlSite.Visible Then
            If cmbScope.Text = "All sites in virtual server" Then
                ' This scope is stored only for a URL that IsURLVirtualServer accepts; otherwise
                ' the row keeps its old value. The other two site scopes are always stored.
                If ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Row, 0)) Then
                    MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Row, 1) = cmbScope.Text
                End If
            Else
                MObjFrmSpecifyURL.grdSiteScope.TextMatrix(MObjFrmSpecifyURL.grdSiteScope.Row, 1) = cmbScope.Text
            End If

        ElseIf MObjFrmSpecifyURL.pnlList.Visible Then
            ' "Connected list only" is saved only when the URL resolves to a list. The two broader
            ' scopes are saved only when it does not resolve and the report label starts with none
            ' of the three names checked below.
            ListTemp = GetListFromUrl(MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Row, 0), False)
            If cmbScope.Text = "Connected list only" Then
                If Not ListTemp Is Nothing Then
                    MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Row, 1) = cmbScope.Text
                    ListTemp = Nothing
                End If
            ElseIf Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Newly Added Items") And Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Last Modified Items") And Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Version History (Library only)") Then
                If ListTemp Is Nothing Then
                    MObjFrmSpecifyURL.grdListScope.TextMatrix(MObjFrmSpecifyURL.grdListScope.Row, 1) = cmbScope.Text
                    ListTemp = Nothing
                End If
            End If
        End If

        ' Each checked node is matched against column 0 by text. Exit For stops after the first
        ' row written. A row that fails its check lets the search go on to a later row with the
        ' same URL.
        For Each Node In tvApplyTo.Nodes
            If Node.Checked Then
                If MObjFrmSpecifyURL.pnlSite.Visible Then
                    For I = 1 To MObjFrmSpecifyURL.grdSiteScope.Rows - 1
                        If Node.Text = MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 0) Then
                            If cmbScope.Text = "All sites in virtual server" Then
                                If ARKSPSupport.clsInfo.IsURLVirtualServer(GObjGlobal, MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 0)) Then
                                    MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 1) = cmbScope.Text
                                    Exit For
                                End If
                            Else
                                MObjFrmSpecifyURL.grdSiteScope.TextMatrix(I, 1) = cmbScope.Text
                                Exit For
                            End If

                        End If
                    Next
                    ' Column widths are refitted after every checked node so the new scope text
                    ' stays visible.
                    MObjFrmSpecifyURL.grdSiteScope.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                    MObjFrmSpecifyURL.grdSiteScope.AutoSize(0, MObjFrmSpecifyURL.grdSiteScope.Cols - 1)

                ElseIf MObjFrmSpecifyURL.pnlList.Visible Then
                    For I = 1 To MObjFrmSpecifyURL.grdListScope.Rows - 1
                        If Node.Text = MObjFrmSpecifyURL.grdListScope.TextMatrix(I, 0) Then
                            ' Each candidate row gets its own list lookup and follows the same
                            ' rules as the current row.
                            SPListTemp = GetListFromUrl(Node.Text, False)
                            If cmbScope.Text = "Connected list only" Then
                                If Not SPListTemp Is Nothing Then
                                    MObjFrmSpecifyURL.grdListScope.TextMatrix(I, 1) = cmbScope.Text
                                    SPListTemp = Nothing
                                    Exit For
                                End If
                            ElseIf Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Newly Added Items") And Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Last Modified Items") And Not MObjFrmSpecifyURL.lblListReportName.Text.StartsWith("Version History (Library only)") Then
                                If SPListTemp Is Nothing Then
                                    MObjFrmSpecifyURL.grdListScope.TextMatrix(I, 1) = cmbScope.Text
                                    SPListTemp = Nothing
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    MObjFrmSpecifyURL.grdListScope.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
                    MObjFrmSpecifyURL.grdListScope.AutoSize(0, MObjFrmSpecifyURL.grdListScope.Cols - 1)
                End If
            End If
        Next
        Exit Sub
L0:
        ' Logs the form name, the method name and the error details through the shared GObjGlobal
        ' object.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim Node As TreeNode

        ' Only top-level nodes are visited, which are the only kind PrepareForLoad adds. Checking
        ' them changes nothing in the grid until OK is pressed.
        For Each Node In tvApplyTo.Nodes
            Node.Checked = True
        Next

    End Sub

    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        Dim Node As TreeNode

        ' Unchecks the same top-level nodes, so OK then updates only the current row.
        For Each Node In tvApplyTo.Nodes
            Node.Checked = False
        Next

    End Sub

End Class
