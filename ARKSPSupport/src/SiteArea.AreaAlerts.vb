' Collects SharePoint portal alerts into the recordset MObj_Rs, writing one row for each alert
' whose object URL starts with a site's URL. LoadAreaAlerts reports progress, has AddAlertDetails
' write the rows for an area's own web, then recurses into qualifying child areas.
' AddAlertDetails_Enum does the same row writing for one site, using a context it is given and
' advancing the progress counter itself. Each writer first queries MStr_TableName in MStr_DBPath
' and skips any site that already has rows, so each site is written once. All three methods stop
' their loops when processCancelRequest is set, and they log errors and resume with the next
' statement.
Imports ARKSPParser.clsARKPreDefClass
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal.Alerts
Imports Microsoft.SharePoint.Portal.UserProfiles
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Topology

Partial Public Class SiteArea
#Region "Variable Definations"

#End Region

#Region "Alerts Details"
    ''' <summary>
    ''' Walks an area and, when allowed, its sub-areas depth-first. processIndex is ByRef, so the
    ''' counter keeps rising across the whole recursion; with processIndex 3 of processCount 12 the
    ''' reported percent is CInt(3 / 12 * 100) = 25.
    ''' </summary>
    Private Sub LoadAreaAlerts(ByVal Urlid As String, ByVal StrWebUrl As String, _
    ByVal a_Ara As Area, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim O_area As Area

        ' Any error jumps to the handler, which logs it and resumes after the failing statement,
        ' so one bad area does not end the scan.
        On Error GoTo Err_Renamed

        ' Interactive runs get a percentage, while scheduled runs get only a text status and do
        ' not advance processIndex.
        If Not MBlnScheduleReportType Then
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Alerts for' " & a_Ara.Web.Url & "'", _
            CInt(processIndex / processCount * 100))
        Else
            SetStatus(PObj_Status, "Retrieving Alerts for' " & a_Ara.Web.Url & "'")
        End If

        ' Rows for the area's own web are written before any child is visited, so a parent's rows
        ' come before its children's.
        AddAlertDetails(Urlid, StrWebUrl, a_Ara.Web.Title)

        ' Keyword items get their own rows, but their child areas are never visited.
        If clsInfo.IsKeyWordItem(a_Ara) Then Exit Sub

        ' Child areas are visited only when both flags are False; otherwise only the given area is
        ' processed.
        If Not MB_IsVS And Not MB_IsConnected Then
            For Each O_area In a_Ara.Areas()
                ' A cancel stops the remaining siblings, and each nested call checks the flag
                ' again in its own loop.
                If processCancelRequest Then Exit For
                ' A system area is skipped only when it does not use the SPS web template.
                If clsInfo.ISSpsWebTemplate(O_area) Or Not clsInfo.IsSystemArea(O_area) Then
                    ' The child's own web URL becomes StrWebUrl, so its alerts are matched against
                    ' its own URL prefix.
                    LoadAreaAlerts(Urlid, O_area.Web.Url, O_area, processCount, processIndex)
                End If
                O_area = Nothing
            Next
        End If
        Exit Sub

Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, _
        Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes alert rows for one site. If there are no user profiles, or no user has a matching
    ''' named alert, it writes a single placeholder row so the site still appears.
    ''' </summary>
    Private Sub AddAlertDetails(ByVal urlid As String, ByVal StrWebUrl As String, ByVal StrWebName As String)
        Dim O_alert As Alert
        Dim O_colAlt As AlertCollection
        Dim O_usermgr As UserProfileManager
        Dim blncheck As Boolean
        Dim MStr_Desc As String
        'Code is Changed here due to object memory consumption
        Dim o_user As UserProfile


        On Error GoTo Err_Renamed

        ' Sites missing from the configuration database produce no rows at all.
        If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, StrWebUrl, GStr_ConfigDBError) Then Exit Sub

        ' An existing row for this site means it was already processed, so reaching the same web
        ' twice does not duplicate its rows.
        If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(StrWebUrl), MStr_DBPath) Then
            Exit Sub
        Else
            O_usermgr = New UserProfileManager(MObj_Ctx)
            blncheck = False
            ' With no profiles, the placeholder row holds empty strings in every alert column.
            If O_usermgr.Count() = 0 Then
                MObj_Rs.addnew()
                MObj_Rs.Fields("Site").Value = StrWebUrl
                MObj_Rs.Fields("Web Url").Value = StrWebUrl
                MObj_Rs.Fields("Web Title").value = StrWebName
                MObj_Rs.Fields("Alert Title").Value = ""
                MObj_Rs.Fields("Alert Url").Value = ""
                MObj_Rs.Fields("Alert State").Value = ""
                MObj_Rs.Fields("Delivery Text").Value = ""
                MObj_Rs.Fields("Conditional Text").Value = ""
                MObj_Rs.Fields("User").Value = ""
                MObj_Rs.Fields("E-mail").Value = ""
                MObj_Rs.UpDate()

            Else
                'Code is Changed here due to object memory consumption
                For Each o_user In O_usermgr
                    If processCancelRequest Then Exit For
                    O_colAlt = o_user.Alerts
                    'Code is Changed here due to object memory consumption
                    For Each O_alert In O_colAlt
                        If processCancelRequest Then Exit For
                        ' Alerts whose names are empty or only whitespace are ignored.
                        If Len(Trim(O_alert.Name)) > 0 Then
                            ' The prefix test ignores case. For example, site "/sites/hr" matches
                            ' an alert URL of "/Sites/HR/Lists/Tasks".
                            If O_alert.ObjectUrl().ToLower.StartsWith(StrWebUrl.ToLower()) Then
                                MObj_Rs.addnew()
                                MObj_Rs.Fields("Site").Value = StrWebUrl
                                MObj_Rs.Fields("Web Url").Value = StrWebUrl
                                MObj_Rs.Fields("Web Title").value = StrWebName
                                MObj_Rs.Fields("Alert Title").Value = O_alert.Name
                                MObj_Rs.Fields("Alert Url").Value = O_alert.ObjectUrl
                                MObj_Rs.Fields("Alert State").Value = IIf(O_alert.Active, "Active", "Deactivated")
                                ' Drops the first six characters, then keeps the text before
                                ' the first "<". For example, "abcdefDaily<br>" becomes
                                ' "Daily<br>" and then "Daily". With no "<", the remaining
                                ' text is kept whole.
                                MStr_Desc = Mid(O_alert.DeliveryText, 7)
                                If InStr(MStr_Desc, "<") > 0 Then
                                    MObj_Rs.Fields("Delivery Text").Value = Mid(MStr_Desc, 1, InStr(MStr_Desc, "<") - 1)
                                Else
                                    MObj_Rs.Fields("Delivery Text").Value = MStr_Desc
                                End If
                                MObj_Rs.Fields("Conditional Text").Value = O_alert.ConditionText
                                MObj_Rs.Fields("User").Value = o_user.Item("Accountname").ToString
                                MObj_Rs.Fields("E-mail").Value = Nvl(o_user.Item("WorkEmail"))
                                MObj_Rs.Update()
                                ' Records that at least one alert row was written for this site,
                                ' across all users.
                                blncheck = True
                            End If
                        End If
                    Next
                Next
                ' Users exist, but none had a matching alert. The placeholder sets only the site
                ' columns, and it also makes the HasData check skip this site later.
                If blncheck = False Then
                    MObj_Rs.AddNew()
                    MObj_Rs.Fields("Site").Value = StrWebUrl
                    MObj_Rs.Fields("Web Url").Value = StrWebUrl
                    MObj_Rs.Fields("Web Title").value = StrWebName
                    MObj_Rs.UpDate()
                End If
            End If
        End If
        Exit Sub

Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, _
        Err.Erl, Err.Number, Err.Description, StrWebUrl)

        Resume Next
    End Sub
    ''' <summary>
    ''' Variant of AddAlertDetails that takes the profile context as a parameter, which hides the
    ''' field of the same name. It advances progress for each site it processes. It does not check
    ''' the configuration database and does not recurse.
    ''' </summary>
    Private Sub AddAlertDetails_Enum(ByVal urlid As String, ByVal StrWebUrl As String, ByVal StrWebName As String, _
    ByVal MObj_Ctx As Object, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim O_alert As Alert
        Dim O_colAlt As AlertCollection
        Dim O_usermgr As UserProfileManager
        Dim blncheck As Boolean
        Dim MStr_Desc As String
        'Code is Changed here due to object memory consumption
        Dim o_user As UserProfile
        On Error GoTo Err_Renamed

        If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(StrWebUrl), MStr_DBPath) Then
            Exit Sub
        Else
            O_usermgr = New UserProfileManager(MObj_Ctx)
            blncheck = False
            'Prgaress Par Update Kiya Hai
            If Not MBlnScheduleReportType Then
                processIndex = processIndex + 1
                processStatusUpdater.OnProcessStatusUpdate("Retrieving Alerts for' " & StrWebUrl & "'", _
                CInt(processIndex / processCount * 100))
            Else
                SetStatus(PObj_Status, "Retrieving Alerts for' " & StrWebUrl & "'")
            End If
            ' Unlike AddAlertDetails, this placeholder sets only the three site columns and leaves
            ' the alert columns unset.
            If O_usermgr.Count() = 0 Then
                With MObj_Rs
                    .addnew()
                    .Fields("Site").Value = StrWebUrl
                    .Fields("Web Url").Value = StrWebUrl
                    .Fields("Web Title").value = StrWebName
                    .UpDate()
                End With
            Else
                'Code is Changed here due to object memory consumption
                For Each o_user In O_usermgr
                    If processCancelRequest Then Exit For
                    O_colAlt = o_user.Alerts
                    'Code is Changed here due to object memory consumption
                    For Each O_alert In O_colAlt
                        If processCancelRequest Then Exit For
                        If Len(Trim(O_alert.Name)) > 0 Then
                            If O_alert.ObjectUrl().ToLower.StartsWith(StrWebUrl.ToLower()) Then
                                With MObj_Rs
                                    .addnew()
                                    .Fields("Site").Value = StrWebUrl
                                    .Fields("Web Url").Value = StrWebUrl
                                    .Fields("Web Title").value = StrWebName
                                    .Fields("Alert Title").Value = O_alert.Name
                                    .Fields("Alert Url").Value = O_alert.ObjectUrl
                                    .Fields("Alert State").Value = IIf(O_alert.Active, "Active", "Deactivated")
                                    ' Applies the same delivery-text trimming as AddAlertDetails.
                                    MStr_Desc = Mid(O_alert.DeliveryText, 7)
                                    If InStr(MStr_Desc, "<") > 0 Then
                                        .Fields("Delivery Text").Value = Mid(MStr_Desc, 1, InStr(MStr_Desc, "<") - 1)
                                    Else
                                        .Fields("Delivery Text").Value = MStr_Desc
                                    End If
                                    .Fields("Conditional Text").Value = O_alert.ConditionText
                                    .Fields("User").Value = o_user.Item("Accountname").ToString
                                    .Fields("E-mail").Value = Nvl(o_user.Item("WorkEmail"))
                                    .Update()

                                End With
                                blncheck = True
                            End If
                        End If
                    Next
                Next
                ' Placeholder row for a site with users but no matching alerts.
                If blncheck = False Then
                    With MObj_Rs
                        .AddNew()
                        .Fields("Site").Value = StrWebUrl
                        .Fields("Web Url").Value = StrWebUrl
                        .Fields("Web Title").value = StrWebName
                        .UpDate()
                    End With
                End If
            End If
        End If
        Exit Sub

' The site URL is passed to the log as extra context, and execution resumes at the next statement.
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, _
        Err.Erl, Err.Number, Err.Description, StrWebUrl)
        Resume Next
    End Sub
#End Region
End Class
