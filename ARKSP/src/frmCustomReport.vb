' Lets the user build or edit a custom report: a source report type is picked in cmbReport, its
' tabs are listed in TvFill_Tabs, and the fields of the selected tab are listed in TvFill_Fields.
' Each tab's ticked fields are kept as a GrdSelected row, with the tab title in column 0 and a
' "|"-joined field string in column 1. BeforeSelect writes the outgoing tab's ticks into the grid
' with UpdateGrid, and AfterSelect rebuilds the field tree and re-ticks it from the grid. Saving
' validates the input, then writes a tblReportHdr row and tblReportTabs rows from the grid. Edit
' mode is entered through LoadCustomReport before the form loads, and the shared flags keep
' programmatic check changes from re-entering the AfterCheck handlers.
Imports ARKSPSupport
Imports ARKSPSupport.clsInfo

Public Class frmCustomReport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True while LoadFieldsFromGrid ticks nodes from the grid, so the AfterCheck handlers skip
    ''' UpdateGrid and don't rewrite the row they are restoring from.
    ''' </summary>
    Dim blnIsAutomatic As Boolean
    ''' <summary>
    ''' Set around programmatic check changes (field syncing in TvFill_Tabs_AfterCheck, tab ticking
    ''' in UpdateGrid) so both AfterCheck handlers return at once.
    ''' </summary>
    Dim blnIgnoreNodeCheck As Boolean = False
    ''' <summary>
    ''' Set only at the end of LoadCustomReport; in edit mode it lets ticking a tab cascade to its
    ''' fields, which edit mode otherwise skips.
    ''' </summary>
    Dim blnCustomNodeLoad As Boolean = False
    ''' <summary>
    ''' Makes cmbReport_SelectedIndexChanged ignore the event raised while it restores the previous
    ''' index itself.
    ''' </summary>
    Dim blnResetIndex As Boolean = False
    ''' <summary>
    ''' Set by LoadCustomReport: Load then skips LoadReports, the report name becomes read-only, and
    ''' StoreCustomReport updates the found header row instead of adding one.
    ''' </summary>
    Dim GBlnEditMode As Boolean = False
    ''' <summary>
    ''' Cleared after a successful save so the Closing handler doesn't ask for confirmation.
    ''' </summary>
    Dim blnAskClose As Boolean = True
    ''' <summary>
    ''' Set when storing the report header or details raised an error.
    ''' </summary>
    Dim blnSaveFailed As Boolean = False
    ''' <summary>
    ''' Last accepted cmbReport index, -1 before any. It is used to restore the combo when the user
    ''' declines to discard, and to skip the prompt when the same report is reselected.
    ''' </summary>
    Dim PrevIndex As Integer = -1

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        GBlnEditMode = False
        blnIsAutomatic = False
    End Sub

    ''' <summary>
    ''' LoadCustomReport has already filled the combo and grid in edit mode, so only focus and the
    ''' read-only name are set. Otherwise LoadReports selects index 0, which fires
    ''' cmbReport_SelectedIndexChanged to build the tab tree.
    ''' </summary>
    Private Sub FrmCustomReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If GBlnEditMode = True Then
            Me.ActiveControl = TvFill_Tabs
            txtReport.ReadOnly = True
        Else
            LoadReports()
        End If
    End Sub
    Private Sub frmCustomReport_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If blnAskClose Then
            ' No is the default button; answering No cancels the close.
            If MessageBox.Show("Are you sure you want to close the Custom Reports Builder?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Cursor.Current = Cursors.WaitCursor
        ' IsValidInput resets the wait cursor itself on each failure. blnSaveFailed is cleared
        ' here and set only by the error handlers of StoreCustomReport or StoreReportDetails.
        If IsValidInput() Then
            blnSaveFailed = False
            StoreCustomReport()
            Cursor.Current = Cursors.Default
            If blnSaveFailed Then
                MessageBox.Show("The report could not be saved.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Must be cleared before DialogResult is set, because setting DialogResult closes a
            ' modal form and would otherwise raise the close prompt.
            blnAskClose = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Application.DoEvents()
        End If
    End Sub

    Private Sub TvFill_Tabs_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TvFill_Tabs.AfterSelect
        ' Any error jumps to L0, which is also reached on success, so window updates are unlocked
        ' on both paths.
        On Error GoTo L0
        LockWindowUpdate(Me.Handle.ToInt32)
        ' Rebuilds the field tree for the newly selected tab and re-ticks it from that tab's grid
        ' row.
        LoadFields(e.Node.Text)
        LockWindowUpdate(0)
L0:
        LockWindowUpdate(0)
    End Sub


    Private Sub TvFill_Tabs_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TvFill_Tabs.BeforeSelect
        ' Nothing is selected on the first fill of the tab tree, so there is no outgoing tab to
        ' save.
        If TvFill_Tabs.SelectedNode Is Nothing Then Exit Sub
        ' Runs before the selection moves because AfterSelect's LoadFields clears the field tree,
        ' which would lose the outgoing tab's ticks.
        UpdateGrid(TvFill_Tabs.SelectedNode.Text)
    End Sub

    Private Sub TvFill_Tabs_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TvFill_Tabs.AfterCheck
        Dim tmpNode As TreeNode
        If blnIgnoreNodeCheck Then Exit Sub
        ' Selecting the tab raises Before/AfterSelect, saving the previous tab and loading this
        ' one before its fields are synced below.
        TvFill_Tabs.SelectedNode = e.Node
        ' Blocks Tvfill_fields_AfterCheck while every field is ticked or unticked, so the grid is
        ' written once at the end and not per node.
        blnIgnoreNodeCheck = True
        LoadFields(e.Node.Text)
        ' In edit mode a tab tick only cascades to its fields once LoadCustomReport has finished.
        If GBlnEditMode = False Or blnCustomNodeLoad = True Then
            For Each tmpNode In TvFill_Fields.Nodes
                tmpNode.Checked = e.Node.Checked
                If tmpNode.GetNodeCount(False) > 0 Then
                    CheckAllChildNodes(tmpNode, e.Node.Checked)
                Else
                    If Not (tmpNode.Parent Is Nothing) Then
                        IsAllChildNodesChecked(tmpNode)
                    End If
                End If
            Next
        End If
        ' Records the tab's new field selection once, unless ticks are being restored from the
        ' grid.
        If Not TvFill_Tabs.SelectedNode Is Nothing And Not blnIsAutomatic Then UpdateGrid(TvFill_Tabs.SelectedNode.Text)
        blnIgnoreNodeCheck = False
    End Sub

    Private Sub Tvfill_fields_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TvFill_Fields.AfterCheck
        On Error GoTo L1
        ' Static so it survives between calls. Each child or parent Checked set below raises this
        ' handler again, and the flag makes those nested calls return at once.
        Static updatingChecks As Boolean = False
        Dim i As Integer = 0
        Dim tmpNode As TreeNode

        If blnIgnoreNodeCheck Then Exit Sub
        If updatingChecks = True Then Exit Sub
        ' Ticking a group ticks all its children. Ticking a child makes the group ticked only if
        ' all siblings are ticked: with children x and y, ticking x leaves the group unticked, and
        ' then ticking y ticks it.
        If e.Node.GetNodeCount(False) > 0 Then
            updatingChecks = True
            CheckAllChildNodes(e.Node, e.Node.Checked)
        Else
            If Not (e.Node.Parent Is Nothing) Then
                updatingChecks = True
                e.Node.Parent.Checked = Me.IsAllChildNodesChecked(e.Node.Parent)
            End If
        End If
        For Each tmpNode In TvFill_Fields.Nodes
            If tmpNode.Checked Then
                i = i + 1
            End If
        Next
        updatingChecks = False
        ' Writes the current tab's selection to the grid after every user tick, so the grid always
        ' mirrors the tree.
        If Not TvFill_Tabs.SelectedNode Is Nothing And Not blnIsAutomatic Then UpdateGrid(TvFill_Tabs.SelectedNode.Text)
        Exit Sub
L1:
        GObjGlobal.Log_Error("Tvfill_fields", "AfterCheck", CStr(Erl()), CStr(Err.Number()), Err.Description, "")
    End Sub

    Private Sub cmbReport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReport.SelectedIndexChanged
        On Error GoTo L0
        If blnResetIndex Then Exit Sub
        If cmbReport.SelectedIndex = -1 Then Exit Sub
        ' Only in new-report mode with fields already chosen: switching report type rebuilds the
        ' tabs and clears the grid, so the user confirms first.
        If GrdSelected.Rows > 0 And Not GBlnEditMode Then
            If cmbReport.SelectedIndex = PrevIndex Then Exit Sub
            If Windows.Forms.MessageBox.Show("This will discard all the values. Do you want to continue?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                ' Restoring the index raises this event again; blnResetIndex makes that nested
                ' call return without prompting.
                blnResetIndex = True
                cmbReport.SelectedIndex = PrevIndex
                blnResetIndex = False
                Exit Sub
            End If
        End If
        PrevIndex = cmbReport.SelectedIndex
        ' load the tabs for the selected report type
        LockWindowUpdate(Me.Handle.ToInt32)
        ' FillTreeWithTabs also empties the grid, which discards the previous report type's
        ' selections.
        FillTreeWithTabs()
        LockWindowUpdate(0)
        Exit Sub
L0:
        LockWindowUpdate(0)
    End Sub

    Private Sub LoadReports()
        Dim i As Integer
        Dim StrReportInfo As String
        Dim StrArray() As String, StrArraytemp() As String
        Me.ActiveControl = cmbReport
        ' GetReports returns ";"-separated entries, each "|"-separated: part 0 is the display name
        ' and parts 1 and 2 are read by StoreCustomReport as image number and report key. An empty
        ' result leaves the combo empty.
        StrReportInfo = GetReports(False, GObjGlobal, GStrFilterDBName)
        If StrReportInfo = "" Then Exit Sub
        StrArray = Split(StrReportInfo, ";")
        For i = 0 To UBound(StrArray)
            StrArraytemp = Split(StrArray(i), "|")
            cmbReport.Items.Add(StrArraytemp(0))
            ' The full entry goes to CmbReportInfo at the same index as its name in cmbReport.
            ' StoreCustomReport looks it up by cmbReport.SelectedIndex, so the two lists must stay
            ' aligned.
            CmbReportInfo.Items.Add(StrArray(i))
        Next
        ' Fires cmbReport_SelectedIndexChanged, which builds the tab tree for the first report
        ' type.
        cmbReport.SelectedIndex = 0
        GrdSelected.Cols = 2
        GrdSelected.Rows = 0
    End Sub

    Private Sub FillTreeWithTabs()
        Dim i As Integer
        Dim sTabs() As String
        Dim tmpNode As TreeNode

        ' Mono's Clear selects the next tab each time it removes the selected one, running the select
        ' handlers for every old tab (UpdateGrid then fails on an empty field tree); with no
        ' selection it removes them quietly, as Windows does.
        TvFill_Tabs.SelectedNode = Nothing
        ' Clearing tabs, fields and grid rows together keeps no grid row referring to a tab from
        ' another report type.
        TvFill_Tabs.Nodes.Clear()
        TvFill_Fields.Nodes.Clear()
        GrdSelected.Rows = 0

        ' GetTabs returns ";"-separated tab titles; an empty result still yields one tab with
        ' empty text, since Split of an empty string gives one empty element.
        sTabs = Split(GetTabs(False, GObjGlobal, cmbReport.Text, GStrFilterDBName), ";")
        For i = 0 To UBound(sTabs)
            tmpNode = TvFill_Tabs.Nodes.Add(sTabs(i))
        Next
        ' set selected node to tab 0
        TvFill_Tabs.SelectedNode = TvFill_Tabs.Nodes(0)
    End Sub

    Private Sub LoadFieldsFromGrid(ByVal AStrTabName As String)
        Dim i As Integer
        ' Suppresses UpdateGrid in the check handlers while SelectFieldNode ticks nodes. It is
        ' reset on both exits so later user ticks are recorded again.
        blnIsAutomatic = True
        For i = 0 To GrdSelected.Rows - 1
            ' Only the first row whose trimmed title equals the tab is used; with no row, nothing
            ' is ticked.
            If Trim(GrdSelected.TextMatrix(i, 0)) = AStrTabName Then
                SelectFieldNode(GrdSelected.TextMatrix(i, 1))
                blnIsAutomatic = False
                Exit Sub
            End If
        Next
        blnIsAutomatic = False
    End Sub

    ''' <summary>
    ''' Takes the grid string written by UpdateGrid. Children are matched by substring. A
    ''' child is ticked when any entry contains both its group text and its own text; a plain node
    ''' is ticked when an entry equals its text.
    ''' </summary>
    Private Sub SelectFieldNode(ByVal AStrFieldNames As String)
        ' Only ticks nodes and never unticks them, relying on FillTreeWithFields having just
        ' rebuilt the tree unticked. An empty tree makes Nodes(0) fail, and the error is logged.
        On Error GoTo L0
        Dim i As Integer
        Dim StrTemp As String = AStrFieldNames
        Dim StrFieldname() As String
        ' A grid string such as "G;x;y|L" splits into "G;x;y" and "L". Children x and y of group G
        ' are ticked because that entry contains both G and their text, and leaf L is ticked by
        ' equality.
        StrFieldname = Split(AStrFieldNames, "|")
        Dim PTmpNodeFrom As TreeNode
        Dim PTmpNodeTo As TreeNode
        PTmpNodeFrom = TvFill_Fields.Nodes(0)
        Do While Not PTmpNodeFrom Is Nothing
            If PTmpNodeFrom.GetNodeCount(False) > 0 Then
                PTmpNodeTo = PTmpNodeFrom.Nodes(0)
                Do While Not PTmpNodeTo Is Nothing
                    For i = 0 To UBound(StrFieldname)
                        If InStr(StrFieldname(i), PTmpNodeFrom.Text) > 0 And InStr(StrFieldname(i), PTmpNodeTo.Text) > 0 Then
                            ' Each tick raises Tvfill_fields_AfterCheck, which may tick the group
                            ' once all its children are ticked; blnIsAutomatic keeps that from
                            ' rewriting the grid.
                            PTmpNodeTo.Checked = True
                        End If
                    Next
                    PTmpNodeTo = PTmpNodeTo.NextNode
                Loop
            Else
                For i = 0 To UBound(StrFieldname)
                    If Trim(StrFieldname(i)) = PTmpNodeFrom.Text Then PTmpNodeFrom.Checked = True
                Next
            End If
            PTmpNodeFrom = PTmpNodeFrom.NextNode
        Loop
        Exit Sub
L0:
        GObjGlobal.Log_Error("frmCustomReport", "SelectFieldNode", CStr(Erl()), CStr(Err.Number()), Err.Description, "")
    End Sub

    Private Sub FillTreeWithFields(ByVal AStrTabName As String, ByVal AStrReportKey As String)
        Dim StrArrayFields() As String
        Dim StrArrayTabFields() As String
        Dim StrArrayTabFields1() As String
        Dim tmpNode As TreeNode
        Dim i As Integer, J As Integer
        Dim StrFields As String
        Dim nCount As Integer, StrTemp As String
        Dim StrExcludedFields As String, StrDefaultFields As String
        Dim StrARTempArray3() As String, StrARTempArray4() As String
        Dim ArrSourceField As String

        On Error GoTo L0

        TvFill_Fields.BeginUpdate()
        TvFill_Fields.Nodes.Clear()
        Cursor.Current = Cursors.WaitCursor

        ' GetFields returns "|"-separated entries; an entry holding ";" is a group written as
        ' "Group;child;child".
        StrFields = clsInfo.GetFields(GObjGlobal, cmbReport.Text, False, AStrTabName, GStrFilterDBName)
        StrExcludedFields = GetExcludedFields(AStrReportKey, AStrTabName)
        StrDefaultFields = clsInfo.GetDefaultFields(AStrReportKey, AStrTabName)
        StrArrayFields = Split(StrFields, "|")

        ' Remove the fields which are excluded by the default tab.
        If StrExcludedFields <> "" Then
            ' Excluded and default field lists are comma-separated, and each item is wrapped in
            ' one character on each side, which the next two lines strip: "[Title]" becomes
            ' "Title".
            StrARTempArray3 = Split(StrExcludedFields, ",")
            For i = 0 To UBound(StrARTempArray3)
                ArrSourceField = Mid(Trim(StrARTempArray3(i)), 2)
                ArrSourceField = Mid(ArrSourceField, 1, Len(ArrSourceField) - 1)
                ' Matching entries are blanked rather than removed, so the node loops below skip
                ' them.
                RemoveField(StrArrayFields, ArrSourceField)
            Next
        End If

        ' Remove the fields which appear by default in the default tab.
        If StrDefaultFields <> "" Then
            StrARTempArray4 = Split(StrDefaultFields, ",")
            For i = 0 To UBound(StrARTempArray4)
                ArrSourceField = Mid(Trim(StrARTempArray4(i)), 2)
                ArrSourceField = Mid(ArrSourceField, 1, Len(ArrSourceField) - 1)
                RemoveField(StrArrayFields, ArrSourceField)
            Next
        End If

        ' Strips square brackets from the flat list only; the grouped branch below splits
        ' StrFields afresh and does not use this array.
        For i = 0 To UBound(StrArrayFields)
            StrArrayFields(i) = Trim(Replace(Replace(StrArrayFields(i), "[", ""), "]", ""))
        Next
        ' A single ";" anywhere switches the whole list to grouped mode.
        If InStr(StrFields, ";") > 0 Then
            StrArrayTabFields = Split(StrFields, "|")
            For i = 0 To UBound(StrArrayTabFields)
                StrTemp = StrArrayTabFields(i)
                'due to source fields removed from featured fields to not to remove default fields from fulllist.
                StrArrayTabFields1 = Split(StrTemp, ";")
                If StrDefaultFields <> "" Then
                    For J = 0 To UBound(StrARTempArray4)
                        ArrSourceField = Mid(Trim(StrARTempArray4(J)), 2)
                        ArrSourceField = Mid(ArrSourceField, 1, Len(ArrSourceField) - 1)
                        RemoveField(StrArrayTabFields1, ArrSourceField)
                    Next
                End If

                ' Remove the fields which are excluded by the default tab.
                If StrExcludedFields <> "" Then
                    For J = 0 To UBound(StrARTempArray3)
                        ArrSourceField = Mid(Trim(StrARTempArray3(J)), 2)
                        ArrSourceField = Mid(ArrSourceField, 1, Len(ArrSourceField) - 1)
                        RemoveField(StrArrayTabFields1, ArrSourceField)
                    Next
                End If

                tmpNode = TvFill_Fields.Nodes.Add(StrArrayTabFields1(0))
                For nCount = 1 To UBound(StrArrayTabFields1)
                    If Trim(StrArrayTabFields1(nCount)) <> "" Then tmpNode.Nodes.Add(StrArrayTabFields1(nCount))
                Next
                tmpNode.Expand()
            Next
        Else
            For i = 0 To UBound(StrArrayFields)
                If Trim(StrArrayFields(i)) <> "" Then TvFill_Fields.Nodes.Add(StrArrayFields(i))
            Next
        End If
        ' Expands every group so all children are visible without clicking.
        TvFill_Fields.ExpandAll()
        TvFill_Fields.EndUpdate()
        Cursor.Current = Cursors.Default
        Exit Sub
L0:
        GObjGlobal.Log_Error("frmCustomReport", "FillTreeWithFields", CStr(Erl()), CStr(Err.Number()), Err.Description, "")
    End Sub

    ''' <summary>
    ''' Arrays are reference types, so blanking elements reaches the caller's array even though it
    ''' is passed ByVal. Indices stay the same and callers skip the empty entries.
    ''' </summary>
    Private Sub RemoveField(ByVal LAStrFields() As String, ByVal StrField As String)
        Dim i As Integer

        For i = 0 To UBound(LAStrFields)
            If LAStrFields(i) = StrField Then
                LAStrFields(i) = ""
            End If
        Next
    End Sub


    ''' <summary>
    ''' Sets direct children only, not deeper levels. Each assignment raises
    ''' Tvfill_fields_AfterCheck for that child.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByRef AtreeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        For Each node In AtreeNode.Nodes
            node.Checked = nodeChecked
        Next node
    End Sub

    Private Sub StoreCustomReport()
        On Error GoTo L0

        ' Store the Header Details
        Dim objCn As Object
        Dim objRS As Object
        Dim StrReportName As String

        StrReportName = Trim(txtReport.Text)

        objCn = GObjGlobal.OpenConnection(GStrFilterDBName)
        ' The header row is looked up by the trimmed report name. In edit mode the found row is
        ' overwritten; in new mode a row is added to the same recordset.
        objRS = GObjGlobal.OpenQuery("select * from tblReportHdr Where ReportName=" & GObjGlobal.Quotes(StrReportName), objCn)
        If Not objCn Is Nothing Then
            If Not objRS Is Nothing Then
                If GBlnEditMode = False Then 'New report mode
                    objRS.AddNew()
                End If
                objRS.Fields("ReportName").Value = StrReportName
                ' Line breaks are removed from the description before it is stored.
                objRS.Fields("Description").Value = Trim(Replace(txtDescription.Text, vbCrLf, ""))
                ' Part 2 of the CmbReportInfo entry is the source report key and part 1 is the
                ' image number, converted with Val.
                objRS.Fields("SrcReportKey").Value = Trim(Split(CmbReportInfo.Items(cmbReport.SelectedIndex), "|")(2))
                objRS.Fields("ReportImage").Value = Val(Trim(Split(CmbReportInfo.Items(cmbReport.SelectedIndex), "|")(1)))
                objRS.Update()
            End If
            ' Store the report Details
            StoreReportDetails(objCn)
            If Not objRS Is Nothing Then objRS.Close()
            objRS = Nothing
        End If
        objCn.Close()
        objCn = Nothing
        Exit Sub
L0:
        ' Any failure is logged and flagged for cmdSave_Click, which keeps the form open; the
        ' connection is closed without raising again.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Erl()), CStr(Err.Number()), Err.Description, "")
        blnSaveFailed = True
        CloseQuietly(objCn)
    End Sub

    Private Sub StoreReportDetails(ByRef AObjCn As Object)
        Dim i As Integer
        Dim StrSql As String
        Dim objRS As Object
        Dim StrRepName As String
        Dim StrTemp As String

        On Error GoTo L0

        StrRepName = Trim(txtReport.Text)
        ' Zap all the tabs for this report from the table
        Call GObjGlobal.Zap(GStrFilterDBName, "TblReportTabs", "ReportName=" & GObjGlobal.Quotes(StrRepName))
        ' A condition that matches no row opens an empty recordset that is used only to add new
        ' rows.
        StrSql = "select * from tblReportTabs Where 1=2"
        objRS = GObjGlobal.OpenQuery(StrSql, AObjCn)
        If objRS Is Nothing Then Exit Sub
        Dim tmpNode As TreeNode
        ' Rows are written in tab-tree order, one per grid row with a matching title. Grid rows
        ' whose title has no node in the tab tree are not stored.
        For Each tmpNode In TvFill_Tabs.Nodes
            For i = 0 To GrdSelected.Rows - 1
                If tmpNode.Text = GrdSelected.TextMatrix(i, 0) Then
                    objRS.AddNew()
                    objRS.Fields("ReportName").Value = StrRepName
                    objRS.Fields("TabTitle").Value = tmpNode.Text
                    objRS.Fields("TabFields").Value = GrdSelected.TextMatrix(i, 1)
                    objRS.Update()
                Else
                    StrTemp = ""
                End If
            Next
        Next
        objRS.Close()
        objRS = Nothing
        Exit Sub
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Erl()), CStr(Err.Number()), Err.Description, "")
        blnSaveFailed = True
    End Sub

    ''' <summary>
    ''' Walks the top-level tab nodes and sets the matching tab's check box to show whether it has
    ''' selected fields; the colour stays black.
    ''' </summary>
    Private Sub SetTabNodeColor(ByVal AStrTabName As String, ByVal ABHighLight As Boolean)
        On Error GoTo L0

        Dim tmpNode1 As TreeNode
        Dim TmpColor As Color = Color.Black
        tmpNode1 = TvFill_Tabs.Nodes(0)
        Do While Not (tmpNode1 Is Nothing)
            ' A bare name is compared in its suffixed form: outside WSS, "Web Pages" is compared
            ' as "Web Pages (Site only)". After the first pass the name has its suffix and no
            ' longer matches any Case, so it is extended only once.
            If Not (GBlnIsWSS) Then
                Select Case AStrTabName
                    Case "List Users", "Cross-site Groups", "Web Pages"
                        AStrTabName = (AStrTabName & " (Site only)")
                End Select
            End If
            Select Case AStrTabName
                Case "File Types", "All Folder Items", "Version History"
                    AStrTabName = (AStrTabName & " (Library only)")
            End Select
            If tmpNode1.Text = AStrTabName Then
                tmpNode1.ForeColor = TmpColor
                ' Changing Checked raises TvFill_Tabs_AfterCheck; UpdateGrid sets
                ' blnIgnoreNodeCheck around its call to keep that handler out.
                tmpNode1.Checked = ABHighLight
            End If
            tmpNode1 = tmpNode1.NextNode
        Loop
        Exit Sub
L0:
        GObjGlobal.Log_Error("frmCustomReport", "SetTabNodeColor", CStr(Erl()), CStr(Err.Number()), Err.Description, "")
    End Sub

    ''' <summary>
    ''' Appends 1, 2, … to the name until no header row has it: "Sales" returns "Sales2" when
    ''' "Sales1" already exists. Single quotes are doubled for the SQL literal.
    ''' </summary>
    Private Function GetNewCustomReportName(ByVal AStrReportName As String) As String
        Dim i As Integer, TempName As String
        i = 1
        Do
            TempName = AStrReportName & CStr(i)
            If Not GObjGlobal.HasData("Select ReportName from tblReporthdr where ReportName='" & Replace(TempName, "'", "''") & "'", GStrFilterDBName) Then Exit Do
            i = i + 1
        Loop
        GetNewCustomReportName = TempName
    End Function

    Private Function IsAllChildNodesChecked(ByRef AtreeNode As TreeNode) As Boolean
        Dim node As TreeNode
        ' Returns True for a node with no children, since the loop then never runs.
        For Each node In AtreeNode.Nodes
            If Not (node.Checked) Then
                Return False
            End If
        Next node
        Return True
    End Function

    Private Function IsValidInput() As Boolean
        Dim strReportName As String
        Dim CheckReportName As String
        strReportName = Trim(txtReport.Text)
        If Len(strReportName) = 0 Then
            MessageBox.Show("Enter the report name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtReport.Focus()
            Cursor.Current = Cursors.Default
            Return False
        End If
        If Not (ValidName()) Then
            MessageBox.Show("Report name cannot contain any of the following characters: " & vbCrLf & "/\|<>*?:" & Chr(34), "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtReport.Focus()
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' The duplicate check only applies while cmbReport is enabled; LoadCustomReport disables
        ' it, so an edited report can be saved under its own name.
        If GObjGlobal.HasData("Select Reportname from tblReportHdr where ReportName =" & GObjGlobal.Quotes(strReportName), GStrFilterDBName) And cmbReport.Enabled = True Then
            MessageBox.Show("A report with the name " & GObjGlobal.Quotes(strReportName) & " already exists. Specify a different name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' Compared in lower case, so "Portal" and "PORTAL" both match the built-in report names.
        CheckReportName = Trim(LCase(strReportName))
        If Not (CheckReportName = "single sign-on") And Not (CheckReportName = "portal") And Not (CheckReportName = "virtual server") And Not (CheckReportName = "site") And Not (CheckReportName = "site/area") And Not (CheckReportName = "list") Then
            ' Do nothing
        Else
            MessageBox.Show("The report " & GObjGlobal.Quotes(strReportName) & " already exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' At least one tab must have a grid row, which means at least one ticked field.
        If GrdSelected.Rows = 0 Then
            MessageBox.Show("Select atleast one field.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Cursor.Current = Cursors.Default
            Return False
        End If
        Return True
    End Function

    Private Function ValidName() As Boolean
        Dim strReportName As String
        Dim index As Integer
        Dim IllegalChars As String
        'For edit we should not allow these "~#%&{}/\|<>.*?:" Chr(34)

        strReportName = Trim(txtReport.Text)
        ' A dot is also rejected, so "v1.0" fails the same way as "Q1/Q2".
        IllegalChars = "~#%&{}/\|<>.*?:" & Chr(34)
        For index = 1 To Len(IllegalChars)
            If InStr(strReportName, Mid(IllegalChars, index, 1)) <> 0 Then
                Return False
            End If
        Next
        If InStr(strReportName, vbTab) > 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns the field tree's ticks into one string and stores it in the grid row for the tab. A
    ''' ticked group gives "Group;c1;c2" with all its children, an unticked group with some ticked
    ''' children gives only those, and a ticked leaf gives its text; entries are joined by "|". For
    ''' group G with only y ticked plus ticked leaf L, the result is "G;y|L". An empty field tree
    ''' makes Nodes(0) fail, the error is logged, and the grid is left unchanged.
    ''' </summary>
    Private Function UpdateGrid(ByVal AStrTabName As String) As Integer
        On Error GoTo L1
        Dim StrSelectedKeys As String
        Dim StrText As String, TempNode As TreeNode
        Dim i As Integer
        Dim RemoveNode As Boolean
        StrText = ""
        StrSelectedKeys = ""
        RemoveNode = False
        TempNode = TvFill_Fields.Nodes(0)
        Do While Not TempNode Is Nothing
            If TempNode.GetNodeCount(False) > 0 Then
                If TempNode.Checked = True Then
                    Dim TempChildNode As TreeNode
                    For Each TempChildNode In TempNode.Nodes
                        StrText += ";" & TempChildNode.Text
                    Next
                    StrText = (TempNode.Text & StrText)
                    Dim temp As String
                    temp = IIf(StrText <> "", "|" & StrText, "")
                    StrSelectedKeys = StrSelectedKeys + temp
                    StrText = ""
                Else
                    If (TempNode.GetNodeCount(False) > 0) And (TempNode.Checked = False) Then
                        Dim ChildTempNode As TreeNode
                        For Each ChildTempNode In TempNode.Nodes
                            If ChildTempNode.Checked = True Then
                                StrText = StrText + ";" + ChildTempNode.Text
                                RemoveNode = True
                            End If
                        Next
                        If RemoveNode = True Then
                            StrText = (TempNode.Text & StrText)
                            StrSelectedKeys = StrSelectedKeys & IIf(StrText <> "", "|" & StrText, "")
                            StrText = ""
                            RemoveNode = False
                        End If
                    End If
                End If
            Else
                If TempNode.Checked Then StrSelectedKeys = StrSelectedKeys & "|" & TempNode.Text
            End If
            TempNode = TempNode.NextNode
        Loop
        ' Remove the extra "|" at top
        If StrSelectedKeys.StartsWith("|") Then StrSelectedKeys = Mid(StrSelectedKeys, 2)

        ' When the loop finishes without a match, i equals Rows, which the test below treats as
        ' "no row for this tab".
        For i = 0 To GrdSelected.Rows - 1
            If GrdSelected.TextMatrix(i, 0) = AStrTabName Then Exit For
        Next
        ' No row and nothing ticked adds nothing. No row with ticks appends a row. An existing row
        ' with nothing ticked is removed, and otherwise the row is overwritten.
        If i > GrdSelected.Rows - 1 Then
            If StrSelectedKeys = "" Then GoTo L0
            GrdSelected.AddItem("")
            i = GrdSelected.Rows - 1
        Else
            If StrSelectedKeys = "" Then
                GrdSelected.RemoveItem(i)
                GoTo L0
            End If
        End If

        GrdSelected.TextMatrix(i, 0) = AStrTabName
        GrdSelected.TextMatrix(i, 1) = StrSelectedKeys

L0:
        blnIgnoreNodeCheck = True
        ' Uses the selected node's text; called from BeforeSelect, that is still the outgoing tab.
        SetTabNodeColor(TvFill_Tabs.SelectedNode.Text, (StrSelectedKeys <> ""))
        blnIgnoreNodeCheck = False
        Exit Function
L1:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Erl()), CStr(Err.Number()), Err.Description, "")
        Exit Function

    End Function

    ''' <summary>
    ''' Entry point for editing a saved report, called before the form loads because Load then skips
    ''' LoadReports. It fills the grid from the stored tab rows, ticks each stored tab, and restores
    ''' the first tab's field ticks.
    ''' </summary>
    Public Sub LoadCustomReport(ByVal AStrReportName As String)
        Dim objCn As Object
        Dim objRS As Object
        Dim tmpstr As String
        Dim ReportKey As String

        On Error GoTo L0

        GBlnEditMode = True
        ' A disabled combo also makes IsValidInput skip the duplicate-name check.
        cmbReport.Enabled = False
        'LOAD THE REPORT TYPES IN COMBO
        'SO THAT THE REPORT TYPE WOULD CET DISPLAYED IN THE COMBO NOT THE REPORT KEY IN THE TEXTBOX.
        LoadReports()

        objCn = GObjGlobal.OpenConnection(GStrFilterDBName)
        objRS = GObjGlobal.OpenQuery("Select * from tblReportHdr where ReportName=" & GObjGlobal.Quotes(AStrReportName), objCn)
        ' With no header row, ReportKey stays unset, none of the branches below matches, and the
        ' combo keeps its first report type.
        If Not objRS.Eof Then ReportKey = objRS("SrcReportKey").value.ToString
        ' Maps the stored key back to the display text, the reverse of the mapping in LoadFields;
        ' SITE shows as "Site" on WSS and "Site/Area" otherwise.
        If ReportKey = "SSO" Then
            cmbReport.Text = "Single Sign-On"
        ElseIf ReportKey = "PORTAL" Then
            cmbReport.Text = "Portal"
        ElseIf ReportKey = "VIRTUALSERVER" Then
            cmbReport.Text = "Virtual Server"
        ElseIf ReportKey = "SITE" Then
            cmbReport.Text = IIf(GBlnIsWSS = True, "Site", "Site/Area")
        ElseIf ReportKey = "LIST" Then
            cmbReport.Text = "List"
        End If
        txtReport.Text = AStrReportName
        txtDescription.Text = GetReportDescription(GObjGlobal, AStrReportName, True, GStrFilterDBName)
        CmbReportInfo.Text = ReportKey & ";" & objRS("ReportImage").Value
        objRS.Close()
        objRS = GObjGlobal.OpenQuery("Select * from tblReportTabs Where ReportName=" & GObjGlobal.Quotes(AStrReportName), objCn)
        If Not objRS Is Nothing Then
            Do While Not objRS.EOF
                ' Fill in the tab names(Title) with selected fields names
                ' Fill in the grid with the Selected tab fields
                GrdSelected.AddItem("")
                GrdSelected.TextMatrix(GrdSelected.Rows - 1, 0) = objRS("TabTitle").Value
                GrdSelected.TextMatrix(GrdSelected.Rows - 1, 1) = objRS("TabFields").Value
                ' Ticks the tab so that tabs with stored fields show as selected.
                SetTabNodeColor(objRS("TabTitle").Value, True)
                objRS.MoveNext()
            Loop
        End If
        objRS.Close()
        objRS = Nothing
        objCn.Close()
        objCn = Nothing
        ' To select the first node and load fields when moving from one tab to the other during editing
        TvFill_Tabs.SelectedNode = TvFill_Tabs.Nodes(0)
        ' Called explicitly so the first tab's ticks come from the grid just filled, whether or
        ' not the selection above raises the select events.
        LoadFieldsFromGrid(TvFill_Tabs.SelectedNode.Text)
        ' Set last so that, from here on, ticking a tab in edit mode also ticks its fields.
        blnCustomNodeLoad = True
        Exit Sub

L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Erl()), CStr(Err.Number()), Err.Description, "")
        CloseQuietly(objCn)
    End Sub

    Private Sub LoadFields(ByVal AStrNode As String)
        On Error GoTo L0
        Dim TabKey As String

        TvFill_Fields.Nodes.Clear()
        ' The placeholder is shown and painted while fields are fetched; FillTreeWithFields clears
        ' it.
        TvFill_Fields.Nodes.Add("Loading fields...")
        Me.Refresh()

        ' Maps display text to the key used for excluded and default fields. "Site" and
        ' "Site/Area" both give SITE, and any other text gives LIST.
        If cmbReport.Text = "Virtual Server" Then
            TabKey = "VIRTUALSERVER"
        ElseIf cmbReport.Text = "Portal" Then
            TabKey = "PORTAL"
        ElseIf cmbReport.Text = "Single Sign-On" Then
            TabKey = "SSO"
        ElseIf cmbReport.Text = "Site" Or cmbReport.Text = "Site/Area" Then
            TabKey = "SITE"
        Else
            TabKey = "LIST"
        End If

        FillTreeWithFields(AStrNode, TabKey)
        ' Re-ticks the fields saved for this tab in the grid.
        LoadFieldsFromGrid(AStrNode)
        Exit Sub
L0:
        LockWindowUpdate(0)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Erl()), CStr(Err.Number()), Err.Description, "")
    End Sub

End Class
