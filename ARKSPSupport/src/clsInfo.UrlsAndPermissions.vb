' Helpers for a SharePoint reporting tool that resolve lists, virtual servers, site titles,
' managed paths and portal areas from URLs, check that IIS and at least one extended virtual
' server are ready, and build messages listing missing user rights. Methods that open an
' SPSite/SPWeb dispose the web and then its site before returning. The On Error methods log
' through the passed JalreNo.clsGlobal object and return an empty string or a message instead of
' throwing. Permission checks flow from HasSitePermission, which picks a per-report checker by
' report name; that checker appends missing-right labels to a ByRef message.
Imports System.Math
Imports System.Convert
Imports System.Security.Cryptography
Imports System.Xml
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Administration
Imports ARKSPParser.clsParsePortalArea
Imports IISLog

Partial Public Class clsInfo

    ''' <summary>
    ''' Returns the root folder name of the list at AStrUrl, or Nothing when no list in the owning
    ''' web has that URL. The web is located by stripping the list segment and any "Lists" segment
    ''' from the URL.
    ''' </summary>
    Public Shared Function GetInternalListNameFromUrl(AObjGlobal As JalreNo.clsGlobal, AStrUrl As String) As String
        Dim strUrl As String = ""
        Dim spWeb As SPWeb
        Dim objList As SPList
        Dim splist As SPListCollection
        Dim flag As Boolean
        Dim mystrListName As String
        mystrListName = ""
        flag = False
        strUrl = AStrUrl
        If strUrl.EndsWith("/") Then
            strUrl = Mid(AStrUrl, 1, AStrUrl.Length - 1)
        End If
        mystrListName = Mid(strUrl, InStrRev(strUrl, "/", -1, CompareMethod.Binary) + 1)
        strUrl = Mid(strUrl, 1, InStrRev(strUrl, "/", -1, CompareMethod.Binary) - 1)

        If LCase(strUrl & "/").EndsWith("/lists/") Then
            strUrl = Mid(strUrl, 1, strUrl.LastIndexOf("/"))
        End If

        ' The SPSite is created inline and only reachable through spWeb.Site, which is why the
        ' site is disposed through the web below.
        spWeb = New SPSite(strUrl).OpenWeb
        splist = spWeb.Lists
        splist.IncludeRootFolder = True
        For Each objList In splist
            ' Matching ignores case, and TrimEnd removes every trailing slash from the input, so
            ' "…/Tasks" and "…/Tasks//" match the same list.
            If LCase(objList.ParentWeb.Url & "/" & objList.RootFolder.Url) = LCase(AStrUrl.TrimEnd("/"c)) Then
                flag = True
                Exit For
            End If
        Next
        ' This is the root folder name, which can differ from the list's display title. It is read
        ' before the web and its site are released.
        If flag Then mystrListName = objList.RootFolder.Name
        spWeb.Dispose()
        spWeb.Site.Dispose()

        ' Nothing, not an empty string, tells the caller no list matched.
        If Not flag Then
            Return Nothing
        End If
        Return mystrListName
    End Function

#Region "ModFunctions_Ftn"


    ''' <summary>
    ''' Returns an empty string when the checks pass, or a message for the user. Only virtual
    ''' servers whose IIS instance is in a state other than 4 or 6 are counted as running, and only
    ''' those are checked for a virtual server state of 1.
    ''' </summary>
    Public Shared Function CheckIIS(ByVal AObjGlobal As JalreNo.clsGlobal) As String
        On Error GoTo LocalError
        Dim objVSCollection As SPVirtualServerCollection
        Dim objVirtualServer As SPVirtualServer
        Dim objGlobalAdmin As New SPGlobalAdmin
        Dim lngCount As Long
        Dim lngExtendedCount As Long
        Dim strSiteError As String
        Dim iis As Object

        objVSCollection = objGlobalAdmin.VirtualServers
        lngCount = 0
        lngExtendedCount = 0

        For Each objVirtualServer In objVSCollection

            ' Each virtual server is looked up in the IIS metabase by its instance ID; if the
            ' lookup fails, control jumps to LocalError and the error text is returned.
            iis = GetObject("IIS://localhost/w3svc/" & objVirtualServer.IISInstanceId.ToString(), Nothing)
            If Not (iis.ServerState = 4 Or iis.ServerState = 6) Then
                lngExtendedCount = lngExtendedCount + 1
                ' Once the state equals 1 the first test is also true, so only a state of 1 is
                ' counted.
                If objVirtualServer.State <> CType(2, SPVirtualServerState) And objVirtualServer.State = CType(1, SPVirtualServerState) Then
                    lngCount = lngCount + 1
                End If
            End If
        Next objVirtualServer

        ' The IIS test comes first, so a machine with no running IIS instances reports the
        ' services message, not the extended-site message.
        If lngExtendedCount = 0 Then
            AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, "CUSTOM - IIS Service not running.", "")
            Return "ARKSP is unable to proceed. Ensure the following services are running " & vbCrLf & " - IIS Admin Service" & vbCrLf & " - World Wide Web Publishing Service"
        End If

        If lngCount = 0 Then
            AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, "CUSTOM - No extended site found.", "")
            Return "ARKSP is unable to proceed. Ensure atleast one site is extended and in ready state."
        End If

        Return ""
LocalError:
        strSiteError = Err.Description
        AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Return "ARKSP is unable to proceed." & vbCrLf & strSiteError
    End Function

    ''' <summary>
    ''' Returns the URL of the first virtual server whose description equals AStr_VSDescription
    ''' exactly (case-sensitive), or "" when none matches or an error occurs.
    ''' </summary>
    Public Shared Function GetURLFromDescription(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_VSDescription As String) As String
        On Error GoTo LocalError
        Dim objGlobalAdmin As New SPGlobalAdmin
        Dim objVirtualServerCollection As SPVirtualServerCollection
        Dim objVirtualServer As SPVirtualServer
        objVirtualServerCollection = objGlobalAdmin.VirtualServers
        For Each objVirtualServer In objVirtualServerCollection
            If objVirtualServer.Description = AStr_VSDescription Then
                GetURLFromDescription = Mid(objVirtualServer.Url.ToString(), 1, objVirtualServer.Url.ToString().Length - 1)
                Exit Function
            End If
        Next objVirtualServer
        GetURLFromDescription = ""
        Exit Function
LocalError:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AStr_VSDescription)
        GetURLFromDescription = ""
    End Function

    Public Shared Function GetDescriptionFromURL(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_VSURL As String) As String
        On Error GoTo LocalError
        Dim objGlobalAdmin As New SPGlobalAdmin
        Dim objVirtualServer As SPVirtualServer
        ' A malformed URL or unknown virtual server raises an error, which is logged and turned
        ' into "".
        objVirtualServer = objGlobalAdmin.OpenVirtualServer(New Uri(AStr_VSURL))
        GetDescriptionFromURL = objVirtualServer.Description
        Exit Function
LocalError:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AStr_VSURL)
        GetDescriptionFromURL = ""
    End Function

    ''' <summary>
    ''' Returns the title of the web that AStr_VSURL opens, or "" after logging any error.
    ''' </summary>
    Public Shared Function GetSiteNameFromURL(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_VSURL As String) As String
        On Error GoTo LocalError
        Dim objsite As New SPSite(AStr_VSURL)
        Dim objWeb As SPWeb
        objWeb = objsite.OpenWeb
        GetSiteNameFromURL = objWeb.Title
        objWeb.Dispose()
        objsite.Dispose()
        Exit Function
LocalError:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AStr_VSURL)
        GetSiteNameFromURL = ""
    End Function


    'Function Name  : GetManagedPaths
    'Description    : This function gives the collection of managed paths in a given site
    'Returns        : Collection of managed pahts
    'Parameters     : AObj_Global - Global object of JalreNo.clsGlobal
    '               : Vserver - SPVirtualServer object containing the reference to the site collection
    Public Shared Function GetManagedPaths(ByVal AObj_Global As JalreNo.clsGlobal, ByVal Vserver As SPVirtualServer) As Microsoft.VisualBasic.Collection
        On Error GoTo LocalError
        Dim i As Integer = Nothing
        Dim strPaths As String = Nothing
        Dim strWebPart As String = Nothing
        Dim objManagedPaths As New Microsoft.VisualBasic.Collection
        Dim xmldoc As New XmlDocument
        ' The managed paths are reached by position in the configuration XML: the document's
        ' second child, its second child, and then that node's first child, whose children each
        ' hold one path.
        xmldoc.LoadXml(Vserver.Config.ToXmlString)
        Dim objXmlNodelist = CType(xmldoc, XmlNode).ChildNodes
        Dim ConfigDataNode As XmlNode = CType(objXmlNodelist.Item(1), XmlNode)
        Dim nodeAdministration As XmlNode = CType(ConfigDataNode, XmlNode).ChildNodes.Item(1)
        Dim nodeMP As XmlNode = CType(nodeAdministration, XmlNode).ChildNodes.Item(0)
        For i = 0 To nodeMP.ChildNodes.Count - 1
            Dim XMLPortalNode As Xml.XmlNode = nodeMP.ChildNodes.Item(i)
            If XMLPortalNode.InnerText <> "/" Then
                ' The root path "/" is skipped, and a trailing "*" is removed, so "sites*" is
                ' added as "sites".
                objManagedPaths.Add(IIf(XMLPortalNode.InnerText.EndsWith("*"), Mid(XMLPortalNode.InnerText, 1, XMLPortalNode.InnerText.Length - 1), XMLPortalNode.InnerText))
            End If
        Next i
        Return objManagedPaths
' After logging, Resume Next continues at the statement after the failing one, so the method can
' still return a partly filled or empty collection.
LocalError:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString())
        Resume Next
    End Function

    ''' <summary>
    ''' Gets the portal area whose ID equals the ID of the web at AStr_URL, using the context from
    ''' GetCntxt. There is no error handler, so failures reach the caller.
    ''' </summary>
    Public Shared Function GetArea(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_URL As String) As Microsoft.SharePoint.Portal.SiteData.Area
        Dim objArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim objUri As New Uri(AStr_URL)
        Dim objTopologyManager As New TopologyManager
        Dim objPortalContext As Object
        Dim objWeb As SPWeb = New SPSite(AStr_URL).OpenWeb
        objPortalContext = GetCntxt(AObj_Global, AStr_URL)
        objArea = Microsoft.SharePoint.Portal.SiteData.AreaManager.GetArea(objPortalContext, objWeb.ID)
        objWeb.Dispose()
        objWeb.Site.Dispose()
        Return objArea
    End Function

    ''' <summary>
    ''' Walks an area and its qualifying sub-areas depth first, appending " OR [Site] =" plus the
    ''' quoted web URL for each to strQuery. Because strQuery is ByRef, every recursive call adds to
    ''' the same string, and the return value is that final string.
    ''' </summary>
    Public Shared Function EnumerateAreas(ByVal AObj_Global As JalreNo.clsGlobal, ByVal Area As Microsoft.SharePoint.Portal.SiteData.Area, ByRef strQuery As String) As String
        Dim objSite As SPWeb
        Dim objArea As Microsoft.SharePoint.Portal.SiteData.Area
        objSite = New SPSite(Area.Web.Url()).OpenWeb
        ' Each clause starts with " OR ", so the first one joins whatever strQuery held on entry;
        ' an area with two qualifying children adds three clauses.
        strQuery = strQuery & " OR [Site] =" & AObj_Global.Quotes(objSite.Url)
        objSite.Close()
        objSite.Dispose()
        objSite.Site.Dispose()

        For Each objArea In Area.Areas
            ' And binds tighter than Or, so a child is visited when it is neither a keyword item
            ' nor a system area, or when its web template is "SPS" whatever its flags.
            If Not objArea.IsKeywordItem And Not objArea.System Or objArea.Web.WebTemplate.ToUpper() = "SPS" Then
                EnumerateAreas(AObj_Global, objArea, strQuery)
            End If
        Next
        EnumerateAreas = strQuery
    End Function

#End Region

#Region "Permission Check"


    ''' <summary>
    ''' The missing-right message is built by ListPermCheck through the ByRef argument; AObj_Global
    ''' is not used here.
    ''' </summary>
    Public Shared Function HasListPermission(ByVal AObj_Global As JalreNo.clsGlobal, ByVal web As SPWeb, ByVal AStrTabName As String) As String
        Dim strPermissions As String = ""
        ListPermCheck(AStrTabName, web, strPermissions)
        Return strPermissions
    End Function

    ''' <summary>
    ''' Chooses the checker by exact, case-sensitive report name. Any other name reaches Case Else
    ''' and the function returns Nothing.
    ''' </summary>
    Public Shared Function HasSitePermission(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStrReportName As String, ByVal AStrTabName As String, ByVal Web As SPWeb) As String
        Dim strPermissions As String = ""
        Select Case AStrReportName
            Case "VIRTUALSERVER"
                VirtualServerPermCheck(AStrTabName, Web, strPermissions)
                Return strPermissions

            Case "SITE"
                SitePermCheck(AStrTabName, Web, strPermissions)
                Return strPermissions

            Case "PORTAL"
                PortalPermCheck(AStrTabName, Web, strPermissions)
                Return strPermissions

            Case Else

        End Select
    End Function

    ''' <summary>
    ''' For each right the current user lacks on AWeb, a label is added to strPermissionsMsg. The
    ''' first label sets the message, and later ones go on a new line after a tab. For example,
    ''' missing View Pages and Manage Web Site gives " - View Pages" &amp; vbCrLf &amp; vbTab &amp;
    ''' " - Manage Web Site". A tab name with no Case leaves the message unchanged.
    ''' </summary>
    Public Shared Sub VirtualServerPermCheck(ByVal AStrTabName As String, ByVal AWeb As SPWeb, ByRef strPermissionsMsg As String)
        Select Case AStrTabName
            Case "Site Collection Summary"
                If AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) = False Then
                    ' IIf evaluates all its arguments, so every string here is built even when the
                    ' message is empty.
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - Manage Browse Directories"))
                End If

                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - View Pages"))
                End If

                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageWeb) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Web Site", IIf(InStr(strPermissionsMsg, " - Manage Web Site") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - Manage Web Site"))
                End If

                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageRoles) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Site Groups", IIf(InStr(strPermissionsMsg, " - Manage Site Groups") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - Manage Site Groups"))
                End If

            Case "Disk Quota Limits and Usage"
                If AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - Manage Browse Directories"))
                End If
                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - View Pages"))
                End If
                ' Of these tabs, only the disk quota tab also needs the usage-data right.
                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewUsageData) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Usage Data", IIf(InStr(strPermissionsMsg, " - View Usage Data") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - View Usage Data"))
                End If

            ' The Web Parts tab checks just one right, the right to view list items.
            Case "Web Parts"
                If AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewListItems) = False Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Items", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbCrLf & vbTab & " - View Items"))
                End If

        End Select
    End Sub

#End Region

End Class
