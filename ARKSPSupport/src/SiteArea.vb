' Collects one tab of a site report from SharePoint into a database table picked by SetTabName. A
' caller builds the object with the run mode and target URL, calls SetTabName, then calls
' GetDetails. Interactive runs reach Collect_Site_Area_Information through the status updater's
' ProcessStart event, while scheduled runs call it directly. That method opens the database and
' the target site into shared fields, dispatches on the tab name to a collector, then closes
' everything. Summary collectors walk either every web of a virtual server or the single target
' web, and they poll processCancelRequest, which the cancel event sets.
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal.Topology

Imports System.Text.RegularExpressions

Imports JalreNo
Imports System.Web



Imports Microsoft.Sharepoint.WebControls

Imports Pelvera.SharePoint.Browsing

Partial Public Class SiteArea
    Private Const Name As String = "Support.clsSiteArea"

    ''' <summary>
    ''' Report name passed to clsInfo.GetTableName, together with the tab name and area flag, to
    ''' pick the destination table.
    ''' </summary>
    Private Const MCStr_RepName As String = "SITE"


    Private MStr_AppDir As String
    Private MStr_DBPath As String

    Private MObj_Global As clsGlobal 'Global Variable Object

    Private MBlnScheduleReportType As Boolean

    ''' <summary>
    ''' Declared WithEvents so the ProcessStart and ProcessCancel handlers below are wired to this
    ''' updater.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.SharePoint.Browsing.SPProcessStatusUpdater(True)

    Private MStr_StatusText As String
    Private MStr_TabName As String
    Private MStr_TableName As String 'Summary table name

    ''' <summary>
    ''' These three flags are set only in the constructor, from AI_Type.
    ''' </summary>
    Private MB_IsVS As Boolean = False
    Private MB_IsConnected As Boolean = False
    Private MB_IsSubSite As Boolean = False

    Private MBln_IsArea As Boolean

    Private MStr_Url As String

    ''' <summary>
    ''' Opened by InitObject and kept open until the cleanup at the end of
    ''' Collect_Site_Area_Information disposes it.
    ''' </summary>
    Private MObj_SiteCollection As SPSite

    Private IsVS As Boolean

    Private dblSize As Double

    Private GStr_PermError As String
    Private GStr_InvalidWebs As String
    Private GStr_ConfigDBError As String

    ''' <summary>
    ''' Set by the cancel handler and checked at the top of each site and web loop in the summary
    ''' collectors.
    ''' </summary>
    Private processCancelRequest As Boolean

    Friend Sub New(ByVal ABlnScheduleReportType As Boolean, ByRef AObj_Global As clsGlobal, ByVal AStr_DBPath As String, ByVal AI_Type As Integer,
                   ByVal ABln_IsArea As Boolean, ByVal AStr_Url As String)


        MObj_Global = AObj_Global
        MStr_DBPath = AStr_DBPath
        MBln_IsArea = ABln_IsArea
        ' AI_Type 1 selects virtual-server mode, 2 sub-site and 3 connected; any other value, such
        ' as 0, leaves all three False.
        MB_IsVS = (AI_Type = 1)
        MB_IsSubSite = (AI_Type = 2)
        MB_IsConnected = (AI_Type = 3)
        MStr_Url = AStr_Url
        MBlnScheduleReportType = ABlnScheduleReportType
        PObj_Status = Nothing
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure 	: SetTabName
    ' Type			: Sub
    ' Inputs		: AStr_TabName : Tab Name to which details are to be collected 
    ' Purpose		: To set the tab name and table name
    '-----------------------------------------------------------------------------
    Public Sub SetTabName(ByVal AStr_TabName As String)
        MStr_TabName = AStr_TabName
        ' Must run before collection, since both the Select Case and the recordset query read
        ' these two fields.
        MStr_TableName = clsInfo.GetTableName(MCStr_RepName, AStr_TabName, MBln_IsArea)
    End Sub

#Region "Member functions/subs"
    '-----------------------------------------------------------------------------
    ' Procedure 	: GetDetails
    ' Type			: Sub
    ' Inputs		: None
    ' Purpose	  	: Collect Site Area Information
    '-----------------------------------------------------------------------------
    Public Sub GetDetails()

        ' Interactive runs hand control to the updater, which raises ProcessStart; scheduled runs
        ' skip the updater and its cancel support.
        If Not MBlnScheduleReportType Then
            processStatusUpdater.CanCancel = True
            processStatusUpdater.StartProcess(Nothing, "", Nothing)
        Else
            Collect_Site_Area_Information()
        End If

    End Sub

    ''' <summary>
    ''' Runs the same collection as the scheduled path, but under the updater's process.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Collect_Site_Area_Information()
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure 	: Collect_Site_Area_Information
    ' Type			: Sub
    ' Inputs		: None
    ' Purpose	  	: Collect site Area Information
    '-----------------------------------------------------------------------------
    Public Sub Collect_Site_Area_Information()
        ' With Resume Next in the handler, a failing step is logged and execution continues at the
        ' next statement, so cleanup is still reached after a collector fails.
        On Error Goto L0

        ' Only interactive runs clear the tables first; scheduled runs keep existing rows.
        If Not MBlnScheduleReportType Then clsInfo.ClearAllTables(MObj_global,MStr_DBPath)

        If Not MBlnScheduleReportType Then
            processStatusUpdater.OnProcessStatusUpdate("Collecting details...")
        Else
            SetStatus(PObj_Status, "Collecting details")
        End If

1:
        ' The numeric labels before steps are what Err.Erl reports, so the log shows which step
        ' failed.
        MObj_Cn = MObj_global.OpenConnection(MStr_DBPath)

2:
        ' The always-false condition returns no rows, giving a recordset with the table's columns;
        ' an unset table name makes this query text invalid.
        MObj_Rs = MObj_global.OpenQuery("select * from " & MStr_TableName & " Where 1=2",MObj_Cn)

3:
        InitObject()

        ' A tab name matching no Case collects nothing but still falls through to cleanup.
        Select Case MStr_TabName

#Region "Site Information"


            Case "Site Summary"

                MStr_StatusText = "Retrieving Summary information"
4:
                CollectSummary()

            Case "Site Settings"

                MStr_StatusText = "Retrieving Configuration information"
5:
                CollectConfig()
#End Region


#Region "Site Usage Summary Tab"

            Case "Page Hits"

                MStr_StatusText = "Retrieving information about the files accessed"
                CheckForPermissions()
12:             CollectForFilesAccessed()

            Case "Site Visitors"

                MStr_StatusText = "Retrieving User information"
                CheckForPermissions()

13:             CollectForVisitedUsers()

            Case "Site Hits Summary"

                MStr_StatusText = "Retrieving Site Usage Summary information"
                CheckForPermissions()
                CollectForSiteHitsSummary()
                ' The hits summary is gathered first, then copied on by LoadSummaryToMainTable, so
                ' these two calls must stay in this order.
                LoadSummaryToMainTable()
#End Region

#Region "Site Security Summary Tab"
            Case "Site Users"

                MStr_StatusText = "Retrieving Site User information"
8:             LoadSiteUsers()

            Case "Site Groups"

                MStr_StatusText = "Retrieving Site Group information"
10:             ProcessSiteGroups()

            Case "Cross-site Groups"

                MStr_StatusText = "Retrieving Cross-site Group information"
11:             CollectForCrossSiteGroups()
#End Region

            Case "Alerts"

                MStr_StatusText = "Retrieving Alert information"
7:          GetAlerts()

            Case "Web Pages"

                MStr_StatusText = "Retrieving Web Page infomration"
                CheckForPermissions()
14:             CollectForWebPages()

            Case "Web Parts"

                MStr_StatusText = "Retrieving Web Part information"
                CheckForPermissions()

15:             CollectForWebParts()

            Case "Site Templates"

                MStr_StatusText = "Retrieving Site Template information"
                CollectForSiteTemplates()

        End Select

        ' Releases the connection and the site objects opened by InitObject; the null checks cover
        ' an InitObject that failed before assigning them.
        MObj_Rs.Close
        MObj_Rs = Nothing
        MObj_Cn.Close
        MObj_Cn = Nothing
        If Not MObj_Site Is Nothing Then MObj_Site.Close()
        MObj_Site = Nothing
        If Not MObj_SiteCollection Is Nothing Then
            MObj_SiteCollection.Close()
            MObj_SiteCollection.Dispose()
            MObj_SiteCollection = Nothing
        End If

        Exit Sub

L0:
        ' Err.Erl gives the last numeric label passed, so the log points at the step that raised
        ' the error.
        MObj_global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure 	: processStatusUpdater_ProcessCancel
    ' Type			: Sub
    ' Inputs		: sender : Object
    '                 e : Cancel (by Ref.)
    ' Purpose		: Processes cancel notification
    '-----------------------------------------------------------------------------
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Only the flag stops work; loops see it on their next iteration, and CanCancel is turned
        ' off so the request is not repeated.
        processCancelRequest = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
    End Sub

#End Region

#Region "Member variables"
    ''' <summary>
    ''' No type is declared, so each of these properties returns its error string as Object.
    ''' </summary>
    Public ReadOnly Property PermErrors()
        Get
            PermErrors = GStr_PermError
        End Get
    End Property

    Public ReadOnly Property InvalidWebs()
        Get
            InvalidWebs = GStr_InvalidWebs
        End Get
    End Property

    Public ReadOnly Property ConfigDBErrors()
        Get
            ConfigDBErrors = GStr_ConfigDBError
        End Get
    End Property

    '-----------------------------------------------------------------------------
    ' Procedure 	: InitObject
    ' Type			: Sub
    '-----------------------------------------------------------------------------
    Private Sub InitObject()

        ' MObj_Site is the root web of the URL's site collection and is the web summarised in
        ' single-site runs.
        MObj_SiteCollection = New SPSite(MStr_Url)
        MObj_Site = MObj_SiteCollection.OpenWeb()

        ' In area mode, the portal area for the same URL is also resolved into MObj_Area.
        If MBln_IsArea Then
            InitArea()
        End If

    End Sub

    ''' <summary>
    ''' Resolves the portal area for MStr_Url by opening a separate site to read the web ID and
    ''' finding the portal context through GetCntxt. Under Resume Next a failure leaves MObj_Ctx or
    ''' MObj_Area at whatever value it last held.
    ''' </summary>
    Private Sub InitArea()
        On Error Resume Next
        Dim ObjUri As Uri
        Dim MObj_Web As SPWeb
        Dim MObj_TopologyMgr As TopologyManager
        Dim MObj_PortalSites As Object
        Dim ObjSite As SPSite

1:      ObjUri = New Uri(MStr_Url)

2:      MObj_TopologyMgr = New TopologyManager()

3:      MObj_PortalSites = MObj_TopologyMgr.PortalSites

4:      ObjSite = New SPSite(MStr_Url)
        MObj_Web = ObjSite.OpenWeb

5:      MObj_Ctx = GetCntxt(MStr_Url)

6:      MObj_Area = AreaManager.GetArea(MObj_Ctx, MObj_Web.ID)

7:      ObjUri = Nothing
8:      MObj_TopologyMgr = Nothing
        ' The temporary web and site are disposed here, while the shared MObj_Site stays open.
        MObj_Web.Close()
        MObj_Web.Dispose()
        ObjSite.Close()
        ObjSite.Dispose()
9:      MObj_Web = Nothing
    End Sub

    ''' <summary>
    ''' Same lookup as InitArea, but for any URL, returning the area as Object; as a side effect it
    ''' overwrites the shared MObj_Ctx field with the context for this URL.
    ''' </summary>
    Private Function GetArea(ByVal AStr_Url As String)
        On Error Resume Next
        Dim MObj_Web As SPWeb
        Dim ObjID As Guid
        Dim ObjSite As SPSite
        Dim MObj_TopologyMgr As TopologyManager
        Dim ObjUri As Uri

1:      ObjUri = New Uri(AStr_Url)

2:      MObj_TopologyMgr = New TopologyManager()

4:      ObjSite = New SPSite(AStr_Url)
        MObj_Web = ObjSite.OpenWeb

5:      MObj_Ctx = GetCntxt(AStr_Url)

6:      ObjID = MObj_Web.ID

7:      ObjUri = Nothing
8:      MObj_TopologyMgr = Nothing
        ' The web ID was copied before disposal, so the area lookup below no longer needs the web.
        MObj_Web.Close()
        MObj_Web.Dispose()
        ObjSite.Close()
        ObjSite.Dispose()
9:      MObj_Web = Nothing
10:     GetArea = AreaManager.GetArea(MObj_Ctx, ObjID)
    End Function

    ''' <summary>
    ''' Finds the portal hosted on the URL's virtual server and returns its context. It returns
    ''' Nothing when no portal matches or when any step fails, and in the failure case the URL is
    ''' logged.
    ''' </summary>
    Private Function GetCntxt(ByVal AStr_Url As String)

        On Error GoTo L0

1:
2:
3:

        Dim objUri As Uri
        Dim objGlobalAdmin As SPGlobalAdmin
        Dim objVirtualServer As SPVirtualServer
        Dim objTopologyMgr As TopologyManager
        Dim objPortalSite As PortalSite
        Dim objPortalSiteWanted As PortalSite

        objUri = New Uri(AStr_Url)
4:      objGlobalAdmin = New SPGlobalAdmin()
5:      objVirtualServer = objGlobalAdmin.OpenVirtualServer(objUri)
6:      objTopologyMgr = New TopologyManager()

        ' Takes the first portal whose virtual server ID, or failing that its own ID, equals the
        ' virtual server's ID, so any later matches are ignored.
        For Each objPortalSite In objTopologyMgr.PortalSites
            If objPortalSite.VirtualServer.ID.Equals(objVirtualServer.VirtualServerId) = True Then
                objPortalSiteWanted = objPortalSite
                Exit For
            ElseIf objPortalSite.ID.Equals(objVirtualServer.VirtualServerId) = True Then
                objPortalSiteWanted = objPortalSite
                Exit For
            End If
        Next

        objUri = Nothing
        objGlobalAdmin.Dispose()
        objGlobalAdmin = Nothing
        objTopologyMgr = Nothing
        objVirtualServer = Nothing

        ' With no matching portal, returning Nothing keeps PortalApplication.GetContext from being
        ' called with no portal.
        If objPortalSiteWanted Is Nothing Then
            GetCntxt = Nothing
            Exit Function
        End If

        ' The context is obtained by portal ID, so the match above decides which portal's areas
        ' can be found.
        GetCntxt = PortalApplication.GetContext(objPortalSiteWanted.ID)
        Exit Function
L0:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_Url)
        ' After logging, the caller receives Nothing and must handle a missing context.
        GetCntxt = Nothing
    End Function

    ''' <summary>
    ''' Permissions are checked before the WSS or SPS summary is chosen by clsInfo.GB_IsWss.
    ''' </summary>
    Private Sub CollectSummary()
        On Error GoTo L0


1:      CheckForPermissions()

2:      If clsInfo.GB_IsWss Then
3:          CollectSummaryForWSS()
        Else
4:          CollectSummaryForSPS()
        End If

        Exit Sub
L0:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Summarises either every web on the virtual server or only the target web, sharing one
    ''' running counter across GetSiteSummary calls.
    ''' </summary>
    Private Sub CollectSummaryForWSS()

        On Error GoTo L0

        Dim MI_WebsCount As Integer
        Dim MI_WebCounter As Integer = 0

        If MB_IsVS Then
            Dim MObj_GlobalAdmin As SPGlobalAdmin
            Dim MObj_VirtualServer As SPVirtualServer
            Dim MObj_SPSite As SPSite
            Dim MObj_SPSites As SPSiteCollection
            Dim MObj_Webcoll As SPWebCollection
            Dim MObj_Web As SPWeb

            MObj_GlobalAdmin = New SPGlobalAdmin
1:          MObj_VirtualServer = MObj_GlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
2:          MObj_SPSites = MObj_VirtualServer.Sites
            ' The total is counted across the whole virtual server up front, so the counter passed
            ' with each web is measured against all webs rather than one site collection's.
            MI_WebsCount = VSWebsCount()

4:          For Each MObj_SPSite In MObj_SPSites
                ' Checked once per site collection; after the inner loop exits on cancel, this
                ' check ends the outer loop at the next site.
                If processCancelRequest Then Exit For

5:              MObj_Webcoll = MObj_SPSite.AllWebs

6:              For Each MObj_Web In MObj_Webcoll
                    ' The current web is disposed before leaving, because the normal disposal
                    ' below is skipped.
                    If processCancelRequest Then
                        MObj_Web.Close()
                        MObj_Web.Dispose()
                        Exit For
                    End If
7:                  Call GetSiteSummary(MObj_Web, MI_WebsCount, MI_WebCounter)
                    ' Each web is released right after its summary, so only one web from AllWebs
                    ' is open at a time.
                    MObj_Web.Close()
                    MObj_Web.Dispose()
                    MObj_Web = Nothing
8:              Next

                MObj_SPSite.Close()
                MObj_SPSite.Dispose()
                MObj_SPSite = Nothing
                ' A collection is forced after each site collection to limit memory use across
                ' large virtual servers.
                GC.Collect()
9:          Next

10:         MObj_VirtualServer = Nothing
            MObj_GlobalAdmin.Dispose()
            MObj_GlobalAdmin = Nothing
11:         Exit Sub
        End If

        ' In non-virtual-server mode the count covers MObj_Site's webs, but only MObj_Site itself
        ' is summarised.
        MI_WebsCount = GetWebCount(MObj_Site)


13:     Call GetSiteSummary(MObj_Site, MI_WebsCount, MI_WebCounter)
        MObj_Site.Close()
14:     MObj_Site = Nothing
15:     Exit Sub

L0:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub

    ''' <summary>
    ''' Follows the WSS walk, but sends area and portal webs to GetAreaSummary; in area mode outside
    ''' a virtual server it summarises MObj_Area through CollectAreaSummary and then clears it.
    ''' MObj_Web is declared at method level so the error handler can log its URL.
    ''' </summary>
    Private Sub CollectSummaryForSPS()
        On Error GoTo L0
        Dim MI_WebsCount As Integer
        Dim MI_WebCounter As Integer = 0
        Dim MObj_Web As SPWeb
        ' Because VB's Or does not short-circuit, both clsInfo.IsArea and clsInfo.IsPortal run for
        ' every web inside this loop.
        If MB_IsVS Then
            Dim MObj_GlobalAdmin As SPGlobalAdmin
            Dim MObj_VirtualServer As SPVirtualServer
            Dim MObj_SPSite As SPSite
            Dim MObj_SPSites As SPSiteCollection
            Dim MObj_Webcoll As SPWebCollection


            MObj_GlobalAdmin = New SPGlobalAdmin
1:          MObj_VirtualServer = MObj_GlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
2:          MObj_SPSites = MObj_VirtualServer.Sites
            MI_WebsCount = VSWebsCount()

4:          For Each MObj_SPSite In MObj_SPSites
                If processCancelRequest Then Exit For
5:              MObj_Webcoll = MObj_SPSite.AllWebs

6:              For Each MObj_Web In MObj_Webcoll
                    If processCancelRequest Then
                        MObj_Web.Close()
                        MObj_Web.Dispose()
                        Exit For
                    End If
7:                  If clsInfo.IsArea(MObj_global,MObj_Web.Url) Or clsInfo.IsPortal(MObj_Web.Url) Then
8:                      GetAreaSummary(GetArea(MObj_Web.Url), False, MI_WebsCount, MI_WebCounter)
9:                  Else
11:                     GetSiteSummary_SPS(MObj_Web, MI_WebsCount, MI_WebCounter)
13:                 End If
                    ' Each web is closed whichever branch summarised it, and a collection is
                    ' forced per web as well as per site.
                    MObj_Web.Close()
                    MObj_Web.Dispose()
                    MObj_Web = Nothing
                    GC.Collect()
14:             Next

                MObj_SPSite.Close()
                MObj_SPSite.Dispose()
                MObj_SPSite = Nothing
                GC.Collect()
15:         Next

16:         MObj_VirtualServer = Nothing
            MObj_GlobalAdmin.Dispose()
            MObj_GlobalAdmin = Nothing
17:         Exit Sub
        End If

18:     If MBln_IsArea Then
19:         CollectAreaSummary()
20:         MObj_Area = Nothing
21:     Else
            ' Non-area sites get the SPS site summary with a web count taken from MObj_Site.
            MI_WebsCount = GetWebCount(MObj_Site)
23:         GetSiteSummary_SPS(MObj_Site, MI_WebsCount, MI_WebCounter)
            MObj_Site.Close()
24:         MObj_Site = Nothing
25:     End If
        GC.Collect()
26:     Exit Sub

L0:
        ' The URL is added to the log only when a web loop has assigned MObj_Web.
        If MObj_Web Is Nothing Then
            MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Else
            MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, MObj_Web.Url)
        End If
        Resume Next
    End Sub
#End Region

End Class
