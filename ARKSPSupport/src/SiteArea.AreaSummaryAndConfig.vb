' Gathers per-area summary rows and per-web configuration data from a SharePoint server, either
' for one site or area or for every site collection on a virtual server. CollectAreaSummary first
' counts the areas to process, then GetAreaSummary walks the area tree from MObj_Area and appends
' one MObj_Rs row per eligible area, drawing on helper counts for size, lists, alerts, users and
' roles. CollectConfig checks permissions and picks the WSS or SPS path, which hands each web or
' area to a configuration routine along with a total and a running index used for progress.
' processCancelRequest is checked between items, and failures go to MObj_Global.Log_Error, after
' which most methods resume at the next statement.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal.UserProfiles
Imports Microsoft.SharePoint.Portal.Alerts
Imports Microsoft.SharePoint.Portal.Security
Imports Pelvera.SharePoint.Browsing

Partial Public Class SiteArea
    ''' <summary>
    ''' Late-bound single site given to the configuration routines when not scanning a whole virtual
    ''' server; it is cleared once that configuration has been collected.
    ''' </summary>
    Private MObj_Site As Object
    ''' <summary>
    ''' Late-bound root area from which the summary walk and the area configuration start.
    ''' </summary>
    Private MObj_Area As Object
    ''' <summary>
    ''' Late-bound context passed to UserProfileManager and SecurityManager.
    ''' </summary>
    Private MObj_Ctx As Object

#Region "Common Area"
    ''' <summary>
    ''' Counts every descendant of A_web, not just its direct children: each level adds its own
    ''' Webs.Count plus the recursive total of each child. For example, two children with three and
    ''' zero sub-webs give 2 + 3 + 0 = 5.
    ''' </summary>
    Private Function GetSubWebsCount(ByVal A_web As SPWeb) As Integer
        Dim subWeb As SPWeb
        Dim webCount As Integer
        Try
            webCount = A_web.Webs.Count
            For Each subWeb In A_web.Webs
                ' A failure inside one child's subtree is logged against that child's URL, and the
                ' loop still closes the child and moves on, so its siblings are still counted.
                Try
                    webCount = webCount + GetSubWebsCount(subWeb)
                Catch innerEx As Exception
                    MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name & "(Inner)", Err.Erl, Err.Number, innerEx.Message, subWeb.Url)
                End Try
                subWeb.Close()
                subWeb.Dispose()
                subWeb = Nothing
                GC.Collect()
            Next
        Catch ex As Exception
            MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, ex.Message, A_web.Url)
        End Try
        Return webCount
    End Function

    ''' <summary>
    ''' Adds the number of site collections on the virtual server at MStr_Url to each collection's
    ''' AllWebs count; the function name doubles as the accumulator.
    ''' </summary>
    Private Function VSWebsCount() As Integer
        On Error GoTo ErrorHandler
        Dim O_GlobalAdmin As New SPGlobalAdmin()
        Dim objSite As SPSite
        Dim Mobj_SPWebSiteContent As SPSiteCollection
        Dim O_VirtualServer As SPVirtualServer

        VSWebsCount = 0
        O_VirtualServer = O_GlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
        ' Only the virtual server object is needed after this point, so the admin object is
        ' released before the loop.
        O_GlobalAdmin.Close()
        O_GlobalAdmin.Dispose()
        O_GlobalAdmin = Nothing
        GC.Collect()
        Mobj_SPWebSiteContent = O_VirtualServer.Sites
        VSWebsCount = VSWebsCount + Mobj_SPWebSiteContent.Count
        'count the sub webs of each top site
        For Each objSite In Mobj_SPWebSiteContent
            VSWebsCount = VSWebsCount + objSite.AllWebs.Count
            objSite.Close()
            objSite.Dispose()
            objSite = Nothing
            GC.Collect()
        Next
        O_VirtualServer = Nothing
        GC.Collect()
        Exit Function
ErrorHandler:
        ' Control falls through to End Function here, so an error returns whatever total had been
        ' reached before it.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    Private Sub CollectAreaSummary()
        Dim LngProcessCount As Int32
        Dim LngProcessIndex As Int32

        ' The area count is taken up front so it can serve as the denominator for progress
        ' percentages during the recursive walk.
        LngProcessCount = GetSubAreaCount(MObj_Area)
        LngProcessIndex = 0
        GetAreaSummary(MObj_Area, True, LngProcessCount, LngProcessIndex)
    End Sub

    ''' <summary>
    ''' processIndex is ByRef so every recursive call advances one shared counter, keeping the
    ''' progress percentage rising across the whole tree.
    ''' </summary>
    Private Sub GetAreaSummary(ByVal AObj_Ara As Area, ByVal BlnIncludeSubAreas As Boolean, ByVal processCount As Int32, ByRef processIndex As Int32)
        Dim CurrentAreaWebSite As SPWeb
        Dim CurrentAreaSite As SPSite
        ' With Resume Next in the handler, a failing statement is logged and execution continues
        ' with the following one, so one bad property does not stop the rest of the row or the
        ' sub-area walk.
        On Error GoTo ErrorHandler
        'open the area in a web site object
        CurrentAreaSite = New SPSite(AObj_Ara.Web.Url)
        CurrentAreaWebSite = CurrentAreaSite.OpenWeb
        If CurrentAreaWebSite Is Nothing Then Exit Sub

        'check whether the web site exists or not "exists in config db"
        If clsInfo.IsWebSiteInConfigDB(MObj_Global, AObj_Ara.Web.Url, GStr_ConfigDBError) Then
            If MBlnScheduleReportType = False Then
                processIndex = processIndex + 1
                ' Percentage of areas processed so far, truncated to an integer: the 3rd of 12
                ' areas reports CInt(0.25 * 100) = 25.
                processStatusUpdater.OnProcessStatusUpdate("Retrieving Summary information for '" & AObj_Ara.Web.Url & "'", CInt((processIndex / processCount) * 100))
            Else
                SetStatus(PObj_Status, "Retrieving Summary information for '" & AObj_Ara.Web.Url & "'")
            End If

            ' Keyword items and system areas are skipped unless the web uses the SPS template,
            ' compared case-insensitively through ToUpper. VB's And/Or evaluate every operand
            ' here.
            If (Not AObj_Ara.IsKeywordItem And Not AObj_Ara.System) Or (AObj_Ara.Web.WebTemplate.ToUpper() = "SPS") Then
                'Initialize Recordset fields with web sites properties
                MObj_Rs.AddNew()
                MObj_Rs.Fields("Site").Value = AObj_Ara.Web.Url
                MObj_Rs.Fields("web Url").Value = AObj_Ara.Web.Url
                MObj_Rs.Fields("Web Title").Value = AObj_Ara.Web.Title
                If Not IsNothing(AObj_Ara.Web.Author) Then
                    'get user display name & email from the author property
                    MObj_Rs.Fields("Author").value = AObj_Ara.Web.Author.ToString
                    MObj_Rs.Fields("Display Name").value = AObj_Ara.Web.Author.Name
                    MObj_Rs.Fields("E-mail").value = AObj_Ara.Web.Author.Email
                Else
                    MObj_Rs.Fields("Author").value = ""
                    MObj_Rs.Fields("Display Name").value = ""
                    MObj_Rs.Fields("E-mail").value = ""
                End If

                ' Creation and modification dates are converted from UTC to the web's own regional
                ' time zone before storing.
                MObj_Rs.Fields("Created On").value = AObj_Ara.Web.RegionalSettings.TimeZone.UTCToLocalTime(AObj_Ara.CreationDate)
                MObj_Rs.Fields("Last Modified").value = AObj_Ara.Web.RegionalSettings.TimeZone.UTCToLocalTime(AObj_Ara.LastModified)


                ' The CalculateWebSize result is divided by 1024 and formatted to two decimals, so
                ' 2560 is stored as "2.50".
                MObj_Rs.Fields("Web Size (in MB)").Value = Format(CalculateWebSize(CurrentAreaWebSite, processCount, processIndex) / 1024, "0.00")
                ' One less than the value GetSubAreaCount returns for this area; for example 5
                ' becomes 4.
                MObj_Rs.Fields("Sub Webs").Value = GetSubAreaCount(AObj_Ara) - 1
                MObj_Rs.Fields("Number of Lists").Value = CurrentAreaWebSite.Lists.Count
                MObj_Rs.Fields("Number of Alerts").Value = GetAreaAlertCount(AObj_Ara.Web.Url)
                MObj_Rs.Fields("Number of Users").Value = GetUserCount(CurrentAreaWebSite)
                ' Role entries left after subtracting the user count; 9 role entries and 6 users
                ' give 3.
                MObj_Rs.Fields("Number of Site Groups").value = GetAreaRoleCount(AObj_Ara) - GetUserCount(CurrentAreaWebSite)
                MObj_Rs.Update()
            End If
        End If
        ' The area's site and web are closed before recursing, so each level of the walk holds
        ' none of them open while its children run.
        CurrentAreaWebSite.Close()
        CurrentAreaWebSite.Dispose()
        CurrentAreaWebSite = Nothing
        CurrentAreaSite.Close()
        CurrentAreaSite.Dispose()
        CurrentAreaSite = Nothing
        ' Sub-areas are walked only when scanning neither a virtual server nor a connected source.
        If Not Me.MB_IsVS And Not Me.MB_IsConnected Then
            If BlnIncludeSubAreas Then
                'recursive call to all sub areas
                Dim subArea As Area
                For Each subArea In AObj_Ara.Areas
                    ' Cancellation is checked before each child, so a stop request ends the walk
                    ' after the current area finishes.
                    If processCancelRequest Then Exit For
                    If Not subArea.Web Is Nothing Then
                        GetAreaSummary(subArea, True, processCount, processIndex)
                        subArea = Nothing
                    End If
                Next
            End If
        End If

        GC.Collect()
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObj_Ara.WebUrl)
        Resume Next
    End Sub

    ''' <summary>
    ''' Scans every alert of every user profile and counts those whose ObjectUrl contains the web
    ''' URL followed by "/default.aspx". InStr returns the match position, so any nonzero position
    ''' counts, and CompareMethod.Text makes the match case-insensitive.
    ''' </summary>
    Private Function GetAreaAlertCount(ByVal StrWebUrl As String) As Integer
        On Error GoTo ErrorHandler
        Dim MObj_UserProfileManager As New UserProfileManager(MObj_Ctx)
        Dim MObj_UserProf As UserProfile
        Dim MObj_Alerts As AlertCollection
        Dim Malerts As Alert
        GetAreaAlertCount = 0

        For Each MObj_UserProf In MObj_UserProfileManager
            MObj_Alerts = MObj_UserProf.Alerts
            For Each Malerts In MObj_Alerts
                If InStr(Malerts.ObjectUrl.Trim(), StrWebUrl & "/default.aspx", CompareMethod.Text) Then
                    GetAreaAlertCount = GetAreaAlertCount + 1
                End If
            Next
        Next
        Exit Function
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, StrWebUrl)
        Resume Next
    End Function

    ''' <summary>
    ''' Number of entries SecurityManager.ManageAreaSecurity returns for the area's ID; the argument
    ''' is Object, so ID is resolved late-bound.
    ''' </summary>
    Private Function GetAreaRoleCount(ByVal AObj_Ara As Object) As Object
        Return SecurityManager.ManageAreaSecurity(MObj_Ctx, AObj_Ara.ID).Count
    End Function

    ''' <summary>
    ''' Permissions are checked first, then the WSS or SPS routine runs depending on
    ''' clsInfo.GB_IsWss.
    ''' </summary>
    Private Sub CollectConfig()
        On Error GoTo ErrorHandler
        'Check Permissions
        CheckForPermissions()

        If clsInfo.GB_IsWss Then
            CollectConfigForWSS()
        Else
            CollectConfigForSPS()
        End If
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' On a virtual server every web in every site collection goes to WebConfiguration, with
    ''' VSWebsCount as the shared total. Otherwise only MObj_Site is processed, with GetWebCount as
    ''' its total.
    ''' </summary>
    Private Sub CollectConfigForWSS()
        On Error GoTo ErrorHandler
        Dim lngSubWebs As Integer
        Dim LngProcessIndex As Int32 = 0

        If MB_IsVS = True Then
            'get the parent sites
            Dim O_GlobalAdmin As New SPGlobalAdmin()
            Dim O_VirtualServer As SPVirtualServer
            Dim Mobj_SPWebSiteContent As SPSiteCollection

            O_VirtualServer = O_GlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
            Mobj_SPWebSiteContent = O_VirtualServer.Sites
            lngSubWebs = VSWebsCount()
            'get the sub webs from each top site
            Dim objSite As SPSite
            For Each objSite In Mobj_SPWebSiteContent
                If processCancelRequest Then Exit For
                Dim objWebs As SPWebCollection
                Dim Mobj_sitenew As SPWeb
                objWebs = objSite.AllWebs
                For Each Mobj_sitenew In objWebs
                    ' On cancel the current web is closed before leaving the inner loop; the outer
                    ' loop then closes its site and exits on its own cancel check.
                    If processCancelRequest Then
                        Mobj_sitenew.Close()
                        Mobj_sitenew.Dispose()
                        Exit For
                    End If
                    WebConfiguration(Mobj_sitenew, lngSubWebs, LngProcessIndex)
                    Mobj_sitenew.Close()
                    Mobj_sitenew.Dispose()
                    Mobj_sitenew = Nothing
                    GC.Collect()
                Next
                objSite.Close()
                objSite.Dispose()
                objSite = Nothing
                GC.Collect()
            Next
            O_VirtualServer = Nothing
            O_GlobalAdmin.Close()
            O_GlobalAdmin.Dispose()
            O_GlobalAdmin = Nothing
        Else
            lngSubWebs = GetWebCount(MObj_Site)
            WebConfiguration(MObj_Site, lngSubWebs, LngProcessIndex)
            MObj_Site = Nothing
        End If
        GC.Collect()
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same traversal as the WSS path, except that webs missing from the configuration database are
    ''' skipped. Webs that are areas or the portal go to AreaConfiguration, and the rest go to
    ''' WebConfiguration_SPS.
    ''' </summary>
    Private Sub CollectConfigForSPS()
        On Error GoTo ErrorHandler
        Dim lngSubWebs As Integer
        Dim LngProcessIndex As Int32 = 0

        If MB_IsVS = True Then
            'get the parent sites
            Dim O_GlobalAdmin As New SPGlobalAdmin()
            Dim O_VirtualServer As SPVirtualServer
            Dim Mobj_SPWebSiteContent As SPSiteCollection

            O_VirtualServer = O_GlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
            Mobj_SPWebSiteContent = O_VirtualServer.Sites
            lngSubWebs = VSWebsCount()
            'get the sub webs from each top site
            Dim objSite As SPSite
            For Each objSite In Mobj_SPWebSiteContent
                If processCancelRequest Then Exit For
                Dim objWebs As SPWebCollection
                Dim Mobj_sitenew As SPWeb
                objWebs = objSite.AllWebs
                For Each Mobj_sitenew In objWebs
                    If processCancelRequest Then
                        Mobj_sitenew.Close()
                        Mobj_sitenew.Dispose()
                        Exit For
                    End If
                    If clsInfo.IsWebSiteInConfigDB(MObj_Global, Mobj_sitenew.Url, GStr_ConfigDBError) Then
                        If clsInfo.IsArea(MObj_Global, Mobj_sitenew.Url) Or clsInfo.IsPortal(Mobj_sitenew.Url) Then
                            ' GetArea turns the web URL into its area object so it can be
                            ' configured as an area instead of a plain web.
                            AreaConfiguration(GetArea(Mobj_sitenew.Url), lngSubWebs, LngProcessIndex)
                        Else
                            WebConfiguration_SPS(Mobj_sitenew, lngSubWebs, LngProcessIndex)
                        End If
                    End If
                    Mobj_sitenew.Close()
                    Mobj_sitenew.Dispose()
                    Mobj_sitenew = Nothing
                    GC.Collect()
                Next
                objSite.Close()
                objSite.Dispose()
                objSite = Nothing
                GC.Collect()
            Next
            O_VirtualServer = Nothing
            O_GlobalAdmin.Close()
            O_GlobalAdmin.Dispose()
            O_GlobalAdmin = Nothing
        Else
            ' Outside virtual-server mode, an area target is handled by the area routine, and any
            ' other site goes to WebConfiguration_SPS.
            If MBln_IsArea Then
                CollectConfigForArea()
            Else
                lngSubWebs = GetWebCount(MObj_Site)
                WebConfiguration_SPS(MObj_Site, lngSubWebs, LngProcessIndex)
                MObj_Site = Nothing
            End If
        End If
        GC.Collect()
        Exit Sub
ErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Sub-area count serves as the progress total and the index starts at zero. There is no
    ''' handler here, so errors reach CollectConfigForSPS, which logs them and resumes.
    ''' </summary>
    Private Sub CollectConfigForArea()
        Dim lngSubWebs As Integer
        Dim LngProcessIndex As Int32 = 0
        lngSubWebs = GetSubAreaCount(MObj_Area)
        AreaConfiguration(MObj_Area, lngSubWebs, LngProcessIndex)
    End Sub

#End Region


End Class
