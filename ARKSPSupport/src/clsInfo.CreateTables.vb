' Builds an empty reporting schema through a late-bound connection object, with one routine each
' for the SSO, portal, virtual server, site and list areas. Each routine sends a run of CREATE
' TABLE statements in Access (Jet) SQL types such as Text(n), Memo, Date, Integer and Double
' through AObj_Cn.Execute. The only shared state read is the GB_IsWss flag imported from
' JalreNo.clsGlobal, which picks between column layouts for three site tables. Each routine traps
' errors with On Error and reports them through AObj_Global.Log_Error, giving Name, the routine's
' name, Err.Erl and the error number and text. A table that already exists makes its Execute fail,
' and that failure goes to the same handler.
Imports JalreNo.clsGlobal
Imports System.Data.SqlClient
Imports System.Data
Imports ARKSPParser

Partial Public Class clsInfo

#Region "Create Tables"

#Region "SSO tables"

    ''' <summary>
    ''' Creates the two SSO tables. The application table holds five FieldN columns, each followed
    ''' by a Text(10) Mask FieldN column. Server settings are stored as Properties/Values rows, with
    ''' Values as Memo so long settings fit.
    ''' </summary>
    Private Shared Sub CreateSSoTables(ByRef AObj_Global As JalreNo.clsGlobal, ByRef AObj_Cn As Object)
        ' The numeric labels 1 and 2 give Err.Erl a value. If statement 1 fails, for example
        ' because tblSSO_Application_Definitions already exists, the error is logged with Erl 1
        ' and statement 2 still runs.
        On Error GoTo Err_Handler
1:          AObj_Cn.Execute("Create table tblSSO_Application_Definitions ([Application name] Text(255), [Display Name] Text(255), [Account Type] Text(255), [Contact E-mail] Text(255), [Field1] Text(255), [Mask Field1] Text(10), [Field2] Text(255), [Mask Field2] Text(10), [Field3] Text(255), [Mask Field3] Text(10), [Field4] Text(255), [Mask Field4] Text(10), [Field5] Text(255), [Mask Field5] Text(10))")
2:          AObj_Cn.Execute("Create table tblSSO_Server_Settings         ([Properties] Text(255), [Values] Memo)")
        ' Leaves before the handler label. Without this line, a successful run would fall into
        ' Err_Handler and log an error that never happened.
        Exit Sub

Err_Handler:
        ' Err.Erl is the numeric label of the last labeled statement reached, here 1 or 2. The
        ' empty last argument adds no extra detail to the log entry.
        AObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Continues with the statement after the one that failed, so one failed CREATE TABLE does
        ' not stop the later tables from being created.
        Resume Next
    End Sub

#End Region

#Region "Portal Tables"
    ''' <summary>
    ''' Creates six portal tables, each starting with Portal URL and Portal Name.
    ''' tblPortal_UsersProfile is created with only those two columns.
    ''' </summary>
    Private Shared Sub CreatePortalTables(ByRef AObj_Global As JalreNo.clsGlobal, ByRef AObj_Cn As Object)
        On Error GoTo Err_Handler
1:          AObj_Cn.Execute("Create table tblPortal_Audience                       ([Portal URL] text(255),[Portal Name] text(255),[Audience Name] text(255),[Audience Site] text(255),[Audience Description] text(255),[Membership] text(255),[Last Compilation] Date,[Last Compilation Status] memo, [Last Rule Update] Date)")
2:          AObj_Cn.Execute("Create table tblPortal_Search_Scopes                  ([Portal URL] text(255),[Portal Name] text(255),[Scope Name] text(255),[Topics and Areas] text(255),[Content Source Groups] text(255),[Default] text(10))")
3:          AObj_Cn.Execute("Create table tblPortal_Keywords                       ([Portal URL] text(255),[Portal Name] text(255),[Keyword] text(255),[Keyword Description] memo,[Synonyms] memo,[Best Bet Title] text(255),[Best Bet Description] memo,[Web Address] memo,[Created By] text(255),[Status] text(20))")
4:          AObj_Cn.Execute("Create table tblPortal_Portal_Users                   ([Portal URL] text(255),[Portal Name] text(255),[Login Name] text(255),[Type] text(25))")
5:          AObj_Cn.Execute("Create table tblPortal_UsersProfile                   ([Portal URL] text(255),[Portal Name] text(255))")
6:          AObj_Cn.Execute("Create table tblPortal_Personal_Sites                 ([Portal URL] text(255),[Portal Name] text(255),[Personal Site Name] text(255),[Personal Site URL] text(255),[Number of Users] Integer,[Owner] text(255),[Quota (in MB)] Number)")

        Exit Sub
Err_Handler:
        AObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Uses the same recovery as the SSO routine: an error in statement 3 is logged with Erl 3,
        ' and statement 4 still runs.
        Resume Next
    End Sub
#End Region

#Region "Virtual Server Tables"
    ''' <summary>
    ''' Creates the virtual-server tables. Every table begins with Virtual Server and State, and all
    ''' except tblVirtualServer_Summary then hold Site URL as Memo, so URLs longer than 255
    ''' characters fit.
    ''' </summary>
    Private Shared Sub CreateVirtualServerTables(ByRef AObj_Global As JalreNo.clsGlobal, ByRef AObj_Cn As Object)
        On Error GoTo Err_Handler

1:          AObj_Cn.Execute("Create table tblVirtualServer_Summary             ([Virtual Server] Text(255), [State] Text(25), [Host Name]                Text(255),  [Port Number]               Integer,    [Version]                    Text(255),     [Content Database]           Text(255))")
2:          AObj_Cn.Execute("Create table tblVirtualServer_Site_Summary        ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Primary Owner Name]                     Text(255), [Primary Owner Display Name]                     Text(255), [Primary Owner E-mail]                     Text(255),[Secondary Owner Name]                     Text(255), [Secondary Owner Display Name]                     Text(255), [Secondary Owner E-mail]                     Text(255),  [Time Zone]                  Text(255),     [Sub Webs]                   Integer,   [Site Groups]                Integer,       [Alerts]                         Integer, [Inherits Security]          Text(10))")
3:          AObj_Cn.Execute("Create table tblVirtualServer_General             ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Default Time Zone]         Text(255),  [Default Quota Template]     Text(255),     [Maximum Upload size (MB)]   Number, [Alerts Enabled]             Text(10), [Maximum Alerts]                 Integer, [Security Validation]        Text(10), [Security Validation Time-out (mins)] Number, [Job Usage Analysis] Text(255), [Event Handlers Enabled] Text(10))")
7:          AObj_Cn.Execute("Create table tblVirtualServer_E_Mail_Settings     ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [E-mail Inserts Enabled]    Text(10),   [Public Folder URL]          Text(255),     [Check for new e-mail]       Text(255), [Outbound SMTP server]       Text(255), [From Address]                   Text(255), [Reply to Address]           Text(255))")
8:          AObj_Cn.Execute("Create table tblVirtualServer_Managed_Paths       ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Included Path]             Text(255),  [Excluded Path]              Text(255))")
9:          AObj_Cn.Execute("Create table tblVirtualServer_Content_Database    ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Database Server]           Text(255),  [Database Name]              Text(255),     [Database Status]            Text(255), [Current Number of Sites]    Integer, [Site Level Warning]             Number, [Maximum Number of Sites]    Integer)")
10:         AObj_Cn.Execute("Create table tblVirtualServer_Data_Retrieval      ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Data Retrieval Services]   Memo,       [Services Enabled]           Text(10),      [Limit Response Size (KB)]   Number, [Update Support Enabled]     Text(10), [Data Source Time-out (secs)]    Integer)")
11:         AObj_Cn.Execute("Create table tblVirtualServer_Quota               ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Disk Used (in MB)]         Number,     [Disk Quota (in MB)]         Number,        [Disk Warning (in MB)]       Number)")
12:         AObj_Cn.Execute("Create table tblVirtualServer_Page_Visits         ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [Page URL] Memo,  [Page Hits]  Number, [User] Text(255), [Client IP Address] Text(255), [Visited Date] Date)")
13:         AObj_Cn.Execute("Create table tblVirtualServer_User_Rights         ([Virtual Server] Text(255), [State] Text(25), [Site URL]                 Memo,  [User Rights]               Memo)")
        ' The labels run 1, 2, 3 and then 7 to 13, skipping 4 to 6. A logged Erl of 7 therefore
        ' means the e-mail settings table, which is the fourth statement.
        Exit Sub
Err_Handler:
        AObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resumes at the next CREATE TABLE. For example, a failure on tblVirtualServer_Quota is
        ' logged with Erl 11, and tblVirtualServer_Page_Visits is still attempted.
        Resume Next
    End Sub
#End Region

#Region "Site Area Tables"
    ''' <summary>
    ''' Creates the per-site tables. GB_IsWss decides which layout tblSite_Alerts, tblSite_Users and
    ''' tblSite_Site_Groups get, and the False layouts add columns such as Path, Permissions, Alert
    ''' URL and Alert State. Both branches use the same table name, so each table is created exactly
    ''' once whichever branch runs.
    ''' </summary>
    Private Shared Sub CreateSiteAreaTables(ByRef AObj_Global As JalreNo.clsGlobal, ByRef AObj_Cn As Object)
        On Error GoTo Err_Handler
        ' The With block binds AObj_Cn once, so every .Execute below goes to the same late-bound
        ' connection.
        With AObj_Cn
1:              .Execute("Create table tblSiteStatus                    ([Web URL] Text(255),[Web Title] Memo, Tabname text(255))")
2:              .Execute("Create table tblSite_Summary                  ([Web URL] Text(255),[Web Title] Memo, [Site] Memo,  [Author]        Text(255), [Display Name]       Text(255),       [E-mail] Text(255), [Created On] Date, [Last Modified] Date, [Web Size (in MB)] Integer, [Sub Webs]          Integer,  [Number of Lists]   Integer,  [Number of Alerts]  Integer, [Number of Users] Integer, [Number of Site Groups] Integer)")
3:              .Execute("Create table tblSite_Configuration            ([Web URL] Text(255),[Web Title] Memo, [Site] Memo,  [Time Zone]        Text(255), [Description]       Memo,       [Inherits Security] Text(10), [Theme] text(255), [Template] text(255))")
            ' When GB_IsWss is True, alerts get the eight-column layout. Otherwise they get the
            ' thirteen-column one, which adds Alert URL, Alert State, Delivery text, Conditional
            ' text and E-mail.
            If GB_IsWss Then
5:                  .Execute("Create table tblSite_Alerts                   ([Web URL] Text(255),[Web Title] Memo, [Site] Memo,  [Alert Title]      Text(255), [User]              Text(255),  [Frequency]         Text(255),  [Type]              Text(255), [Send Alerts About] Text(255))")
            Else
6:                  .Execute("Create table tblSite_Alerts                   ([Web URL] Text(255),[Web Title] Memo, [Site] Memo, [Alert Title]      Text(255), [Alert URL]         Memo,       [Alert State]       Text(30),   [Frequency]       Text(255),[Type]              Text(255), [Send Alerts About]              Text(255), [Delivery text] Text(255), [Conditional text] Text(255), [User]       Text(255),   [E-mail] Text(255))")
            End If
            ' The True branch has no numeric label. A failure there is logged with the Erl of the
            ' last label reached, which on this path is 5.
            If GB_IsWss Then
                .Execute("Create table tblSite_Users                ([Web URL] Text(255),[Web Title] Memo, [Site] Memo,  [User Name]        Text(255), [Display Name]      Text(255),  [E-mail]            Text(255),  [Member Of]             Memo)")
            Else
8:                  .Execute("Create table tblSite_Users                ([Web URL] Text(255),[Web Title] Memo, [Path] Memo,  [Site] Memo,  [User Name]        Text(255), [Display Name]      Text(255),  [E-mail]            Text(255), [Permissions]       Memo,  [Member Of]             Memo)")
            End If

            ' This test is written the other way round from the two checks above. The Path column
            ' still goes with the False case, as it does for tblSite_Users.
            If Not GB_IsWss Then
10:                 .Execute("Create table tblSite_Site_Groups              ([Web URL] Text(255),[Web Title] Memo, [Path] Memo,  [Site] Memo,  [Site Group]       Text(255), [Site Group Description]       Memo,       [Members]           Memo,       [Rights]            Memo)")
            Else
                .Execute("Create table tblSite_Site_Groups              ([Web URL] Text(255),[Web Title] Memo,   [Site] Memo,  [Site Group]       Text(255), [Site Group Description]       Memo,       [Members]           Memo,       [Rights]            Memo)")
            End If

            ' None of the remaining statements has a label. Their failures are logged with Erl 10
            ' when GB_IsWss is False and Erl 5 when it is True.
            .Execute("Create table tblSite_CrossSite_Groups         ([Web URL] Text(255),[Web Title] Memo, [Site] Memo,  [Cross-site Group] Text(255), [Description]       Memo,       [Owner]             Memo,       [Parent Web]        Memo,      [Members]        Memo)")
            ' These usage tables store hit counts as Double and put Site first, ahead of Web URL,
            ' unlike the tables created above.
            .Execute("Create Table tblSiteUsage_Files               ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [File URL] Memo,   [Total Hits]     Double, [Recent Month Hits]    Double,   [Recent Day]   Date,     [Recent Day Hits]   Double)")
            .Execute("Create Table tblSiteUsage_Users               ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [User]     Text(255),   [Total Hits]     Double, [Recent Month Hits]    Double,   [Recent Day]   Date,     [Recent Day Hits]   Double)")
            ' tblSite_TempUsage has the same hit columns as tblSite_Hits_Summary, but it has no
            ' Site column and declares Web URL as Text(255) rather than Memo.
            .Execute("Create table tblSite_TempUsage                ([Web URL] Text(255),[Web Title] Memo, [Total Hits]  Double, [Recent Month Hits] Double, [Recent Day] Date, [Recent Day Hits] Double)")
            .Execute("Create Table tblSite_Hits_Summary             ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [Total Hits]     Double, [Recent Month Hits]    Double,   [Recent Day]   Date,     [Recent Day Hits]   Double)")
            ' Web pages record both Page Size and Total Size in KB, plus a Web Part Title. Web
            ' parts below record their own Size (in KB) and Parent Folder.
            .Execute("Create Table tblSite_WebPages                 ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [Web Page Title] Memo, [Web Page URL] Memo,  [Author]               Text(255), [Created On] Date, [Last Modified] Date, [Page Size (in KB)] Number, [Total Size (in KB)] Number, [Web Part Title] Memo)")
            .Execute("Create Table tblSite_WebParts                 ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [Web Part Title] Memo,[Web Part Name] Memo,  [Parent Folder]        Memo,      [Author]     Text(255), [Created On] Date, [Last Modified] Date, [Size (in KB)] Number)")
            .Execute("Create table tblSite_Template                 ([Site] Memo, [Web URL]   Memo,      [Web Title]    Memo,     [Site Template Title]       Text(255),  [Site Template Name]         Text(255),     [Description]                     Memo,          [Is Custom Template]                      Text(10))")
        End With
        Exit Sub
Err_Handler:
        AObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region

#Region "List Tables"
    ''' <summary>
    ''' Creates the list tables. Most begin with SiteName, ListName, Web URL, Web Title, Base
    ''' Template and List Name. The item-level tables (new, modified, deleted and accessed items,
    ''' hits summary and file versions) keep only SiteName and ListName, then an item, list or
    ''' document URL.
    ''' </summary>
    Private Shared Sub CreateListTables(ByRef AObj_Global As JalreNo.clsGlobal, ByRef AObj_Cn As Object)
        ' This handler has no Resume Next. After Log_Error, control reaches End Sub, so the first
        ' failing CREATE TABLE ends the routine and the tables after it are not created.
        On Error GoTo Err_Handler
1:          AObj_Cn.Execute("Create table tblList_Summary                  (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Number of Folders] Number, [Number of Items] Number, [Size of the List (in MB)] Number, [Number of Users] Number, [Number of Columns] Number, [Last Modified Date] Date, [Last Deleted Date] Date)")
2:          AObj_Cn.Execute("Create table tblList_General                  (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Description] Memo, [Web Address] Memo, [Document Template] Memo, [Permission Inheritance] Text(10), [Generate Versions] Text(10), [Attachments Enabled] Text(10), [On Quick Launch Bar] Text(10), [Content Approval Required] Text(10), [Show user names in survey results] Text(10), [Allow multiple responses] Text(10), [Send e-mail to person assigned to issue] Text(10), [Read Access] Text(100), [Edit Access] Text(100))")
3:          AObj_Cn.Execute("Create table tblList_Columns                  (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Column Name]           Text(255),  [Type]                  Text(255), [Description] Memo, [Required] Text(10), [Optional Values] Memo)")
4:          AObj_Cn.Execute("Create table tblList_Views                    (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [View Name]      Text(255),  [View Type]             Text(255), [Default] Text(10))")
        ' This statement and the unlabeled ones after it, up to tblList_File_Types, report Erl 4
        ' because that is the last label passed. tblList_Template replaces Base Template and List
        ' Name with template title, name and type.
        AObj_Cn.Execute("Create table tblList_Template                 (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [List Template Title] Text(255), [List Template Name]         Text(255),     [List Template Type]         Text(255), [Description]                     Memo,          [Is Custom Template]                      Text(10))")
        ' Top Items and Top Size each repeat the six leading list columns and add one measure:
        ' Number of Items or Size (in MB).
        AObj_Cn.Execute("Create table tblList_Top_Items                (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Number of Items] Number)")
        AObj_Cn.Execute("Create table tblList_Top_Size                 (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Size (in MB)] Number)")
        AObj_Cn.Execute("Create table tblList_Modified_Dates           (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Last Modified Date] Date)")
        AObj_Cn.Execute("Create table tblList_New_Items                (SiteName Memo, ListName Memo, [Item URL] Memo, [Size (in MB)] Number, [Created By] Text(255), [Created Date] Date)")
        ' Modified items add a Version ID to the new-item shape. Deleted items put Deleted Date
        ' before Item URL.
        AObj_Cn.Execute("Create table tblList_Modified_Items           (SiteName Memo, ListName Memo, [Item URL] Memo, [Version ID]   Number, [Size (in MB)] Number, [Modified By] Text(255), [Modified Date] Date)")
        AObj_Cn.Execute("Create table tblList_Deleted_Items            (SiteName Memo, ListName Memo, [Deleted Date] Date, [Item URL] Memo, [Deleted By] Text(255))")
        ' Accessed Date and Accessed Time are declared Text(255), not Date. Each key column (item,
        ' user, date) has its own Double hit count beside it.
        AObj_Cn.Execute("Create table tblList_Accessed_Items           (SiteName Memo, ListName Memo, [Item URL] Memo, [Item Hits] Double, [Accessed By] Text(255), [User Hits] Double, [Accessed Date] Text(255), [Date Hits] Double, [Accessed Time] Text(255))")
        AObj_Cn.Execute("Create table tblList_Hits_Summary             (SiteName Memo, ListName Memo, [List URL] Memo, [List Hits] Double, [Last Accessed Date] String)")
5:          AObj_Cn.Execute("Create table tblList_File_Types               (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [File Type]          Text(10),   [Count]                 Integer)")
6:          AObj_Cn.Execute("Create table tblList_All_Folder_Items         (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Folder]             Memo,       [Number of items]       Integer)")
8:          AObj_Cn.Execute("Create table tblList_File_Versions            (SiteName Memo, ListName Memo, [Document URL]   Memo,       [Number of Versions]    Integer,       [Latest Version]       Integer, [Version ID] Number, [Created By] Text(255), [Created Date] Date, [Modified By] Text(255), [Modified Date] Date, [Size (in MB)] Number)")
9:          AObj_Cn.Execute("Create table tblList_Users                    (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Permission(s)]      Text(255),  [Type]                  Text(25),  [E-mail]                Text(255), [Display Name] Text(255), [Rights] Memo)")
        ' Stale lists keep the created and last-modified dates plus a count of days not used.
        ' Unused lists keep only the last-modified date.
        AObj_Cn.Execute("Create table tblList_Stale_Lists              (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Created Date]       Date,       [Last Modified Date]    Date,      [Not Used (in days)]    Number)")
        AObj_Cn.Execute("Create table tblList_Unused_Lists             (SiteName Memo, ListName Memo, [Web URL]  Memo, [Web Title] Text(255), [Base Template] Text(255), [List Name] Memo, [Last Modified Date] Date)")

        Exit Sub

Err_Handler:
        ' Logs the error and then falls through to End Sub. For example, an error creating
        ' tblList_Unused_Lists is logged with Erl 9, the last label passed.
        AObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")

    End Sub
#End Region

#End Region

End Class
