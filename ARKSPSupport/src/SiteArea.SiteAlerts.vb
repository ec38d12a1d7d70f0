' Walks a SharePoint web and its subwebs recursively, writing one MObj_Rs record per alert or
' handing each web to a users or groups loader chosen by MStr_TabName. LoadSiteAlerts is the alert
' entry point and picks one of two alert walkers by clsInfo.GB_IsWss, while EnumWebAlertsCount
' only totals alert counts across the tree. The alert and site-group walkers filter each web and
' may skip one whose URL already has rows in the report table. They record its items with
' progress, then recurse into child webs unless MB_IsVS or MB_IsConnected is set. processIndex is
' passed ByRef so one counter advances across the whole tree, and processCancelRequest is checked
' before each alert and child.
Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Browsing

Imports System.Runtime.InteropServices

Imports System.Web.Mail


Partial Public Class SiteArea

#Region "Local Variables"

#End Region

#Region "Alerts"
    ''' <summary>
    ''' Any error raised here is logged with the method name and Erl, and the sub then ends without
    ''' resuming.
    ''' </summary>
    Public Sub LoadSiteAlerts(ByVal AObj_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        ' True selects the plain walker; otherwise the variant that skips SPSBWEB-template webs
        ' and routes area subwebs separately is used.
        If clsInfo.GB_IsWss = True Then
4:          EnumWebAlerts(AObj_Web, processCount, processIndex)
        Else
            EnumWebAlerts_SPS(AObj_Web, processCount, processIndex)
        End If

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(NAME, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Adds the alert count of A_Web and of each reachable subweb into dblCount, which the caller
    ''' must initialise; a web with 3 alerts and two subwebs with 2 and 0 raises dblCount by 5. A
    ''' web failing IsValidWeb exits early, so nothing beneath it is counted.
    ''' </summary>
    Private Sub EnumWebAlertsCount(ByVal A_Web As SPWeb, ByRef dblCount As Double)
        On Error GoTo ErrHandler
        Dim collAlerts As SPAlertCollection
        Dim wobjWeb As SPWeb
        Dim strError As String
1:      If A_Web Is Nothing Then
            Exit Sub
        End If
2:      If clsInfo.IsValidWeb(MObj_Global, A_Web, strError) = False Then
            Exit Sub
        End If
3:      collAlerts = A_Web.Alerts
4:
5:
6:
7:
8:      dblCount = dblCount + collAlerts.Count

9:      For Each wobjWeb In A_Web.Webs
            ' Cancelling stops descending at this level; totals gathered so far stay in dblCount.
            If processCancelRequest = True Then
                Exit For
            End If
10:         EnumWebAlertsCount(wobjWeb, dblCount)
            ' Each subweb enumerated from Webs is closed and disposed here once its subtree has
            ' been counted.
            wobjWeb.Close()
            wobjWeb.Dispose()
11:     Next wobjWeb

        Exit Sub
ErrHandler:
        ' Error number 5 raised on the line labelled 8 (the count addition) is skipped without
        ' logging; other errors are logged and execution resumes at the next statement.
        If Err.Erl = 8 And Err.Number = 5 Then
            Resume Next
        End If
        MObj_Global.Log_Error(NAME, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Records every alert of A_Web as one MObj_Rs row, then does the same for its subwebs. Webs
    ''' missing from the config database or failing IsValidWeb record nothing, but their subwebs are
    ''' still visited through the ChangePermissions label.
    ''' </summary>
    Private Sub EnumWebAlerts(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim objAlert As SPAlert
        Dim collAlerts As SPAlertCollection
        Dim objWeb As SPWeb
        If A_Web Is Nothing Then
            Exit Sub
        End If
        ' Or evaluates both checks, so IsValidWeb runs even when the config check has already
        ' failed.
        If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) Or Not clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) Then GoTo ChangePermissions

        ' In scheduled mode a web whose URL already has rows in MStr_TableName is not recorded
        ' again, so its alerts are not duplicated; its subwebs are still walked.
        If MBlnScheduleReportType = True Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
                GoTo ChangePermissions
            End If
        End If
        collAlerts = A_Web.Alerts
14:
        For Each objAlert In collAlerts
            If processCancelRequest = True Then
                Exit For
            End If
            If MBlnScheduleReportType = False Then
                ' processIndex advances once per alert; with processIndex 3 and processCount 12
                ' the reported percentage is 3 / 12 * 100 = 25. The / operator yields a Double, so
                ' a processCount of 0 reports infinity rather than raising.
                processIndex = processIndex + 1
                processStatusUpdater.OnProcessStatusUpdate("Retrieving  Alerts for '" & A_Web.Url & "'", processIndex / processCount * 100)
            Else
                SetStatus(PObj_Status, "Retrieving  Alerts for '" & A_Web.Url & "'")
            End If
16:
            ' Site and Web url both receive the web's own URL; AddNew starts a row that UpDate
            ' commits after all fields, including the event description, are set.
            MObj_Rs.AddNew()
17:         MObj_Rs.Fields("Site").Value = A_Web.Url
18:         MObj_Rs.Fields("Web url").Value = A_Web.Url
            MObj_Rs.Fields("Web Title").value = A_Web.Title
19:         MObj_Rs.Fields("User").Value = objAlert.User.LoginName
20:         MObj_Rs.Fields("Frequency").Value = objAlert.AlertFrequency.ToString()
21:         MObj_Rs.Fields("Type").Value = objAlert.AlertType.ToString
22:         MObj_Rs.Fields("Alert Title").Value = objAlert.Title

            ' Event types outside these five cases leave Send Alerts About unset for the row.
            Select Case objAlert.EventType
                Case SPEventType.Add
23:                 MObj_Rs.Fields("Send Alerts About").Value = "Added Items"
                Case SPEventType.All
123:                MObj_Rs.Fields("Send Alerts About").Value = "All Changes"
                Case SPEventType.Delete
223:                MObj_Rs.Fields("Send Alerts About").Value = "Deleted Items"
                Case SPEventType.Discussion
333:                MObj_Rs.Fields("Send Alerts About").Value = "Web Discussion Updates"
                Case SPEventType.Modify
443:                MObj_Rs.Fields("Send Alerts About").Value = "Changed Items"
            End Select
24:         MObj_Rs.UpDate()
25:     Next objAlert
' Both the normal path and every skip land here, so a filtered or already-stored web still has its
' subwebs visited.
ChangePermissions:
        ' When either flag is True only A_Web itself is processed and no subweb is opened.
        If MB_IsVS = False And MB_IsConnected = False Then
26:         For Each objWeb In A_Web.Webs
                If processCancelRequest = True Then
                    Exit For
                End If
27:             EnumWebAlerts(objWeb, processCount, processIndex)
                objWeb.Close()
                objWeb.Dispose()
                objWeb = Nothing
                ' A full garbage collection follows each child subtree, after its SPWeb has been
                ' closed and disposed.
                System.GC.Collect()
28:         Next objWeb
        End If

        Exit Sub
ErrHandler:
        ' After logging with the web URL, Resume Next continues at the statement after the failing
        ' one, so one bad alert field does not stop the rest of the walk.
        MObj_Global.Log_Error(NAME, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, A_Web.Url.ToString)
        Resume Next

    End Sub

    ''' <summary>
    ''' Records alerts like EnumWebAlerts with extra rules: a web using the SPSBWEB template records
    ''' no alerts itself, a web failing IsValidSite is also skipped, and subwebs for which
    ''' clsInfo.IsArea is true go to AddAlertDetails_Enum instead of this recursion.
    ''' </summary>
    Private Sub EnumWebAlerts_SPS(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim objAlert As SPAlert
        Dim collAlerts As SPAlertCollection
        Dim objWeb As SPWeb
        Dim strSite As String
        If A_Web Is Nothing Then
            Exit Sub
        End If
        If A_Web.WebTemplate <> "SPSBWEB" Then
            If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) Or Not clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) Then GoTo ChangePermissions
            'Ignore personal My Sites
            If Not clsInfo.IsValidSite(MObj_Global, A_Web, GStr_ConfigDBError) Then GoTo ChangePermissions

            If MBlnScheduleReportType = True Then
                If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
                    GoTo ChangePermissions
                End If
            End If

            collAlerts = A_Web.Alerts
14:
            For Each objAlert In collAlerts

                If processCancelRequest = True Then
                    Exit For
                End If

                If MBlnScheduleReportType = False Then
15:                 processIndex = processIndex + 1
                    processStatusUpdater.OnProcessStatusUpdate("Retrieving  Alerts for '" & A_Web.Url & "'", processIndex / processCount * 100)
                Else
                    SetStatus(PObj_Status, "Retrieving  Alerts for '" & A_Web.Url & "'")
                End If
16:             MObj_Rs.AddNew()
17:             MObj_Rs.Fields("Site").Value = A_Web.Url
18:             MObj_Rs.Fields("Web url").Value = A_Web.Url
                MObj_Rs.Fields("Web Title").value = A_Web.Title
19:             MObj_Rs.Fields("User").Value = objAlert.User.LoginName
20:             MObj_Rs.Fields("Frequency").Value = objAlert.AlertFrequency.ToString()
21:             MObj_Rs.Fields("Type").Value = objAlert.AlertType.ToString
22:             MObj_Rs.Fields("Alert Title").Value = objAlert.Title
                Select Case objAlert.EventType
                    Case SPEventType.Add
23:                     MObj_Rs.Fields("Send Alerts About").Value = "Added Items"
                    Case SPEventType.All
123:                    MObj_Rs.Fields("Send Alerts About").Value = "All Changes"
                    Case SPEventType.Delete
223:                    MObj_Rs.Fields("Send Alerts About").Value = "Deleted Items"
                    Case SPEventType.Discussion
333:                    MObj_Rs.Fields("Send Alerts About").Value = "Web Discussion Updates"
                    Case SPEventType.Modify
443:                    MObj_Rs.Fields("Send Alerts About").Value = "Changed Items"
                End Select
24:             MObj_Rs.UpDate()
25:         Next objAlert
        End If
ChangePermissions:

        If MB_IsVS = False And MB_IsConnected = False Then
26:         For Each objWeb In A_Web.Webs

                If processCancelRequest = True Then
                    Exit For
                End If

                ' Area subwebs get a context from clsInfo.GetCntxt and are not walked further
                ' here; the jump to Nxt still closes and disposes them.
                If clsInfo.IsArea(MObj_Global, objWeb.Url) Then
                    AddAlertDetails_Enum(strSite, objWeb.Url, objWeb.Title, clsInfo.GetCntxt(MObj_Global, objWeb.Url), processCount, processIndex)
                    GoTo Nxt
                End If

27:             EnumWebAlerts_SPS(objWeb, processCount, processIndex)
Nxt:            objWeb.Close()
                objWeb.Dispose()
                objWeb = Nothing
                System.GC.Collect()
28:         Next objWeb
        End If

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(NAME, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, A_Web.Url.ToString)
        Resume Next

    End Sub

#End Region

#Region "SiteGroups"

    ''' <summary>
    ''' Walks the web tree for the users and groups reports: 'Site Users' sends each web to
    ''' SiteUsers, 'Site Groups' to LoadSitegroups, and any other MStr_TabName records nothing but
    ''' still recurses.
    ''' </summary>
    Private Sub EnumurateWeb(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim objWeb As SPWeb
1:      If A_Web Is Nothing Then
            Exit Sub
        End If
        ' Webs failing the config or validity checks, or rejected by IsValidSite below, are not
        ' reported, yet control still reaches Nxt so their subwebs are walked.
        If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) Or Not clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) Then GoTo Nxt
        If clsInfo.IsValidSite(MObj_Global, A_Web, GStr_ConfigDBError) Then 'Ignore personal My Sites
            If MBlnScheduleReportType = True Then
                If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
                    GoTo Nxt
                End If
            End If
3:
4:          Select Case MStr_TabName
                Case "Site Users"

                    ' Progress here advances once per web, not once per item as in the alert
                    ' walkers.
                    If MBlnScheduleReportType = False Then
5:                      processIndex = processIndex + 1
                        processStatusUpdater.OnProcessStatusUpdate("Retrieving Site users information for '" & A_Web.Url & "'", processIndex / processCount * 100)
                    Else
                        SetStatus(PObj_Status, "Retrieving Site users information for '" & A_Web.Url & "'")
                    End If


6:                  SiteUsers(A_Web)
14:
                Case "Site Groups"

                    If MBlnScheduleReportType = False Then
15:                     processIndex = processIndex + 1
                        processStatusUpdater.OnProcessStatusUpdate("Retrieving Site groups information for '" & A_Web.Url & "'", processIndex / processCount * 100)
                    Else
                        SetStatus(PObj_Status, "Retrieving Site groups information for '" & A_Web.Url & "'")
                    End If

16:                 LoadSitegroups(A_Web, processCount, processIndex)

            End Select
        End If
Nxt:
        ' Subweb recursion is again limited to the case where neither MB_IsVS nor MB_IsConnected
        ' is set, with each child closed, disposed and followed by a collection.
        If MB_IsVS = False And MB_IsConnected = False Then
20:         For Each objWeb In A_Web.Webs

                If processCancelRequest = True Then
                    Exit For
                End If

21:             EnumurateWeb(objWeb, processCount, processIndex)
                objWeb.Close()
                objWeb.Dispose()
                objWeb = Nothing
                System.GC.Collect()
22:         Next objWeb
        End If
        Exit Sub
ErrHandler:
        ' Unlike the alert walkers, this handler logs without the web URL before resuming at the
        ' next statement.
        MObj_Global.Log_Error(NAME, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region

End Class
