' Describes the SharePoint reports on offer and builds their report objects and Jet database.
' GetReports yields "name|number|key" entries joined by semicolons. GetReportKey turns a name into
' a key, and GetInstance turns that key into a report object. GetTabs and GetTabDescription supply
' each report's tab names and texts, and the " (Site only)" names GetTabs emits are the exact
' strings GetTabDescription matches. The shared flag GB_IsWss changes which reports and tab names
' appear, so it must be set before these lists are built. CheckAndCreateTable recreates the
' database file and has each report area add its tables.
Imports JalreNo.clsGlobal
Imports JalreNo.clsGlobal.IIsLog

Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SingleSignon

Partial Public Class clsInfo
    ''' <summary>
    ''' Passed as the source name in every Log_Error call here, next to the current method name.
    ''' </summary>
    Private Const Name As String = "Support.clsInfo"

    Private Shared MObj_Context As Microsoft.SharePoint.Portal.PortalContext
    ''' <summary>
    ''' Shared by all callers. When True, GetReports drops the SSO and Portal entries and "/Area",
    ''' and GetTabs drops every " (Site only)" suffix.
    ''' </summary>
    Public Shared GB_IsWss As Boolean
    Public Shared GStr_APPName As String
    Public Shared GStr_APPVersion As String
    Public Shared GStr_APPFullName As String
    Public Shared GCln_InvalidVS As New Collection

    ''' <summary>
    ''' Matches on the upper-cased name, so "site" and "SITE" build the same object. It expects a
    ''' key from GetReportKey, not a display name: "Site/Area" matches no case. An unmatched name
    ''' falls through with no Case Else and returns Nothing. SSO and Portal get only the three
    ''' common arguments, VirtualServer adds type and path, SiteArea also gets the area flag, and
    ''' List gets every argument including intItems.
    ''' </summary>
    Public Shared Function GetInstance(ByVal ABlnScheduleReportType As Boolean, ByVal AStr_RepName As String, ByRef AObj_Global As JalreNo.clsGlobal, ByVal AStr_DBPath As String, Optional ByVal AI_Type As Integer = 0, Optional ByVal ABln_IsArea As Boolean = False, Optional ByVal AStr_Path As String = "", Optional ByVal AStr_ListType As String = "", Optional ByVal intItems As Integer = 15) As Object
        Select Case UCase(AStr_RepName)
            Case "SSO"
                Return New SSO(ABlnScheduleReportType, AObj_Global, AStr_DBPath)
            Case "PORTAL"
                Return New Portal(ABlnScheduleReportType, AObj_Global, AStr_DBPath)
            Case "VIRTUALSERVER"
                Return New VirtualServer(ABlnScheduleReportType, AObj_Global, AStr_DBPath, AI_Type, AStr_Path)
            Case "SITE"
                Return New SiteArea(ABlnScheduleReportType, AObj_Global, AStr_DBPath, AI_Type, ABln_IsArea, AStr_Path)
            Case "LIST"
                Return New ARKSPSupport.List(ABlnScheduleReportType, AObj_Global, AStr_DBPath, AStr_Path, ABln_IsArea, AI_Type, AStr_ListType, intItems)
        End Select
    End Function

    ''' <summary>
    ''' Deletes any existing file at the path, so earlier data there is lost. It then creates an
    ''' empty Jet 4.0 database through late-bound ADOX and opens it so each report area can add its
    ''' tables. It returns False (the Boolean default) on every path except full success.
    ''' </summary>
    Public Shared Function CheckAndCreateTable(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_DBPath As String) As Boolean
        'Delete the File if already exists
        On Error GoTo ErrHandler
1:          If System.IO.File.Exists(AStr_DBPath) Then System.IO.File.Delete(AStr_DBPath)

2:          Dim LObj_Catalog As Object = CreateObject("ADOX.Catalog")
3:          LObj_Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AStr_DBPath)
4:          If Err.Number <> 0 Then
5:              AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_DBPath)
6:              LObj_Catalog = Nothing
7:              Exit Function
        End If
9:          LObj_Catalog = Nothing

10:         If Not System.IO.File.Exists(AStr_DBPath) Then
            ' Reached when Create raised no error but no file exists; it returns False without
            ' logging anything.
            Exit Function
        Else
            ' All five table helpers share this single open connection, which is closed only after
            ' the last one returns.
            Dim LObj_Database As Object = AObj_Global.OpenConnection(AStr_DBPath)

            ' Each helper gets the global object as well, so it can log through Log_Error and use
            ' the same connection.
            CreateSSoTables(AObj_Global, LObj_Database)
            CreatePortalTables(AObj_Global, LObj_Database)
            CreateVirtualServerTables(AObj_Global, LObj_Database)
            CreateSiteAreaTables(AObj_Global, LObj_Database)
            CreateListTables(AObj_Global, LObj_Database)

            ' Closing releases the database file before the caller opens it again.
            LObj_Database.Close()
            LObj_Database = Nothing
            ' The only assignment of True, made after every helper has run and the connection is
            ' closed.
            CheckAndCreateTable = True
        End If
        ' Stops the success path from running into the error handler below.
        Exit Function
' Err.Erl reports the last numbered label run before the error. A failure in the table helpers or
' the Close therefore reports 10, the last label.
ErrHandler:
        ' The log gets an empty detail string here, while the label 5 branch passes the database
        ' path.
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    ''' <summary>
    ''' Builds the list in a fixed order. For example, with GB_IsWss False and single sign-on
    ''' configured it gives "Single Sign-On|7|SSO;Portal|8|PORTAL;Virtual
    ''' Server|12|VIRTUALSERVER;Site/Area|13|SITE;List|14|LIST". With GB_IsWss True it gives
    ''' "Virtual Server|12|VIRTUALSERVER;Site|13|SITE;List|14|LIST". Label 3 assigns rather than
    ''' appends, which works because the return value starts empty. If SSO is not configured, label
    ''' 4 starts the string at "Portal".
    ''' </summary>
    Public Shared Function GetReports(ByVal AB_IsCustom As Boolean, ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_GlobalDbPath As String) As String
        On Error GoTo ErrHandler
1:          If AB_IsCustom = True Then
            ' Custom reports come wholly from the global database. None of the built-in entries
            ' are added to them.
            GetReports = GetCustomReports(AObj_Global, AStr_GlobalDbPath)
            Exit Function
        End If

2:          If GB_IsWss = False Then
            'Add Single Sign On Reports only if it is configured on server
3:              If IsSingleSignOnConfigured() Then GetReports = "Single Sign-On|7|SSO;"
4:              GetReports = GetReports & "Portal|8|PORTAL;"
        End If
6:          GetReports = GetReports & "Virtual Server|12|VIRTUALSERVER;Site"
7:          If GB_IsWss = False Then GetReports = GetReports & "/Area"
8:          GetReports = GetReports & "|13|SITE;List|14|LIST"
        ' Keeps a successful result from reaching the logging handler.
        Exit Function
' On error the function returns whatever part of the string was built before the failing label.
ErrHandler:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    ''' <summary>
    ''' Compares case-sensitively against the display names GetReports emits. "Site/Area" and "Site"
    ''' both give SITE, so the non-WSS and WSS names resolve alike. An unknown name returns Nothing,
    ''' as there is no Case Else. Each key returned matches a case in GetInstance.
    ''' </summary>
    Public Shared Function GetReportKey(ByVal AStr_ReportName As String) As String
        Select Case AStr_ReportName
            Case "Single Sign-On"
                GetReportKey = "SSO"
            Case "Portal"
                GetReportKey = "PORTAL"
            Case "Virtual Server"
                GetReportKey = "VIRTUALSERVER"
            Case "Site/Area", "Site"
                GetReportKey = "SITE"
            Case "List"
                GetReportKey = "LIST"
        End Select
    End Function

    ''' <summary>
    ''' Accepts either a display name or a key, unlike GetReportDescription. The result is one
    ''' string of tab names separated by semicolons. An unmatched name returns Nothing.
    ''' </summary>
    Public Shared Function GetTabs(ByVal AB_IsCustom As Boolean, ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_ReportName As String, ByVal AStr_GlobalDbPath As String) As String
        If AB_IsCustom = True Then Return GetCustomTabs(AObj_Global, AStr_ReportName, AStr_GlobalDbPath)
        Select Case AStr_ReportName
            Case "Single Sign-On", "SSO"
                GetTabs = "Single Sign-on Application Definitions;Single Sign-on Server Settings"
            Case "Portal", "PORTAL"
                GetTabs = "Portal Audience;Portal Search Scopes;Portal Keywords;Portal Users;Portal User Profile;Personal Sites"
            Case "Virtual Server", "VIRTUALSERVER"
                GetTabs = "Virtual Server Summary;Site Collection Summary;Virtual Server General Settings;Virtual Server E-mail Settings;Managed Paths;Content Database;Data Retrieval Settings;Disk Quota Limits and Usage;Page Visits;Virtual Server User Rights"
            Case "Site/Area", "Site", "SITE"
                ' For example, with GB_IsWss False the list holds "Cross-site Groups (Site only)"
                ' and "Web Pages (Site only)". With True it holds plain "Cross-site Groups" and
                ' "Web Pages". GetTabDescription has an entry for both forms.
                GetTabs = "Site Summary;Site Settings;Site Hits Summary;Page Hits;Site Visitors;Site Groups;Site Users;Cross-site Groups" & IIf(GB_IsWss = True, "", " (Site only)") & ";Alerts;Site Templates;Web Pages" & IIf(GB_IsWss = True, "", " (Site only)") & ";Web Parts"
            Case "List", "LIST"
                ' Only "List Users" changes with GB_IsWss. The "(Library only)" suffixes are
                ' always present, so GetTabDescription holds only the suffixed form of those tabs.
                GetTabs = "List Summary;List General Settings;Columns;Views;List Users" & IIf(GB_IsWss = True, "", " (Site only)") & ";List Templates;Top List Items;Top List Size;Date Last Modified;Newly Added Items;Last Modified Items;Last Deleted Items (Library only);List Hits Summary;List Visits;File Types (Library only);All Folder Items (Library only);Version History (Library only);Stale Lists;Unused Lists"

        End Select
    End Function

    ''' <summary>
    ''' Non-custom lookups match display names only: a key such as "SITE" returns Nothing. Custom
    ''' descriptions are read from the global database.
    ''' </summary>
    Public Shared Function GetReportDescription(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_ReportName As String, ByVal ABln_IsCustom As Boolean, ByVal AStr_GlobalDBPath As String) As String
        If ABln_IsCustom = True Then Return GetCustomRepDesc(AObj_Global, AStr_ReportName, AStr_GlobalDBPath)
        Select Case AStr_ReportName
            Case "Single Sign-On"
                GetReportDescription = "Displays Single Sign-On server related reports"
            Case "Portal"
                GetReportDescription = "Displays Portal server related reports"
            Case "Virtual Server"
                GetReportDescription = "Displays Virtual Server Related Reports"
            Case "Site/Area"
                GetReportDescription = "Displays Site and Area Related Reports"
            Case "Site"
                GetReportDescription = "Displays Site Related Reports"
            Case "List"
                GetReportDescription = "Displays Lists related reports"
        End Select
    End Function

    ''' <summary>
    ''' Looks up first by report key, not display name, then by the exact tab name from GetTabs. An
    ''' unknown key, or a tab missing from the inner Select, falls through and returns Nothing.
    ''' </summary>
    Public Shared Function GetTabDescription(ByVal AStr_SrcReportKey As String, ByVal AStr_TabName As String) As String
        Select Case AStr_SrcReportKey
            Case "SSO"
                Select Case AStr_TabName
                    Case "Single Sign-on Application Definitions"
                        Return "Displays Application Definition Settings configured in the Single Sign-On administration"
                    Case "Single Sign-on Server Settings"
                        Return "Displays Server Settings of Single Sign-On administration"
                End Select
            Case "PORTAL"
                Select Case AStr_TabName
                    Case "Portal Audience"
                        Return "Displays portal audience and its properties"
                    Case "Portal Search Scopes"
                        Return "Displays search scopes and its area within the portal"
                    Case "Portal Keywords"
                        Return "Displays list of keywords, best bets and their corresponding properties"
                    Case "Portal Users"
                        Return "Displays distinct users defined in the portal"
                    Case "Portal User Profile"
                        Return "Displays details of the users that exist in the profile database"
                    Case "Personal Sites"
                        Return "Displays all personal sites configuration details"
                End Select
            Case "VIRTUALSERVER"
                Select Case AStr_TabName
                    Case "Virtual Server Summary"
                        Return "Displays virtual server details such as host name, port number etc."
                    Case "Site Collection Summary"
                        Return "Displays all site collections and its configuration in the virtual server"
                    Case "Virtual Server General Settings"
                        Return "Displays virtual server configuration details"
                    Case "Virtual Server E-mail Settings"
                        Return "Displays e-mail settings of virtual servers"
                    Case "Managed Paths"
                        Return "Displays included/excluded paths of the virtual servers"
                    Case "Content Database"
                        Return "Displays content database properties of the virtual servers"
                    Case "Data Retrieval Settings"
                        Return "Displays data retrieval settings of the virtual servers"
                    Case "Disk Quota Limits and Usage"
                        Return "Displays site collection quota limits"
                    Case "Page Visits"
                        Return "Displays information such as the pages visited, user who visited the page, number of hits/page and the date when the page was visited"
                    Case "Virtual Server User Rights"
                        Return "Displays user rights defined for each virtual server"
                End Select
            Case "SITE"
                Select Case AStr_TabName
                    Case "Site Summary"
                        Return "Displays webs summary such as web size, alerts, users, lists etc."
                    Case "Site Settings"
                        Return "Displays web configuration such as title, theme, time zone settings etc."
                    Case "Site Hits Summary"
                        Return "Displays the number of times a site have been visited."
                    Case "Page Hits"
                        Return "Displays recently accessed files in a site and number of times it has been accessed."
                    Case "Site Visitors"
                        Return "Displays the list of users visited the site and the number of times they have visited."
                    Case "Site Users"
                        Return "Displays users and their corresponding permissions in the web."
                    Case "Site Groups"
                        Return "Displays site groups and their corresponding rights in the web."
                    Case "Cross-site Groups (Site only)"
                        ' The two CR LF pairs leave a blank line between the note and the
                        ' description. Each suffixed tab name gets its note this way.
                        Return "Note: This report is applicable for Site only." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays cross-site groups and their corresponding rights in the web."
                    Case "Cross-site Groups"
                        Return "Displays cross-site groups and their corresponding rights in the web."
                    Case "Alerts"
                        Return "Displays alerts management configuration details of the site"
                    Case "Site Templates"
                        Return "Displays all the site templates used in the site collection"
                    Case "Web Parts"
                        Return "Displays the list of web parts, its size etc., in the site."
                    Case "Web Pages"
                        Return "Displays the list of web pages, its size etc., in the site."
                    Case "Web Pages (Site only)"
                        Return "Note: This report is applicable for Site only." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays the list of web pages, its size etc., in the site."
                End Select
            Case "LIST"
                Select Case AStr_TabName
                    Case "List Summary"
                        Return "Displays list properties such as number of items, user etc."
                    Case "List General Settings"
                        Return "Displays list configuration properties such as title, base template etc."
                    Case "Columns"
                        Return "Displays list columns, configuration and optional values"
                    Case "Views"
                        Return "Displays views configured in the current list"
                    Case "List Users"
                        Return "Displays users in the list and their corresponding permissions"
                    Case "List Users (Site only)"
                        ' Matches the tab name GetTabs emits when GB_IsWss is False. The plain
                        ' "List Users" above covers the True case.
                        Return "Note: This report is applicable for lists under a Site only. " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays users in the list and their corresponding permissions"
                    Case "List Templates"
                        Return "Displays all the list templates used in the site collection"
                    Case "Top List Items"
                        Return "Displays top-level folders and number of items within them across all lists in the site"
                    Case "Top List Size"
                        Return "Displays lists that occupy maximum disk space (by size)"
                    Case "Date Last Modified"
                        Return "Displays the date when list was last modified"
                    Case "Newly Added Items"
                        Return "Displays all the files that has been added to the library / list in last 'n' days"
                    Case "Last Modified Items"
                        Return "Displays all the files in the library / list that has been modified in last 'n' days"
                    ' Only the suffixed form is listed because GetTabs always emits this tab with
                    ' its suffix.
                    Case "Last Deleted Items (Library only)"
                        Return "Displays all the files in the library that has been deleted in last 'n' days"
                    Case "List Hits Summary"
                        Return "Displays the number of times a list has been accessed"
                    Case "List Visits"
                        Return "Displays all the files in the library that has been accessed in last 'n' days"
                    Case "File Types (Library only)"
                        ' This tab, "All Folder Items" and "Version History" are always suffixed,
                        ' so each carries the library-only note in both GB_IsWss modes.
                        Return "Note: This report is applicable for Library list type only." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays distinct file types in the list and the count for each file type"
                    Case "All Folder Items (Library only)"
                        Return "Note: This report is applicable for Library list type only. " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays all folders and sub-folders and total number of items within them"
                    Case "Version History (Library only)"
                        Return "Note: This report is applicable for Library list type only." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Displays files that contain maximum number of versions"
                    ' "Stale Lists" and "Unused Lists" have no suffixed form, because GetTabs
                    ' never adds a suffix to them.
                    Case "Stale Lists"
                        Return "Displays lists that have not been used for a given number of days"
                    Case "Unused Lists"
                        Return "Displays lists that have not been used, since the time it was created"
                End Select
        End Select
    End Function

End Class
