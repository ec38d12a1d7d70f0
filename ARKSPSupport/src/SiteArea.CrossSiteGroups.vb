' Gathers SharePoint security and usage data into the shared recordset MObj_Rs, one row per
' reported item, covering area site groups, cross-site groups and file usage. The Collect methods
' choose the scope: with MB_IsVS set they walk each site collection of the virtual server at
' MStr_Url, otherwise they work on MObj_Site alone. They pass a web total and a counter that the
' loaders raise by reference to report percent progress through processStatusUpdater. In scheduled
' mode (MBlnScheduleReportType) status goes to SetStatus instead, and the loaders shown here skip
' a site that already has rows in MStr_TableName.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SiteData
Imports System.Web
Imports JalreNo
Imports ARKSPSupport.modFunctions

Partial Public Class SiteArea

#Region "Constants"
#End Region

#Region "Private Varaiables"

#End Region


    ''' <summary>
    ''' Writes one row per user of each role that holds a permission on the area behind a_web, or
    ''' one row with empty Members for a role that has no users. Permissions whose member is a user
    ''' produce no rows.
    ''' </summary>
    Private Sub AreaSiteGroups(ByVal web As SPWeb, ByVal a_web As SPWeb, ByVal A_Ara As Microsoft.SharePoint.Portal.SiteData.Area, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Handler
        Dim MSPWebCollections As SPWebCollection
        Dim MSPWebCollection As SPWeb
        Dim LPermissionColl As Microsoft.SharePoint.Portal.Security.PermissionCollection
        Dim LPermission As Microsoft.SharePoint.Portal.Security.Permission
        Dim LUser As Microsoft.SharePoint.Portal.Security.User

        Dim GRoleColl As SPRoleCollection
        Dim GRole As SPRole
        Dim RoleCol As SPRoleCollection
        Dim MSPUsers As SPUserCollection
        Dim MSPUser As SPUser
        Dim LRole As Microsoft.SharePoint.Portal.Security.Role
        Dim LStrPermissions As String, LEmail As Boolean
        Dim MRs As Object


        If a_web Is Nothing Then Exit Sub
        If clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) = False Then Exit Sub
        If MBlnScheduleReportType = True Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If


        ' Permissions are fetched for the area by the web's ID, using the shared context MObj_Ctx.
        LPermissionColl = Microsoft.SharePoint.Portal.Security.SecurityManager.ManageAreaSecurity(MObj_Ctx, a_web.ID)

        '-- Draw statistics                
        If MBlnScheduleReportType = False Then
            ' processIndex is shared with the caller by reference, so the percentage grows across
            ' calls; for example, the 3rd web of 12 reports 3 / 12 * 100 = 25.
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Security information for '" & a_web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(PObj_Status, "Retrieving Site Security information for '" & a_web.Url & "'")
        End If

        ' Users are looked up in the roles of web, the first argument, not in a_web.
        RoleCol = web.Roles
        LStrPermissions = ""
        LEmail = False
        For Each LPermission In LPermissionColl
            If processCancelRequest = True Then
                Exit For
            End If
            ' Until the member type is known, errors do not reach Err_Handler. Reading Member as a User fails when
            ' the member is a role, and that error is what selects the role branch below.
            On Error Resume Next
            ' When this assignment succeeds, Err stays zero and the role branch is skipped, so the
            ' iteration writes nothing.
            LUser = LPermission.Member
            ' MRs takes the shared recordset on each iteration and is released again at the end of
            ' it.
            MRs = MObj_Rs

            If Err.Number <> 0 Then
                Err.Clear()
                On Error GoTo Err_Handler
                ' Clearing LRole first matters: if the member is not a role either, Err_Handler
                ' resumes past the cast and the Nothing check skips the permission.
                LRole = Nothing
                LRole = LPermission.Member
                If LRole Is Nothing Then Continue For
                For Each GRole In RoleCol
                    If processCancelRequest = True Then
                        Exit For
                    End If
                    ' Names are compared trimmed and case-insensitively, so " Reader" matches
                    ' "reader"; every matching role in RoleCol adds rows.
                    If LCase(Trim(GRole.Name)) = LCase(Trim(LRole.Name)) Then
                        If GRole.Users.Count > 0 Then
                            For Each MSPUser In GRole.Users
                                If processCancelRequest = True Then
                                    Exit For
                                End If
                                MRs.AddNew()
                                MRs.Fields("Site").value = a_web.Url
                                MRs.Fields("Web Url").value = a_web.Url
                                MRs.Fields("Path").value = A_Ara.Path
                                MRs.Fields("Web Title").value = a_web.Title
                                MRs.Fields("Site Group").value = LRole.Name
                                ' Only this branch guards the description against DBNull; the
                                ' empty-role branch writes it as is.
                                MRs.Fields("Site Group Description").value = IIf(IsDBNull(LRole.Description), "", LRole.Description)
                                ' Rights holds the full text form of the permission's PortalMask.
                                MRs.Fields("Rights").value = Mid(LPermission.PortalMask.ToString, 1, Len(LPermission.PortalMask.ToString))
                                MRs.Fields("Members").value = MSPUser.LoginName
                                MRs.Update()
                            Next
                        Else
                            ' The role still gets one row, with Members empty, so roles without
                            ' users appear in the report.
                            MRs.AddNew()
                            MRs.Fields("Site").value = a_web.Url
                            MRs.Fields("Web Url").value = a_web.Url
                            MRs.Fields("Path").value = A_Ara.Path
                            MRs.Fields("Web Title").value = a_web.Title
                            MRs.Fields("Site Group").value = LRole.Name
                            MRs.Fields("Members").value = ""
                            MRs.Fields("Site Group Description").value = LRole.Description
                            MRs.Fields("Rights").value = Mid(LPermission.PortalMask.ToString, 1, Len(LPermission.PortalMask.ToString))
                            MRs.Update()
                        End If
                    End If
                Next
            End If
            MRs = Nothing
        Next

        LPermission = Nothing
        RoleCol = Nothing
        GRoleColl = Nothing
        MSPUsers = Nothing
        LRole = Nothing
        LUser = Nothing
        LPermissionColl = Nothing

        '--- Garbage collection
        GC.Collect()

        Exit Sub
Err_Handler:
        ' Resume Next continues after the failing statement, so one bad field or row does not stop
        ' the permission loop.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString())
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs LoadCrossSitegroup over the root web of each site collection on the virtual server, or
    ''' over MObj_Site alone.
    ''' </summary>
    Private Sub CollectForCrossSiteGroups()
        Dim MSPWeb As Microsoft.SharePoint.SPWeb
        Dim LCount As Integer
        Dim MSPSites As SPSiteCollection
        Dim MSPSite As SPSite
        Dim GSPGlobalAdmin As SPGlobalAdmin
        Dim GSPVirtualserver As SPVirtualServer
        ' processCount starts at zero and is passed by reference as processIndex, so it counts
        ' processed webs across all site collections.
        Dim processCount = 0

        If MB_IsVS = True Then
            GSPGlobalAdmin = New SPGlobalAdmin
            GSPVirtualserver = GSPGlobalAdmin.OpenVirtualServer(New System.Uri(MStr_Url))
            MSPSites = GSPVirtualserver.Sites
            ' LCount, from VSWebsCount, is the denominator for the progress percentage.
            LCount = VSWebsCount()
            For Each MSPSite In MSPSites
                If processCancelRequest = True Then
                    Exit For
                End If

                ' A new SPSite is opened from the collection's URL; its OpenWeb result is the only
                ' web passed on for this site collection.
                Dim LSite As SPSite = New SPSite(MSPSite.Url.ToString())
                MSPWeb = LSite.OpenWeb()

                LoadCrossSitegroup(MSPWeb, LCount, processCount)
                ' The web, the new SPSite and the enumerated SPSite are each closed and disposed
                ' before the next one opens, so no site collection stays open during the loop.
                MSPWeb.Close()
                MSPWeb.Dispose()
                MSPWeb = Nothing
                LSite.Close()
                LSite.Dispose()
                LSite = Nothing
                MSPSite.Close()
                MSPSite.Dispose()
                MSPSite = Nothing

                GC.Collect()

            Next
            GSPVirtualserver = Nothing
            GSPGlobalAdmin.Dispose()
            GSPGlobalAdmin = Nothing
        Else
            ' Without a virtual server, only MObj_Site is processed and GetWebCount supplies the
            ' denominator.
            LCount = GetWebCount(MObj_Site)
            Call LoadCrossSitegroup(MObj_Site, LCount, processCount)
        End If

    End Sub


    ''' <summary>
    ''' Writes one row per cross-site group of a_web, with its owner, parent web and a
    ''' comma-separated member list.
    ''' </summary>
    Private Sub LoadCrossSitegroup(ByVal a_web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Handler

        If a_web Is Nothing Then Return

        ' Outside WSS, area and portal webs are skipped here.
        If clsInfo.GB_IsWss = False Then
            If clsInfo.IsArea(MObj_Global, a_web.Url) Or clsInfo.IsPortal(a_web.Url) Then Exit Sub
        End If

        ' Webs missing from the configuration database or failing IsValidWeb are skipped; the
        ' helpers take GStr_ConfigDBError and GStr_InvalidWebs as arguments.
        If clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) = False Or clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) = False Then Exit Sub
        If MBlnScheduleReportType = True Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If

        Dim MSPGroup As SPGroup
        Dim MSPGroupColl As SPGroupCollection
        Dim RoleCol As SPRoleCollection
        Dim LStrUsers As String
        Dim I, J, K As Integer

        RoleCol = a_web.Roles
        '--- Draw statistics
        If MBlnScheduleReportType = False Then
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving cross site group information for '" & a_web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(PObj_Status, "Retrieving Site Security information for '" & a_web.Url & "'")
        End If

        MSPGroupColl = a_web.SiteGroups
        For Each MSPGroup In MSPGroupColl
            If processCancelRequest = True Then
                Exit For
            End If
            '--- Update particular permission
            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").value = a_web.Url
            MObj_Rs.Fields("Web Url").value = a_web.Url
            MObj_Rs.Fields("Web Title").value = a_web.Title
            MObj_Rs.Fields("Cross-site Group").value = MSPGroup.Name
            MObj_Rs.Fields("Description").value = MSPGroup.Description
            MObj_Rs.Fields("Owner").value = MSPGroup.Owner.ToString()
            MObj_Rs.Fields("Parent Web").value = MSPGroup.ParentWeb.ToString
            LStrUsers = ""
            ' Members are joined with ", " and the trailing separator is cut off: users A and B
            ' give "A, B, ", and Len minus 2 leaves "A, B".
            For I = 0 To MSPGroup.Users.Count - 1
                LStrUsers = LStrUsers & MSPGroup.Users(I).ToString & ", "
            Next
            ' A group with no users leaves Members unset, because a zero length counts as False
            ' here.
            If Len(LStrUsers) Then
                MObj_Rs.Fields("Members").value = Mid(LStrUsers, 1, Len(LStrUsers) - 2)
            End If
            MObj_Rs.Update()
        Next
        GC.Collect()
        Exit Sub

Err_Handler:
        ' With no Resume, the method ends after logging, so the remaining groups of this web are
        ' not written.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString)
    End Sub

    ''' <summary>
    ''' Runs LoadFileUsage over every web of each site collection on the virtual server, or over
    ''' MObj_Site alone.
    ''' </summary>
    Private Sub CollectForFilesAccessed()
        Dim MSPWeb As Microsoft.SharePoint.SPWeb
        Dim LCount As Integer
        Dim MSPSites As SPSiteCollection
        Dim MSPSite As SPSite
        Dim GSPGlobalAdmin As SPGlobalAdmin
        Dim GSPVirtualserver As SPVirtualServer
        Dim processCount = 0

        If MB_IsVS = True Then
            GSPGlobalAdmin = New SPGlobalAdmin
            GSPVirtualserver = GSPGlobalAdmin.OpenVirtualServer(New System.Uri(MStr_Url))
            MSPSites = GSPVirtualserver.Sites
            LCount = VSWebsCount()
            For Each MSPSite In MSPSites

                If processCancelRequest = True Then
                    Exit For
                End If

                Dim MSPWebCollection As SPWebCollection
                ' AllWebs yields each web in the site collection, not only the root, so each one
                ' is passed to LoadFileUsage.
                MSPWebCollection = MSPSite.AllWebs

                For Each MSPWeb In MSPWebCollection
                    If processCancelRequest = True Then
                        ' On cancel, the current web is closed and disposed before leaving the
                        ' loop, because the normal disposal below is skipped.
                        MSPWeb.Close()
                        MSPWeb.Dispose()
                        Exit For
                    End If
                    Call LoadFileUsage(MSPWeb, LCount, processCount)
                    MSPWeb.Close()
                    MSPWeb.Dispose()
                    MSPWeb = Nothing
                    ' Each web is closed, disposed and collected right after LoadFileUsage
                    ' returns, before the next web is taken.
                    GC.Collect()
                Next
                MSPSite.Close()
                MSPSite.Dispose()
                MSPSite = Nothing

                GC.Collect()

            Next
            GSPVirtualserver = Nothing
            GSPGlobalAdmin.Dispose()
            GSPGlobalAdmin = Nothing
        Else
            ' Without a virtual server, only MObj_Site is passed, with GetWebCount as the progress
            ' denominator.
            LCount = GetWebCount(MObj_Site)
            Call LoadFileUsage(MObj_Site, LCount, processCount)
        End If

    End Sub


End Class
