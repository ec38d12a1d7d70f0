' Writes one recordset row per user or group that holds access to a SharePoint web or portal area,
' for a security report. AreaUsers and SubAreaUsers each read the permission collection that
' SecurityManager.ManageAreaSecurity returns for a web ID, add rows to the shared MObj_Rs and
' report progress. Progress goes through processStatusUpdater and the ByRef processIndex, or
' through SetStatus when MBlnScheduleReportType is set. ProcessSiteGroups picks the WSS or SPS
' path, and the WSS path walks the webs through EnumurateWeb. Each loop stops early once
' processCancelRequest is set.
Imports System.Web
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.Portal.Security

Imports Pelvera.SharePoint.Browsing
Imports JalreNo.clsGlobal

Partial Public Class SiteArea

#Region " Variables "
    'Join the config db.
#End Region

#Region " Private Functions / Subs "

    ''' <summary>
    ''' Adds report rows for one web that belongs to the area A_Ara, and stores A_Ara.Path in each
    ''' row. It returns early when the web is Nothing or not found in the config database. In
    ''' schedule mode it also returns early when the report table already holds rows for this web's
    ''' URL, so the same site is not written twice.
    ''' </summary>
    Private Sub AreaUsers(ByVal A_Web As SPWeb, ByVal A_Ara As Area, ByVal processCount As Integer, ByRef processIndex As Integer)
        'Used to process security for the site...
        Dim blnaccess As Boolean

        ' The handler below uses Err.Erl to tell which labelled statement failed, so it depends on
        ' the numeric labels inside this method.
        On Error GoTo ErrorHandler

        If A_Web Is Nothing = True Then Exit Sub

        'Join the config db.
        If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = False Then
            Exit Sub
        End If
        'Exit if already exists in database for schedule
        If MBlnScheduleReportType = True Then
            ' The URL is passed through MObj_Global.Quotes before it is joined into the query
            ' text.
            If MObj_Global.HasData("Select * From " & MStr_TableName & _
                            " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If
1:      Dim ObjCol As PermissionCollection = SecurityManager.ManageAreaSecurity(MObj_Ctx, A_Web.ID)
2:      Dim Obj_Permission As Permission
        Dim Obj_Role As SPRole
        Dim Obj_RoleCol As SPRoleCollection

3:      Obj_RoleCol = A_Web.Roles

        If MBlnScheduleReportType = False Then
            processIndex += 1
            ' Percent done is the running index over the total, for example 3 of 12 webs gives 3 /
            ' 12 * 100 = 25.
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Security information for '" & A_Web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(PObj_Status, "Retrieving Site Security information for '" & A_Web.Url & "'")
        End If
7:
6:
        ' Only webs built from the "SPS" template get a row for every member of A_Web.Users,
        ' besides the permission rows written below.
        If A_Web.WebTemplate = "SPS" Then
8:          For Each Obj_User As SPUser In A_Web.Users
                If processCancelRequest = True Then Exit For

9:              MObj_Rs.AddNew()

10:             MObj_Rs.Fields("Site").value = A_Web.Url
11:             MObj_Rs.Fields("Web Url").value = A_Web.Url
                MObj_Rs.Fields("Web Title").value = A_Web.Title
                MObj_Rs.Fields("Path").value = A_Ara.Path

12:             MObj_Rs.Fields("User Name").value = Obj_User.LoginName
13:             MObj_Rs.Fields("Display Name").value = Obj_User.Name

16:             Dim intRoleLength As Short = 0
17:             Dim StrRoleStr As String = ""
18:             Dim obj_Role1 As SPRole
19:             For Each obj_Role1 In Obj_User.Roles
                    ' Role names are joined with a trailing comma, and the last comma is cut off
                    ' afterwards, so roles "Reader" and "Contributor" give "Reader,Contributor".
                    If Not obj_Role1 Is Nothing Then
20:                     StrRoleStr = StrRoleStr & obj_Role1.Name & ","
                    End If
21:
                Next

22:             If StrRoleStr <> "" Then StrRoleStr = Mid(StrRoleStr, 1, Len(StrRoleStr) - 1)

29:             MObj_Rs.Fields("Member Of").value = StrRoleStr
                ' User rows from A_Web.Users carry no permission mask, only their role names.
                MObj_Rs.Fields("Permissions").value = ""

                MObj_Rs.Update()
30:
            Next
31:
        End If

32:     For Each Obj_Permission In ObjCol
            ' blnaccess begins as False for each permission and is set to True only by the error
            ' handler when reading Obj_Permission.Member fails.
            If processCancelRequest = True Then Exit For
            Dim Obj_UserGrp As User
            Dim strURL As String
            Dim strPer As String

34:         Obj_UserGrp = Obj_Permission.Member
35:         If blnaccess = False Then
37:             For Each Obj_Role In Obj_RoleCol
38:                 If Obj_Role.Name = Obj_UserGrp.LoginName Then
                        ' When the member's login name matches a role of this web, it is treated
                        ' as a site group and gets no row; the jump skips the resets, which are
                        ' not needed here because blnaccess is still False.
                        GoTo ENDPROC
                    End If
39:
                Next

                MObj_Rs.AddNew()

45:             MObj_Rs.Fields("Site").value = A_Web.Url
46:             MObj_Rs.Fields("Web Url").value = A_Web.Url
                MObj_Rs.Fields("Web Title").value = A_Web.Title
                MObj_Rs.Fields("Path").value = A_Ara.Path

47:             MObj_Rs.Fields("User Name").value = Obj_UserGrp.LoginName
48:             MObj_Rs.Fields("Display Name").value = Obj_UserGrp.Name
49:             MObj_Rs.Fields("E-mail").value = Obj_UserGrp.Email

                ' When GetUserFromWeb returns a non-empty string, its last two characters are
                ' dropped before it is stored as "Member Of".
                strURL = GetUserFromWeb(A_Web, Obj_UserGrp.LoginName)
                If strURL = "" Then
                    strURL = ""
                Else
                    strURL = Mid(strURL, 1, Len(strURL) - 2)
                End If
                MObj_Rs.Fields("Member Of").value = strURL

                On Error GoTo ErrorHandler
57:             MObj_Rs.Fields("Permissions").value = Mid(Obj_Permission.PortalMask.ToString(), 1, Len(Obj_Permission.PortalMask.ToString()))
58:             MObj_Rs.Update()
            End If

            ' Resetting here clears the flag after a failed member read, so the next permission is
            ' processed normally.
            blnaccess = False
            strPer = ""
            Obj_UserGrp = Nothing
ENDPROC:
59:
        Next

        ObjCol = Nothing
        Obj_Permission = Nothing
        ' Releasing the references and forcing a collection keeps memory down while many webs are
        ' walked in one run.
        GC.Collect()
        Exit Sub
ErrorHandler:
        ' A failure while reading the permission's member only sets blnaccess, and Resume Next
        ' then lets the If below skip that permission with no row and no log entry.
        If Err.Erl = 34 Then
            blnaccess = True
            Resume Next
        End If
        ' Any other error is logged with the failing label and the web URL, and execution goes on
        ' at the next statement.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, A_Web.Url.ToString)
        Resume Next

    End Sub

    ''' <summary>
    ''' Lists the permissions of the area behind a_web, using the caller's context MObj_Ctx instead
    ''' of the class field. Its rows leave out the Path and "Member Of" columns.
    ''' </summary>
    Private Sub SubAreaUsers(ByVal a_web As SPWeb, ByVal MObj_Ctx As Object, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo ErrorHandler

        If a_web Is Nothing = True Then Exit Sub

1:      Dim Obj_Permission As Permission ' Holds Permission object

        Dim ObjCol As PermissionCollection = SecurityManager.ManageAreaSecurity(MObj_Ctx, a_web.ID)
        ' The area is looked up by the same web ID as the permissions, and its System flag decides
        ' whether any rows are written.
        Dim Obj_Area As Area = AreaManager.GetArea(MObj_Ctx, a_web.ID)

2:      If MBlnScheduleReportType = False Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Security information for '" & a_web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(PObj_Status, "Retrieving Site Security information for '" & a_web.Url & "'")
        End If

32:     For Each Obj_Permission In ObjCol
            If processCancelRequest = True Then Exit For
            If Obj_Area.System = False Then
                Dim Obj_User As User = Nothing ' Holds the names of USers/Groups which has Permission on Area.
33:             On Error Resume Next
34:             Obj_User = Obj_Permission.Member

                With MObj_Rs
35:                 If Err.Number <> 0 Then
                        ' When the member cannot be read, one row with blank user fields records
                        ' the web, and the method returns at once without touching the remaining
                        ' permissions.
                        If IsNothing(Obj_User) = True Then
38:                         .AddNew()

39:                         .Fields("Site").value = a_web.Url
40:                         .Fields("Web Url").value = a_web.Url
                            .Fields("Web Title").value = a_web.Title
                            .Fields("User Name").value = ""
                            .Fields("Display Name").value = ""
                            .Fields("E-mail").value = ""
                            .Fields("Permissions").value = ""
                            .update()

                            ' This return skips the cleanup and GC.Collect at the end of the
                            ' method.
                            Exit Sub
                        End If
42:
                    Else

43:                     Err.Clear()

44:                     .AddNew()

45:                     .Fields("Site").value = a_web.Url
46:                     .Fields("Web Url").value = a_web.Url
                        .Fields("Web Title").value = a_web.Title
47:                     .Fields("User Name").value = Obj_User.LoginName()
48:                     .Fields("Display Name").value = Obj_User.Name()
49:                     .Fields("E-mail").value = Obj_User.Email

52:                     On Error GoTo ErrorHandler
57:                     .Fields("Permissions").value = Mid(Obj_Permission.PortalMask.ToString(), 1, Len(Obj_Permission.PortalMask.ToString()))
50:
                    End If

58:                 .Update()
                End With
            End If
59:
        Next

        ObjCol = Nothing
        Obj_Permission = Nothing
        GC.Collect()
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString)
        Resume Next
    End Sub

#End Region

#Region " Processing Functions "

    ''' <summary>
    ''' CheckForPermissions runs before either path is chosen.
    ''' </summary>
    Private Sub ProcessSiteGroups()
        On Error GoTo ErrorHandler

        CheckForPermissions()
        ' clsInfo.GB_IsWss picks between the WSS web walk and the SPS handling.
        If clsInfo.GB_IsWss = True Then
            ProcessSiteGroupsForWSS()
        Else
            ProcessSiteGroupsForSPS()
        End If
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")

        Resume Next
    End Sub

    ''' <summary>
    ''' Walks every web once, passing the total count and the counter i to EnumurateWeb so progress
    ''' can be shown as a percentage. The total comes from VSWebsCount over the whole virtual
    ''' server, or from EnumurateWebCount under MObj_Site alone.
    ''' </summary>
    Private Sub ProcessSiteGroupsForWSS()
        ' EnumurateWebCount fills this Double, which is then turned into the integer total.
        Dim count As Double
        On Error GoTo ErrorHandler
        Dim processCount As Integer
        Dim i As Integer = 0
2:      If MB_IsVS = True Then
            Dim objSPWebCollection As SPWebCollection
            Dim objSPGlobalAdmin As SPGlobalAdmin
            Dim objSPSiteCollection As SPSiteCollection
            Dim objSPVirtualServer As SPVirtualServer
            Dim objSite As SPSite
            Dim objWeb As SPWeb

3:          objSPGlobalAdmin = New SPGlobalAdmin
4:          objSPVirtualServer = objSPGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
5:          objSPSiteCollection = objSPVirtualServer.Sites
6:
7:
12:         processCount = VSWebsCount()
8:          For Each objSite In objSPSiteCollection
                ' On cancel, the current site is closed and disposed before the loop ends, so no
                ' open site is left behind.
                If processCancelRequest = True Then
                    objSite.Close()
                    objSite.Dispose()
                    Exit For
                End If
9:              objSPWebCollection = objSite.AllWebs
10:             For Each objWeb In objSPWebCollection
                    ' Leaving the inner loop on cancel returns control to the site loop, which
                    ' disposes the site and then stops at its own cancel check.
                    If processCancelRequest = True Then
                        objWeb.Close()
                        objWeb.Dispose()
                        Exit For
                    End If
13:                 EnumurateWeb(objWeb, processCount, i)
                    ' Each web from AllWebs is closed and disposed right after it is used, so only
                    ' one web stays open at a time.
                    objWeb.Close()
                    objWeb.Dispose()
                    objWeb = Nothing
                    GC.Collect()
14:
                Next
                objSite.Close()
                objSite.Dispose()
                objSite = Nothing
                GC.Collect()
15:
            Next

            objSPVirtualServer = Nothing
            ' The SPGlobalAdmin object is disposed only after every site has been handled.
            objSPGlobalAdmin.Dispose()
            objSPGlobalAdmin = Nothing
16:
        Else
17:         EnumurateWebCount(MObj_Site, count)
18:         processCount = CInt(count)
19:         EnumurateWeb(MObj_Site, processCount, i)
        End If

        ' Errors in either branch are logged by the handler below, and Resume Next carries on with
        ' the next statement.
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

#End Region

End Class
