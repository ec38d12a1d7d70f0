' Collects per-web configuration rows (URL, title, description, time zone, whether security is
' inherited, theme and template) into the shared recordset MObj_Rs, and gathers alerts. The
' configuration walk recurses through child webs and portal areas and reports progress as
' processIndex out of processCount. processIndex is passed ByRef so every level of the recursion
' advances the same counter. Recursion happens only when neither MB_IsVS nor MB_IsConnected is
' set. GetAlerts checks permissions, then picks the WSS or SPS collector. In virtual-server mode
' each collector walks every web of every site collection; otherwise it starts from MObj_Site or
' MObj_Area.
Imports ADMIN = Microsoft.SharePoint.Administration
Imports JalreNo
Imports ARKSPParser.clsGlobal
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.WebPartPages
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Portal.Search
Imports Microsoft.SharePoint.Portal.WebControls
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal.Singlesignon
Imports Microsoft.SharePoint.Portal.UserProfiles
Imports Microsoft.SharePoint.Administration

Partial Public Class SiteArea

#Region "Collecting Site areas information"

#Region "Configuration"

   ''' <summary>
   ''' To collect Area information.
   ''' </summary>
   ''' <param name="a_web">Specify a web.</param>
   ''' <remarks></remarks>
   Public Function WebConfiguration_SPS(ByVal a_web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
      Dim regSettings As SPRegionalSettings
      Dim B_Web As SPWeb
      ' Left untyped, so the area returned by GetArea is handled late-bound when it is passed to
      ' AreaConfiguration.
      Dim ObjArea

      ' Any failure is logged by the handler below, and execution then resumes at the statement
      ' after the one that failed, so a bad field or web does not stop the walk.
      On Error GoTo MyErrorHandler

      If a_web Is Nothing Then Exit Function

      ' A web with the SPSBWEB template gets no row of its own, but the child-web loop below still
      ' runs for it.
      If (a_web.WebTemplate <> "SPSBWEB") Then
         'Check if web is in Config DB
         If clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) = False Or clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) = False Then
            Exit Function
         End If

         If clsInfo.IsValidSite(MObj_Global, a_web, GStr_ConfigDBError) = False Then
            Exit Function
         End If

         ' In scheduled mode a URL that already has a row in MStr_TableName is not added again,
         ' but the jump still lands before the child loop, so its children are still processed.
         If MBlnScheduleReportType Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath) = True Then
               GoTo NextWeb
            End If
         End If

         'Intialising the status bar
         If MBlnScheduleReportType = False Then
            ' The shared counter is bumped before the percentage is computed. For example, the 3rd
            ' web of 12 reports 3 / 12 * 100 = 25.
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Configuration information for'" & a_web.Url & "'", processIndex / processCount * 100)
         Else
            SetStatus(Pobj_Status, "Retrieving Configuration information for'" & a_web.Url & "'")
         End If

         regSettings = a_web.RegionalSettings

         ' AddNew and Update bracket one row. If one assignment fails, Resume Next carries on, so
         ' the row is still saved with that field left unset.
         MObj_Rs.AddNew()
         MObj_Rs.Fields("Site").Value = a_web.Url
         MObj_Rs.Fields("Web URL").value = a_web.Url
         MObj_Rs.Fields("Web Title").value = a_web.Title
         MObj_Rs.Fields("Description").value = a_web.Description
         MObj_Rs.Fields("Time Zone").value = regSettings.TimeZone.Description
         ' The Boolean is compared through its string form, so it maps True to "Yes" and anything
         ' else to "No".
         MObj_Rs.Fields("Inherits Security").value = IIf(a_web.Permissions.Inherited.ToString = "True", "Yes", "No")

         MObj_Rs.Fields("Theme").value = a_web.Theme
         'Retrieving name of the Template(s) applied for the area
         MObj_Rs.Fields("Template").value = a_web.WebTemplate

         MObj_Rs.Update()
NextWeb:
      End If
      ' In virtual-server or connected mode only the given web is recorded; its subwebs are not
      ' walked here.
      If MB_IsVS = False And MB_IsConnected = False Then
         For Each B_Web In a_web.Webs
            If processCancelRequest Then Exit For
            'Getting each web of the Area main web site
            If clsInfo.IsArea(MObj_Global, B_Web.Url) Then
               'If web template is Area type
               ObjArea = GetArea(B_Web.Url)
               AreaConfiguration(ObjArea, processCount, processIndex)
            Else
               WebConfiguration_SPS(B_Web, processCount, processIndex)
            End If
            ' Each child is closed and disposed only after its whole subtree has been processed.
            B_Web.Close()
            B_Web.Dispose()
            B_Web = Nothing
            GC.Collect()
         Next
      End If
      GC.Collect()
      Exit Function

MyErrorHandler:
      ' The web URL is logged so the failing web can be identified.
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url)
      Resume Next
   End Function

   ''' <summary>
   ''' Same row layout as WebConfiguration_SPS, but with no template filter and no area branch. A
   ''' web that fails the config DB or validity checks is skipped without a row, yet its children
   ''' are still walked.
   ''' </summary>
   Public Function WebConfiguration(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
      Dim regSettings As SPRegionalSettings
      Dim B_Web As SPWeb

      On Error GoTo MyErrorHandler

      If A_Web Is Nothing Then Exit Function

      'Check if web is in Config DB
      If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = False Or clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) = False Then
         ' Jumping to NextWeb rather than exiting is what keeps the subtree walk going for a
         ' rejected web.
         GoTo NextWeb
      End If

      If MBlnScheduleReportType Then
         If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
            GoTo NextWeb
         End If
      End If

      regSettings = A_Web.RegionalSettings

      'Intialising the status bar
      If MBlnScheduleReportType = False Then
         processIndex += 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving Configuration information for'" & A_Web.Url & "'", processIndex / processCount * 100)
      Else
         SetStatus(Pobj_Status, "Retrieving Configuration information for'" & A_Web.Url & "'")
      End If

      MObj_Rs.AddNew()
      MObj_Rs.Fields("Site").Value = A_Web.Url
      MObj_Rs.Fields("Web Url").value = A_Web.Url
      MObj_Rs.Fields("Web Title").value = A_Web.Title
      MObj_Rs.Fields("Description").value = A_Web.Description
      MObj_Rs.Fields("Time Zone").value = regSettings.TimeZone.Description
      MObj_Rs.Fields("Inherits Security").value = IIf(A_Web.Permissions.Inherited.ToString = "True", "Yes", "No")

      MObj_Rs.Fields("Theme").value = A_Web.Theme
      'Retrieving name of the Template(s) applied for the area
      MObj_Rs.Fields("Template").value = A_Web.WebTemplate

      MObj_Rs.Update()
NextWeb:
      If MB_IsVS = False And MB_IsConnected = False Then
         For Each B_Web In A_Web.Webs
            If processCancelRequest Then Exit For
            WebConfiguration(B_Web, processCount, processIndex)
            B_Web.Close()
            B_Web.Dispose()
            B_Web = Nothing
            GC.Collect()
         Next
      End If
      GC.Collect()
      Exit Function

MyErrorHandler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, A_Web.Url)
      Resume Next
   End Function

   ''' <summary>
   ''' To collect configuration information of an Area and its sub areas.
   ''' </summary>
   ''' <param name="A_Ara">Specify an area.</param>
   ''' <remarks></remarks>
   Private Sub AreaConfiguration(ByVal A_Ara As Microsoft.SharePoint.Portal.SiteData.Area, ByVal processCount As Integer, ByRef processIndex As Integer)
      Dim SubArea As Microsoft.SharePoint.Portal.SiteData.Area
      Dim AreaWeb As SPWeb
      Dim LObj_Web As SPWeb
      Dim regSettings As SPRegionalSettings

      On Error GoTo MyErrorHandler

      ' This first web is opened only to confirm that the area's URL resolves to a web before any
      ' row is written. It is disposed, together with its site, after the row block.
      LObj_Web = New SPSite(A_Ara.Web.Url).OpenWeb()
      ' Keyword items and areas whose URL is not in the config DB get no row, but their sub-areas
      ' are still visited below.
      If Not LObj_Web Is Nothing AndAlso clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Ara.Web.Url, GStr_ConfigDBError) AndAlso Not A_Ara.IsKeywordItem Then
         ' System areas are recorded only when their web template is SPS. Non-system areas are
         ' always recorded.
         If Not A_Ara.System Or A_Ara.Web.WebTemplate.ToUpper() = "SPS" Then
            ' A separate web is opened from a new SPSite to read the regional settings for the
            ' time zone.
            AreaWeb = New SPSite(A_Ara.Web.Url).OpenWeb()

            regSettings = AreaWeb.RegionalSettings

            'Intialising the status bar
            If MBlnScheduleReportType = False Then
               processIndex += 1
               processStatusUpdater.OnProcessStatusUpdate("Retrieving Configuration information for '" & A_Ara.Web.Url & "'", processIndex / processCount * 100)
            Else
               SetStatus(Pobj_Status, "Retrieving Configuration information for '" & A_Ara.Web.Url & "'")
            End If

            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").Value = A_Ara.Web.Url
            MObj_Rs.Fields("Web Url").value = A_Ara.Web.Url
            MObj_Rs.Fields("Web Title").value = A_Ara.Web.Title
            ' Description, inheritance and template come from the Area object, not from its web.
            MObj_Rs.Fields("Description").value = A_Ara.Description
            MObj_Rs.Fields("Time Zone").value = regSettings.TimeZone.Description
            MObj_Rs.Fields("Inherits Security").value = IIf(A_Ara.InheritSecurity.ToString = "True", "Yes", "No")
            'Retrieving name of the Template(s) applied for the area
            MObj_Rs.Fields("Template").value = A_Ara.AreaTemplate

            MObj_Rs.Update()
            ' The web is disposed first, then the SPSite it came from, because both were created
            ' here.
            AreaWeb.Dispose()
            AreaWeb.Site.Dispose()
         End If
      End If
      If Not LObj_Web Is Nothing Then
         LObj_Web.Dispose()
         LObj_Web.Site.Dispose()
      End If
      If MB_IsVS = False And MB_IsConnected = False Then
         For Each SubArea In A_Ara.Areas
            ' Sub-areas with no WebUrl have no web to read, so they are skipped along with their
            ' descendants.
            If Not SubArea.WebUrl Is Nothing Then
               If processCancelRequest Then Exit For
               AreaConfiguration(SubArea, processCount, processIndex)
               SubArea = Nothing
            End If
         Next
      End If
      Exit Sub

MyErrorHandler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, A_Ara.WebUrl)
      Resume Next
   End Sub

#End Region

#End Region

#Region "Alerts information"

   ''' <summary>
   ''' get alerts information
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub GetAlerts()
      On Error GoTo MyErrorHandler
      ' Permissions are checked before either collector runs.
      CheckForPermissions()
      'If Doing for WSS
      If clsInfo.GB_IsWss Then
         ' CollectAlertsForWSS has no handler of its own, so an error there surfaces here. It is
         ' logged, and execution resumes after the call.
         CollectAlertsForWSS()
      Else
         ' Collect Alerts for SPS
         CollectAlertsForSPS()
      End If
      Exit Sub
MyErrorHandler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
      Resume Next
   End Sub

   ''' <summary>
   ''' To collect Alert information for WSS
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub CollectAlertsForWSS()
      Dim LObj_SPGlobalAdmin As ADMIN.SPGlobalAdmin
      Dim LObj_VirtualServer As ADMIN.SPVirtualServer
      Dim LObj_SiteCollection As ADMIN.SPSiteCollection
      Dim LObj_Site As SPSite
      Dim LObj_Web As SPWeb
      Dim LObj_WebCollection As SPWebCollection
      Dim processCount As Integer
      Dim processIndex As Integer = 0

      ' Virtual-server mode opens the server at MStr_Url and calls LoadSiteAlerts for every web in
      ' every site collection. processCount comes from VSWebsCount, so the percentage spans the
      ' whole server.
      If MB_IsVS = True Then
         LObj_SPGlobalAdmin = New SPGlobalAdmin
         LObj_VirtualServer = LObj_SPGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))
         LObj_SiteCollection = LObj_VirtualServer.Sites
         processCount = VSWebsCount()
         For Each LObj_Site In LObj_SiteCollection
            ' On cancel the current site is disposed before leaving. A cancel inside the inner
            ' loop ends only that loop, and the outer check then stops the walk.
            If processCancelRequest Then
               LObj_Site.Dispose()
               Exit For
            End If
            LObj_WebCollection = LObj_Site.AllWebs
            For Each LObj_Web In LObj_WebCollection
               If processCancelRequest Then
                  LObj_Web.Dispose()
                  Exit For
               End If
               LoadSiteAlerts(LObj_Web, processCount, processIndex)
               LObj_Web.Close()
               LObj_Web.Dispose()
               LObj_Web = Nothing
               GC.Collect()
            Next
            LObj_Site.Close()
            LObj_Site.Dispose()
            LObj_Site = Nothing
            GC.Collect()
         Next
         LObj_VirtualServer = Nothing
         LObj_SPGlobalAdmin.Dispose()
         LObj_SPGlobalAdmin = Nothing
      Else
         ' Outside virtual-server mode, alerts are loaded starting from MObj_Site, with
         ' processCount taken from GetWebCount.
         processCount = GetWebCount(MObj_Site)
         LoadSiteAlerts(MObj_Site, processCount, processIndex)
      End If
   End Sub

   ''' <summary>
   ''' To collect and load SPS Alert information
   ''' </summary>
   ''' <remarks></remarks>
   Private Sub CollectAlertsForSPS()
      Dim LObj_SPGlobalAdmin As ADMIN.SPGlobalAdmin
      Dim LObj_VirtualServer As ADMIN.SPVirtualServer
      Dim LObj_SiteCollection As ADMIN.SPSiteCollection
      Dim LObj_Site As SPSite
      Dim LObj_Web As SPWeb
      Dim LObj_WebCollection As SPWebCollection
      Dim processCount As Integer
      Dim processIndex As Integer = 0

      On Error GoTo MyErrorHandler
      If MB_IsVS = True Then
         LObj_SPGlobalAdmin = New SPGlobalAdmin
         LObj_VirtualServer = LObj_SPGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))


         LObj_SiteCollection = LObj_VirtualServer.Sites

         processCount = VSWebsCount()
         For Each LObj_Site In LObj_SiteCollection
            If processCancelRequest Then Exit For
            LObj_WebCollection = LObj_Site.AllWebs
            For Each LObj_Web In LObj_WebCollection
               If processCancelRequest Then
                  LObj_Web.Close()
                  LObj_Web.Dispose()
                  Exit For
               End If
               ' Webs missing from the config DB get no alerts at all. Area and portal webs go
               ' through AreaAlert with their Area object; every other web goes through
               ' LoadSiteAlerts.
               If clsInfo.IsWebSiteInConfigDB(MObj_Global, LObj_Web.Url, GStr_ConfigDBError) Then
                  If clsInfo.IsArea(MObj_Global, LObj_Web.Url) Or clsInfo.IsPortal(LObj_Web.Url) Then
                     AreaAlert(LObj_Web.Url, GetArea(LObj_Web.Url), processCount, processIndex)
                  Else
                     LoadSiteAlerts(LObj_Web, processCount, processIndex)
                  End If
               End If
               LObj_Web.Close()
               LObj_Web.Dispose()
               LObj_Web = Nothing
               GC.Collect()
            Next
            LObj_Site.Close()
            LObj_Site.Dispose()
            LObj_Site = Nothing
            GC.Collect()
         Next
         LObj_VirtualServer = Nothing
         LObj_SPGlobalAdmin.Dispose()
         LObj_SPGlobalAdmin = Nothing
         ' Leaving here keeps the single-site and area branches below from running a second time
         ' in virtual-server mode.
         Exit Sub
      End If

      If MBln_IsArea = True Then
         ' EnumAreaCount receives processCount before the area walk starts at MStr_Url and
         ' MObj_Area.
         Call EnumAreaCount(MObj_Area, processCount)

         'Collect Alerts for Area and Sub Areas
         AreaAlert(MStr_Url, MObj_Area, processCount, processIndex)
      Else
         processCount = GetWebCount(MObj_Site)

         'Collect Alerts for SPS sites
         LoadSiteAlerts(MObj_Site, processCount, processIndex)
      End If

      Exit Sub
MyErrorHandler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
      Resume Next
   End Sub

   Private Sub AreaAlert(ByVal AStr_URL As String, ByVal AObj_Area As Object, ByVal processCount As Integer, ByRef processIndex As Integer)

      Dim LStr_URL As String
      Dim AObj_Web As Microsoft.SharePoint.SPWeb

      On Error GoTo MyErrorHandler

      ' The site type comes from the class-level MObj_Area, not from AObj_Area. LStr_URL, as
      ' handed to GetVSWeb, becomes the first argument to LoadAreaAlerts, with the original URL
      ' second.
      AObj_Web = GetVSWeb(AStr_URL, GetSiteType(MObj_Area), LStr_URL)
      LoadAreaAlerts(LStr_URL, AStr_URL, AObj_Area, processCount, processIndex)
      GC.Collect()

      Exit Sub
MyErrorHandler:
      ' There is no Resume here, so after logging, the sub simply ends.
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
   End Sub

#End Region

End Class
