Imports System.IO
Imports System.Reflection

''' <summary>
''' Custom reports built in frmCustomReport are stored in TblReportHdr and TblReportTabs
''' and load back for editing; frmReportMenu refuses to edit or delete one a power report task
''' names in tblCriteria.
''' </summary>
Public Class CustomReportTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test works in its own folder and its own
    ''' copy of the global database.
    ''' </summary>
    Private ReadOnly MDir As String = NewTempDir("CustomReportTests")
    Private ReadOnly MGlobal As JalreNo.clsGlobal
    Private ReadOnly MDb As String

    ''' <summary>
    ''' Controls.Find with True also searches nested containers, and Single throws when the name
    ''' matches no control or several, so a renamed or duplicated control fails the test instead of
    ''' finding the wrong one.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal AForm As Form, ByVal AName As String) As T
        Return DirectCast(AForm.Controls.Find(AName, True).Single(), T)
    End Function

    ''' <summary>
    ''' Calls the form's private handler by reflection, with the named button as sender, as a click
    ''' would. A wrong handler name makes GetMethod return Nothing, and Invoke then throws. The
    ''' button is passed separately because one handler can serve several buttons (see cmdEdit
    ''' below).
    ''' </summary>
    Private Shared Sub Click(ByVal AForm As Form, ByVal AHandler As String, ByVal AButton As String)
        AForm.GetType().GetMethod(AHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(AForm, New Object() {Find(Of Button)(AForm, AButton), EventArgs.Empty})
    End Sub

    ' A fresh global database with the program's own default tables (CreateDefaultTables).
    Public Sub New()
        ' The flag is set both as the program's global and on clsInfo, because the two hold it
        ' separately; both are set before the main window and the database are made.
        SetGlobal("GBlnIsWSS", True)
        ARKSPSupport.clsInfo.GB_IsWss = True
        SetGlobal("MDIform", New ARKSP.frmMain)
        MGlobal = UseGlobalDb(MDir)
        ' Every clsInfo and clsGlobal call below is given this path, which names the same file the
        ' assertion finds with Path.Combine.
        MDb = MDir & "\ARKSP_Global.mdb"
        Assert.True(File.Exists(Path.Combine(MDir, "ARKSP_Global.mdb")))
    End Sub

    ' As a user builds one: List report, List Summary tab, three fields ticked, then Save.
    Private Sub CreateListReport(ByVal AName As String)
        Dim frm As New ARKSP.frmCustomReport
        Dim types As ComboBox = Find(Of ComboBox)(frm, "cmbReport")
        ' Nothing is chosen yet, so neither opening nor the first change of type asks to discard.
        Assert.Empty(DismissBoxes(Sub()
                                      frm.Show()
                                      Application.DoEvents()
                                      types.SelectedIndex = types.Items.IndexOf("List")
                                  End Sub))
        Find(Of TextBox)(frm, "txtReport").Text = AName
        Find(Of TextBox)(frm, "txtDescription").Text = "Three list fields"
        Dim tabs As TreeView = Find(Of TreeView)(frm, "TvFill_Tabs")
        ' Choosing the List type selects its first tab, so the fields ticked next belong to List
        ' Summary.
        Assert.Equal("List Summary", tabs.SelectedNode.Text)
        For Each n As TreeNode In Find(Of TreeView)(frm, "TvFill_Fields").Nodes
            If {"Web Title", "Number of Items", "Size of the List (in MB)"}.Contains(n.Text) Then n.Checked = True
        Next
        ' No message box and an OK result mean Save accepted the report without any complaint.
        Assert.Empty(DismissBoxes(Sub() Click(frm, "cmdSave_Click", "cmdSave")))
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub SavedCustomReportLoadsBackForEditing()
        CreateListReport("My Lists")

        ' The report comes back as one |-joined entry: its name first and its base report key LIST
        ' last.
        Assert.Equal("My Lists|14|LIST", ARKSPSupport.clsInfo.GetReports(True, MGlobal, MDb))
        Assert.Equal("List Summary", ARKSPSupport.clsInfo.GetTabs(True, MGlobal, "My Lists", MDb))
        ' Fields come back |-joined in the order they appear in the fields tree: "Web Title|Number
        ' of Items|Size of the List (in MB)".
        Assert.Equal("Web Title|Number of Items|Size of the List (in MB)", ARKSPSupport.clsInfo.GetFields(MGlobal, "My Lists", True, "List Summary", MDb))

        ' As frmReportMenu opens it for Edit: LoadCustomReport, then the dialog.
        Dim frm As New ARKSP.frmCustomReport
        frm.LoadCustomReport("My Lists")
        frm.Show()
        Application.DoEvents()
        Assert.Equal("List", Find(Of ComboBox)(frm, "cmbReport").Text)
        Assert.Equal("Three list fields", Find(Of TextBox)(frm, "txtDescription").Text)
        ' When editing, the name is locked, while the type, description, tab and ticks are
        ' restored from the tables.
        Assert.True(Find(Of TextBox)(frm, "txtReport").ReadOnly)
        ' One row whose row 0 holds the tab, so this grid lists the stored tabs with no header
        ' row.
        Assert.Equal(1, frm.GrdSelected.Rows)
        Assert.Equal("List Summary", frm.GrdSelected.TextMatrix(0, 0))
        Dim ticked = Find(Of TreeView)(frm, "TvFill_Fields").Nodes.Cast(Of TreeNode)().Where(Function(n) n.Checked).Select(Function(n) n.Text)
        Assert.Equal({"Web Title", "Number of Items", "Size of the List (in MB)"}, ticked.ToArray())
        Assert.True(Find(Of TreeView)(frm, "TvFill_Tabs").Nodes(0).Checked)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ReportUsedByATaskIsNeitherEditedNorDeleted()
        CreateListReport("My Lists")
        Dim cn As Object = MGlobal.OpenConnection(MDb)
        ' A task row naming the report and its tab, as a power report task stores it. cn is late
        ' bound, so Execute is resolved at run time.
        cn.Execute("Insert into tblCriteria (TaskName, ReportName, TabName) Values ('Weekly lists', 'My Lists', 'List Summary')")
        cn.Close()

        Dim menu As New ARKSP.frmreportmenu
        menu.Prepare(True)
        menu.Show()
        Application.DoEvents()
        Dim tree As TreeView = Find(Of TreeView)(menu, "Tvw_Reports")
        ' Custom reports sit under the tree's first root node; Single fails if the name is missing
        ' or appears twice.
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "My Lists")

        ' Edit shares cmdCreate_Click with Create, so the handler has to tell the two apart by the
        ' button it receives.
        Dim edit As List(Of String) = DismissBoxes(Sub() Click(menu, "cmdCreate_Click", "cmdEdit"))
        Dim delete As List(Of String) = DismissBoxes(Sub() Click(menu, "cmdDelete_Click", "cmdDelete"))
        Assert.Single(edit)
        Assert.Contains("cannot be edited", edit(0))
        Assert.Contains("'Weekly lists'", edit(0))
        ' Only the refusal: the confirmation that would follow is never asked.
        Assert.Single(delete)
        Assert.Contains("cannot be deleted", delete(0))
        Assert.Contains("'Weekly lists'", delete(0))
        ' Both the header row and the tab row survive the refusals, and the selection stays on the
        ' report.
        Assert.True(MGlobal.HasData("Select * from tblReportHdr where ReportName='My Lists'", MDb))
        Assert.True(MGlobal.HasData("Select * from tblReportTabs where ReportName='My Lists'", MDb))
        Assert.Equal("My Lists", tree.SelectedNode.Text)
        menu.Dispose()
    End Sub

End Class
