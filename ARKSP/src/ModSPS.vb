' Walks the area hierarchy of a SharePoint Portal Server virtual server for several purposes. It
' records each area's users in a database table, counts areas, builds OR-filter fragments of area
' URLs, and fills Windows Forms tree nodes with child areas. A portal site is resolved by
' comparing a GUID first with each portal site's virtual server ID and then with the site's own
' ID, and the matching site's ID yields the PortalContext or SPSite used for area lookups. Errors
' are passed to GObjGlobal.Log_Error with Err.Erl, the numbered label of the failing line, and
' most handlers then resume at the next statement.
Option Explicit On

Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Portal.SiteData
Imports ARKSP.modFunctions
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Security

Imports ARKSPSupport

Module ModSPS

    ''' <summary>
    ''' Module fields are initialized in the order they are written, so tm must stay above Sites;
    ''' otherwise tm.PortalSites would be read from Nothing.
    ''' </summary>
    Dim tm As New TopologyManager
    Private Sites As PortalSiteCollection = tm.PortalSites
    Dim pc1 As Microsoft.SharePoint.Portal.Security.PermissionCollection
    Dim pc2 As Permission
    Private portalContext As PortalContext

    ''' <summary>
    ''' Reads the portal permissions of one area web and adds a row to table strTbl for each user
    ''' not already listed. A row holds the virtual server description, web URL, login name and
    ''' rights mask text. The insert is positional through Fields(0) to Fields(3), so the table's
    ''' first four columns must be in that order. A user counts as new when a filter on all three
    ''' key columns finds no row; for description D, web W and login L, an empty match adds the row
    ''' D, W, L, mask.
    ''' </summary>
    Public Sub AreaUsers(ByVal VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal ctx As PortalContext, ByVal web As Microsoft.SharePoint.SPWeb, ByVal strTbl As String)
        On Error GoTo error_handler
1:      Dim perms As PermissionCollection = Microsoft.SharePoint.Portal.Security.SecurityManager.ManageAreaSecurity(ctx, web.ID)

2:      MDIform.Status.Panels(2).Text = "Retrieving user information for '" & web.Url & "'"
        ' Declared without a type, so both the connection and the recordset are late-bound. A
        ' connection is opened for each web and closed before the method returns.
        Dim connection
        connection = GObjGlobal.OpenConnection(GStrDBName)

        Dim rs
3:      rs = GObjGlobal.OpenQuery("select * from " & strTbl, connection)

        Dim perm As Permission
        Dim usr As Microsoft.SharePoint.Portal.Security.User

4:      For Each perm In perms
            ' Inside the loop, failing statements are skipped instead of jumping to error_handler,
            ' so Err.Number must be checked right after reading the member.
            On Error Resume Next

5:          usr = perm.Member
            ' A nonzero Err.Number means perm.Member could not be read into a User, and that
            ' permission is skipped with no row written.
            If Err.Number = 0 Then
                With rs
222:                .filter = ""
                    ' Field positions include the virtual server description and the web
                    ' where the role has been assigned in SharePoint Portal Server.
333:                .Filter = "[Virtual Server]=" & GObjGlobal.Quotes(VirtualServer.Description) & " And [Web Url]= " & GObjGlobal.Quotes(web.Url) & " And [User]=" & GObjGlobal.Quotes(usr.LoginName)
56:                 .Requery()
45:                 If .eof Then
6:                      .AddNew()
7:                      .Fields(0).Value = VirtualServer.Description
8:                      .Fields(1).Value = web.Url
9:                      .Fields(2).Value = usr.LoginName
10:                     .Fields(3).Value = perm.PortalMask.ToString
11:                     .Update()
                    End If

                    ' Clearing the filter restores the full recordset before the next lookup, and
                    ' Err.Clear leaves no stale error number for the next member's check.
                    .Filter = ""
                    Err.Clear()
                End With
            End If

        Next perm
        rs.Close()
        rs = Nothing

        connection.Close()
        connection = Nothing
        Exit Sub

        '''''---------------------------------------------------------------------------
        ''''' The error handler begins here.
error_handler:
        ' Err.Erl reports the numbered label (1 to 11, 45, 56, 222, 333) nearest the failure.
        ' Resume Next then continues after the failing statement, so a single error does not end
        ' the run.
        GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub

    ''' <summary>
    ''' Depth-first walk: records the users of ara's own web, then recurses into each child that is
    ''' not a keyword item, so a whole branch is written before its next sibling. The SPSite and
    ''' SPWeb opened here are disposed only after all children return, so each recursion level keeps
    ''' one site open.
    ''' </summary>
    Public Sub EnumAreaUsers(ByVal ara As Microsoft.SharePoint.Portal.SiteData.Area, ByVal ctx As Microsoft.SharePoint.Portal.PortalContext, ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal strTbl As String)
        On Error GoTo error_handler

        ' Also stops the recursion if the Areas collection yields a Nothing child.
        If ara Is Nothing Then Exit Sub

        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area

        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As Microsoft.SharePoint.SPSite
1:      site = New Microsoft.SharePoint.SPSite(ara.Web.Url)
        web = site.OpenWeb

2:      AreaUsers(Vserver, ctx, web, strTbl)

3:      For Each childArea In ara.Areas
            If Not childArea.IsKeywordItem Then
4:              EnumAreaUsers(childArea, ctx, Vserver, strTbl)
            End If
        Next childArea
        If Not web Is Nothing Then web.Dispose()
        If Not site Is Nothing Then site.Dispose()
        Exit Sub

error_handler:
        ' The log entry carries the web URL only when the web was opened before the error.
        Dim strWebUrl As String = ""
        If Not web Is Nothing Then strWebUrl = web.Url
        GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strWebUrl)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one to intCount for each qualifying area in the subtree. intCount is passed ByRef, so
    ''' all recursion levels share one counter. Children are visited only when their parent
    ''' qualifies; a root with two qualifying children, one of which has a system child, adds 3.
    ''' </summary>
    Public Sub EnumAreas(ByVal Ara As Microsoft.SharePoint.Portal.SiteData.Area, ByRef intCount As Short)
        On Error GoTo error_handler

        If Ara Is Nothing Then Exit Sub
        ' An area qualifies if it is neither a keyword item nor a system area, or if its web
        ' template is "SPS" in any letter case. VB's And and Or do not short-circuit, so
        ' Ara.Web.WebTemplate is evaluated even when the first part is already true.
        If (Ara.IsKeywordItem = False And Ara.System = False) Or Ara.Web.WebTemplate.ToUpper = "SPS" Then
            Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
            Dim web As Microsoft.SharePoint.SPWeb
            Dim site As New Microsoft.SharePoint.SPSite(Ara.Web.Url)
            web = site.OpenWeb
            ' The count is raised after the area's web has been opened; the site is disposed
            ' before recursing, so only one site is open at a time.
            intCount += 1
            If Not web Is Nothing Then web.Dispose()
            If Not site Is Nothing Then site.Dispose()

            For Each childArea In Ara.Areas
                EnumAreas(childArea, intCount)
            Next childArea
        End If

        Exit Sub
error_handler:

        GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub

    ''' <summary>
    ''' Entry point for recording users. It resolves the PortalContext from the virtual server URL,
    ''' finds the area of the root web, and hands each non-keyword child area to EnumAreaUsers.
    ''' Users of the root area itself are not recorded.
    ''' </summary>
    Public Sub EnumAraUsers(ByVal vserver As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal strTbl As String)
        On Error GoTo error_handler

        Dim Ara As Microsoft.SharePoint.Portal.SiteData.Area
        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim ctx As Microsoft.SharePoint.Portal.PortalContext

6:      ctx = GetCntxt(vserver.Url.ToString)

7:      Dim rootSite As New Microsoft.SharePoint.SPSite(vserver.Url.ToString)
        Dim rootWeb As Microsoft.SharePoint.SPWeb = rootSite.OpenWeb
        ' Only the root web's ID is needed for the area lookup, so the root web and site are
        ' disposed right after it.
        Ara = _
            Microsoft.SharePoint.Portal.SiteData.AreaManager.GetArea(ctx, _
            rootWeb.ID)
        rootWeb.Dispose()
        rootSite.Dispose()

8:      For Each childArea In Ara.Areas
            If Not childArea Is Nothing Then
9:              If Not childArea.IsKeywordItem Then
14:                 EnumAreaUsers(childArea, ctx, vserver, strTbl)
                End If
            End If
        Next childArea

        Exit Sub

error_handler:

        ' This handler has no Resume, so the first error anywhere in the walk ends EnumAraUsers
        ' after logging.
        GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, vserver.Url.ToString)

    End Sub
    ''' <summary>
    ''' Returns the first portal site whose virtual server ID, or failing that its own ID, equals
    ''' aGuid. It returns Nothing when none matches. The return type is Object, so callers read
    ''' members such as ID late-bound.
    ''' </summary>
    Public Function FindPortalSite(ByVal aGuid As Guid) As Object
        Dim MyTopMgr As New TopologyManager
        Dim psite As PortalSite
        Dim candidateId As Guid

        For Each psite In MyTopMgr.PortalSites
            candidateId = psite.VirtualServer.ID
            If candidateId.Equals(aGuid) Then
                MyTopMgr = Nothing
                Return psite
            End If
            candidateId = psite.ID
            If candidateId.Equals(aGuid) Then
                MyTopMgr = Nothing
                Return psite
            End If

        Next


        MyTopMgr = Nothing
        Return Nothing

    End Function

    ''' <summary>
    ''' Opens the virtual server for the URL and finds its portal site by the same two-ID comparison
    ''' as FindPortalSite. It then returns that site's PortalContext, or Nothing when no site
    ''' matches or any step fails.
    ''' </summary>
    Public Function GetCntxt(ByVal AStr_Url As String) As Object
        On Error GoTo error_handler
1:
2:
3:      Dim wurl As New Uri(AStr_Url)
4:      Dim VS As New Microsoft.SharePoint.Administration.SPGlobalAdmin
        Dim vsrv As Microsoft.SharePoint.Administration.SPVirtualServer
5:      vsrv = VS.OpenVirtualServer(wurl)

        Dim candidateSite, ps As Microsoft.SharePoint.Portal.Topology.PortalSite

        Dim candidateId As Guid



6:      Dim topology As New Microsoft.SharePoint.Portal.Topology.TopologyManager
        For Each candidateSite In topology.PortalSites
            candidateId = candidateSite.VirtualServer.ID
            If candidateId.Equals(vsrv.VirtualServerId) Then
                ps = candidateSite
                Exit For
            End If
            candidateId = candidateSite.ID
            If candidateId.Equals(vsrv.VirtualServerId) Then
                ps = candidateSite
                Exit For
            End If

        Next candidateSite
        topology = Nothing
        VS = Nothing
        vsrv = Nothing


        ' No matching portal site: Nothing is returned instead of calling GetContext.
        If ps Is Nothing Then
            Return Nothing
        End If

        Return Microsoft.SharePoint.Portal.PortalApplication.GetContext(ps.ID)

' Reached only through an error, because the Return above prevents fall-through; the URL is logged
' and Nothing returned.
error_handler:
        GObjGlobal.Log_Error("MODSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_Url)
        Return Nothing

    End Function

    ''' <summary>
    ''' Appends " OR [Site] =" plus the quoted URL for this area and then for each qualifying
    ''' descendant, using the same qualifying rule as EnumAreas. strQuery is ByRef and shared across
    ''' the recursion, so the result is also left in the caller's variable. Each fragment starts
    ''' with " OR ", so the caller must supply the leading condition. There is no error handler, so
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function EnumerateAreas(ByVal Area As Microsoft.SharePoint.Portal.SiteData.Area, ByRef strQuery As String) As String
        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As New Microsoft.SharePoint.SPSite(Area.Web.Url)
        web = site.OpenWeb

        strQuery = strQuery & " OR [Site] =" & GObjGlobal.Quotes(web.Url)
        web.Dispose()
        site.Dispose()
        For Each childArea In Area.Areas
            If (childArea.IsKeywordItem = False And childArea.System = False) Or _
                childArea.Web.WebTemplate.ToUpper = "SPS" Then
                EnumerateAreas(childArea, strQuery)
            End If
        Next childArea
        Return strQuery

    End Function


    ''' <summary>
    ''' Same walk as EnumerateAreas, but the fragments compare the [SiteName] column instead of
    ''' [Site].
    ''' </summary>
    Public Function GetSubQueryForList(ByVal Area As Microsoft.SharePoint.Portal.SiteData.Area, ByRef strQuery As String) As String
        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim web As Microsoft.SharePoint.SPWeb
        Dim site As New Microsoft.SharePoint.SPSite(Area.Web.Url)
        web = site.OpenWeb

        strQuery = strQuery & " OR [SiteName] =" & GObjGlobal.Quotes(web.Url)
        web.Dispose()
        site.Dispose()
        For Each childArea In Area.Areas
            If (childArea.IsKeywordItem = False And childArea.System = False) Or _
                childArea.Web.WebTemplate.ToUpper = "SPS" Then
                GetSubQueryForList(childArea, strQuery)
            End If
        Next childArea
        Return strQuery

    End Function

    ''' <summary>
    ''' Adds one tree node under AObjNode for each non-system child area that has a web.
    ''' AObjNode.Tag must be a one-character prefix followed by a URL, and Mid strips that prefix.
    ''' The ancestor just below the tree root must carry a virtual server in its Tag. Each new node
    ''' gets the tag "A" + root web URL + area WebUrl and an empty child node.
    ''' </summary>
    Public Function AddAreas(ByRef AObjNode As System.Windows.Forms.TreeNode, ByRef grdTemp As Object, ByVal blnTitle As Boolean, ByVal ABAllowMultiSelect As Boolean)
        On Error GoTo error_handler

        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim id As Guid
        Dim web As Microsoft.SharePoint.SPWeb
        Dim myarea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim strArea As String
        Dim areaNode As System.Windows.Forms.TreeNode
        Dim k As Integer
        Dim matchingSite As Object
        Dim aVsrv As Guid
1:      Dim vsrv As System.Windows.Forms.TreeNode = AObjNode

2:      Dim vsrv2 As System.Windows.Forms.TreeNode = AObjNode
3:      While Not vsrv2.Parent.Parent Is Nothing
4:          vsrv2 = vsrv2.Parent
5:      End While

        matchingSite = Nothing
        ' A matching portal site supplies the GUID for the root SPSite and the PortalContext;
        ' otherwise the virtual server ID itself is used.
        matchingSite = FindPortalSite(vsrv2.Tag.VirtualServerId)
        If matchingSite Is Nothing Then
            aVsrv = vsrv2.Tag.VirtualServerId
        Else
            aVsrv = matchingSite.ID
        End If

        Dim site As New Microsoft.SharePoint.SPSite(aVsrv)
        web = site.OpenWeb
6:      Dim ctx As Microsoft.SharePoint.Portal.PortalContext = Microsoft.SharePoint.Portal.PortalApplication.GetContext(aVsrv)
        Dim MyWeb As Microsoft.SharePoint.SPWeb
7:      Dim MySite As New Microsoft.SharePoint.SPSite(Mid(AObjNode.Tag, 2))
        MyWeb = MySite.OpenWeb
8:      id = MyWeb.ID
9:      myarea = Microsoft.SharePoint.Portal.SiteData.AreaManager.GetArea(ctx, id)
10:
11:     For Each childArea In myarea.Areas
12:         If Not childArea Is Nothing Then
13:             If Not childArea.Web Is Nothing Then
                    If childArea.System = False Then
                        strArea = web.Url & childArea.WebUrl
                        strArea = Mid(strArea, InStrRev(strArea, "/") + 1)
14:                     areaNode = New FennodexTreeNode(IIf(blnTitle, childArea.Title, strArea), 12, IIf(blnTitle, web.Url & childArea.WebUrl, childArea.WebUrl))
                        areaNode.ToolTipText = "URL: " & childArea.Web.Url & vbCrLf & "Title: " & childArea.Title & vbCrLf & "Name: " & Mid(childArea.Web.Url, childArea.Web.Url.LastIndexOf("/") + 2)
15:                     areaNode.Text = childArea.Title
16:                     areaNode.Tag = "A" & web.Url & childArea.WebUrl
                        ' Image 25 is applied when multi-select is allowed and the input is not a
                        ' list; the checks below can replace it.
                        If ABAllowMultiSelect And Not GObjInputInfo.blnIsList Then
                            areaNode.ImageIndex = 25
                            areaNode.SelectedImageIndex = 25
                        End If

                        If ABAllowMultiSelect Then
                            ' Grid rows start at 1, skipping header row 0. A row whose column 1
                            ' equals the node's URL (tag without its "A") sets image 26.
                            For k = 1 To CInt(grdTemp.Rows) - 1
                                If grdTemp.TextMatrix(k, 1) = Mid(areaNode.Tag.ToString, 2) Then
                                    areaNode.ImageIndex = 26
                                    areaNode.SelectedImageIndex = 26
                                    Exit For
                                End If
                            Next


                            ' Walks up from AObjNode, stopping below the tree root, to the first
                            ' ancestor whose Tag is an SPVirtualServer. That node's image 26 or 25
                            ' then replaces the one chosen above.
                            vsrv = AObjNode
                            While Not IsNothing(vsrv.Parent.Parent)
                                vsrv = vsrv.Parent
                                If vsrv.Tag.GetType.FullName = "Microsoft.SharePoint.Administration.SPVirtualServer" Then
                                    If vsrv.ImageIndex = 26 Then
                                        areaNode.ImageIndex = 26
                                        areaNode.SelectedImageIndex = 26
                                    ElseIf vsrv.ImageIndex = 25 Then
                                        areaNode.ImageIndex = 25
                                        areaNode.SelectedImageIndex = 25
                                    End If
                                    Exit While
                                End If
                            End While
                        End If
                        areaNode.NodeFont = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont, System.Drawing.FontStyle.Regular)
                        ' An empty child is added right after this, so the new node shows an
                        ' expand sign.
                        AObjNode.Nodes.Add(areaNode)
20:                     areaNode.Nodes.Add("")
21:                 End If
22:             End If
            End If
23:     Next childArea
        If Not IsNothing(web) Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If Not IsNothing(MyWeb) Then
            MyWeb.Close()
            MyWeb.Dispose()
            MyWeb = Nothing
        End If
        If Not IsNothing(site) Then site.Dispose()
        If Not IsNothing(MySite) Then MySite.Dispose()
        GC.Collect()
        Exit Function

' An error at label 9 (GetArea) ends the function without logging or resuming. Any other error is
' logged with the node's path, and execution continues after the failing statement.
error_handler:
        'An error on line 9 is ignored.
        If Err.Erl <> 9 Then
            GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObjNode.FullPath)
            Resume Next
        End If
    End Function

    ''' <summary>
    ''' Resolves the portal site and looks up the area of AObjNode's URL the same way AddAreas does.
    ''' It then builds a plain TreeNode with title and "A"-prefixed URL tag for each non-system
    ''' child area that has a web, without setting images or reading grdTemp.
    ''' </summary>
    Public Function Areas(ByRef AObjNode As System.Windows.Forms.TreeNode, ByRef grdTemp As Object)
        On Error GoTo error_handler
1:
        Dim childArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim id As Guid
        Dim web As Microsoft.SharePoint.SPWeb
        Dim myarea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim areaNode As System.Windows.Forms.TreeNode
        Dim matchingSite As Object
        Dim aVsrv As Guid

2:      Dim vsrv2 As System.Windows.Forms.TreeNode = AObjNode
3:      While Not vsrv2.Parent.Parent Is Nothing
4:          vsrv2 = vsrv2.Parent
5:      End While

        matchingSite = Nothing
        matchingSite = FindPortalSite(vsrv2.Tag.VirtualServerId)
        If matchingSite Is Nothing Then
            aVsrv = vsrv2.Tag.VirtualServerId
        Else
            aVsrv = matchingSite.ID
        End If

        'get web
        Dim site As New Microsoft.SharePoint.SPSite(aVsrv)
        web = site.OpenWeb
6:      Dim ctx As Microsoft.SharePoint.Portal.PortalContext = Microsoft.SharePoint.Portal.PortalApplication.GetContext(aVsrv)
        Dim MyWeb As Microsoft.SharePoint.SPWeb
7:      Dim MySite As New Microsoft.SharePoint.SPSite(Mid(AObjNode.Tag, 2))
        MyWeb = MySite.OpenWeb
8:      id = MyWeb.ID
9:      myarea = Microsoft.SharePoint.Portal.SiteData.AreaManager.GetArea(ctx, id)
10:
11:     For Each childArea In myarea.Areas
12:         If Not childArea Is Nothing Then
13:             If Not childArea.Web Is Nothing Then
                    If childArea.System = False Then
14:                     areaNode = New System.Windows.Forms.TreeNode
15:                     areaNode.Text = childArea.Title
16:                     areaNode.Tag = "A" & web.Url & childArea.WebUrl
21:                 End If
22:             End If
            End If
23:     Next childArea
        If Not IsNothing(web) Then
            web.Close()
            web.Dispose()
            web = Nothing
        End If
        If Not IsNothing(MyWeb) Then
            MyWeb.Close()
            MyWeb.Dispose()
            MyWeb = Nothing
        End If
        If Not IsNothing(site) Then site.Dispose()
        If Not IsNothing(MySite) Then MySite.Dispose()
        Exit Function

error_handler:
        'An error on line 9 is ignored.
        If Err.Erl <> 9 Then
            GObjGlobal.Log_Error("ModSPS", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObjNode.FullPath)
            Resume Next
        End If
    End Function

    ''' <summary>
    ''' Delegates the lookup to ARKSPSupport.clsInfo.GetArea, passing the shared GObjGlobal.
    ''' </summary>
    Public Function GetArea(ByVal AStrPath As String) As Microsoft.SharePoint.Portal.SiteData.Area
        GetArea = ARKSPSupport.clsInfo.GetArea(GObjGlobal, AStrPath)
    End Function

    ''' <summary>
    ''' Reads Title late-bound from the found area; any failure, including no area for the URL,
    ''' yields "".
    ''' </summary>
    Public Function GetAreaTitle(ByVal AStrURL As String) As String
        On Error GoTo error_handler
        Dim arr As Object
        arr = ModSPS.GetArea(AStrURL)
        GetAreaTitle = arr.title
        arr = Nothing
        Exit Function

error_handler:
        GetAreaTitle = ""
    End Function

End Module
