Imports System.IO
Imports ARKSPSupport
Imports Microsoft.SharePoint

''' <summary>
''' The report gatherers of ARKSPSupport collect the sample farm (out/SampleFarm) into
''' the data .mdb, run as QuadaRa runs them (scheduled: no status dialog).
''' </summary>
Public Class SupportTests

    ''' <summary>
    ''' The logging and database helper built for each test; every Collect, Rows and Parse call
    ''' below goes through it together with MDb.
    ''' </summary>
    Private ReadOnly MGlobal As JalreNo.clsGlobal
    Private ReadOnly MDb As String

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temporary folder and a
    ''' data database newly made by CheckAndCreateTable, with no rows left by another test.
    ''' </summary>
    Public Sub New()
        Dim LDir As String = NewTempDir("SupportTests")
        ' A Shared field, so once set it stays set for every later test in the same process.
        clsInfo.GB_IsWss = True
        MGlobal = New JalreNo.clsGlobal(Path.Combine(LDir, "Log", "ARKSPErrorLog.txt"), "Tests", True)
        ' The path is joined with a backslash. WriteLog turns the backslashes back into slashes to
        ' find this folder again.
        MDb = LDir & "\ARKSP_Data.mdb"
        Assert.True(clsInfo.CheckAndCreateTable(MGlobal, MDb))
    End Sub

    ' Runs one tab and returns the rows of its table as column -> value maps.
    Private Function Collect(ByVal AKey As String, ByVal ATab As String, Optional ByVal AType As Integer = 0, Optional ByVal AUrl As String = "",
                             Optional ByVal AListType As String = "All", Optional ByVal ADays As Integer = 100000, Optional ByVal AIsArea As Boolean = False) As List(Of Dictionary(Of String, String))
        ' The gatherer comes back as Object, so SetTabName and GetDetails are late-bound calls.
        ' The tab has to be set before GetDetails runs, since tabs that share a gatherer write to
        ' different tables.
        Dim o As Object = clsInfo.GetInstance(True, AKey, MGlobal, MDb, AType, AIsArea, AUrl, AListType, ADays)
        o.SetTabName(ATab)
        o.GetDetails()
        ' Reads back the table that GetTableName derives from the same key, tab and area flag.
        Return Rows(clsInfo.GetTableName(AKey, ATab, AIsArea))
    End Function

    ''' <summary>
    ''' Reads every row of one table into maps, in table order, over its own connection.
    ''' Convert.ToString turns a database null into an empty string, so every column has a string
    ''' value. The table name is joined straight into the SQL, so only fixed names are passed in.
    ''' </summary>
    Private Function Rows(ByVal ATable As String) As List(Of Dictionary(Of String, String))
        Dim result As New List(Of Dictionary(Of String, String))
        Dim cn As Object = MGlobal.OpenConnection(MDb)
        Dim rs As Object = MGlobal.OpenQuery("select * from " & ATable, cn)
        Do While Not rs.EOF
            ' Case-insensitive keys let lookups such as r("List Name") match whatever case the
            ' table gives its field names.
            Dim r As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To rs.Fields.Count - 1
                r(rs.Fields(i).Name) = Convert.ToString(rs.Fields(i).Value)
            Next
            result.Add(r)
            rs.MoveNext()
        Loop
        rs.Close()
        cn.Close()
        Return result
    End Function

    ''' <summary>
    ''' Takes one column from every row, in row order. A row without that column throws
    ''' KeyNotFoundException.
    ''' </summary>
    Private Shared Function Column(ByVal ARows As List(Of Dictionary(Of String, String)), ByVal AName As String) As String()
        Return ARows.Select(Function(r) r(AName)).ToArray()
    End Function

#Region "A list's columns"

    <Fact>
    Public Sub ListColumnsOfTheConnectedListWithChoices()
        ' Type 1 with a list's address collects that one connected list.
        Dim rows = Collect("LIST", "Columns", 1, "http://localhost/Lists/Employee Survey")
        Assert.All(rows, Sub(r) Assert.Equal("Employee Survey", r("List Name")))
        ' A choice column lists its choices in Optional Values; grid choices are no column here.
        Dim field As SPField = New SPSite("http://localhost").OpenWeb().Lists("Employee Survey").Fields("Overall rating")
        ' The expected text is built from the field's own choices joined by ", ", so it follows
        ' whatever the sample farm holds.
        Dim choices As String = String.Join(", ", CType(field, SPFieldMultiChoice).Choices.Cast(Of String)())
        Assert.Equal(choices, rows.Single(Function(r) r("Column Name") = "Overall rating")("Optional Values"))
        Assert.DoesNotContain("How satisfied are you with the intranet?", Column(rows, "Column Name"))
    End Sub

    ' QuadaRa finds a connected list by its address, given with or without a closing slash.
    <Fact>
    Public Sub ListAddressGivesTheListsFolderName()
        For Each u As String In {"http://localhost/Lists/Announcements", "http://localhost/Lists/Announcements/"}
            ' The same folder name comes back whether or not the address ends in a slash.
            Assert.Equal("Announcements", clsInfo.GetInternalListNameFromUrl(MGlobal, u))
        Next
    End Sub

#End Region

#Region "Dispatch by tab and scope"

    <Fact>
    Public Sub TabsSharingACollectorWriteTheirOwnTable()
        ' Only the Top List Size tab runs. The other three tables, which the LIST gatherer fills
        ' for other tabs, must stay empty.
        Assert.NotEmpty(Collect("LIST", "Top List Size", 2, "http://localhost"))
        Assert.Empty(Rows("tblList_Stale_Lists"))
        Assert.Empty(Rows("tblList_Unused_Lists"))
        Assert.Empty(Rows("tblList_Top_Items"))
    End Sub

    <Fact>
    Public Sub SiteScopeTypesConnectedSubsitesVirtualServer()
        Dim web As SPWeb = New SPSite("http://localhost").OpenWeb()
        ' From the same root address, type 3 gives the connected web only, type 2 adds every web
        ' below it, and type 1 covers the whole virtual server.
        Dim connected = Collect("SITE", "Site Summary", 3, "http://localhost")
        Dim withSubs = Collect("SITE", "Site Summary", 2, "http://localhost")
        Dim vs = Collect("SITE", "Site Summary", 1, "http://localhost")
        Assert.Single(connected)
        Assert.Equal(web.Title, connected(0)("Web Title"))
        ' Sub Webs counts webs at every depth below, not only the direct children.
        Assert.Equal(WebsBelow(web).ToString, connected(0)("Sub Webs"))
        Assert.Equal(web.Author.LoginName, connected(0)("Author"))
        Assert.Equal(1 + WebsBelow(web), withSubs.Count)
        ' The virtual server covers every site collection on it, e.g. sites/projects.
        Assert.True(vs.Count > withSubs.Count)
        Assert.Contains("http://localhost/sites/projects", Column(vs, "Web URL"))
    End Sub

    <Fact>
    Public Sub ListTemplateFilterKeepsThatTemplateAndAllDropsGalleries()
        ' The "Document Library" list type keeps only lists whose Base Template is
        ' DocumentLibrary.
        Dim docLibs = Collect("LIST", "Top List Items", 2, "http://localhost", "Document Library")
        Assert.NotEmpty(docLibs)
        Assert.All(docLibs, Sub(r) Assert.Equal("DocumentLibrary", r("Base Template")))

        ' Zap empties the table, so the second run's rows are not added to the first run's.
        MGlobal.Zap(MDb, "tblList_Top_Items")
        Dim all = Collect("LIST", "Top List Items", 2, "http://localhost", "All")
        Assert.True(all.Count > docLibs.Count)
        Assert.DoesNotContain("WebPartCatalog", Column(all, "Base Template"))
        Assert.DoesNotContain("ListTemplateCatalog", Column(all, "Base Template"))
        Assert.DoesNotContain("WebTemplateCatalog", Column(all, "Base Template"))
    End Sub

    <Fact>
    Public Sub LastModifiedAndDeletedItemsOfALibrary()
        Dim list As SPList = New SPSite("http://localhost").OpenWeb().Lists("Shared Documents")
        Dim modified = Collect("LIST", "Last Modified Items", 1, "http://localhost/Shared Documents")
        Dim files As Integer = 0
        ' One row per file in the library, counted through every folder depth.
        CountFiles(list.RootFolder, files)
        Assert.Equal(files, modified.Count)
        ' Deleted documents come from the IIS log's requests into the SHADOW folder.
        Dim deleted = Collect("LIST", "Last Deleted Items", 1, "http://localhost/Shared Documents")
        Assert.Contains("http://localhost/Shared Documents/Old Plan.doc", Column(deleted, "Item URL"))
        Assert.All(deleted, Sub(r) Assert.StartsWith("http://localhost/Shared Documents/", r("Item URL")))
    End Sub

    <Fact>
    Public Sub DeletedItemsStayInTheScopeType()
        ' sites/projects is another site collection under the root web's path, no sub web of it.
        Dim subs = Collect("LIST", "Last Deleted Items", 3, "http://localhost")
        Assert.NotEmpty(subs)
        Assert.DoesNotContain(subs, Function(r) r("Item URL").StartsWith("http://localhost/sites/"))
        MGlobal.Zap(MDb, "tblList_Deleted_Items")
        Dim vs = Collect("LIST", "Last Deleted Items", 4, "http://localhost/sites/projects")
        Assert.Contains(vs, Function(r) r("Item URL").StartsWith("http://localhost/sites/projects/"))
        Assert.Contains(vs, Function(r) Not r("Item URL").StartsWith("http://localhost/sites/"))
    End Sub

    ''' <summary>
    ''' The function name serves as the return variable and starts at 0. Each child web adds 1 plus
    ''' its own count, so a root with children A (which has one child) and B gives (1+1)+(1+0) = 3.
    ''' </summary>
    Private Shared Function WebsBelow(ByVal AWeb As SPWeb) As Integer
        For Each w As SPWeb In AWeb.Webs
            WebsBelow += 1 + WebsBelow(w)
        Next
    End Function

    ''' <summary>
    ''' Adds this folder's files to the ByRef total, then recurses into each subfolder.
    ''' </summary>
    Private Shared Sub CountFiles(ByVal AFolder As SPFolder, ByRef ACount As Integer)
        ACount += AFolder.Files.Count
        For Each f As SPFolder In AFolder.SubFolders
            CountFiles(f, ACount)
        Next
    End Sub

#End Region

#Region "Usage log parsing"

    ''' <summary>
    ''' Always writes usage.log in the test's folder, overwriting any earlier one. Called with no
    ''' lines, it leaves an empty file.
    ''' </summary>
    Private Function WriteLog(ParamArray ALines() As String) As String
        ' The slashes let GetDirectoryName find the folder where "/" is the path separator.
        Dim f As String = Path.Combine(Path.GetDirectoryName(MDb.Replace("\", "/")), "usage.log")
        File.WriteAllLines(f, ALines)
        Return f
    End Function

    ''' <summary>
    ''' Builds one tab-separated hit of eight fields: a fixed timestamp, site address, web address,
    ''' document path under the web, user, then three fixed values.
    ''' </summary>
    Private Shared Function Hit(ByVal ASite As String, ByVal AWeb As String, ByVal ADoc As String, ByVal AUser As String) As String
        Return String.Join(vbTab, "2026-12-01 10:00:00", ASite, AWeb, ADoc, AUser, "-", "Mozilla/4.0", "100")
    End Function

    <Fact>
    Public Sub ParserKeepsHitsInScopeOfTheType()
        Dim log As String = WriteLog("# comment", "",
            Hit("http://localhost", "http://localhost", "Shared Documents/a.doc", "CONTOSO\a"),
            Hit("http://localhost", "http://localhost", "Lists/Tasks/DispForm.aspx", "CONTOSO\b"),
            Hit("http://localhost", "http://localhost", "default.aspx", "CONTOSO\c"),
            Hit("http://localhost", "http://localhost/hr", "Shared Documents/b.doc", "CONTOSO\d"),
            Hit("http://localhost/sites/projects", "http://localhost/sites/projects", "Shared Documents/c.doc", "CONTOSO\e"))
        Dim p As New WSSLog.LogParser()
        ' Empties the table, parses for scope type t, checks for the success code 1 and returns
        ' Accessed By in table order.
        Dim visits As Func(Of Integer, String()) =
            Function(t)
                MGlobal.Zap(MDb, "tblList_Accessed_Items")
                Assert.Equal(1, p.Parse("List Visits", log, MDb, "2026-12-01", "http://localhost/", "Shared Documents", "Shared Documents", t))
                Return Column(Rows("tblList_Accessed_Items"), "Accessed By")
            End Function
        ' Each higher type widens the scope: 1 is the one library, 2 adds the web's other lists, 3
        ' adds sub webs, and 4 adds the other site collection. The hit on default.aspx never
        ' counts as a list visit.
        Assert.Equal({"CONTOSO\a"}, visits(1))
        Assert.Equal({"CONTOSO\a", "CONTOSO\b"}, visits(2))
        Assert.Equal({"CONTOSO\a", "CONTOSO\b", "CONTOSO\d"}, visits(3))
        Assert.Equal({"CONTOSO\a", "CONTOSO\b", "CONTOSO\d", "CONTOSO\e"}, visits(4))

        ' Row of the first hit: the Item URL is the web address joined to the document path, and
        ' the timestamp is split into a date column and a time column.
        Dim row = Rows("tblList_Accessed_Items").First()
        Assert.Equal("http://localhost/Shared Documents/a.doc", row("Item URL"))
        Assert.Equal("2026-12-01", row("Accessed Date"))
        Assert.Equal("10:00:00", row("Accessed Time"))

        ' Empty list arguments with type 2 give one row per list of the root web. Each list's
        ' address is the web address joined to the list's folder.
        Assert.Equal(1, p.Parse("List Hits Summary", log, MDb, "2026-12-01", "http://localhost/", "", "", 2))
        Assert.Equal({"http://localhost/Shared Documents", "http://localhost/Lists/Tasks"}, Column(Rows("tblList_Hits_Summary"), "List URL"))
    End Sub

    <Fact>
    Public Sub ParserErrorCodes()
        Dim p As New WSSLog.LogParser()
        ' The empty file from WriteLog() with ".missing" added names a file that does not exist,
        ' which gives -1. An empty file gives -3, and a line that is not a hit gives -5.
        Assert.Equal(-1, p.Parse("List Visits", WriteLog() & ".missing", MDb, "2026-12-01", "http://localhost/", "", "", 2))
        Assert.Equal(-3, p.Parse("List Visits", WriteLog(), MDb, "2026-12-01", "http://localhost/", "", "", 2))
        ' A broken line is reported; the good lines are still stored.
        Dim log As String = WriteLog("not a hit", Hit("http://localhost", "http://localhost", "Shared Documents/a.doc", "CONTOSO\a"))
        Assert.Equal(-5, p.Parse("List Visits", log, MDb, "2026-12-01", "http://localhost/", "", "", 2))
        ' The table began empty in this fresh database, so exactly the one good line was stored.
        Assert.Single(Rows("tblList_Accessed_Items"))
    End Sub

    <Fact>
    Public Sub ListVisitsCountHitsPerItemFromTheFarmsUsageLogs()
        Dim rows = Collect("LIST", "List Visits", 1, "http://localhost/Shared Documents")
        Assert.NotEmpty(rows)
        ' Each hit is one row carrying its item's total, so an item hit three times gives three
        ' rows, each with Item Hits "3".
        For Each g In rows.GroupBy(Function(r) r("Item URL"))
            Assert.StartsWith("http://localhost/Shared Documents/", g.Key)
            Assert.All(g, Sub(r) Assert.Equal(g.Count.ToString, r("Item Hits")))
        Next
    End Sub

#End Region

End Class
