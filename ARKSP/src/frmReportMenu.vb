''' <summary>
''' Lists reports in a tree, shows the description of the selected report or tab and, for a tab, its
''' fields, and lets custom reports be created, edited, copied and deleted. Prepare sets the window
''' title and rebuilds the report tree through LoadAllTabs. Each dialog that returns OK calls
''' Prepare(True) again so the tree picks up the change. Selecting a node runs AfterSelect, which
''' switches the buttons and panels by node depth and, for tab nodes, fills TvFields and stores the
''' selection in the shared GObjInputInfo. Edit and delete are refused while an MDI child shows the
''' report or while tblCriteria lists it under a task.
''' </summary>
Public Class frmreportmenu
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


#End Region

    ''' <summary>
    ''' Handles both Create and Edit. Create shows an empty frmCustomReport, while Edit first passes
    ''' two guards and then loads the selected report into the dialog.
    ''' </summary>
    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click, cmdCreate.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim objReportSelection As New frmCustomReport
        If sender Is cmdEdit Then
            Dim objForm As Object
            ' objForm is late-bound, so every MDI child is asked for MStrRepName at run time, and
            ' a match by report name blocks the edit.
            For Each objForm In MDIform.MdiChildren
                If objForm.MStrRepName = Tvw_Reports.SelectedNode.Text Then
                    System.Windows.Forms.MessageBox.Show("The report " & GObjGlobal.Quotes(Tvw_Reports.SelectedNode.Text) & " is currently in use. Close the report window to edit.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Next
            Dim objDbConn As Object
            Dim objTaskRs As Object
            Dim strAddDelInfo As String
            objDbConn = GObjGlobal.OpenConnection(GStrFilterDBName)
            ' Collects every distinct task that uses the report into one message string, with each
            ' task name quoted through GObjGlobal.Quotes on its own indented line.
            objTaskRs = GObjGlobal.OpenQuery("Select distinct TaskName from tblCriteria Where ReportName=" & GObjGlobal.Quotes(Tvw_Reports.SelectedNode.Text), objDbConn)
            Do While Not objTaskRs.EOF
                ' strAddDelInfo starts as Nothing, and VB treats Nothing = "" as True, so the
                ' first row takes the branch without a leading line break.
                Dim blnIsEmpty As Boolean = (strAddDelInfo = "")
                strAddDelInfo = IIf(blnIsEmpty, vbTab & " - " & GObjGlobal.Quotes(objTaskRs.Fields("TaskName").value.ToString), strAddDelInfo & vbCrLf & vbTab & vbTab & " - " & GObjGlobal.Quotes(objTaskRs.Fields("TaskName").value.ToString))
                objTaskRs.MoveNext()
            Loop
            ' The connection is closed on both branches because the edit path needs no database
            ' access after this check.
            If strAddDelInfo <> "" Then
                MessageBox.Show("The report " & GObjGlobal.Quotes(Tvw_Reports.SelectedNode.Text) & " cannot be edited, since it is included in the following power report tasks:" & vbCrLf & strAddDelInfo & vbCrLf & vbCrLf & "Remove the report from the above specified task(s) to edit.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                objTaskRs.Close()
                objTaskRs = Nothing
                objDbConn.close()
                Exit Sub
            Else
                objTaskRs.Close()
                objTaskRs = Nothing
                objDbConn.close()
            End If
            ' Only the edit path preloads the report, so Create opens the dialog blank.
            objReportSelection.LoadCustomReport(Tvw_Reports.SelectedNode.Text)
        End If
        If objReportSelection.ShowDialog() = DialogResult.OK Then
            Prepare(True)
        End If
        ' The dialog is disposed explicitly because a form shown with ShowDialog is only hidden
        ' when it closes.
        objReportSelection.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim objDialogUI As New frmCopyCustomReport
        ' Pre-fills the copy dialog with the selected report's name, and an OK result rebuilds the
        ' tree.
        objDialogUI.txtCopy.Text = Tvw_Reports.SelectedNode.text
        If objDialogUI.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Prepare(True)
        End If
        objDialogUI.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim strAddDelInfo As String
        ' The numeric labels give Err.Erl a position to pass to Log_Error, showing how far the
        ' delete got before failing.
        On Error GoTo ErrHand
1:
3:
6:
        Dim strReportName As String = Tvw_Reports.SelectedNode.text
        Dim objForm As Object
        For Each objForm In MDIform.MdiChildren
            If objForm.MStrRepName = strReportName Then
                System.Windows.Forms.MessageBox.Show("The report " & GObjGlobal.Quotes(strReportName) & " is currently in use. Close the report window to delete.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Next
        Dim objDbConn As Object
        Dim objTaskRs As Object
4:
        ' Unlike the edit path, the else branch leaves this connection open, because the
        ' confirmation and the delete statements below reuse it, and every later exit closes it.
        objDbConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        objTaskRs = GObjGlobal.OpenQuery("Select distinct TaskName from tblCriteria Where ReportName=" & GObjGlobal.Quotes(strReportName), objDbConn)
        Do While Not objTaskRs.EOF
            Dim blnIsEmpty As Boolean = (strAddDelInfo = "")
            strAddDelInfo = IIf(blnIsEmpty, vbTab & " - " & GObjGlobal.Quotes(objTaskRs.Fields("TaskName").value.ToString), strAddDelInfo & vbCrLf & vbTab & " - " & GObjGlobal.Quotes(objTaskRs.Fields("TaskName").value.ToString))
            objTaskRs.MoveNext()
        Loop
        If strAddDelInfo <> "" Then
            MessageBox.Show("The report " & GObjGlobal.Quotes(strReportName) & " cannot be deleted, since it is included in the following power report tasks:" & vbCrLf & strAddDelInfo & vbCrLf & vbCrLf & "Remove the report from the above specified task(s) to delete.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            objTaskRs.Close()
            objTaskRs = Nothing
            objDbConn.close()
            Exit Sub
        Else
            objTaskRs.Close()
            objTaskRs = Nothing
        End If
2:
        ' Button2 (No) is the default, so pressing Enter does not delete.
        If MessageBox.Show("Are you sure you want to delete the report " & GObjGlobal.Quotes(Tvw_Reports.SelectedNode.Text) & "?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            objDbConn.Close()
            Exit Sub
        End If
5:
        With objDbConn
7:
            ' The report's tab rows are removed before its header row, both keyed by the same
            ' quoted report name.
            .Execute("delete from tblreporttabs where ReportName=" & GObjGlobal.Quotes(strReportName))
8:
            .Execute("delete from TblReportHdr where ReportName=" & GObjGlobal.Quotes(strReportName))
        End With
9:
        objDbConn.Close()
10:
        objDbConn = Nothing
11:
        Tvw_Reports.SelectedNode.Remove()
        ' Removing the selected node leaves Mono's tree with no selection (or one inside the removed
        ' report) and Edit, Delete and Copy still enabled; selecting the root runs AfterSelect, which
        ' disables them.
        Tvw_Reports.SelectedNode = Tvw_Reports.Nodes(0)
        ' When the last custom report is removed, a placeholder node with image 19 is added and
        ' selected. AfterSelect recognises it by this exact text and keeps Edit, Delete and Copy
        ' disabled.
        If Tvw_Reports.Nodes(0).GetNodeCount(False) = 0 Then
            Dim NewNode As New TreeNode("No custom reports defined", 19, 19)
            Tvw_Reports.Nodes(0).Nodes.Add(NewNode)
            NewNode.NodeFont = New Font(Me.Tvw_Reports.Font, FontStyle.Regular)
            Tvw_Reports.SelectedNode = NewNode
        End If
        Exit Sub
ErrHand:
        ' Releases any redraw lock so the window is not left frozen after an error.
        LockWindowUpdate(0)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    Private Sub Tvw_Reports_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Tvw_Reports.BeforeCollapse
        ' Only top-level nodes refuse to collapse, so the root groups stay open while report nodes
        ' can still fold.
        If e.Node.Parent Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Tree depth decides the view. A root node has no parent, a report node's parent is a root,
    ''' and a tab node's grandparent is a root. LockWindowUpdate freezes redrawing during the
    ''' changes, so every exit, including ErrHand, must call LockWindowUpdate(0).
    ''' </summary>
    Private Sub Tv_Reports_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Tvw_Reports.AfterSelect
        On Error GoTo ErrHand
        LockWindowUpdate(Me.Handle.ToInt32)
        Dim blnIsCustom As Boolean
        Dim StrReportKey As String = ""
        TvFields.Nodes.Clear()
        ' Root nodes and the placeholder only show the Tag text as a description, and the
        ' description panel fills the space.
        If e.Node.Parent Is Nothing Or e.Node.Text = "No custom reports defined" Then
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdCopy.Enabled = False
            LblDescription.Text = e.Node.Tag
            PanelFields.Visible = False
            PanelDescription.Dock = DockStyle.Fill
            PanelSeperater.Visible = False
            LockWindowUpdate(0)
            Exit Sub
        End If
        ' When the title is the one Prepare sets, every selection counts as custom. Otherwise a
        ' node is custom only when it lies under the second root node, Nodes(1).
        If Me.Text = "ARKSP Custom Reports Manager - " & Environment.MachineName.ToString & " [" & IIf(GBlnIsWSS = True, "Windows SharePoint Services", "SharePoint Portal Server") & "]" Then
            blnIsCustom = True
        ElseIf IsNothing(e.Node.Parent.Parent) Then
            blnIsCustom = (e.Node.Parent Is Tvw_Reports.Nodes(1))
        Else
            blnIsCustom = (e.Node.Parent.Parent Is Tvw_Reports.Nodes(1))
        End If
        ' A report-level node shows its description, and the three buttons are enabled only for a
        ' custom report.
        If e.Node.Parent.Parent Is Nothing Then
            LblDescription.Text = ARKSPSupport.clsInfo.GetReportDescription(GObjGlobal, e.Node.text, blnIsCustom, GStrFilterDBName)
            PanelFields.Visible = False
            If blnIsCustom = True Then
                cmdEdit.Enabled = True
                cmdDelete.Enabled = True
                cmdCopy.Enabled = True
            End If
            PanelDescription.Dock = DockStyle.Fill
            PanelSeperater.Visible = False
            LockWindowUpdate(0)
            Exit Sub
        Else
            LblDescription.Text = ARKSPSupport.clsInfo.GetTabDescription(CType(e.Node.Parent.Tag, String), e.Node.Text)
            PanelFields.Visible = True
            PanelDescription.Dock = DockStyle.Top
            PanelSeperater.Visible = True
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdCopy.Enabled = False
            ' A tab node's parent Tag carries the report key, which is used for the tab
            ' description, the excluded-field lookup and GObjInputInfo.SrcReportName.
            StrReportKey = CType(e.Node.Parent.Tag, String)
            TvFields.Nodes.Clear()
            TvFields.Nodes.Add("Loading fields...")
            'Update the Status bar Here
            SetStatus("Loading fields")
            Call FillTreeWithFields(e.Node.Parent.text, StrReportKey, blnIsCustom, e.Node.Text)
            'Clear Status Bar Here
            ClearStatus()
        End If

        ' Only tab nodes reach this point. The suffixes are stripped from TabName and kept as
        ' flags, so "Sites (Site only)" gives TabName "Sites", blnExcludeArea True and
        ' blnIsLibrary False.
        GObjInputInfo.SrcReportName = StrReportKey
        GObjInputInfo.ReportName = e.Node.Parent.Text
        GObjInputInfo.TabName = e.Node.Text.Replace(" (Site only)", "").Replace(" (Library only)", "")
        GObjInputInfo.blnExcludeArea = (InStr(e.Node.Text, " (Site only)") <> 0)
        GObjInputInfo.blnIsLibrary = (InStr(e.Node.Text, "(Library only)") <> 0)

        LockWindowUpdate(0)
        Exit Sub
ErrHand:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        LockWindowUpdate(0)
    End Sub

    Private Sub TvFields_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TvFields.BeforeCollapse
        ' The field tree never collapses, so every group stays expanded.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Clears ReportName, TabName and Input so no earlier selection carries over, then passes
    ''' ABlnCustomReportMenu on to LoadAllTabs.
    ''' </summary>
    Public Sub Prepare(Optional ByVal ABlnCustomReportMenu As Boolean = False)
        On Error GoTo ErrHand
        Me.Text = "ARKSP Custom Reports Manager - " & Environment.MachineName.ToString & " [" & IIf(GBlnIsWSS = True, "Windows SharePoint Services", "SharePoint Portal Server") & "]"
        Me.AcceptButton = Me.cmdCreate
        GObjInputInfo.ReportName = ""
        GObjInputInfo.TabName = ""
        GObjInputInfo.Input = ""
        LoadAllTabs(Tvw_Reports, ABlnCustomReportMenu, False)
        Exit Sub
ErrHand:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Builds TvFields from the field string returned by GetFields, after removing excluded fields.
    ''' Two formats are read: grouped and flat.
    ''' </summary>
    Private Sub FillTreeWithFields(ByVal AStrReportName As String, ByVal AStrReportKey As String, ByVal ABlnIsCustom As Boolean, ByVal AStrTabName As String)
        On Error GoTo ErrHand
1:
2:
3:
        Dim intIndex As Integer
        Dim StrFieldsList() As String
        Dim intFieldIndex As Integer
        Dim StrFieldInfo() As String
        Dim Node As TreeNode
        Dim strExcludedFields As String
4:
        TvFields.BeginUpdate()
5:
        TvFields.Nodes.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
6:
        Dim strFields As String = ARKSPSupport.clsInfo.GetFields(GObjGlobal, AStrReportName, ABlnIsCustom, AStrTabName, GStrFilterDBName)
7:
        strExcludedFields = ARKSPSupport.clsInfo.GetExcludedFields(AStrReportKey, AStrTabName)
8:
        If strExcludedFields <> "" Then
            Dim StrExcludedFieldList() As String
            Dim intExcludedFieldIndex As Integer
9:
            ' Excluded names are comma-separated, and Replace removes every occurrence of each one
            ' while leaving the separators, so blank entries can appear, which the Trim checks
            ' below skip.
            StrExcludedFieldList = Split(strExcludedFields, ",")
10:
            For intExcludedFieldIndex = 0 To UBound(StrExcludedFieldList)
11:
                strFields = Replace(strFields, StrExcludedFieldList(intExcludedFieldIndex), "")
12:
            Next
13:
        End If
14:
        ' A single ';' anywhere makes the whole string the grouped format, with groups split on
        ' '|' and each group read as "Header;field;field". For example,
        ' "General;Title;Author|Dates;Created" gives a General header with Title and Author under
        ' it and a Dates header with Created under it.
        If InStr(strFields, ";") > 0 Then
15:
            StrFieldsList = Split(strFields, "|")
16:
            For intIndex = 0 To UBound(StrFieldsList)
17:
                StrFieldInfo = Split(StrFieldsList(intIndex), ";")
18:
                Node = TvFields.Nodes.Add(StrFieldInfo(0))
19:
                ' Group headers are shaded lavender to set them apart from their child fields.
                Node.BackColor = Color.Lavender
20:
                For intFieldIndex = 1 To UBound(StrFieldInfo)
21:
                    If Trim(StrFieldInfo(intFieldIndex)) <> "" Then
                        Node.Nodes.Add(StrFieldInfo(intFieldIndex))
                    End If
22:
                Next
23:
                Node.Expand()
24:
            Next
25:
        Else
26:
            ' In the flat format each '|' entry becomes a top-level node, so "Title|Author|"
            ' yields Title and Author, and the empty last entry is skipped.
            StrFieldInfo = Split(strFields, "|")
27:
            For intIndex = 0 To UBound(StrFieldInfo)
28:
                If Trim(StrFieldInfo(intIndex)) <> "" Then
                    TvFields.Nodes.Add(StrFieldInfo(intIndex))
                End If
29:
            Next
30:
        End If
31:
        ' EndUpdate pairs with the BeginUpdate above, so the tree repaints once after all nodes
        ' have been added.
        TvFields.ExpandAll()
        TvFields.EndUpdate()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHand:
        LockWindowUpdate(0)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

End Class
