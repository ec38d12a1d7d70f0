Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Microsoft.SharePoint
Imports Xunit.Abstractions

''' <summary>
''' Quick Reports and the five report windows. Each report is picked in frmQuickReports
''' (tab, scope, URL, Finish) and opened as frmMain.GetAndShowReport opens it: the window by report
''' key, LoadTabs, Show, the report tab selected, which collects the sample farm (out/SampleFarm)
''' and fills the grid. No window manager is needed: nothing here waits for Activated.
''' </summary>
Public Class ReportTests

    Friend ReadOnly MDir As String = NewTempDir("ReportTests") & "\"
    Friend ReadOnly MGlobal As JalreNo.clsGlobal
    Friend MMain As ARKSP.frmMain
    Private ReadOnly MOut As ITestOutputHelper
    ' The texts of the message boxes closed by AnswerDialogs.
    Friend ReadOnly MMessages As New List(Of String)
    ' What a user does in the farm browser (frmConnect) when it opens.
    Private MBrowse As Action(Of Form)
    ' Quick Reports, when the main window opens it, is finished with its first report, not cancelled.
    Private MFinishQuickReports As Boolean
    ' Made on the test's own thread, whose modal loops run its ticks.
    Private WithEvents MTimer As Timer

    Public Sub New(ByVal AOut As ITestOutputHelper)
        MOut = AOut
        SetGlobal("GStrAppDir", MDir)
        SetGlobal("GStrDBName", MDir & "ARKSP_Data.mdb")
        ARKSPSupport.clsInfo.GStr_APPFullName = "Admin Report Kit for SharePoint (ARKSP) v4.5"
        ARKSPSupport.clsInfo.GStr_APPName = "ARKSP"
        ARKSPSupport.clsInfo.GStr_APPVersion = "4.5"
        ' As Init does before the main window: the global database's default tables, a fresh data
        ' database.
        MGlobal = UseGlobalDb(MDir.TrimEnd("\"c))
        Assert.True(ARKSPSupport.clsInfo.CheckAndCreateTable(MGlobal, MDir & "ARKSP_Data.mdb"))
        ' Error alerts off, as the user's F2 leaves them: a modal alert would wait for a click.
        Dim cn As Object = MGlobal.OpenConnection(MDir & "ARKSP_Global.mdb")
        cn.Execute("Update tblOptions Set [Value] = 'False' Where [Option] = 'ShowDialog'")
        cn.Close()
    End Sub

    ''' <summary>
    ''' ARKSP as Main starts it, in WSS or Portal mode: the licence check (an evaluation, kept in
    ''' the test's own folder), the main window with Initialize and Show. Its Load shows the licence
    ''' dialog, where Start is clicked, and then Quick Reports, which is cancelled.
    ''' </summary>
    Friend Sub StartApp(ByVal ABlnIsWss As Boolean)
        SetGlobal("GBlnIsWSS", ABlnIsWss)
        ARKSPSupport.clsInfo.GB_IsWss = ABlnIsWss
        Dim LCwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = MDir
        Try
            Assert.True(CallModule("modFunctions", "CheckEval", False))
        Finally
            Environment.CurrentDirectory = LCwd
        End Try
        MTimer = New Timer With {.Interval = 100}
        MTimer.Start()
        MMain = New ARKSP.frmMain
        SetGlobal("MDIform", MMain)
        MMain.Initialize()
        MMain.Show()
        Application.DoEvents()
        Assert.True(MMain.Visible)
    End Sub

    ' The main window closes as Exit closes it (its ClearDB clears the test's own databases).
    Private Sub CloseApp()
        If MTimer IsNot Nothing Then MTimer.Dispose()
        If MMain IsNot Nothing Then
            MMain.Close()
            MMain.Dispose()
        End If
    End Sub

    ' A test's windows live and end on one thread of their own, as a program's do.
    Friend Sub OnUiThread(ByVal ABody As Action)
        Dim LError As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              ABody()
                                          Catch ex As Exception
                                              LError = ex
                                          Finally
                                              CloseApp()
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        If LError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(LError).Throw()
    End Sub

    Private Shared Function Input(ByVal AName As String) As Object
        Dim LInfo As Object = GetGlobal("GObjInputInfo")
        Return LInfo.GetType().GetField(AName).GetValue(LInfo)
    End Function

    ' The dialogs a user answers: the licence dialog's Start, the Quick Reports that the main
    ' window opens (Cancel, or Finish), and message boxes, read and closed as with OK.
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs) Handles MTimer.Tick
        MTimer.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is ARKSP.frmAbout AndAlso f.Visible Then
                CType(Ctl(f, "cmdStart"), Button).PerformClick()
            ElseIf TypeOf f Is ARKSP.frmConnect AndAlso f.Visible AndAlso MBrowse IsNot Nothing Then
                Dim LBrowse As Action(Of Form) = MBrowse
                MBrowse = Nothing
                LBrowse(f)
            ElseIf TypeOf f Is ARKSP.frmQuickReports AndAlso f.Modal AndAlso f.Visible Then
                CType(Ctl(f, If(MFinishQuickReports, "cmdNext", "cmdCancel")), Button).PerformClick()
            ElseIf f.GetType().Name.Contains("MessageBox") Then
                Dim LText As String = ""
                For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                    If fi.FieldType Is GetType(String) Then LText &= CStr(fi.GetValue(f)) & " "
                Next
                MMessages.Add(LText)
                f.Close()
            End If
        Next
        MTimer.Start()
    End Sub

    ''' <summary>
    ''' Quick Reports as a user goes through it: the tab picked in the report tree, Next where the
    ''' report has a scope page, the page filled by AScope, Finish. True when Finish accepted it.
    ''' </summary>
    Private Function QuickReports(ByVal ACategory As String, ByVal ATab As String, Optional ByVal AScope As Action(Of Form) = Nothing) As Boolean
        Dim q As New ARKSP.frmQuickReports
        q.Prepare(False)
        q.Show()
        Dim tv As TreeView = Ctl(q, "Tvw_Reports")
        Dim cat As TreeNode = tv.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = ACategory)
        tv.SelectedNode = cat.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = ATab)
        Dim LNext As Button = Ctl(q, "cmdNext")
        If LNext.Text <> "&Finish" Then LNext.PerformClick()
        If AScope IsNot Nothing Then AScope(q)
        LNext.PerformClick()
        Application.DoEvents()
        Dim LOk As Boolean = (q.DialogResult = DialogResult.OK)
        q.Close()
        q.Dispose()
        Return LOk
    End Function

    ''' <summary>
    ''' What frmMain.GetAndShowReport does once Quick Reports returns OK: the open report closed, the
    ''' window for the report key, LoadTabs, Show, then the tab selected, which collects it and fills
    ''' the grid.
    ''' </summary>
    Private Function OpenReport() As Object
        Dim frm As Object = Nothing
        Select Case CStr(Input("SrcReportName"))
            Case "SSO" : frm = New ARKSP.frmSso
            Case "PORTAL" : frm = New ARKSP.frmPortalSummaryReport
            Case "VIRTUALSERVER" : frm = New ARKSP.frmVirtualServerSummaryReport
            Case "SITE" : frm = New ARKSP.frmsitesareasummary
            Case "LIST" : frm = New ARKSP.frmlistdetails
        End Select
        Dim LName As String = Replace(Replace(CStr(Input("TabName")), " (Library Only)", ""), " (Site Only)", "")
        frm.MStrStdRepName = Input("SrcReportName")
        frm.MStrRepName = Input("ReportName")
        frm.MBIsCustom = Input("BlnIsCustom")
        If MMain.MdiChildren.Length > 0 Then MMain.ActiveMdiChild.Close()
        frm.MdiParent = MMain
        Dim LTab As TabPage = CallModule("modDefaultTbls", "LoadTabs", frm, LName)
        frm.Show()
        If LTab Is frm.PortalTab.SelectedTab Then frm.PortalTab.SelectedTab = Nothing
        frm.PortalTab.SelectedTab = LTab
        Application.DoEvents()
        Return frm
    End Function

    ' The grid's rows below the header as column name -> text.
    Friend Shared Function GridRows(ByVal AFrm As Object) As List(Of Dictionary(Of String, String))
        Dim g As Object = AFrm.vsFlexgrd
        Dim LRows As New List(Of Dictionary(Of String, String))
        For r As Integer = 1 To g.Rows - 1
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For c As Integer = 0 To g.Cols - 1
                d(CStr(g.TextMatrix(0, c))) = CStr(g.TextMatrix(r, c))
            Next
            LRows.Add(d)
        Next
        Return LRows
    End Function

    Private Function TableCount(ByVal AFrm As Object) As Integer
        Dim cn As Object = MGlobal.OpenConnection(MDir & "ARKSP_Data.mdb")
        Dim rs As Object = MGlobal.OpenQuery("Select Count(*) As N From " & AFrm.MStrTable, cn)
        Dim n As Integer = CInt(rs("N").Value)
        rs.Close()
        cn.Close()
        Return n
    End Function

    Friend Function Report(ByVal AKey As String, ByVal ACategory As String, ByVal ATab As String, Optional ByVal AScope As Action(Of Form) = Nothing) As List(Of Dictionary(Of String, String))
        MMessages.Clear()
        Assert.True(QuickReports(ACategory, ATab, AScope), ATab & ": " & String.Join(" | ", MMessages))
        Assert.Equal(AKey, Input("SrcReportName"))
        Dim frm As Object = OpenReport()
        Dim LRows = GridRows(frm)
        MOut.WriteLine("{0} / {1}: table {2} ({3} rows), grid {4} rows: {5}", ACategory, ATab, frm.MStrTable, TableCount(frm), LRows.Count,
                       If(LRows.Count > 0, String.Join("; ", LRows(0).Select(Function(kv) kv.Key & "=" & kv.Value)), ""))
        Return LRows
    End Function

    ' Site scope page: connected site and its sub-sites.
    Private Shared Sub SiteAndSubSites(ByVal q As Form, ByVal AUrl As String)
        CType(Ctl(q, "optConnectedandSubSites"), RadioButton).Checked = True
        CType(Ctl(q, "cmbSiteURL"), ComboBox).Text = AUrl
    End Sub

    ' List scope page: the lists of a site and its sub-sites, of every list type the web offers
    ' (Get List Types, then the first, "All").
    Private Shared Sub ListsInSiteAndSubSites(ByVal q As Form, ByVal AUrl As String)
        CType(Ctl(q, "optAllListsinConnectedandSubSites"), RadioButton).Checked = True
        CType(Ctl(q, "cmbListURL"), ComboBox).Text = AUrl
        Dim LTypes As ComboBox = Ctl(q, "cmbListTypes")
        If LTypes.Enabled Then
            CType(Ctl(q, "cmdListTypes"), Button).PerformClick()
            LTypes.SelectedIndex = 0
        End If
    End Sub

    ' A copy of the sample farm whose dates are moved by the days from its newest item to today,
    ' so that the same items, deletions and log entries fall in a "last N days" on any day: each
    ' yyyy-MM-dd of farm.xml, of the log lines and of the usage logs' day folders, and the yyMMdd
    ' of the IIS logs' names. Returns the copy's farm.xml.
    Private Shared Function ShiftedSampleFarm() As String
        Dim LSample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleFarm")
        Dim LCopy As String = NewTempDir("ReportTests")
        Dim LDays As Long = DateDiff(DateInterval.Day, XDocument.Load(Path.Combine(LSample, "farm.xml")).Root.Descendants().Attributes("Modified").Max(Function(a) CDate(a.Value)), Now)
        Dim LShift As Func(Of String, String, String, String) = Function(s, p, f) Regex.Replace(s, p, Function(m) Date.ParseExact(m.Value, f, Nothing).AddDays(LDays).ToString(f))
        For Each f As String In Directory.GetFiles(LSample, "*", SearchOption.AllDirectories)
            Dim LTo As String = Path.Combine(LCopy, LShift(LShift(f.Substring(LSample.Length + 1), "\d{4}-\d\d-\d\d", "yyyy-MM-dd"), "(?<=ex)\d{6}", "yyMMdd"))
            Directory.CreateDirectory(Path.GetDirectoryName(LTo))
            File.WriteAllText(LTo, LShift(File.ReadAllText(f), "\d{4}-\d\d-\d\d", "yyyy-MM-dd"))
        Next
        Return Path.Combine(LCopy, "farm.xml")
    End Function

    Private Shared Sub ConnectedList(ByVal q As Form, ByVal AUrl As String)
        CType(Ctl(q, "optConnectedListOnly"), RadioButton).Checked = True
        CType(Ctl(q, "cmbListURL"), ComboBox).Text = AUrl
    End Sub

    ' Every tab of a report opens with rows: the farm's own, or "No record found" where its table
    ' is empty.
    Private Sub AssertFilled(ByVal ATab As String, ByVal ARows As List(Of Dictionary(Of String, String)))
        Assert.True(ARows.Count > 0, ATab & ": empty grid")
        Dim frm As Object = MMain.ActiveMdiChild
        If frm Is Nothing Then frm = MMain.MdiChildren.Last()
        If TableCount(frm) = 0 Then
            Assert.Equal("No record found", ARows(0).Values.First())
        End If
    End Sub

    Friend Shared Function Column(ByVal ARows As List(Of Dictionary(Of String, String)), ByVal AName As String) As String()
        Return ARows.Select(Function(r) r(AName)).OrderBy(Function(v) v, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub VirtualServerReportShowsTheFarmOnEveryTab()
        OnUiThread(Sub()
            StartApp(True)
            Dim admin As New Administration.SPGlobalAdmin()
            Dim LNames As New List(Of String)
            For Each vs As Administration.SPVirtualServer In admin.VirtualServers
                LNames.Add(vs.Description)
            Next
            For Each t As String In Split(ARKSPSupport.clsInfo.GetTabs(False, MGlobal, "VIRTUALSERVER", ""), ";")
                Dim LRows = Report("VIRTUALSERVER", "Virtual Server", t)
                AssertFilled(t, LRows)
                Select Case t
                    Case "Virtual Server Summary"
                        Assert.Equal(LNames.OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Column(LRows, "Virtual Server"))
                        Assert.Equal("8081", LRows.Single(Function(r) r("Virtual Server") = "Portal")("Port Number"))
                    Case "Site Collection Summary"
                        Assert.Contains("http://localhost/sites/projects", Column(LRows, "Site URL"))
                        Assert.Contains("http://localhost:8081/personal/jsmith", Column(LRows, "Site URL"))
                End Select
            Next
        End Sub)
    End Sub

    ' Finish in the Quick Reports that the main window opens at its start and again from its
    ' Reports menu (frmMain.GetAndShowReport): the new report replaces the one open before.
    <Fact>
    Public Sub QuickReportsFinishReplacesTheOpenReport()
        OnUiThread(Sub()
            MFinishQuickReports = True
            StartApp(True)
            Dim LFirst As Form = MMain.MdiChildren.Single()
            CType(Ctl(MMain, "mnuReports"), MenuItem).PerformClick()
            Application.DoEvents()
            Assert.NotSame(LFirst, MMain.MdiChildren.Single())
        End Sub)
    End Sub

    <Fact>
    Public Sub SiteReportShowsTheWebsOfTheSiteAndItsSubSites()
        OnUiThread(Sub()
            StartApp(True)
            Dim LWebs As New List(Of String)
            Using site As New SPSite("http://localhost")
                For Each w As SPWeb In site.AllWebs
                    LWebs.Add(w.Url.TrimEnd("/"c))
                Next
            End Using
            For Each t As String In Split(ARKSPSupport.clsInfo.GetTabs(False, MGlobal, "SITE", ""), ";")
                Dim LRows = Report("SITE", "Site", t, Sub(q) SiteAndSubSites(q, "http://localhost"))
                AssertFilled(t, LRows)
                If t = "Site Summary" Then
                    Assert.Equal(LWebs.OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Column(LRows, "Web URL"))
                    Assert.Equal("Contoso Team Site", LRows.First(Function(r) r("Web URL") = "http://localhost")("Web Title"))
                End If
            Next
            ' Connected site only: the one web.
            Dim LOne = Report("SITE", "Site", "Site Summary", Sub(q)
                                                                CType(Ctl(q, "optConnectedSiteOnly"), RadioButton).Checked = True
                                                                CType(Ctl(q, "cmbSiteURL"), ComboBox).Text = "http://localhost/it"
                                                            End Sub)
            Assert.Equal({"http://localhost/it"}, Column(LOne, "Web URL"))
        End Sub)
    End Sub

    <Fact>
    Public Sub ListReportShowsTheListsOfTheSiteAndItsSubSitesAndItsOptions()
        OnUiThread(Sub()
            StartApp(True)
            ' The visible lists of /it and its sub-site /it/helpdesk.
            Dim LLists As New List(Of String)
            Dim LTasks As Integer
            Using site As New SPSite("http://localhost")
                For Each w As SPWeb In site.AllWebs
                    If w.Url.TrimEnd("/"c).StartsWith("http://localhost/it") Then
                        For Each l As SPList In w.Lists
                            If Not l.Hidden Then LLists.Add(l.Title)
                        Next
                    End If
                    If w.Url.TrimEnd("/"c) = "http://localhost" Then LTasks = w.Lists("Tasks").ItemCount
                Next
            End Using
            For Each t As String In Split(ARKSPSupport.clsInfo.GetTabs(False, MGlobal, "LIST", ""), ";")
                Dim LRows As List(Of Dictionary(Of String, String))
                Select Case t
                    Case "List Templates" : LRows = Report("LIST", "List", t, Sub(q) CType(Ctl(q, "cmbSiteURL"), ComboBox).Text = "http://localhost")
                    Case "Newly Added Items", "Last Modified Items" : LRows = Report("LIST", "List", t, Sub(q) ConnectedList(q, "http://localhost/Lists/Tasks"))
                    Case "Version History (Library only)" : LRows = Report("LIST", "List", t, Sub(q) ConnectedList(q, "http://localhost/Shared Documents"))
                    Case Else : LRows = Report("LIST", "List", t, Sub(q) ListsInSiteAndSubSites(q, "http://localhost/it"))
                End Select
                AssertFilled(t, LRows)
                If t = "List Summary" Then
                    Assert.Equal(LLists.OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Column(LRows, "List Name"))
                End If
                ' Each list's own address, in the sub-site too.
                If t = "List General Settings" Then
                    Assert.Contains("http://localhost/it/helpdesk/Lists/Tickets/AllItems.aspx", Column(LRows, "Web Address"))
                    Assert.Contains("http://localhost/it/Shared Documents/Forms/template.doc", Column(LRows, "Document Template"))
                End If
            Next

            ' Connected list only: the one list, with its items.
            Dim LOne = Report("LIST", "List", "List Summary", Sub(q) ConnectedList(q, "http://localhost/Lists/Tasks"))
            Assert.Equal({"Tasks"}, Column(LOne, "List Name"))
            Assert.Equal(CStr(LTasks), LOne(0)("Number of Items"))
            Dim LLib = Report("LIST", "List", "List General Settings", Sub(q) ConnectedList(q, "http://localhost/sites/projects/Shared Documents"))
            Assert.Equal({"http://localhost/sites/projects/Shared Documents/Forms/AllItems.aspx"}, Column(LLib, "Web Address"))

            ' Top N: the lists with the N largest item counts.
            Report("LIST", "List", "Top List Items", Sub(q) ListsInSiteAndSubSites(q, "http://localhost"))
            Dim frm As Object = MMain.ActiveMdiChild
            Dim LAll = GridRows(frm)
            CType(Ctl(frm, "txtNumrec"), TextBox).Text = "1"
            CType(Ctl(frm, "cmdGo"), Button).PerformClick()
            Dim LTop = GridRows(frm)
            Dim LMax As Integer = LAll.Max(Function(r) CInt(r("Number of Items")))
            Assert.All(LTop, Sub(r) Assert.Equal(CStr(LMax), r("Number of Items")))
            Assert.True(LTop.Count < LAll.Count)

            ' Last N days, on a copy of the sample farm whose dates are moved to today (see
            ' ShiftedSampleFarm): the Tasks items created in the last 7 days (the default), then in the
            ' last 30, collected again; then those modified in the last 7 days.
            Dim LFarmFile As String = Environment.GetEnvironmentVariable("ARKSP_FARM")
            Environment.SetEnvironmentVariable("ARKSP_FARM", ShiftedSampleFarm())
            Try
                Dim farm As XElement = XDocument.Load(Environment.GetEnvironmentVariable("ARKSP_FARM")).Root
                Dim LTaskItems = farm.Descendants("List").First(Function(l) l.Attribute("Folder")?.Value = "Lists/Tasks").Elements("Item")
                Dim LIn As Func(Of String, Integer, String()) = Function(a, n) LTaskItems.Where(Function(i) DateDiff(DateInterval.Day, CDate(i.Attribute(a).Value), Now) < n).Select(Function(i) i.Attribute("Title").Value).OrderBy(Function(t) t, StringComparer.Ordinal).ToArray()
                Report("LIST", "List", "Newly Added Items", Sub(q) ConnectedList(q, "http://localhost/Lists/Tasks"))
                frm = MMain.ActiveMdiChild
                Dim LItems = GridRows(frm).Where(Function(r) r("Item URL") <> "No record found").ToList()
                Assert.Equal(LIn("Created", 7), Column(LItems, "Item URL"))
                CType(Ctl(frm, "txtItems"), TextBox).Text = "30"
                CType(Ctl(frm, "cmdGoItems"), Button).PerformClick()
                Assert.Equal(LIn("Created", 30), Column(GridRows(frm), "Item URL"))
                Assert.NotEmpty(LIn("Created", 30))
                Report("LIST", "List", "Last Modified Items", Sub(q) ConnectedList(q, "http://localhost/Lists/Tasks"))
                Assert.Equal(LIn("Modified", 7), Column(GridRows(MMain.ActiveMdiChild).Where(Function(r) r("Item URL") <> "No record found").ToList(), "Item URL"))

                ' A library's visits, hits and deleted documents of the last 30 days, from the farm's
                ' usage and IIS logs.
                Dim LLibrary As Func(Of String, List(Of Dictionary(Of String, String))) =
                    Function(t)
                        Report("LIST", "List", t, Sub(q) ConnectedList(q, "http://localhost/Shared Documents"))
                        CType(Ctl(MMain.ActiveMdiChild, "txtItems"), TextBox).Text = "30"
                        CType(Ctl(MMain.ActiveMdiChild, "cmdGoItems"), Button).PerformClick()
                        Return GridRows(MMain.ActiveMdiChild)
                    End Function
                Dim LVisits = LLibrary("List Visits")
                Assert.All(LVisits, Sub(r) Assert.StartsWith("http://localhost/Shared Documents/", r("Item URL")))
                Dim LHits = LLibrary("List Hits Summary").Single()
                Assert.Equal("http://localhost/Shared Documents", LHits("List URL"))
                Assert.Equal(CStr(LVisits.Count), LHits("List Hits"))
                Dim LDeleted = LLibrary("Last Deleted Items (Library only)").Single(Function(r) r("Item URL") = "http://localhost/Shared Documents/Old Plan.doc")
                Assert.Equal("CONTOSO\mgarcia", LDeleted("Deleted By"))
            Finally
                Environment.SetEnvironmentVariable("ARKSP_FARM", LFarmFile)
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub SingleSignOnAndPortalReportsInPortalMode()
        OnUiThread(Sub()
            StartApp(False)
            Dim farm As XElement = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleFarm", "farm.xml")).Root
            For Each t As String In Split(ARKSPSupport.clsInfo.GetTabs(False, MGlobal, "SSO", ""), ";")
                Dim LRows = Report("SSO", "Single Sign-On", t)
                AssertFilled(t, LRows)
                If t = "Single Sign-on Application Definitions" Then
                    Assert.Equal(farm.Descendants("Application").Select(Function(a) a.Attribute("Name").Value).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Column(LRows, "Application Name"))
                Else
                    Assert.Equal(farm.Descendants("SingleSignOn").First().Attribute("Server").Value, LRows.First(Function(r) r("Properties") = "Server")("Values"))
                    Dim LValue As Func(Of String, String) = Function(p) LRows.Single(Function(r) r("Properties") = p)("Values")
                    Assert.Equal(Portal.SingleSignon.Configuration.TicketTimeoutMin.ToString, LValue("Ticket Time out (in min)"))
                    Assert.Equal(Portal.SingleSignon.Configuration.SQLServer, LValue("SQL Server"))
                    Assert.Equal(Portal.SingleSignon.Configuration.AdminGroup, LValue("Single Sign-On - Account Name"))
                End If
            Next
            For Each t As String In Split(ARKSPSupport.clsInfo.GetTabs(False, MGlobal, "PORTAL", ""), ";")
                Dim LRows = Report("PORTAL", "Portal", t)
                AssertFilled(t, LRows)
                Select Case t
                    Case "Portal Audience"
                        Assert.Equal(farm.Descendants("Audience").Select(Function(a) a.Attribute("Name").Value).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray(), Column(LRows, "Audience Name"))
                        Assert.All(LRows, Sub(r) Assert.Equal("Portal", r("Portal Name")))
                    Case "Personal Sites"
                        Assert.Equal({"http://localhost:8081/personal/jsmith"}, Column(LRows, "Personal Site URL"))
                End Select
            Next
        End Sub)
    End Sub

    <Fact>
    Public Sub QuickReportsRefusesUrlsThatNameNoSiteOrList()
        OnUiThread(Sub()
            StartApp(True)
            ' Not an address, no such web, a site where a list is asked for: each is refused with a
            ' message and no report opens.
            MMessages.Clear()
            Assert.False(QuickReports("Site", "Site Summary", Sub(q) SiteAndSubSites(q, "localhost/hr")))
            Assert.Contains("may not be a valid site URL", String.Join(" ", MMessages))
            MMessages.Clear()
            Assert.False(QuickReports("Site", "Site Summary", Sub(q) SiteAndSubSites(q, "http://localhost/nosuchweb")))
            Assert.NotEmpty(MMessages)
            MMessages.Clear()
            Assert.False(QuickReports("List", "List Summary", Sub(q) ConnectedList(q, "http://localhost/hr")))
            Assert.NotEmpty(MMessages)
            Assert.Empty(MMain.MdiChildren)
            ' A saved URL: the accepted one is offered again (tblUrls).
            Assert.True(QuickReports("Site", "Site Summary", Sub(q) SiteAndSubSites(q, "http://localhost/hr")))
            Assert.True(MGlobal.HasData("Select * from tblUrls where [ReportName] = 'SITE' And [Path] = 'http://localhost/hr'", MDir & "ARKSP_Global.mdb"))
        End Sub)
    End Sub

    <Fact>
    Public Sub PowerReportsScopeRefusesAnAreaForASiteOnlyReport()
        OnUiThread(Sub()
            StartApp(False)
            ' A task's Site/Area report as frmTask.cmdSpecifyScopeAndURL_Click opens its scope dialog.
            Dim LTask As New ARKSP.frmTask
            Dim LScope As New ARKSP.frmSpecifyURL
            LScope.MObjFrmTask = LTask
            ' The task's row for the report, as ReloadSiteAreaReports fills it.
            Dim LRows As Object = Ctl(LTask, "grdSiteUrl")
            LRows.Cols = 3
            LRows.Rows = 1
            LRows.AddItem("Cross-site Groups (Site only)" & vbTab & "Connected site only" & vbTab & "")
            LRows.Row = 1
            LScope.PrepareForLoad("SITE", "Cross-site Groups (Site only)")
            LScope.Show()
            CType(Ctl(LScope, "optConnectedSiteOnly"), RadioButton).Checked = True
            CType(Ctl(LScope, "txtSiteURL"), TextBox).Text = "http://localhost:8081/Topics/Divisions"
            MMessages.Clear()
            CType(Ctl(LScope, "cmdAddSite"), Button).PerformClick()
            Application.DoEvents()
            Assert.Contains("is applicable only for site", String.Join(" ", MMessages))
            Assert.Equal(1, Ctl(LScope, "grdSiteScope").Rows)
            ' A site is taken.
            CType(Ctl(LScope, "txtSiteURL"), TextBox).Text = "http://localhost/hr"
            CType(Ctl(LScope, "cmdAddSite"), Button).PerformClick()
            Assert.Equal(2, Ctl(LScope, "grdSiteScope").Rows)
            LScope.Close()
            LTask.Dispose()
        End Sub)
    End Sub

    ' A node of the farm browser by the texts on its path below the machine, each expanded on the
    ' way as a click on its plus sign does.
    Private Shared Function BrowseTo(ByVal ATree As TreeView, ByVal ParamArray APath() As String) As TreeNode
        Dim n As TreeNode = ATree.Nodes(0)
        For Each t As String In APath
            n.Expand()
            n = n.Nodes.Cast(Of TreeNode)().First(Function(c) c.Text = t)
        Next
        Return n
    End Function

    <Fact>
    Public Sub FarmBrowserPicksSeveralSitesAndAreasForATask()
        OnUiThread(Sub()
            StartApp(False)
            Dim LTask As New ARKSP.frmTask
            Dim LRows As Object = Ctl(LTask, "grdSiteUrl")
            LRows.Cols = 3
            LRows.Rows = 1
            LRows.AddItem("Site Summary" & vbTab & "Connected site only" & vbTab & "")
            LRows.Row = 1
            Dim LScope As New ARKSP.frmSpecifyURL
            LScope.MObjFrmTask = LTask
            LScope.PrepareForLoad("SITE", "Site Summary")
            LScope.Show()
            ' The browser opens on the farm's virtual servers; a web and a portal area are
            ' ticked (space bar) and taken with OK.
            Dim LServers As String() = Nothing
            MBrowse = Sub(c)
                          Dim tv As TreeView = Ctl(c, "tvTarget")
                          LServers = tv.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                          Dim LKey As MethodInfo = c.GetType().GetMethod("tvTarget_KeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
                          For Each n As TreeNode In {BrowseTo(tv, "Default Web Site [ 80 ]", "Contoso Team Site", "Human Resources"), BrowseTo(tv, "Portal [ 8081 ]", "Contoso Portal", "Topics")}
                              tv.SelectedNode = n
                              LKey.Invoke(c, New Object() {tv, New KeyPressEventArgs(" "c)})
                          Next
                          CType(Ctl(c, "cmdOk"), Button).PerformClick()
                      End Sub
            CType(Ctl(LScope, "cmdBrowseSite"), Button).PerformClick()
            Assert.Equal({"Default Web Site [ 80 ]", "Portal [ 8081 ]", "Extranet [ 8082 ] (NeedExtend)"}, LServers)
            Dim g As Object = Ctl(LScope, "grdSiteScope")
            Dim LUrls As New List(Of String)
            For r As Integer = 1 To g.Rows - 1
                LUrls.Add(g.TextMatrix(r, 0))
            Next
            Assert.Equal({"http://localhost/hr", "http://localhost:8081/Topics"}, LUrls.ToArray())
            LScope.Close()
            LTask.Dispose()
        End Sub)
    End Sub

End Class
