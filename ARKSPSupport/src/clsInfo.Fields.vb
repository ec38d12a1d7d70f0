' Maps a report and a tab caption to storage and column metadata: the database table that holds
' the tab, the pipe-separated column captions, a comma-separated list of bracketed default field
' names, and a fixed bracketed list chosen per source key. GetTableName, GetDefaultFields and
' GetExcludedFields match only the upper-case source keys (SSO, PORTAL, VIRTUALSERVER, SITE,
' LIST). GetFields also accepts display names such as "Site/Area" and hands custom reports to
' GetCustomFields. Captions may carry suffixes like " (Site only)" or " (Library only)";
' GetTableName strips them before matching, while the other functions list the suffixed captions
' they accept one by one. Two column lists depend on shared state: the portal user profile columns
' come from a lazily filled cache, and several site tabs vary with GB_IsWss.
Imports ARKSPSupport.modFunctions

Imports JalreNo

Partial Public Class clsInfo

    ''' <summary>
    ''' Resolves a source key and a tab caption to the table that holds that tab's data, e.g. "LIST"
    ''' with "Columns" gives "tblList_Columns". Both the key and the caption must match exactly.
    ''' When either is not listed, control falls out of both Select blocks, and the function, which
    ''' declares no return type, returns Nothing, so callers must check for that before using the
    ''' name.
    ''' </summary>
    Public Shared Function GetTableName(ByVal AStr_SrcRepKey As String, ByVal AStr_TabName As String, Optional ByVal ABln_IsArea As Boolean = False)
        ' Unlike the SITE and LIST branches below, the SSO, PORTAL and VIRTUALSERVER branches
        ' compare the caption unchanged, so a suffixed caption under those keys finds no table.
        Select Case AStr_SrcRepKey
            Case "SSO"
                Select Case AStr_TabName
                    Case "Single Sign-on Application Definitions"
                        Return "tblSSO_Application_Definitions"
                    Case "Single Sign-on Server Settings"
                        Return "tblSSO_Server_Settings"
                End Select
            Case "PORTAL"
                Select Case AStr_TabName
                    Case "Portal Audience"
                        Return "tblPortal_Audience"
                    Case "Portal Search Scopes"
                        Return "tblPortal_Search_Scopes"
                    Case "Portal Keywords"
                        Return "tblPortal_Keywords"
                    Case "Portal Users"
                        Return "tblPortal_Portal_Users"
                    Case "Portal User Profile"
                        Return "tblPortal_UsersProfile"
                    Case "Personal Sites"
                        Return "tblPortal_Personal_Sites"
                End Select

            Case "VIRTUALSERVER"
                Select Case AStr_TabName
                    Case "Virtual Server Summary"
                        Return "tblVirtualServer_Summary"
                    Case "Site Collection Summary"
                        Return "tblVirtualServer_Site_Summary"
                    Case "Virtual Server General Settings"
                        Return "tblVirtualServer_General"
                    Case "Virtual Server E-mail Settings"
                        Return "tblVirtualServer_E_Mail_Settings"
                    Case "Managed Paths"
                        Return "tblVirtualServer_Managed_Paths"
                    Case "Content Database"
                        Return "tblVirtualServer_Content_Database"
                    Case "Data Retrieval Settings"
                        Return "tblVirtualServer_Data_Retrieval"
                    Case "Disk Quota Limits and Usage"
                        Return "tblVirtualServer_Quota"
                    Case "Page Visits"
                        Return "tblVirtualServer_Page_Visits"
                    Case "Virtual Server User Rights"
                        Return "tblVirtualServer_User_Rights"
                End Select
            Case "SITE"
                ' SITE captions may arrive with a " (Site only)" suffix, and stripping it first
                ' lets both forms share one table: "Web Pages (Site only)" becomes "Web Pages" and
                ' maps to "tblSite_WebPages". Only that exact suffix is removed, so any other
                ' decoration still misses and yields Nothing.
                Select Case Replace(AStr_TabName, " (Site only)", "")
                    Case "Site Summary"
                        Return "tblSite_Summary"
                    Case "Site Settings"
                        ' Captions and table names do not follow one pattern: "Site Settings" maps
                        ' to tblSite_Configuration, and Page Hits and Site Visitors below map to
                        ' tblSiteUsage_ tables rather than tblSite_ ones.
                        Return "tblSite_Configuration"
                    Case "Site Hits Summary"
                        Return "tblSite_Hits_Summary"
                    Case "Page Hits"
                        Return "tblSiteUsage_Files"
                    Case "Site Visitors"
                        Return "tblSiteUsage_Users"
                    Case "Site Users"
                        Return "tblSite_Users"
                    Case "Site Groups"
                        Return "tblSite_Site_Groups"
                    Case "Cross-site Groups"
                        Return "tblSite_CrossSite_Groups"
                    Case "Alerts"
                        Return "tblSite_Alerts"
                    Case "Site Templates"
                        Return "tblSite_Template"
                    Case "Web Pages"
                        Return "tblSite_WebPages"
                    Case "Web Parts"
                        Return "tblSite_WebParts"
                End Select
            Case "LIST"
                ' The three Replace calls strip each scope suffix in turn, so "Version History
                ' (Library only)" and "Version History" both reach tblList_File_Versions. Every
                ' Replace runs whatever the caption, so a caption carrying more than one of these
                ' suffixes is also reduced to its bare name.
                Select Case Replace(Replace(Replace(AStr_TabName, " (Site only)", ""), " (Library only)", ""), " (Task only)", "")
                    Case "List Summary"
                        Return "tblList_Summary"
                    Case "List General Settings"
                        Return "tblList_General"
                    Case "Columns"
                        Return "tblList_Columns"
                    Case "Views"
                        Return "tblList_Views"
                    Case "List Users"
                        Return "tblList_Users"
                    Case "List Templates"
                        Return "tblList_Template"
                    Case "Top List Size"
                        Return "tblList_Top_Size"
                    Case "Top List Items"
                        Return "tblList_Top_Items"
                    Case "Date Last Modified"
                        Return "tblList_Modified_Dates"
                    Case "Newly Added Items"
                        Return "tblList_New_Items"
                    Case "Last Deleted Items"
                        Return "tblList_Deleted_Items"
                    Case "List Visits"
                        Return "tblList_Accessed_Items"
                    Case "List Hits Summary"
                        Return "tblList_Hits_Summary"
                    Case "Last Modified Items"
                        Return "tblList_Modified_Items"
                    Case "File Types"
                        Return "tblList_File_Types"
                    Case "All Folder Items"
                        Return "tblList_All_Folder_Items"
                    Case "Version History"
                        Return "tblList_File_Versions"
                    Case "Stale Lists"
                        Return "tblList_Stale_Lists"
                    Case "Unused Lists"
                        Return "tblList_Unused_Lists"
                End Select
        End Select
    End Function


    ''' <summary>
    ''' Returns the tab's column captions as one pipe-separated string, e.g. "State|Host Name|Port
    ''' Number|Version|Content Database" for Virtual Server Summary, which splits on "|" into five
    ''' columns. An unmatched report or tab leaves the Select blocks without a Return, so the result
    ''' is Nothing rather than an empty string. AStr_GlobalDBPath is used only when forwarding to
    ''' GetCustomFields.
    ''' </summary>
    Public Shared Function GetFields(ByVal AObj_Global As clsGlobal, ByVal AStr_ReportName As String, ByVal ABln_IsCustom As Boolean, ByVal AStr_TabName As String, ByVal AStr_GlobalDBPath As String) As String
        ' Custom reports are checked before any built-in name. A custom report named like a
        ' built-in one, such as "Site", therefore still gets its own fields from GetCustomFields.
        If ABln_IsCustom Then
            Return GetCustomFields(AObj_Global, AStr_ReportName, AStr_TabName, AStr_GlobalDBPath)
        End If

        ' Each report matches both its display name and its upper-case source key, so a caller may
        ' pass either "Virtual Server" or "VIRTUALSERVER". The other lookups in this class accept
        ' only the key.
        Select Case AStr_ReportName
            Case "Single Sign-On", "SSO"
                Select Case AStr_TabName
                    Case "Single Sign-on Application Definitions"
                        Return "Application Name|Display Name|Account Type|Contact E-mail|Field1|Mask Field1|Field2|Mask Field2|Field3|Mask Field3|Field4|Mask Field4|Field5|Mask Field5"
                    Case "Single Sign-on Server Settings"
                        Return "Server|Database Name|Ticket Time out (in min)|Delete Audit Log Records Older Than (in days)|SQL Server|Secret Server|Single Sign-On - Account Name|Enterprise Application Definition - Account Name"
                End Select
            Case "Portal", "PORTAL"
                Select Case AStr_TabName
                    Case "Portal Audience"
                        Return "Portal URL|Portal Name|Audience Name|Audience Site|Audience Description|Membership|Last Compilation|Last Compilation Status|Last Rule Update"
                    Case "Portal Search Scopes"
                        Return "Portal URL|Portal Name|Scope Name|Topics and Areas|Content Source Groups|Default"
                    Case "Portal Keywords"
                        Return "Portal URL|Portal Name|Keyword|Keyword Description|Synonyms|Best Bet Title|Best Bet Description|Web Address|Created By|Status"
                    Case "Portal Users"
                        Return "Portal URL|Portal Name|Login Name|Type"
                    Case "Portal User Profile"
                        ' The profile columns are not fixed. MUserProfileFields serves as a shared
                        ' cache that LoadUserProfileFields fills from AObj_Global on first use,
                        ' and later calls return the cached value without reloading while it is
                        ' non-empty. If loading leaves it empty, each call tries again.
                        If MUserProfileFields = "" Then
                            LoadUserProfileFields(AObj_Global)
                        End If
                        Return MUserProfileFields
                    Case "Personal Sites"
                        Return "Portal URL|Portal Name|Personal Site Name|Personal Site URL|Number of Users|Owner|Quota (in MB)"
                End Select
            Case "Virtual Server", "VIRTUALSERVER"
                Select Case AStr_TabName
                    Case "Virtual Server Summary"
                        Return "State|Host Name|Port Number|Version|Content Database"
                    Case "Site Collection Summary"
                        Return "State|Site URL|Primary Owner Name|Primary Owner Display Name|Primary Owner E-mail|Secondary Owner Name|Secondary Owner Display Name|Secondary Owner E-mail|Time Zone|Sub Webs|Site Groups|Alerts|Inherits Security"
                    Case "Virtual Server General Settings"
                        Return "State|Site URL|Default Time Zone|Default Quota Template|Maximum Upload size (MB)|Maximum Alerts|Alerts Enabled|Security Validation|Security Validation Time-out (mins)|Job Usage Analysis|Event Handlers Enabled"
                    Case "Virtual Server E-mail Settings"
                        Return "State|Site URL|E-Mail Inserts Enabled|Public Folder URL|Check for new e-mail|Outbound SMTP Server|From Address|Reply to Address"
                    Case "Managed Paths"
                        Return "State|Site URL|Included Path|Excluded Path"
                    Case "Content Database"
                        Return "State|Site URL|Database Server|Database Name|Database Status|Current Number of Sites|Site Level Warning|Maximum Number of Sites"
                    Case "Data Retrieval Settings"
                        Return "State|Site URL|Data Retrieval Services|Services Enabled|Limit Response Size (KB)|Update Support Enabled|Data Source Time-out (secs)"
                    Case "Disk Quota Limits and Usage"
                        Return "State|Site URL|Disk Used (in MB)|Disk Quota (in MB)|Disk Warning (in MB)"
                    Case "Page Visits"
                        Return "State|Site URL|Page URL|Page Hits|User|Client IP Address|Visited Date"
                    Case "Virtual Server User Rights"
                        Return "State|Site URL|User Rights"
                End Select
            Case "Site/Area", "Site", "SITE"
                Select Case AStr_TabName
                    Case "Site Summary"
                        Return "Web URL|Web Title|Author|Display Name|E-mail|Created On|Last Modified|Web Size (in MB)|Sub Webs|Number of Lists|Number of Alerts|Number of Users|Number of Site Groups"
                    Case "Site Settings"
                        Return "Web URL|Web Title|Time Zone|Description|Inherits Security|Theme|Template"
                    Case "Page Hits"
                        Return "Web URL|Web Title|File URL|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                    Case "Site Visitors"
                        Return "Web URL|Web Title|User|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                    Case "Site Hits Summary"
                        Return "Web URL|Web Title|Total Hits|Recent Month Hits|Recent Day|Recent Day Hits"
                    Case "Site Users"
                        ' GB_IsWss picks between two column sets. The non-WSS list adds Path and
                        ' Permissions, giving eight columns against six, so the column count of
                        ' this tab depends on the flag at the moment of the call.
                        If GB_IsWss = True Then
                            Return "Web URL|Web Title|User Name|Display Name|E-mail|Member Of"
                        Else
                            Return "Web URL|Path|Web Title|User Name|Display Name|E-mail|Member Of|Permissions"
                        End If
                    Case "Site Groups"
                        ' In the non-WSS list, Path comes after Web Title, whereas in Site Users
                        ' it comes right after Web URL, so Path's position differs between the two
                        ' tabs.
                        If GB_IsWss = True Then
                            Return "Web URL|Web Title|Site Group|Site Group Description|Rights|Members"
                        Else
                            Return "Web URL|Web Title|Path|Site Group|Site Group Description|Rights|Members"
                        End If
                    ' Here suffixed captions are listed beside the bare ones instead of being
                    ' stripped, as GetTableName does. Only tabs named in such pairs accept a
                    ' suffix; for example, "Site Users (Site only)" matches nothing and yields
                    ' Nothing.
                    Case "Cross-site Groups", "Cross-site Groups (Site only)"
                        Return "Web URL|Web Title|Cross-site Group|Description|Owner|Parent Web|Members"
                    Case "Alerts"
                        ' This test is the reverse of the two above: the False branch carries the
                        ' longer list of twelve columns, and the True branch has seven.
                        If GB_IsWss = False Then
                            Return "Web URL|Web Title|Alert Title|Alert URL|Alert State|Frequency|Type|Send Alerts About|Delivery Text|Conditional Text|User|E-mail"
                        Else
                            Return "Web URL|Web Title|Alert Title|User|Frequency|Type|Send Alerts About"
                        End If
                    Case "Site Templates"
                        Return "Web URL|Web Title|Site Template Title|Site Template Name|Description|Is Custom Template"
                    Case "Web Pages", "Web Pages (Site only)"
                        Return "Web URL|Web Title|Web Page Title|Web Page URL|Author|Created On|Last Modified|Page Size (in KB)|Total Size (in KB)|Web Part Title"
                    Case "Web Parts"
                        Return "Web URL|Web Title|Web Part Title|Web Part Name|Parent Folder|Author|Created On|Last Modified|Size (in KB)"
                End Select
            Case "List", "LIST"
                Select Case AStr_TabName
                    Case "List Summary"
                        Return "Web URL|Web Title|Base Template|List Name|Number of Columns|Last Modified Date|Last Deleted Date|Number of Users|Number of Folders|Number of Items|Size of the List (in MB)"
                    Case "List General Settings"
                        Return "Web URL|Web Title|Base Template|List Name|Description|Web Address|Document Template|Permission Inheritance|Generate Versions|Attachments Enabled|On Quick Launch Bar|Content Approval Required|Show user names in survey results|Allow Multiple Responses|Send e-Mail to person assigned to issue|Read Access|Edit Access"
                    Case "Columns"
                        Return "Web URL|Web Title|Base Template|List Name|Column Name|Type|Description|Required|Optional Values"
                    Case "Views"
                        Return "Web URL|Web Title|Base Template|List Name|View Name|View Type|Default"
                    ' Of the LIST tabs, only List Users, Last Deleted Items, File Types, All
                    ' Folder Items and Version History accept a suffixed caption in this function.
                    Case "List Users", "List Users (Site only)"
                        Return "Web URL|Web Title|Base Template|List Name|Permission(s)|Type|E-mail|Display Name|Rights"
                    Case "List Templates"
                        Return "Web URL|Web Title|List Template Title|List Template Name|List Template Type|Description|Is Custom Template"
                    Case "Top List Items"
                        Return "Web URL|Web Title|Base Template|List Name|Number of Items"
                    Case "Top List Size"
                        Return "Web URL|Web Title|Base Template|List Name|Size (in MB)"
                    Case "Date Last Modified"
                        Return "Web URL|Web Title|Base Template|List Name|Last Modified Date"
                    ' Unlike the list-level tabs, Newly Added Items, Last Modified Items, Last
                    ' Deleted Items, List Hits Summary, List Visits and Version History begin with
                    ' an item, list or document URL instead of Web URL and Web Title.
                    Case "Newly Added Items"
                        Return "Item URL|Size (in MB)|Created By|Created Date"
                    Case "Last Modified Items"
                        Return "Item URL|Version ID|Size (in MB)|Modified By|Modified Date"
                    Case "Last Deleted Items", "Last Deleted Items (Library only)"
                        Return "Deleted Date|Item URL|Deleted By"
                    Case "List Hits Summary"
                        Return "List URL|List Hits|Last Accessed Date"
                    Case "List Visits"
                        Return "Item URL|Total Visit Count|Accessed By|Visit Count|Accessed Date|Accessed Time"
                    Case "File Types (Library only)", "File Types"
                        Return "Web URL|Web Title|Base Template|List Name|File Type|Count"
                    Case "All Folder Items (Library only)", "All Folder Items"
                        Return "Web URL|Web Title|Base Template|List Name|Folder|Number of Items"
                    Case "Version History (Library only)", "Version History"
                        Return "Document URL|Number of Versions|Latest Version|Version ID|Created By|Created Date|Modified By|Modified Date|Size (in MB)"
                    Case "Stale Lists"
                        Return "Web URL|Web Title|Base Template|List Name|Created Date|Last Modified Date|Not used (in days)"
                    Case "Unused Lists"
                        Return "Web URL|Web Title|Base Template|List Name|Last Modified Date"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Returns a tab's default fields as a comma-separated list of bracketed names, e.g. "[Web
    ''' URL], [User Name]" for Site Users. The PORTAL, VIRTUALSERVER, SITE and LIST branches each
    ''' end in Case Else, so any caption under those keys, even one that names no tab, yields at
    ''' least one field.
    ''' </summary>
    Public Shared Function GetDefaultFields(ByVal AStr_SrcReportKey As String, ByVal AStr_TabName As String) As String
        ' Only the upper-case source keys match here. A display name such as "Site/Area", accepted
        ' by GetFields, falls through to the empty string.
        Select Case AStr_SrcReportKey
            Case "SSO"
                ' SSO has no fallback, so "Single Sign-on Server Settings" leaves the inner Select
                ' and ends at the final empty string.
                Select Case AStr_TabName
                    Case "Single Sign-on Application Definitions"
                        Return "[Application Name]"
                End Select
            Case "PORTAL"
                Select Case AStr_TabName
                    Case "Portal Users"
                        ' Unlike every other list in this function, these names are joined by a
                        ' bare comma with no following space.
                        Return "[Portal URL],[Login Name]"
                    Case Else
                        Return "[Portal URL]"
                End Select
            Case "VIRTUALSERVER"
                Select Case AStr_TabName
                    Case "Site Collection Summary", "Disk Quota Limits and Usage"
                        Return "[Virtual Server], [Site URL]"
                    Case "Page Visits"
                        ' Page Visits gets five fields, the most of any VIRTUALSERVER tab. Site
                        ' Collection Summary and Disk Quota Limits and Usage get two, and every
                        ' other tab gets "[Virtual Server]" alone.
                        Return "[Virtual Server], [Site URL], [Page URL], [User], [Visited Date]"
                    Case Else
                        Return "[Virtual Server]"
                End Select
            Case "SITE"
                Select Case AStr_TabName
                    Case "Site Users"
                        Return "[Web URL], [User Name]"
                    Case "Site Groups"
                        Return "[Web URL], [Site Group], [Members]"
                    Case "Site Visitors"
                        Return "[Web URL], [User]"
                    Case "Web Pages", "Web Pages (Site only)"
                        ' Only Web Pages is listed with its suffix. Other suffixed captions, such
                        ' as "Cross-site Groups (Site only)", reach Case Else, which is also where
                        ' their bare forms land, so both spellings get "[Web URL]".
                        Return "[Web URL], [Web Page Title], [Web Part Title]"
                    Case Else
                        Return "[Web URL]"
                End Select
            Case "LIST"
                Select Case AStr_TabName
                    Case "List Templates"
                        Return "[Web URL], [List Template Title]"
                    Case "Date Last Modified"
                        Return "[Web URL], [Base Template], [List Name], [Last Modified Date]"
                    Case "Newly Added Items"
                        Return "[Item URL], [Created By], [Created Date]"
                    Case "Last Modified Items"
                        Return "[Item URL], [Modified By], [Modified Date]"
                    Case "List Visits"
                        Return "[Item URL], [Accessed By], [Accessed Date]"
                    Case "List Hits Summary"
                        Return "[List URL]"
                    Case "Last Deleted Items", "Last Deleted Items (Library only)"
                        Return "[Deleted Date], [Deleted By]"
                    Case "Version History", "Version History (Library only)"
                        Return "[Document URL], [Created By], [Modified By]"
                    Case "Unused Lists"
                        Return "[Web URL], [Base Template], [List Name], [Last Modified Date]"
                    ' The fallback also catches suffixed captions such as "File Types (Library
                    ' only)" and "List Users (Site only)". Their bare forms land here too, so both
                    ' spellings get the same three fields.
                    Case Else
                        Return "[Web URL], [Base Template], [List Name]"
                End Select
        End Select
        ' Reached for an unknown key or for an SSO tab other than Application Definitions. Unlike
        ' GetFields, this function returns an empty string here rather than Nothing.
        Return ""
    End Function

    ''' <summary>
    ''' Returns a fixed bracketed list chosen by source key alone: every SITE tab gets "[Site]",
    ''' every LIST tab gets "[SiteName], [ListName]", and any other key, including a display name,
    ''' gets an empty string. AStr_TabName does not affect the result.
    ''' </summary>
    Public Shared Function GetExcludedFields(ByVal AStr_SrcReportKey As String, ByVal AStr_TabName As String) As String
        Select Case AStr_SrcReportKey
            Case "SITE"
                Return "[Site]"
            Case "LIST"
                Return "[SiteName], [ListName]"
        End Select
        Return ""
    End Function

End Class
