Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' A report grid filled by FillGrid (query bound to the grid, InitSort) leaves
''' through clsExporter as HTML, XML, CSV or MDB (at most 10 rows in an evaluation), and
''' frmCustomize's stored filter re-queries the grid with only the chosen columns and rows.
''' </summary>
Public Class ExportTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder; Dispose removes it once the test is done.
    ''' </summary>
    Private ReadOnly MDir As String = NewTempDir("ExportTests")
    Private ReadOnly MGlobal As JalreNo.clsGlobal

    Public Sub New()
        ' The error log goes inside MDir, so it is removed along with the databases.
        MGlobal = New JalreNo.clsGlobal(Path.Combine(MDir, "ARKSPErrorLog.txt"), "Tests", True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only IOException is ignored, so a file still held open does not fail a test that passed;
        ' any other exception propagates.
        Try
            Directory.Delete(MDir, True)
        Catch ex As IOException
        End Try
    End Sub

    ' The data database with the Site Summary table of twelve webs, w01 to w12, written in reverse
    ' and one in capitals (W05): FillGrid's InitSort sorts by the first column, as text without
    ' regard to case.
    Private Function NewDataDB() As String
        Dim db As String = MDir & "\ARKSP_Data.mdb"
        Assert.True(MGlobal.CreateMDB(db))
        Dim cn As Object = MGlobal.OpenConnection(db)
        cn.Execute("Create Table tblSite_Summary ([Web URL] Text(255), [Web Title] Text(255), [Author] Text(255), [Sub Webs] Long)")
        For i As Integer = 12 To 1 Step -1
            cn.Execute(String.Format("Insert Into tblSite_Summary Values ('{1}', 'Web {0}', 'CONTOSO\u{0}', {0})", i, WebUrl(i)))
        Next
        cn.Close()
        ' FillGrid and the exporter find the data database and the global object through these
        ' module globals.
        SetGlobal("GObjGlobal", MGlobal)
        SetGlobal("GStrDBName", db)
        SetGlobal("MDIform", New ARKSP.frmMain)
        Return db
    End Function

    Private Shared Function WebUrl(ByVal AIndex As Integer) As String
        ' {0:00} pads to two digits (5 gives W05, 12 gives w12), so text order matches number
        ' order: w09 sorts before w10. An ordinal sort would put W05 first, since "W" comes before
        ' "w"; a case-insensitive sort places it between w04 and w06.
        Return String.Format(If(AIndex = 5, "http://localhost/W{0:00}", "http://localhost/w{0:00}"), AIndex)
    End Function

    <Theory>
    <InlineData("HTML")>
    <InlineData("XML")>
    <InlineData("CSV")>
    <InlineData("MDB")>
    Public Sub EvaluationExportsTheFirstTenGridRows(ByVal AFormat As String)
        NewDataDB()
        Dim frm As New ARKSP.frmsitesareasummary
        SetGlobal("Objfrm", frm)
        CallModule("modFunctions", "FillGrid", frm.vsFlexgrd, "SELECT [Web URL], [Web Title] FROM tblSite_Summary")
        ' 13 rows: one header row plus the twelve webs.
        Assert.Equal(13, frm.vsFlexgrd.Rows)

        ' Licensed is False here, so only the first ten data rows may be written.
        Dim file As String = ExportGrid(frm, AFormat)
        Dim urls As New List(Of String)
        Select Case AFormat
            Case "HTML"
                Dim text As String = System.IO.File.ReadAllText(file)
                ' Each data row is a Tr with a numbered class; its first Td is Web URL, the
                ' query's first column.
                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(text, "<Tr Class='Tr\d'>\s*<Td>([^<]*)</Td>")
                    urls.Add(m.Groups(1).Value)
                Next
                Assert.Contains("Connected site and its sub-sites", text)
            Case "XML"
                Dim doc As XDocument = XDocument.Load(file)
                ' The XML holds one Properties element per row, and one Property per column, named
                ' by its Name attribute.
                For Each p As XElement In doc.Root.Element("Report").Elements("Properties")
                    urls.Add(p.Elements("Property").First(Function(e) e.Attribute("Name").Value = "Web URL").Value)
                Next
                Assert.Equal("Connected site and its sub-sites", doc.Root.Element("Report").Element("Scope").Value)
            Case "CSV"
                Dim lines() As String = System.IO.File.ReadAllLines(file)
                Assert.Contains("""Scope"",""Connected site and its sub-sites""", lines)
                ' The scope lines come before the header; data rows run from the header to the
                ' first blank line, and the first field of each row is taken with its quotes
                ' trimmed.
                Dim head As Integer = Array.IndexOf(lines, """Web URL"",""Web Title""")
                urls.AddRange(lines.Skip(head + 1).TakeWhile(Function(l) l <> "").Select(Function(l) l.Split(","c)(0).Trim(""""c)))
            Case "MDB"
                Dim cn As Object = MGlobal.OpenConnection(file)
                ' The MDB export writes the rows to a table named Sites and describes it in
                ' tblHeader.
                Dim rs As Object = MGlobal.OpenQuery("Select * from [Sites]", cn)
                While Not rs.EOF
                    urls.Add(rs("Web URL").Value)
                    rs.MoveNext()
                End While
                rs.Close()
                rs = MGlobal.OpenQuery("Select * from tblHeader", cn)
                Assert.False(rs.EOF)
                Assert.Equal("Sites", rs("Table Name").Value)
                Assert.Equal("Connected site and its sub-sites", rs("Scope").Value)
                rs.Close()
                cn.Close()
        End Select
        ' The expected list is w01 to w10, with W05 in capitals in fifth place. This proves both
        ' the case-insensitive sort and that w11 and w12 were cut off by the evaluation limit.
        Assert.Equal(Enumerable.Range(1, 10).Select(AddressOf WebUrl).ToArray(), urls.ToArray())
        frm.Dispose()
    End Sub

    ' As frmExportOptions calls it in an evaluation: the licensed flag False, then criteria,
    ' scope and other options.
    Private Function ExportGrid(ByVal AFrm As ARKSP.frmsitesareasummary, ByVal AFormat As String) As String
        ' The output file is expected in MDir as Sites.<format>, matching the "Sites" name passed
        ' here; the False is the licensed flag.
        Dim exporter As New ARKSPExporter.clsExporter("ARKSP", "4.5", Path.Combine(MDir, "ARKSPErrorLog.txt"), "http://localhost", "Site", MDir, "Sites", AFormat, AFrm.vsFlexgrd, False, "Site Summary", "Sites")
        ' Open, Export, Close must be called in that order, and each returns True on success. The
        ' scope text passed to Export is the one the exports are checked for.
        Assert.True(exporter.OpenExport(Nothing))
        Assert.True(exporter.Export("Site Summary", "", "None", "Connected site and its sub-sites", "None"))
        Assert.True(exporter.CloseExport())
        Return Path.Combine(MDir, "Sites." & AFormat)
    End Function

    <Fact>
    Public Sub EmptyGridGivesWholeXmlAndCsvDoublesQuotes()
        Dim cn As Object = MGlobal.OpenConnection(NewDataDB())
        ' In VB source, "" stands for one quote, so the title stored is Web "Q".
        cn.Execute("Update tblSite_Summary Set [Web Title] = 'Web ""Q""' Where [Web URL] = 'http://localhost/w01'")
        cn.Close()
        Dim frm As New ARKSP.frmsitesareasummary
        SetGlobal("Objfrm", frm)
        CallModule("modFunctions", "FillGrid", frm.vsFlexgrd, "SELECT [Web URL], [Web Title] FROM tblSite_Summary")
        Assert.Contains("'http://localhost/w01','Web ''Q'''".Replace("'", """"), File.ReadAllLines(ExportGrid(frm, "CSV")))
        ' A grid whose query returned nothing, as QuadaRa's FillGrid leaves it: the header alone.
        frm.vsFlexgrd.Rows = 1
        ' With no data rows, the XML report carries this text instead of rows.
        Assert.Contains("No data is available.", XDocument.Load(ExportGrid(frm, "XML")).Root.Element("Report").Value)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub StoredFilterRequeriesOnlyTheChosenColumnsAndRows()
        ' With the root web, whose URL begins every other web's.
        Dim cn As Object = MGlobal.OpenConnection(NewDataDB())
        cn.Execute("Insert Into tblSite_Summary Values ('http://localhost', 'Root', 'CONTOSO\u0', 3)")
        cn.Close()
        Dim filterDb As String = MDir & "\ARKSP_Global.mdb"
        Assert.True(MGlobal.CreateMDB(filterDb))
        cn = MGlobal.OpenConnection(filterDb)
        ' The stored filter lives in a separate database, found through GStrFilterDBName, with one
        ' tblFilter row per report.
        cn.Execute("Create table tblFilter       ([ReportName] Text(255), [Path] Memo, [FieldColumns] Memo, [FieldRows] Memo, [GroupBy] Text(255))")
        cn.Close()
        SetGlobal("GStrFilterDBName", filterDb)

        ' A Site Summary window as GetAndShowReport sets it up.
        Dim frm As New ARKSP.frmsitesareasummary
        ' frmCustomize reads the report name, table, path and tab of the window stored in Objfrm.
        frm.MStrRepName = "Site"
        frm.MStrStdRepName = "SITE"
        frm.MStrTable = "tblSite_Summary"
        frm.Path = "http://localhost"
        frm.PortalTab.TabPages.Add(New TabPage("Site Summary"))
        frm.PortalTab.SelectedIndex = 0
        SetGlobal("Objfrm", frm)

        Dim dlg As New ARKSP.frmCustomize
        ' LoadInfo is private. It fills TvFields with the table's columns and TvRows with the
        ' first column's values: 13 nodes, the twelve webs plus the root.
        GetType(ARKSP.frmCustomize).GetMethod("LoadInfo", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, Nothing)
        Dim cols As TreeView = DirectCast(dlg.Controls.Find("TvFields", True).Single(), TreeView)
        Dim rows As TreeView = DirectCast(dlg.Controls.Find("TvRows", True).Single(), TreeView)
        Assert.Equal({"Web URL", "Web Title", "Author", "Sub Webs"}, cols.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal(13, rows.Nodes.Count)
        ' Untick Author and Sub Webs (image 1), and every web but w03 and w07.
        cols.Nodes(2).ImageIndex = 1
        cols.Nodes(3).ImageIndex = 1
        For Each n As TreeNode In rows.Nodes
            If n.Text <> "http://localhost/w03" And n.Text <> "http://localhost/w07" Then n.ImageIndex = 1
        Next
        ' Space with no row selected changes nothing.
        rows.SelectedNode = Nothing
        ' With no node selected, Space must neither throw nor change a tick; StoreDetails then
        ' saves the ticks to tblFilter.
        GetType(ARKSP.frmCustomize).GetMethod("TvOnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {rows, New KeyEventArgs(Keys.Space)})
        GetType(ARKSP.frmCustomize).GetMethod("StoreDetails", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, Nothing)
        ' Reopened, exactly the saved rows are ticked.
        GetType(ARKSP.frmCustomize).GetMethod("LoadInfo", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, Nothing)
        Assert.Equal({"http://localhost/w03", "http://localhost/w07"}, rows.Nodes.Cast(Of TreeNode).Where(Function(n) n.ImageIndex = 2).Select(Function(n) n.Text).ToArray())

        ' BuildQuery requeries the grid from the stored filter and marks the window as filtered.
        CallModule("modFunctions", "BuildQuery")
        Assert.True(frm.blnFiltered)
        With frm.vsFlexgrd
            Assert.Equal(2, .Cols)
            Assert.Equal({"Web URL", "Web Title"}, {.TextMatrix(0, 0), .TextMatrix(0, 1)})
            ' Three rows: the header plus w03 and w07, with only the two ticked columns.
            Assert.Equal(3, .Rows)
            Assert.Equal({"http://localhost/w03", "http://localhost/w07"}, {.TextMatrix(1, 0), .TextMatrix(2, 0)})
        End With
        dlg.Dispose()
        frm.Dispose()
    End Sub

End Class
