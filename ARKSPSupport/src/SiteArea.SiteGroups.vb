' Collects site-group (role) security for SharePoint Portal webs and areas into the shared
' recordset MObj_Rs, with one row per member or one row per group. ProcessSiteGroupsForSPS is the
' entry point. For a whole virtual server it walks every site collection and web, sending areas
' and the portal to CollectSiteUsersForArea and other webs to EnumurateWeb_SPS; otherwise it
' handles the single MObj_Site or MObj_Area. LoadSitegroups reads a web's SPRole collection, and
' SubAreaSiteGroups reads an area's portal permissions and resolves role members from a web.
' Together they advance a shared processIndex for progress, poll processCancelRequest, and log
' errors through MObj_Global before resuming at the next statement.
Imports System.Security
Imports System.Security.Principal
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.SharePoint.Utilities
Imports System.IO

Imports Microsoft.SharePoint.Portal.Security
Imports Microsoft.SharePoint.Portal.SQL
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal

Imports Microsoft.SharePoint.Administration

Imports Microsoft

Partial Public Class SiteArea
    '****************************************************************
    'Purpose:   Suport class for SharePoint Portal
    '****************************************************************

    '==================Site Permissions========================================
    'Global object
    'If schedule type is report called from ARKSchuleReport assembly then True


    Private Sub ProcessSiteGroupsForSPS()
        ' Every failing statement is logged by ErrorHandler and then skipped by Resume Next, so
        ' one bad site or web does not stop the walk; numeric labels such as "2:" are what Err.Erl
        ' reports in the log.
        On Error GoTo ErrorHandler

        Dim Obj_Web As SPWeb
        Dim Obj_Site As SPSite
        Dim Obj_VS As SPVirtualServer
        Dim Obj_VSSites As SPSiteCollection
        Dim webCollection As SPWebCollection
        Dim webEnumerator As IEnumerator
        Dim siteEnumerator As IEnumerator
        Dim WebCount As Integer
        Dim processIndex As Integer = 0

        ' MB_IsVS selects the whole-virtual-server walk; the Else branch reports on the single
        ' site or area already held in MObj_Site and MObj_Area.
        If MB_IsVS Then
            Dim Obj_SiteAdm As New SPGlobalAdmin
            Obj_VS = Obj_SiteAdm.OpenVirtualServer(New Uri(MStr_Url))
            Obj_VSSites = Obj_VS.Sites
            ' WebCount is the progress denominator for every web in the walk, so processIndex /
            ' WebCount climbs towards 100 across all site collections rather than restarting for
            ' each site.
            WebCount = VSWebsCount()

            siteEnumerator = Obj_VSSites.GetEnumerator
            If siteEnumerator Is Nothing Then Exit Sub
            While siteEnumerator.MoveNext
                Obj_Site = CType(siteEnumerator.Current, SPSite)
                ' On cancel the current site is closed and disposed before leaving. The web loop
                ' below also checks the flag, and once it exits, the next outer iteration catches
                ' the flag here.
                If processCancelRequest = True Then
                    Obj_Site.Close()
                    Obj_Site.Dispose()
                    Exit While
                End If
                webCollection = Obj_Site.AllWebs
                webEnumerator = webCollection.GetEnumerator
                While webEnumerator.MoveNext
                    Obj_Web = CType(webEnumerator.Current, SPWeb)
                    If processCancelRequest = True Then
                        Obj_Web.Close()
                        Obj_Web.Dispose()
                        Exit While
                    End If
                    ' Areas and the portal root go to area-based collection; all other webs go to
                    ' the plain web enumeration.
                    If clsInfo.IsArea(MObj_Global, Obj_Web.Url) Or _
                            clsInfo.IsPortal(Obj_Web.Url) Then
                        CollectSiteUsersForArea(Obj_Web, GetArea(Obj_Web.Url), WebCount, processIndex)
                    Else
                        EnumurateWeb_SPS(Obj_Web, WebCount, processIndex)
                    End If

                    ' Each SPWeb from AllWebs is closed and disposed straight after use and
                    ' GC.Collect runs, so only one web's resources are held at a time during a
                    ' large walk.
                    Obj_Web.Close()
                    Obj_Web.Dispose()
                    Obj_Web = Nothing
                    GC.Collect()

                End While
                ' Enumerators are disposed only when they implement IDisposable, since IEnumerator
                ' itself does not require it.
                If TypeOf webEnumerator Is IDisposable Then
                    CType(webEnumerator, IDisposable).Dispose()
                End If
                Obj_Site.Close()
                Obj_Site.Dispose()
                Obj_Site = Nothing
                GC.Collect()
            End While
            If TypeOf siteEnumerator Is IDisposable Then
                CType(siteEnumerator, IDisposable).Dispose()
            End If

            Obj_VS = Nothing
            Obj_SiteAdm.Dispose()
            Obj_SiteAdm = Nothing
        Else
            Dim SubwebCount As Double
            Dim Count As Integer
2:
            ' For an area, the progress total is its sub-area count; for a plain site it is the
            ' web count gathered by EnumurateWebCount into the Double SubwebCount, narrowed to
            ' Integer for the progress ratio.
            If MBln_IsArea = True Then
                Count = GetSubAreaCount(MObj_Area)
                CollectSiteUsersForArea(MObj_Site, MObj_Area, Count, processIndex)
            Else
                EnumurateWebCount(MObj_Site, SubwebCount)
                Count = SubwebCount
                EnumurateWeb_SPS(MObj_Site, Count, processIndex)
            End If
        End If
        Exit Sub

ErrorHandler:
        ' Err.Erl gives the last numeric label reached, which locates the failure inside the
        ' method.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, _
        Err.Number, Err.Description, "")
        Resume Next
    End Sub

    Private Sub LoadSitegroups(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrorHandler
        If A_Web Is Nothing Then
            Exit Sub
        End If
        ' Interactive runs report a percentage, e.g. processIndex 3 of processCount 12 gives 25;
        ' scheduled report runs only set a status text on PObj_Status.
        If MBlnScheduleReportType = False Then
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Security information for '" & A_Web.Url & "'", processIndex / processCount * 100)
        Else
            Call SetStatus(PObj_Status, "Retrieving Site Security information for '" & A_Web.Url & "'")
        End If
1:
        Dim AwebRoleCollection As SPRoleCollection
        AwebRoleCollection = A_Web.Roles()
        ' A web with no roles adds no rows.
        If AwebRoleCollection.Count = 0 Then
            Exit Sub
        End If
2:
        Dim WebRole As SPRole
        Dim spUser As SPUser
        Dim allMemebers As String
        For Each WebRole In AwebRoleCollection
            If processCancelRequest = True Then
                Exit For
            End If
3:
            ' Guest roles are skipped entirely and add no rows.
            If WebRole.Type <> SPRoleType.Guest Then
                ' A role with users yields one row per user, with that user's login in Members; a
                ' role without users still yields one row so the group itself is listed.
                If WebRole.Users.Count > 0 Then
                    For Each spUser In WebRole.Users
                        If processCancelRequest = True Then
                            Exit For
                        End If
                        With MObj_Rs
4:
                            .AddNew()
10:
                            .Fields("Site").value = A_Web.Url
11:
                            .Fields("Web Url").value = A_Web.Url
12:
                            .Fields("Web Title").value = A_Web.Title
                            ' Path is blanked only when not running against WSS.
                            If clsInfo.GB_IsWss = False Then
                                .Fields("Path").value = ""
                            End If
13:
                            .Fields("Site Group").value = WebRole.Name
14:
                            .Fields("Site Group Description").value = WebRole.Description
15:
                            .Fields("Rights").value = WebRole.PermissionMask.ToString
16:
                            .Fields("Members").value = spUser.LoginName
                            .Update()
                        End With
                    Next
                Else
                    With MObj_Rs
                        .AddNew()
                        .Fields("Site").value = A_Web.Url
                        .Fields("Web Url").value = A_Web.Url
                        .Fields("Web Title").value = A_Web.Title
                        If clsInfo.GB_IsWss = False Then
                            .Fields("Path").value = ""
                        End If

                        .Fields("Site Group").value = WebRole.Name
                        .Fields("Site Group Description").value = WebRole.Description
                        .Fields("Rights").value = WebRole.PermissionMask.ToString
                        allMemebers = ""
                        For Each spUser In WebRole.Users
                            allMemebers = allMemebers & spUser.LoginName & ", "
                        Next
                        ' The trailing ", " is cut off, so "a, b, " (length 6) becomes Mid(..., 1,
                        ' 4) = "a, b"; Members is written only when at least one login was
                        ' appended.
                        If Len(allMemebers) > 0 Then
                            .Fields("Members").value = Mid(allMemebers, 1, Len(allMemebers) - 2)
                        End If
                        .Update()
                    End With
                End If
            End If

        Next
        AwebRoleCollection = Nothing
        GC.Collect()
        Exit Sub

ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, _
         Err.Number, Err.Description, A_Web.Url)
        Resume Next
    End Sub


    ''' <summary>
    ''' aweb supplies the SPRole membership and a_web the area whose portal permissions are read;
    ''' MObj_Ctx is the portal context handed to the security and area managers.
    ''' </summary>
    Private Sub SubAreaSiteGroups(ByVal aweb As SPWeb, ByVal a_web As SPWeb, ByVal MObj_Ctx As Object, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrorHandler
        If a_web Is Nothing Then
            MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, _
         Err.Number, Err.Description, "")
            Exit Sub
        End If
1:
        Dim objpermissions As PermissionCollection
        ' The area's permission entries are looked up by the web's ID; GetArea fetches the same
        ' area so system areas can be excluded below.
        objpermissions = Microsoft.SharePoint.Portal.Security.SecurityManager.ManageAreaSecurity(MObj_Ctx, a_web.ID)
        Dim objArea As Area
        Dim Objpermission As Permission
        objArea = AreaManager.GetArea(MObj_Ctx, a_web.ID)
2:

        Dim spUser As SPUser
        Dim Role As SPRole
        Dim WebRole As SPRoleCollection
        Dim allMemebers As String
        If MBlnScheduleReportType = False Then
            processIndex = processIndex + 1
5:
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Security information for '" & a_web.Url & "'", processIndex / processCount * 100)
        Else
            Call SetStatus(PObj_Status, "Retrieving Site Security information for '" & a_web.Url & "'")
        End If
32:

        For Each Objpermission In objpermissions
            If processCancelRequest = True Then
                Exit For
            End If
            ' Permissions on a system area add no rows.
            If objArea.System = False Then '-- If it is not system Area

                Dim l_user As Microsoft.SharePoint.Portal.Security.User
                Dim l_Role As Microsoft.SharePoint.Portal.Security.Role
33:
                ' Until the cast below has been checked, errors no longer jump to ErrorHandler and
                ' are not logged; each failing statement is skipped silently.
                On Error Resume Next
34:
                l_user = CType(Objpermission.member, Microsoft.SharePoint.Portal.Security.User)

                With MObj_Rs
35:
                    ' A nonzero error here means the member is not a User, so it is treated as a
                    ' Role; the error is cleared and normal logging is restored before the Role
                    ' cast.
                    If Err.Number <> 0 Then
36:
                        Err.Clear()
                        On Error GoTo ErrorHandler
37:
                        l_Role = CType(Objpermission.member, Microsoft.SharePoint.Portal.Security.Role)
38:
                        .AddNew()
39:
                        .Fields("Site").value = a_web.Url
40:
                        .Fields("Web Url").value = a_web.Url
                        .Fields("Web Title").value = a_web.Title
                        Dim Rolename As String
                        Rolename = ""
41:
                        .Fields("Site Group").value = l_Role.Name
                        Rolename = .Fields("Site Group").value.ToString
                        ' Portal role members are found by name in aweb's SPRole collection,
                        ' compared trimmed and case-insensitively, so " Readers " matches
                        ' "readers"; logins from every matching role are joined with ", ".
                        WebRole = aweb.Roles
                        allMemebers = ""
                        For Each Role In WebRole
                            For Each spUser In Role.Users
                                If LCase(Trim(Role.Name)) = LCase(Trim(Rolename)) Then
                                    allMemebers = allMemebers & spUser.LoginName & ", "
                                End If
                            Next
                        Next
                        ' This uses the same trailing-separator trim as LoadSitegroups; Members
                        ' stays unset when no login matched.
                        If Len(allMemebers) <> 0 Then
                            .Fields("Members").value = Mid(allMemebers, 1, Len(allMemebers) - 2)
                        End If
                        ' This method writes the role text into the "Description" column, whereas
                        ' LoadSitegroups uses "Site Group Description".
                        .Fields("Description").value = l_Role.Description
57:
                        ' Mid from position 1 over the full length returns the whole PortalMask
                        ' text.
                        .Fields("Rights").value = Mid(Objpermission.PortalMask.ToString, 1, Len(Objpermission.PortalMask.ToString))
50:
                    End If
58:
                    .Update()
                End With


            End If
59:
        Next
        objpermissions = Nothing
        Objpermission = Nothing

        GC.Collect()
        Exit Sub

' As in the other methods, the error is logged with the area web's URL and execution resumes at
' the next statement.
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, _
         Err.Number, Err.Description, a_web.Url.ToString)
        Resume Next

    End Sub


End Class
