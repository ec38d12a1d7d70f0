' Collects SharePoint portal inventory for one report tab and appends it as rows to a local
' database table through a connection and recordset that all loaders share. A caller constructs
' the class, calls SetTabName, then calls GetDetails. Interactive runs go through the status
' updater's ProcessStart handler, while scheduled runs call CollectPortalInformation directly and
' report through SetStatus. CollectPortalInformation opens an empty recordset on the tab's table
' and walks the virtual servers that pass its state, configuration and SPS-template checks. For
' each one it sets the portal context and dispatches on the tab name to one loader, which writes
' into that recordset. The loaders test processCancelRequest, set by the ProcessCancel handler,
' and mostly log errors and resume at the next statement.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.UserProfiles
Imports Microsoft.SharePoint.Portal.Audience
Imports Microsoft.SharePoint.Portal.Security
Imports Microsoft.SharePoint.Portal.Search.ObjectModel
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports Pelvera.SharePoint.Browsing

Public Class Portal
    ''' <summary>
    ''' Module name handed to Log_Error, so that logged errors identify this class.
    ''' </summary>
    Private Const Name As String = "Support.clsPortal"
    ''' <summary>
    ''' Report key passed to clsInfo together with the tab name, to resolve the target table and to
    ''' check site permissions.
    ''' </summary>
    Private Const MCStr_RepName As String = "PORTAL"

    ''' <summary>
    ''' Portal context for the virtual server currently being walked. CollectPortalInformation sets
    ''' it before dispatch, and AddAudiance, AddSearchScopes and AddKeyWords read it, so those
    ''' cannot run before it is assigned.
    ''' </summary>
    Private MObj_Context As PortalContext
    Private MObj_Global As JalreNo.clsGlobal
    Private MStr_DBPath As String
    Private MStr_TabName As String
    Private MStr_TableName As String
    ''' <summary>
    ''' True for scheduled runs: progress goes to SetStatus, tables are not cleared, and collection
    ''' is skipped if the table already holds rows. False for interactive runs driven by
    ''' processStatusUpdater.
    ''' </summary>
    Private MBlnScheduleReportType As Boolean

    ''' <summary>
    ''' Interactive progress and cancel channel; its ProcessStart and ProcessCancel events are
    ''' handled below.
    ''' </summary>
    Private WithEvents processStatusUpdater As SPProcessStatusUpdater = New SPProcessStatusUpdater(True)
    ''' <summary>
    ''' Set by the cancel handler and not cleared anywhere in this class. The enumeration loops test
    ''' it and exit, so a cancelled instance also stops early on later calls.
    ''' </summary>
    Private processCancelRequest As Boolean

    ''' <summary>
    ''' Status object given to SetStatus on scheduled runs; the constructor leaves it Nothing, so
    ''' the caller assigns it.
    ''' </summary>
    Public PObj_Status

    ''' <summary>
    ''' Connection and append-only recordset that CollectPortalInformation opens and every loader
    ''' writes into. They are only open while that method runs.
    ''' </summary>
    Private MObj_Cn, MObj_Rs

    ''' <summary>
    ''' Accumulator passed to clsInfo.IsValidWeb while walking webs. It is reset at the start of
    ''' each collection and exposed through InvalidWebs.
    ''' </summary>
    Private GStr_InvalidWebs As String
    ''' <summary>
    ''' Comma-terminated list of virtual server descriptions, such as 'Portal A,Portal B,'. A server
    ''' is added on the Portal Users tab when clsInfo.HasSitePermission returns a non-empty result
    ''' for it.
    ''' </summary>
    Private GStr_PermError As String

    ''' <summary>
    ''' Stores the run mode, the shared helper and the database path. SetTabName must still be
    ''' called before GetDetails, because the tab and table names are empty until then.
    ''' </summary>
    Friend Sub New(ByVal ABlnScheduleReportType As Boolean, ByRef AObj_Global As JalreNo.clsGlobal, ByVal AStr_DBPath As String)
        MObj_Global = AObj_Global
        MStr_DBPath = AStr_DBPath
        MBlnScheduleReportType = ABlnScheduleReportType
        PObj_Status = Nothing
    End Sub

    ''' <summary>
    ''' Records the tab that selects which loader runs and resolves its table through clsInfo. The
    ''' scheduled-run emptiness check uses the resolved name.
    ''' </summary>
    Public Sub SetTabName(ByVal AStr_TabName As String)
        MStr_TabName = AStr_TabName
        MStr_TableName = clsInfo.GetTableName(MCStr_RepName, AStr_TabName, False)
    End Sub

    ''' <summary>
    ''' Interactive runs enable cancelling and start the process through the updater, whose
    ''' ProcessStart handler performs the collection. Scheduled runs collect synchronously within
    ''' this call.
    ''' </summary>
    Public Sub GetDetails()
        If MBlnScheduleReportType = False Then
            processStatusUpdater.CanCancel = True
            processStatusUpdater.StartProcess(Nothing, "", Nothing)
        Else
            CollectPortalInformation()
        End If
    End Sub

    ''' <summary>
    ''' Bridges the updater's start event to the collection routine for interactive runs.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        CollectPortalInformation()
    End Sub

    Private Sub CollectPortalInformation()
        ' Any error is logged with the numeric label that Err.Erl reports, and execution resumes
        ' at the next statement, so a failure on one server does not stop the walk.
        On Error GoTo Err_Renamed

        If MBlnScheduleReportType = False Then
            processStatusUpdater.OnProcessStatusUpdate("Collecting details...")
        Else
            SetStatus(PObj_Status, "Collecting details")
        End If
        Dim LStr_TableName As String
        LStr_TableName = clsInfo.GetTableName(MCStr_RepName, MStr_TabName, False)
        Dim LInt_Cnt As Integer
        ' Interactive runs wipe all report tables first. Scheduled runs keep existing data and
        ' return early when the tab's table already has rows, so a scheduled run fills each tab at
        ' most once.
        If MBlnScheduleReportType = False Then
            clsInfo.ClearAllTables(MObj_Global, MStr_DBPath)
        ElseIf MObj_Global.HasData("Select * From " & MStr_TableName, MStr_DBPath) Then
            Exit Sub
        End If
        Dim LObj_SPGlobalAdmin As New SPGlobalAdmin
        Dim LObj_SPVirtualServers As SPVirtualServerCollection
        LObj_SPVirtualServers = LObj_SPGlobalAdmin.VirtualServers
        Dim LStr_URL As String
        Dim LInt_ServerNumber, LInt_ServerList As Integer

        ' The user-profile table is rebuilt with just the two key columns, and LoadUserProfile
        ' later adds a Memo column per profile property. If the table does not exist the drop
        ' fails, the error is logged and resumed, and the create still runs.
        If MStr_TabName = "Portal User Profile" Then
            Dim LObj_DB
            LObj_DB = MObj_Global.OpenConnection(MStr_DBPath)
            If LObj_DB Is Nothing Then Exit Sub
            LObj_DB.Execute("Drop table tblPortal_UsersProfile")
            LObj_DB.Execute("Create table tblPortal_UsersProfile([Portal Name] text(255),[Portal URL] text(255))")
            LObj_DB.Close()
            LObj_DB = Nothing
        End If

        Dim LStr_VirtualServerDesc As String

        LInt_ServerNumber = 0
        LInt_ServerList = LObj_SPVirtualServers.Count

1:
        MObj_Cn = MObj_Global.OpenConnection(MStr_DBPath)
        If MObj_Cn Is Nothing Then Exit Sub
2:
        ' The 1=2 condition matches no rows, giving an empty recordset over the table's columns
        ' that the loaders only append to. Unless it comes back in ADO's open state (1), the
        ' method closes the connection and gives up.
        MObj_Rs = MObj_Global.OpenQuery("select * from " & LStr_TableName & " Where 1=2", MObj_Cn)
        If MObj_Rs Is Nothing Then
            MObj_Cn.Close()
            Exit Sub
        End If
        If MObj_Rs.State <> 1 Then
            MObj_Cn.Close()
            Exit Sub
        End If

        Dim LObj_SPWeb As SPWeb
        GStr_InvalidWebs = ""
        GStr_PermError = ""

        ' Each pass handles one virtual server; LInt_ServerNumber indexes the collection directly.
        For LInt_ServerNumber = 0 To LObj_SPVirtualServers.Count - 1

            If processCancelRequest = True Then
                Exit For
            End If

3:
            ' Skips servers whose state text is NeedExtend or NotAdministrable, and those clsInfo
            ' does not find in the configuration database. The state is compared by its enum name,
            ' not its numeric value.
            If LObj_SPVirtualServers.Item(LInt_ServerNumber).State.ToString <> "NeedExtend" And _
                    LObj_SPVirtualServers.Item(LInt_ServerNumber).State.ToString <> "NotAdministrable" And _
                    clsInfo.IsVirtualServerInConfigDb(MObj_Global, LObj_SPVirtualServers.Item(LInt_ServerNumber)) Then

                LStr_URL = LObj_SPVirtualServers.Item(LInt_ServerNumber).Url.ToString
                LStr_VirtualServerDesc = LObj_SPVirtualServers.Item(LInt_ServerNumber).Description
4:
                Dim LObj_SPSite As SPSite
                LObj_SPSite = New SPSite(LStr_URL)
                Dim LObj_SPTopLevelweb As SPWeb
                LObj_SPTopLevelweb = LObj_SPSite.OpenWeb()
                If LObj_SPTopLevelweb Is Nothing Then Exit Sub

5:
                ' Only top-level webs using the SPS template are treated as portals. Other servers
                ' are opened, closed and counted for progress without loading data.
                If LObj_SPTopLevelweb.WebTemplate.ToUpper = "SPS" Then
6:
                    ' Sets the shared portal context for this server before any loader that
                    ' depends on it runs.
                    MObj_Context = clsInfo.GetCntxt(MObj_Global, LObj_SPVirtualServers.Item(LInt_ServerNumber).Url.ToString)

7:
                    Select Case MStr_TabName
                        Case "Portal Audience"
9:
                            AddAudiance(LStr_VirtualServerDesc, LStr_URL)
                        Case "Portal Search Scopes"
                            AddSearchScopes(LStr_VirtualServerDesc, LStr_URL)
                        Case "Portal Keywords"
                            AddKeyWords(LStr_VirtualServerDesc, LStr_URL)
                        Case "Portal Users"
                            ' A permission problem is recorded against this server, but its users
                            ' are still enumerated.
                            If clsInfo.HasSitePermission(MObj_Global, MCStr_RepName, MStr_TabName, LObj_SPTopLevelweb) <> "" Then
                                GStr_PermError = GStr_PermError & LObj_SPVirtualServers.Item(LInt_ServerNumber).Description & ","
                            End If
                            EnumTopLevelSites(LObj_SPVirtualServers.Item(LInt_ServerNumber), LStr_URL)
                        Case "Portal User Profile"
                            LoadUserProfile(LStr_URL, LStr_VirtualServerDesc)
                        Case "Personal Sites"
                            LoadPersonalSites(LStr_URL, LStr_VirtualServerDesc)
                    End Select
                End If

                ' Closes the web and site opened for this server before moving on.
                LObj_SPTopLevelweb.Close()
                LObj_SPTopLevelweb = Nothing
                LObj_SPSite.Close()

                If MBlnScheduleReportType = False Then
                    LInt_Cnt = LInt_Cnt + 1
                    ' The percentage counts processed servers against the total. With four
                    ' servers, the first one processed gives CInt(1 / 4 * 100) = 25.
                    processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & " information for '" & LStr_URL & "'", CInt((LInt_Cnt / LInt_ServerList) * 100))
                Else
                    SetStatus(PObj_Status, "Retrieving " & MStr_TabName & " information for '" & LStr_URL & "'")
                End If
            End If
            ' Cleared so a skipped server does not carry over the previous URL or description.
            LStr_URL = ""
            LStr_VirtualServerDesc = ""
10:
        Next
        ' Releases the shared recordset and connection; after this point the loaders have nothing
        ' to write into.
        MObj_Rs.Close()
        MObj_Rs = Nothing
        MObj_Cn.Close()
        MObj_Cn = Nothing
        LObj_SPVirtualServers = Nothing
        LObj_SPGlobalAdmin = Nothing
        GC.Collect()
        Exit Sub
' Logs through Log_Error with the method name and label; Resume Next then continues with the
' statement after the one that failed.
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Flags the cancel for every loop that checks it, disables further cancel requests and leaves
    ''' e.Cancel False.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        processCancelRequest = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Returns the permission-error list built during the last collection.
    ''' </summary>
    Public ReadOnly Property PermErrors()
        Get
            Return GStr_PermError
        End Get
    End Property

    ''' <summary>
    ''' Returns whatever IsValidWeb accumulated in GStr_InvalidWebs.
    ''' </summary>
    Public ReadOnly Property InvalidWebs()
        Get
            Return GStr_InvalidWebs
        End Get
    End Property

    ''' <summary>
    ''' Writes one row per audience from the AudienceManager of the current portal context, with its
    ''' membership rule, compile times and status.
    ''' </summary>
    Private Sub AddAudiance(ByVal AStr_PortalName As String, ByVal AStr_PortalURL As String)
        On Error GoTo Err_Renamed
1:
        Dim LAudiance As Microsoft.SharePoint.Portal.Audience.Audience
        Dim LAudianceColl As AudienceCollection
        Dim LObj_AudianceMngr As New AudienceManager(MObj_Context)
2:
        LAudianceColl = LObj_AudianceMngr.Audiences
3:
        Dim Isfirst As Short
        Dim LWeb As SPWeb
        ' The portal's root web is opened only to read its regional time zone, which is used to
        ' convert audience timestamps.
        Dim LSite As New SPSite(AStr_PortalURL)
        LWeb = LSite.OpenWeb
4:
        For Each LAudiance In LAudianceColl
            If processCancelRequest = True Then
                Exit For
            End If

5:
            Isfirst = 1
6:
            MObj_Rs.AddNew()
7:
            MObj_Rs.Fields("Portal Name").Value = AStr_PortalName
8:
            MObj_Rs.Fields("Portal URL").Value = AStr_PortalURL
9:
            MObj_Rs.Fields("Audience Name").Value = LAudiance.AudienceName
10:
            MObj_Rs.Fields("Audience Site").Value = LAudiance.AudienceSite
11:
            MObj_Rs.Fields("Audience Description").Value = LAudiance.AudienceDescription
12:
            ' An audience with an empty AudienceID gets fixed texts and raw timestamps shifted by
            ' one second, with no time-zone conversion.
            If LAudiance.AudienceID.Equals(Guid.Empty) Then
13:
                MObj_Rs.Fields("Membership").Value = "No rules defined"
14:
                MObj_Rs.Fields("Last Compilation").Value = LAudiance.LastCompilation.AddSeconds(1)
15:
                MObj_Rs.Fields("Last Rule Update").Value = LAudiance.LastRuleUpdate.AddSeconds(1)
16:
                MObj_Rs.Fields("Last Compilation Status").Value = "Not applicable"
17:
            Else
                ' Maps the rule-combining operator to readable text; an operator outside these
                ' four leaves Membership at the new row's default.
                Select Case LAudiance.GroupOperation
                    Case AudienceGroupOperation.AUDIENCE_AND_OPERATION
18:
                        MObj_Rs.Fields("Membership").Value = "Members satisfy all of the rules"
                    Case AudienceGroupOperation.AUDIENCE_MIX_OPERATION
19:
                        MObj_Rs.Fields("Membership").Value = "Members satisfy mixed rules"
                    Case AudienceGroupOperation.AUDIENCE_NOGROUP_OPERATION
20:
                        MObj_Rs.Fields("Membership").Value = "No rules defined"
                    Case AudienceGroupOperation.AUDIENCE_OR_OPERATION
21:
                        MObj_Rs.Fields("Membership").Value = "Members satisfy any of the rules"
                End Select
22:
                ' Timestamps are converted from UTC to the portal web's local time, then clsInfo
                ' strips the milliseconds.
                MObj_Rs.Fields("Last Compilation").Value = clsInfo.StripMilliSeconds(LWeb.RegionalSettings.TimeZone.UTCToLocalTime(LAudiance.LastCompilation))
23:
                MObj_Rs.Fields("Last Rule Update").Value = clsInfo.StripMilliSeconds(LWeb.RegionalSettings.TimeZone.UTCToLocalTime(LAudiance.LastRuleUpdate))
24:
                ' An empty LastError is stored as 'No Error'; otherwise the error text is kept as
                ' is.
                MObj_Rs.Fields("Last Compilation Status").Value = IIf(LAudiance.LastError = "", "No Error", LAudiance.LastError)

25:
            End If

26:
            MObj_Rs.Update()
27:
        Next

        ' Closes the web and site that were opened for the time-zone lookup.
        LWeb.Close()
        LWeb = Nothing
        LSite.Close()
28:
        LObj_AudianceMngr = Nothing
29:
        LAudianceColl = Nothing
30:
        GC.Collect()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_PortalURL)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one row per search scope, summarising the scope's entities into topic text and
    ''' source-group text.
    ''' </summary>
    Private Sub AddSearchScopes(ByVal AStr_PortalName As String, ByVal AStr_PortalURL As String)
        On Error GoTo Err_Renamed

1:
        Dim LareaScope As SearchScope
        Dim lSearchEntitiy As SearchScopeEntity
        Dim LobjSearchScopes As New SearchScopes(MObj_Context)
        Dim LStrArea As String
        Dim LObjArea As Object

        LObjArea = Nothing

3:
        Dim LStr_Topic, LStr_Sg As String
        Dim LObj_AreaID As Guid
        For Each LareaScope In LobjSearchScopes.GetAllScopes
            If processCancelRequest = True Then
                Exit For
            End If

4:
            ' Reset for each scope so that one scope's entities do not leak into the next.
            LStr_Topic = ""
5:
            LStr_Sg = ""

6:
            For Each lSearchEntitiy In LareaScope.GetEntities
7:
                ' Reserved marker values set fixed texts and overwrite what came before. Any other
                ' value is tried as a GUID naming an area, and a value that does not parse is
                ' taken as a source-group name.
                Select Case lSearchEntitiy.Value

                    Case "__includechildren__"
                        LStr_Topic = "All Topics"
                        LStr_Sg = "All Source Groups"
                    Case "__includeallcat__"
                        LStr_Topic = "All Topics"
                    Case "__excludeallcat__"
                        LStr_Topic = "No Topics"
                    Case "__excludeallsg__"
                        LStr_Sg = "No Source Groups"
                    Case "__includeallsg__"
                        LStr_Sg = "All Source Groups"
                    Case Else
                        LObj_AreaID = ToGUID(lSearchEntitiy.Value)

                        If LObj_AreaID.CompareTo(Guid.Empty) <> 0 Then
9:
                            ' Looks up the area that the entity's GUID names within the current
                            ' portal context.
                            LObjArea = AreaManager.GetArea(MObj_Context, LObj_AreaID)
10:
                            If Not LObjArea Is Nothing Then
                                ' An area path such as ':News:Local' loses its leading colon and
                                ' has each colon turned into ' > ', giving 'News > Local'. Several
                                ' areas are joined with '; '.
                                LStr_Topic = LStr_Topic & IIf(LStr_Topic = "", "", "; ") & Replace(Mid(LObjArea.Path, IIf(LObjArea.path.startswith(":"), 2, 1)), ":", " > ")
                            End If
                        Else
11:
                            ' Source-group names are joined with ';' and no space, e.g.
                            ' 'Web;Files'.
                            LStr_Sg = LStr_Sg & IIf(LStr_Sg = "", lSearchEntitiy.Value, ";" & lSearchEntitiy.Value)
                        End If
                End Select

            Next
101:
            MObj_Rs.AddNew()
102:
            MObj_Rs.Fields("Portal Name").Value = AStr_PortalName
            MObj_Rs.Fields("Portal URL").Value = AStr_PortalURL
103:
            MObj_Rs.Fields("Scope Name").Value = LareaScope.Name
104:
            ' IsDefault is stored as the text True or False.
            MObj_Rs.Fields("Default").Value = IIf(LareaScope.IsDefault, "True", "False")
            MObj_Rs.Fields("Topics and Areas").Value = LStr_Topic
            MObj_Rs.Fields("Content Source Groups").Value = LStr_Sg
107:
            MObj_Rs.Update()
        Next
        LobjSearchScopes = Nothing
        GC.Collect()
        Exit Sub

Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_PortalURL)
        Resume Next
    End Sub

    ''' <summary>
    ''' Parses a string as a Guid. A malformed value yields Guid.Empty, which AddSearchScopes treats
    ''' as meaning the value is not a GUID.
    ''' </summary>
    Private Function ToGUID(ByVal AStrValue As String) As Guid
        On Error GoTo incorrectformat
        ToGUID = New Guid(AStrValue)
        Exit Function
incorrectformat:
        ToGUID = Guid.Empty
    End Function

    ''' <summary>
    ''' Writes keyword rows for one root area, then recurses into its sub-areas. The root is the
    ''' area that AreaManager.GetSystemAreaGuid returns for SystemArea value 6.
    ''' </summary>
    Private Sub AddKeyWords(ByVal Portal As String, ByVal PortalURL As String)
        On Error GoTo Err_Renamed

        Dim LListing As AreaListing
        Dim AreaListings As AreaListingCollection
        Dim curArea As SiteData.Area

        Dim AreaID As Guid
        AreaID = AreaManager.GetSystemAreaGuid(MObj_Context, CType(6, SystemArea))
        curArea = AreaManager.GetArea(MObj_Context, AreaID)

        AreaListings = curArea.Listings
5:
        Dim LUpdation As Boolean
        Dim strSynonyms As String

        ' Writes one row per best-bet listing of the root area, each repeating the root's title,
        ' description, creator and synonyms.
        For Each mListing As AreaListing In AreaListings
            If processCancelRequest = True Then
                Exit For
            End If

12:
            MObj_Rs.AddNew()
13:
            MObj_Rs.Fields("Portal Name").Value = Portal
            MObj_Rs.Fields("Portal URL").Value = PortalURL
14:
            MObj_Rs.Fields("Keyword").Value = curArea.Title
            MObj_Rs.Fields("Keyword Description").Value = curArea.Description
15:
            MObj_Rs.Fields("Best Bet Title").Value = mListing.Title
95:
            MObj_Rs.Fields("Best Bet Description").Value = mListing.Description
96:
            MObj_Rs.Fields("Created By").Value = curArea.CreatedBy
            MObj_Rs.Fields("Web Address").Value = mListing.URL

97:
            ' Synonyms are joined with commas and the trailing comma is cut: { 'car', 'auto' }
            ' gives 'car,auto,' and then 'car,auto'. A Nothing array leaves the text empty.
            strSynonyms = ""
            If Not curArea.Synonyms Is Nothing Then
                Dim Lsyn As Short
                For Lsyn = 0 To curArea.Synonyms.Length - 1
98:
                    strSynonyms = strSynonyms & curArea.Synonyms.GetValue(Lsyn).ToString & ","
                Next
                If Len(strSynonyms) <> 0 Then
99:
                    strSynonyms = Mid(strSynonyms, 1, Len(strSynonyms) - 1)
                End If
            End If
100:
            MObj_Rs.Fields("Synonyms").Value = strSynonyms

            ' Converts the listing status to text; a status outside these four leaves the field at
            ' its default.
            Select Case mListing.Status
                Case SiteData.ListingStatus.Approved
                    MObj_Rs.Fields("Status").Value = "Approved"
                Case SiteData.ListingStatus.Archived
                    MObj_Rs.Fields("Status").Value = "Archived"
                Case SiteData.ListingStatus.pending
                    MObj_Rs.Fields("Status").Value = "Pending"
                Case SiteData.ListingStatus.Rejected
                    MObj_Rs.Fields("Status").Value = "Rejected"
            End Select

16:
            MObj_Rs.Update()
17:
            ' Marks that at least one listing row was written, which suppresses the placeholder
            ' row below.
            LUpdation = True
18:
        Next

19:
        ' With no listing rows written, for example when there are no listings or the run is
        ' cancelled at once, one row records the keyword itself with blank best-bet columns.
        If Not LUpdation Then
20:
            MObj_Rs.AddNew()
21:
            MObj_Rs.Fields("Portal Name").Value = Portal
            MObj_Rs.Fields("Portal URL").Value = PortalURL
            MObj_Rs.Fields("Keyword").Value = curArea.Title
            MObj_Rs.Fields("Keyword Description").Value = curArea.Description

            strSynonyms = ""
            If Not curArea.Synonyms Is Nothing Then
                Dim Lsyn As Short
                For Lsyn = 0 To curArea.Synonyms.Length - 1
                    strSynonyms = strSynonyms & curArea.Synonyms.GetValue(Lsyn).ToString & ","
                Next
                If Len(strSynonyms) <> 0 Then
                    strSynonyms = Mid(strSynonyms, 1, Len(strSynonyms) - 1)
                End If
            End If
            MObj_Rs.Fields("Synonyms").Value = strSynonyms
            MObj_Rs.Fields("Best Bet Title").Value = ""
            MObj_Rs.Fields("Best Bet Description").Value = ""
            MObj_Rs.Fields("Created By").Value = ""
            MObj_Rs.Fields("Web Address").Value = ""
            MObj_Rs.Fields("Status").Value = ""
24:
            MObj_Rs.Update()
26:
        End If

27:
        ' Sub-area rows are named by path, starting from the root area's title.
        EnumKeyWordArea(curArea, Portal, PortalURL, curArea.Title)
28:
        GC.Collect()
        Exit Sub

Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, PortalURL)
        Resume Next


    End Sub

    ''' <summary>
    ''' Recursively writes rows for every sub-area of Ara. AStr_PArea is the slash-joined path of
    ''' its ancestors, so a child 'Cars' under 'Keywords' is stored as 'Keywords/Cars' and its
    ''' children as 'Keywords/Cars/...'.
    ''' </summary>
    Private Sub EnumKeyWordArea(ByVal Ara As SiteData.Area, ByVal strPortal As String, ByVal PortalURL As String, Optional ByVal AStr_PArea As String = "")
        On Error GoTo Err_Renamed

7:
        Dim LListing As AreaListing
        Dim AreaListings As AreaListingCollection
        Dim LStr_Synonyms As String
        Dim LStr_Synonym As String

        For Each LArea As SiteData.Area In Ara.Areas
            If processCancelRequest = True Then
                Exit For
            End If

8:
            AreaListings = LArea.Listings
            If Not IsNothing(AreaListings) Then
9:
                ' An area with zero listings gets one placeholder row with blank best-bet columns;
                ' Synonyms is assigned only when the array is not Nothing.
                Select Case AreaListings.Count.ToString
                    Case "0"
11:
                        MObj_Rs.Addnew()
12:
                        MObj_Rs.fields("Portal Name").value = strPortal
                        MObj_Rs.Fields("Portal URL").Value = PortalURL

13:
                        MObj_Rs.fields("Keyword").value = AStr_PArea & "/" & LArea.Title
14:
                        MObj_Rs.fields("Keyword Description").value = LArea.Description
15:
                        LStr_Synonyms = ""
                        If Not IsNothing(LArea.Synonyms) Then
17:
                            For Each LStr_Synonym In LArea.Synonyms
16:
                                LStr_Synonyms = LStr_Synonyms & LStr_Synonym & ","
19:
                            Next
18:
                            If Len(LStr_Synonyms) <> 0 Then
20:
                                LStr_Synonyms = Mid(LStr_Synonyms, 1, Len(LStr_Synonyms) - 1)
21:
                            End If

22:
                            MObj_Rs.Fields("Synonyms").value = LStr_Synonyms

                        End If
                        MObj_Rs.Fields("Best Bet Title").Value = ""
                        MObj_Rs.Fields("Best Bet Description").Value = ""
                        MObj_Rs.Fields("Created By").Value = ""
                        MObj_Rs.Fields("Web Address").Value = ""
                        MObj_Rs.Fields("Status").Value = ""
23:
                        MObj_Rs.update()
                End Select
            End If

28:
            ' Each listing becomes its own row, repeating the area's path, description, creator
            ' and joined synonyms.
            For Each mListing As AreaListing In AreaListings
                If processCancelRequest = True Then
                    Exit For
                End If

29:
                MObj_Rs.AddNew()
30:
                MObj_Rs.fields("Portal Name").value = strPortal
                MObj_Rs.fields("Portal URL").value = PortalURL
31:
                MObj_Rs.fields("Keyword").value = AStr_PArea & "/" & LArea.Title
                MObj_Rs.fields("Keyword Description").value = LArea.Description

32:
                MObj_Rs.fields("Best Bet Title").value = mListing.Title
                MObj_Rs.fields("Best Bet Description").value = mListing.Description
                MObj_Rs.fields("Created By").value = LArea.CreatedBy
                MObj_Rs.fields("Web Address").value = mListing.URL

                LStr_Synonyms = ""
                If Not LArea.Synonyms Is Nothing Then
                    For Each LStr_Synonym In LArea.Synonyms
                        LStr_Synonyms = LStr_Synonyms & LStr_Synonym & ","
                    Next
                    If Len(LStr_Synonyms) <> 0 Then
                        LStr_Synonyms = Mid(LStr_Synonyms, 1, Len(LStr_Synonyms) - 1)
                    End If
                End If
                MObj_Rs.fields("Synonyms").value = LStr_Synonyms

                Select Case mListing.Status
                    Case SiteData.ListingStatus.Approved
                        MObj_Rs.fields("Status").value = "Approved"
                    Case SiteData.ListingStatus.Archived
                        MObj_Rs.fields("Status").value = "Archived"
                    Case SiteData.ListingStatus.pending
                        MObj_Rs.fields("Status").value = "Pending"
                    Case SiteData.ListingStatus.Rejected
                        MObj_Rs.fields("Status").value = "Rejected"
                End Select

43:
                MObj_Rs.update()

44:
            Next

45:
            ' Depth-first: this area's own rows are written before recursing into its children,
            ' with the path extended by this area's title.
            EnumKeyWordArea(LArea, strPortal, PortalURL, AStr_PArea & "/" & LArea.Title)
46:
        Next

47:
        GC.Collect()
        Exit Sub

Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, PortalURL)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the virtual server again through a new SPGlobalAdmin and walks the AllWebs of each
    ''' site collection. Each web not using the SPSBWEB template is passed to EnumWeb.
    ''' </summary>
    Public Sub EnumTopLevelSites(ByVal ASPVirtualServer As SPVirtualServer, ByVal AStrURL As String)
        On Error GoTo Err_Renamed

        Dim LObj_SPSite As SPSite
        Dim LObj_SPWebCollection As SPWebCollection
        Dim LObj_SPParentWeb, LObj_SPWeb As Microsoft.SharePoint.SPWeb
        Dim LObj_SPGlobalAdmin As SPGlobalAdmin
        Dim LObj_SPVirtualServer As SPVirtualServer
        LObj_SPGlobalAdmin = New SPGlobalAdmin
        LObj_SPVirtualServer = LObj_SPGlobalAdmin.OpenVirtualServer(New Uri(ASPVirtualServer.Url.ToString))
5:
        For Each LObj_SPSite In LObj_SPVirtualServer.Sites
            If processCancelRequest = True Then
                Exit For
            End If

6:
            LObj_SPWebCollection = LObj_SPSite.AllWebs

7:
            For Each LObj_SPWeb In LObj_SPWebCollection
                If processCancelRequest = True Then
                    Exit For
                End If

                If LObj_SPWeb.WebTemplate <> "SPSBWEB" Then
                    EnumWeb(LObj_SPWeb, ASPVirtualServer, AStrURL)
                End If
9:
                ' Each web is closed after the template check, whether or not EnumWeb handled it.
                LObj_SPWeb.Close()
            Next LObj_SPWeb
            LObj_SPWebCollection = Nothing
            ' Each site collection is closed once its webs have been walked.
            LObj_SPSite.Close()
10:
        Next LObj_SPSite
        LObj_SPVirtualServer = Nothing
        ' The admin object created for this walk is closed before returning.
        LObj_SPGlobalAdmin.Close()
        LObj_SPGlobalAdmin = Nothing
11:
        GC.Collect()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")

        Resume Next
    End Sub

    ''' <summary>
    ''' Records the users of one web and then walks further down the tree. It uses area security
    ''' when clsInfo reports the URL as a portal area, and the web's own user list otherwise. It
    ''' then recurses into the sub-webs of each of its child webs.
    ''' </summary>
    Public Sub EnumWeb(ByVal ASPWeb As SPWeb, ByVal ASPVirtualServer As SPVirtualServer, ByVal AStrUrl As String)
        On Error GoTo err_Renamed
        If ASPWeb Is Nothing Then Exit Sub

1:
        Dim LObj_SPWebs As SPWebCollection, LObj_SPWeb As SPWeb
        Dim LObj_SPSubWeb As SPWeb
        Dim LBln_PermsOK As Boolean
        Dim LObj_Cntxt
4:
        If clsInfo.IsArea(MObj_Global, ASPWeb.Url) Then
            LObj_Cntxt = clsInfo.GetCntxt(MObj_Global, ASPVirtualServer.Url.ToString)
7:
            AreaUsers(ASPVirtualServer, LObj_Cntxt, ASPWeb, AStrUrl)
            LObj_Cntxt = Nothing
8:
        Else
            ' A non-area web that fails the IsValidWeb check is skipped together with everything
            ' below it.
            If Not clsInfo.IsValidWeb(MObj_Global, ASPWeb, GStr_InvalidWebs) Then
                Exit Sub
            End If
9:
            SiteUsers(ASPWeb, ASPVirtualServer, AStrUrl)
10:
        End If
        LObj_SPWebs = ASPWeb.Webs
        LBln_PermsOK = False

11:
        ' LBln_PermsOK is set by the handler when an error is reported at label 11, so the next
        ' pass exits instead of continuing through the child webs.
        For Each LObj_SPWeb In LObj_SPWebs
            If processCancelRequest = True Or LBln_PermsOK Then
                Exit For
            End If

12:
            For Each LObj_SPSubWeb In LObj_SPWeb.Webs
                If processCancelRequest = True Then
                    Exit For
                End If

                ' Templates named SPSBWEB are excluded here too, matching EnumTopLevelSites.
                If LObj_SPSubWeb.WebTemplate <> "SPSBWEB" Then
                    EnumWeb(LObj_SPSubWeb, ASPVirtualServer, AStrUrl)
                End If
14:
            Next LObj_SPSubWeb
15:
        Next LObj_SPWeb
        LObj_SPWebs = Nothing
16:
        GC.Collect()
        Exit Sub

err_Renamed:

        ' Label 11 covers enumerating the child webs; an error there stops the outer loop at its
        ' next check. Every error is then logged and resumed.
        If Err.Erl = 11 Then
            LBln_PermsOK = True
        End If

        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one row per distinct login holding a permission on the area. The permissions come from
    ''' SecurityManager.ManageAreaSecurity for the web's ID.
    ''' </summary>
    Public Sub AreaUsers(ByVal ASPVirtualServer As SPVirtualServer, ByVal APortalContext As PortalContext, ByVal ASPWeb As SPWeb, Optional ByVal AStrURL As String = "")
        On Error GoTo Err_Renamed

        Dim LObj_Permission As Permission
        Dim LObj_SecurityUser As Microsoft.SharePoint.Portal.Security.User
        Dim LObj_Permissions As PermissionCollection
        Dim LBln_PFound As Boolean
        LObj_Permissions = SecurityManager.ManageAreaSecurity(APortalContext, ASPWeb.ID)

4:
        For Each LObj_Permission In LObj_Permissions
            If processCancelRequest = True Then
                Exit For
            End If

            ' Reset for each permission. The handler sets it when reading the member fails, so the
            ' If below skips writing a row for that permission.
            LBln_PFound = False
5:
            LObj_SecurityUser = LObj_Permission.Member

            If LBln_PFound = False Then
6:
                MObj_Rs.Filter = ""
7:
                ' Filters the shared recordset on portal, URL and login, so a login already
                ' written for this portal from any web is not added again. Quotes wraps each value
                ' for the filter expression.
                MObj_Rs.Filter = "[Portal Name]=" & MObj_Global.Quotes(ASPVirtualServer.Description) & _
                " And [Portal URL]= " & MObj_Global.Quotes(AStrURL) & _
                " And [Login Name]=" & MObj_Global.Quotes(LObj_SecurityUser.LoginName)
8:
9:
                If MObj_Rs.Eof() Then
10:
                    MObj_Rs.AddNew()
11:
                    MObj_Rs.Fields("Portal Name").value = ASPVirtualServer.Description
                    MObj_Rs.Fields("Portal URL").value = AStrURL
13:
                    MObj_Rs.Fields("Login Name").value = LObj_SecurityUser.LoginName
14:
                    MObj_Rs.Fields("Type").value = IIf(LObj_SecurityUser.IsDomainGroup = True, "Domain Group", "User")
15:
                    MObj_Rs.Update()
                End If

16:
                ' The filter is cleared so that later AddNew and filter calls see the whole
                ' recordset.
                MObj_Rs.Filter = ""
            End If
        Next
        LObj_Permissions = Nothing
        GC.Collect()
        Exit Sub
Err_Renamed:

        ' Any error marks the current permission as handled. A failure at label 5, reading the
        ' member, resumes without logging; other failures are logged first.
        LBln_PFound = True
        If Err.Erl = 5 Then Resume Next
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrURL)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one row per distinct login in the web's user list, using the same duplicate check as
    ''' AreaUsers.
    ''' </summary>
    Public Sub SiteUsers(ByVal ASPWeb As SPWeb, ByVal ASPVirtualServer As SPVirtualServer, Optional ByVal AStrURL As String = "")
        On Error GoTo Err_Renamed

1:
        Dim LObj_SPUsers As SPUserCollection
        Dim LObj_SPUser As SPUser
        Dim LObj_SPRoleCollection As SPRoleCollection
        Dim LObj_SPRole As SPRole
        Dim LStr_Roles As String
        LObj_SPUsers = ASPWeb.Users

2:
        For Each LObj_SPUser In LObj_SPUsers
            If processCancelRequest = True Then
                Exit For
            End If

3:
            LObj_SPRoleCollection = LObj_SPUser.Roles

            LStr_Roles = ""

4:
            For Each LObj_SPRole In LObj_SPRoleCollection
5:
                LStr_Roles = LStr_Roles & LObj_SPRole.Name & ","

6:
            Next
            ' Drops the trailing comma of the joined role names, so 'Reader,Contributor,' becomes
            ' 'Reader,Contributor'. With no roles the string is empty and the length given to Mid
            ' is -1.
            LStr_Roles = Mid(LStr_Roles.Trim, 1, Len(LStr_Roles.Trim) - 1)
7:
            MObj_Rs.Filter = ""
8:
            ' The filter is reset before each login, so the check always covers every row written
            ' for this portal and URL.
            MObj_Rs.Filter = "[Portal Name]=" & MObj_Global.Quotes(ASPVirtualServer.Description) & _
            " And [Portal URL]= " & MObj_Global.Quotes(AStrURL) & _
            " And [Login Name]=" & MObj_Global.Quotes(LObj_SPUser.LoginName)


9:
10:
            If MObj_Rs.Eof() Then
11:
                MObj_Rs.Addnew()
12:
                MObj_Rs.Fields("Portal Name").value = ASPVirtualServer.Description
13:
                MObj_Rs.Fields("Portal URL").value = AStrURL
14:
                MObj_Rs.Fields("Login Name").value = LObj_SPUser.LoginName
15:
                MObj_Rs.Fields("Type").value = IIf(LObj_SPUser.IsDomainGroup = True, "Domain Group", "User")
16:
                MObj_Rs.Update()
            End If
17:
        Next
        LObj_SPUsers = Nothing
        LObj_SPRoleCollection = Nothing
        GC.Collect()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, ASPWeb.Url)
        ' After logging, only an error numbered 5 outside label 4 resumes; any other error ends
        ' the method, and the remaining users of this web are not listed.
        If Err.Erl <> 4 And Err.Number = 5 Then
            Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Adds a Memo column to tblPortal_UsersProfile for each profile property, then writes one row
    ''' per user profile into the shared recordset. Properties are matched to columns by name,
    ''' ignoring case.
    ''' </summary>
    Public Sub LoadUserProfile(ByVal AStrPortalUrl As String, ByVal AStrPortal As String)
        On Error GoTo Err_Renamed
1:
        Dim LObjCntxt As PortalContext
        LObjCntxt = clsInfo.GetCntxt(MObj_Global, AStrPortalUrl)

        Dim LObj_UP As UserProfile
        Dim LObj_profilemngr As UserProfileManager

        Dim LObj_property As UserProfiles.Property
        Dim LObj_PropertyCollection As UserProfiles.PropertyCollection
        Dim LBln_ColFound As Boolean

        Dim LInt_Cnt As Integer
        Dim LObj_OpenDb, LObj_OpenRs
2:
        LObj_profilemngr = New UserProfileManager(LObjCntxt)
        LBln_ColFound = False
        LObj_PropertyCollection = LObj_profilemngr.Properties
        ' A second connection and recordset read the profile table's current columns; the shared
        ' recordset is used only for writing rows.
        LObj_OpenDb = MObj_Global.OpenConnection(MStr_DBPath)
        If LObj_OpenDb Is Nothing Then Exit Sub
        LObj_OpenRs = MObj_Global.OpenQuery("select * from tblPortal_UsersProfile", LObj_OpenDb)
        If LObj_OpenRs Is Nothing Then
            LObj_OpenDb.Close()
            Exit Sub
        End If
        If LObj_OpenRs.State <> 1 Then
            LObj_OpenDb.Close()
            Exit Sub
        End If

        For Each LObj_property In LObj_PropertyCollection
            If processCancelRequest = True Then
                Exit For
            End If

            ' UserProfile_GUID, SID and ADGuid are never given columns. Names are compared in
            ' lower case, so 'Title' matches an existing column 'TITLE'.
            If LObj_property.Name <> "UserProfile_GUID" And LObj_property.Name <> "SID" _
               And LObj_property.Name <> "ADGuid" Then
                LBln_ColFound = False
                For LInt_Cnt = 0 To LObj_OpenRs.Fields.Count - 1
                    If LCase(LObj_OpenRs.Fields(LInt_Cnt).Name) = LCase(LObj_property.Name) Then
                        LBln_ColFound = True
                        Exit For
                    End If
                Next LInt_Cnt
                If LBln_ColFound = False Then

                    ' Closing brackets are removed from the property name so that it fits inside
                    ' the bracketed column identifier.
                    LObj_OpenDb.Execute("Alter Table tblPortal_UsersProfile Add [" & Replace(LObj_property.Name, "]", "") & "] Memo")

                    ' MUserProfileFields is a pipe-delimited list seeded with the two key columns.
                    ' Padding both sides with pipes makes the test match whole names, so 'Title'
                    ' is not found inside 'JobTitle'.
                    If InStr("|" + MUserProfileFields + "|", "|" + LObj_property.Name + "|") = 0 Then
                        If MUserProfileFields = "" Then MUserProfileFields = "Portal Name|Portal URL"
                        MUserProfileFields = MUserProfileFields + "|" + LObj_property.Name
                    End If
                End If
            End If
        Next LObj_property
        ' Re-runs the shared recordset's query so that its field list reflects the columns added
        ' above.
        MObj_Rs.Requery()
4:
        ' When there are no profiles, a single row with just the portal name and URL is written.
        If LObj_profilemngr.Count = 0 Then
5:
            MObj_Rs.AddNew()
6:
            MObj_Rs("Portal Name").value = AStrPortal
            MObj_Rs("Portal URL").value = AStrPortalUrl
7:
            MObj_Rs.Update()
            LObj_OpenRs.Close()
            LObj_OpenRs = Nothing
            LObj_OpenDb.Close()
            LObj_OpenDb = Nothing
        Else
8:
            For Each LObj_UP In LObj_profilemngr
9:
                If processCancelRequest = True Then
                    Exit For
                End If

                ' One row per profile, keyed by portal name and URL like every other row.
                MObj_Rs.AddNew()
10:
                MObj_Rs.Fields("Portal Name").value = AStrPortal
                MObj_Rs.Fields("Portal URL").value = AStrPortalUrl

                For Each LObj_property In LObj_PropertyCollection
                    ' Starts at field 1, skipping the first field. Each property's value passes
                    ' through Nvl into the column of the same name.
                    For LInt_Cnt = 1 To MObj_Rs.Fields.count - 1
                        If LCase(MObj_Rs.Fields(LInt_Cnt).Name) = LCase(LObj_property.Name) Then
                            If LObj_property.Name <> "UserProfile_GUID" Or LObj_property.Name <> "SID" _
                              Or LObj_property.Name <> "ADGuid" Then
                                MObj_Rs.Fields(LInt_Cnt).Value = Nvl(LObj_UP(LObj_property.Name))
                            End If
                        End If
                    Next
                Next LObj_property
                MObj_Rs.Update()
            Next

            LObj_OpenRs.Close()
            LObj_OpenRs = Nothing
            LObj_OpenDb.Close()
            LObj_OpenDb = Nothing
        End If
        LObj_PropertyCollection = Nothing
        LObj_profilemngr = Nothing
        LObjCntxt = Nothing
        GC.Collect()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrPortalUrl & ", " & AStrPortal)
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists personal sites on one virtual server. Each site collection whose root web uses the
    ''' SPSPERS template becomes a row with its title, URL, user count, owner and quota.
    ''' </summary>
    Public Sub LoadPersonalSites(ByVal AStrVirtualServer As String, ByVal AStrVirtualServerDesc As String)
        On Error GoTo Err_Renamed
1:
        Dim LObj_SPGlobalAdmin As New SPGlobalAdmin
2:
        Dim LObj_SpSite As SPSite
        Dim LObj_Sites As SPSiteCollection
        Dim LObj_SpVirtualServer As SPVirtualServer
        Dim LUri_Uri As New System.Uri(AStrVirtualServer)
3:
        Dim LBln_NewAdd As Boolean

4:
        LObj_SpVirtualServer = LObj_SPGlobalAdmin.OpenVirtualServer(LUri_Uri)
        LObj_Sites = LObj_SpVirtualServer.Sites

        Dim LInt_SiteCount As Integer

5:
        For Each LObj_SpSite In LObj_Sites
            If processCancelRequest = True Then
                Exit For
            End If

6:
            ' If reading the root web fails, the handler sets LBln_NewAdd, so that when execution
            ' resumes inside this block no row is written for that site.
            If LObj_SpSite.RootWeb.WebTemplate.ToUpper = "SPSPERS" Then
                If LBln_NewAdd = False Then
7:
                    MObj_Rs.AddNew()
8:
                    MObj_Rs.Fields("Portal Name").value = AStrVirtualServerDesc
                    MObj_Rs.Fields("Portal URL").value = AStrVirtualServer

9:
                    MObj_Rs.Fields("Personal Site Name").value = LObj_SpSite.RootWeb.Title
10:
                    MObj_Rs.Fields("Personal Site Url").value = LObj_SpSite.RootWeb.Url
11:
                    MObj_Rs.Fields("Number of Users").value = LObj_SpSite.RootWeb.Users.Count.ToString
12:
                    MObj_Rs.Fields("Owner").value = LObj_SpSite.Owner.ToString
13:
                    ' StorageMaximumLevel is in bytes, so 104857600 divided by 1048576 and
                    ' formatted with '#.00' gives '100.00'. A quota of 0 gives '.00'.
                    MObj_Rs.Fields("Quota (in MB)").value = Format(LObj_SpSite.Quota.StorageMaximumLevel / (1024 * 1024), "#.00")
                    'Convert bytes to MB
14:
                    MObj_Rs.Update()
                End If

16:
            End If
            ' Cleared for the next site, so one failure suppresses only its own row.
            LBln_NewAdd = False
            LObj_SpSite.Close()
17:
        Next
        ' A server with no site collections still gets one placeholder row.
        If LObj_Sites.Count = 0 Then
19:
            MObj_Rs.AddNew()
20:
            MObj_Rs("Portal Name").Value = AStrVirtualServerDesc
            MObj_Rs("Portal URL").Value = AStrVirtualServer

            MObj_Rs.Fields("Personal Site Name").Value = ""
            MObj_Rs.Fields("Personal Site Url").Value = ""
            MObj_Rs.Fields("Owner").Value = ""
            MObj_Rs.Update()
        End If
        LObj_Sites = Nothing
        LObj_SpVirtualServer = Nothing
        LUri_Uri = Nothing


        LObj_SPGlobalAdmin.Close()
        LObj_SPGlobalAdmin = Nothing

23:
        GC.Collect()
        Exit Sub
Err_Renamed:

        ' Label 6 is the template check; errors there and elsewhere are logged and resumed.
        If Err.Erl = 6 Then
            LBln_NewAdd = True
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrVirtualServer)
        Resume Next

    End Sub
End Class
