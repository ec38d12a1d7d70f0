' Builds report rows for SharePoint lists into the shared recordset MObj_Rs: lists never modified
' since creation, list size, and how long since lists were last modified. It also walks a site's
' lists and subsites to feed a per-list users report. Each row-building method follows the same
' sequence: AddNew, fill the shared columns (site and list identity), fill the report-specific
' columns, then Update. In interactive runs, progress goes through processStatusUpdater using
' processIndex out of processCount. Scheduled runs (MBlnScheduleReportType True) set PObj_Status
' instead. Errors are logged with the last numbered label reached, and execution then resumes.
Imports Microsoft.SharePoint
Imports JalreNo
Imports microsoft.sharepoint.portal
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports Microsoft.SharePoint.SPUtility
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint.Administration

Partial Public Class List


    ''' <summary>
    ''' Writes a row only for lists whose last item change and creation instant match. In
    ''' interactive mode, progress therefore advances only when a row is written.
    ''' </summary>
    Private Sub CollectListUnusedReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Renamed
        ' In scheduled mode, the list is skipped when CheckDataAvailability returns True for this
        ' web URL and list.
        If MBlnScheduleReportType = True Then
            If CheckDataAvailability(web.Url, list) = True Then
                Exit Sub
            End If
        End If

        ' Both instants are converted to the web's regional time zone and stripped of milliseconds
        ' before comparing. This means sub-second gaps between creation and the first save still
        ' count as equal.
        If clsInfo.StripMilliSeconds(web.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate)) = clsInfo.StripMilliSeconds(web.RegionalSettings.TimeZone.UTCToLocalTime(list.Created)) Then
            If MBlnScheduleReportType = False Then
                processIndex = processIndex + 1
                ' VB "/" is floating division, so the third of twelve lists reports 3 / 12 * 100 =
                ' 25 percent.
                processStatusUpdater.OnProcessStatusUpdate("Retrieving Unused lists information in '" + web.Url + "'", processIndex / processCount * 100)
            Else
                SetStatus(PObj_Status, "Retrieving Unused lists information in '" + web.Url + "'")
            End If
1:          MObj_Rs.Addnew()

2:          MObj_Rs.Fields("SiteName").Value = MStr_Url
3:          MObj_Rs.Fields("ListName").Value = MStr_ListName
            MObj_Rs.Fields("Web URL").Value = web.Url
            MObj_Rs.Fields("Web Title").Value = web.Title
            MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
            MObj_Rs.Fields("List Name").Value = list.Title

52:         MObj_Rs.Fields("Last Modified Date").value = clsInfo.StripMilliSeconds(web.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate))

55:         MObj_Rs.Update()
        End If
        Exit Sub
Err_Renamed:
        ' Erl gives the last numbered label passed, so 1, 2, 3, 52 or 55 shows which row step
        ' failed. Resume Next continues after the failing statement, so Update can still run on a
        ' row with some columns unset.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err().Erl), CStr(Err().Number), Err().Description, MStr_Url)
        Resume Next
    End Sub

    Private Sub CollectListTopSizeReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Renamed

        If MBlnScheduleReportType = True Then
            If CheckDataAvailability(web.Url, list) = True Then
                Exit Sub
            End If
        End If

        ' Resolves the list's root folder by URL. In connected-list mode, MStr_ListName is used as
        ' the path. Libraries use their internal name directly, and other lists are looked up
        ' under "lists/".
        Dim folder As SPFolder
        If MB_IsConnectedListOnly = True Then
            folder = web.GetFolder(MStr_ListName)
        Else
            If clsInfo.IsLibrary(list) = True Then
                folder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
            Else
                folder = web.GetFolder("lists/" & clsInfo.GetLibInternalName(MObj_Global, list))

            End If
        End If

        Dim ListSize As Long = 0
        Dim FileSize As Double = 0

        If MBlnScheduleReportType = False Then
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving top list size information in '" + web.Url + "'", processIndex / processCount * 100)
        Else
            SetStatus(PObj_Status, "Retrieving top list size information in '" + web.Url + "'")
        End If

        ' GetListSize fills ListSize and FileSize by reference and receives the progress counters.
        GetListSize(folder, ListSize, FileSize, processCount, processIndex)

1:      MObj_Rs.Addnew()

2:      MObj_Rs.Fields("SiteName").Value = MStr_Url
3:      MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
        MObj_Rs.Fields("List Name").Value = list.Title
        ' FileSize is divided by 1024 and formatted with two decimals. For example, 2560 gives
        ' "2.50", and 512 gives ".50" because the "#" drops a leading zero.
        MObj_Rs.Fields("Size (in MB)").value = Format(FileSize / 1024, "#.00")

55:     MObj_Rs.Update()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err().Erl), CStr(Err().Number), Err().Description, MStr_Url)
        Resume Next
    End Sub

    Private Sub CollectListStaleReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo Err_Renamed
        ' Unlike the other two reports, the availability check here happens only in scheduled
        ' mode, and every list that gets this far produces a row.
        If MBlnScheduleReportType = False Then
            processIndex = processIndex + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving stale lists information in '" + web.Url + "'", processIndex / processCount * 100)
        Else
            If CheckDataAvailability(web.Url, list) = True Then
                Exit Sub
            End If
            SetStatus(PObj_Status, "Retrieving stale lists information in '" + web.Url + "'")
        End If

1:      MObj_Rs.Addnew()

2:      MObj_Rs.Fields("SiteName").Value = MStr_Url
3:      MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
        MObj_Rs.Fields("List Name").Value = list.Title

        MObj_Rs.Fields("Created Date").value = clsInfo.StripMilliSeconds(web.RegionalSettings.TimeZone.UTCToLocalTime(list.Created))
52:     MObj_Rs.Fields("Last Modified Date").value = clsInfo.StripMilliSeconds(web.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate))
        ' DateDiff by Day counts calendar-day boundaries between the two local times, not full
        ' 24-hour spans. For example, last modified at 23:00 yesterday and checked at 01:00 today
        ' gives 1.
        MObj_Rs.Fields("Not Used (in days)").value = DateDiff(DateInterval.Day, web.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate), web.RegionalSettings.TimeZone.UTCToLocalTime(DateTime.UtcNow))

55:     MObj_Rs.Update()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err().Erl), CStr(Err().Number), Err().Description, MStr_Url)
        Resume Next
    End Sub

    Private Sub GetListUsersDetails()
        On Error GoTo Err_Renamed
        Dim processCount As Integer
        Dim processIndex As Integer = 0
        ' In connected-list mode, only M_List is reported, counted as one step, and no enumeration
        ' happens.
        If MB_IsConnectedListOnly = True Then
            processCount = 1
1:          CollectListUsersReport(M_Web, M_List, processCount, processIndex)
            Exit Sub
        End If

2:      Dim lists As SPListCollection = M_Web.Lists
        ' The progress total is the number of lists in the top web only; subsites reset it during
        ' recursion.
        processCount = lists.Count
3:      EnumerateListsForUsersReport(M_Web, lists, processCount, processIndex)
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err().Erl), CStr(Err().Number), Err().Description, "")
        Resume Next
    End Sub

    Private Sub EnumerateListsForUsersReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Renamed
        ' "All" takes every list except the site template, list template and web part catalogs.
        If MStrListType = "All" Then
            For Each list As SPList In listcollection
                If processCancelRequest Then Exit For
                If list.BaseTemplate <> SPListTemplateType.WebTemplateCatalog And list.BaseTemplate <> SPListTemplateType.ListTemplateCatalog And list.BaseTemplate <> SPListTemplateType.WebPartCatalog Then
                    CollectListUsersReport(web, list, processCount, processIndex)
                End If
            Next
        Else
            ' For a named type, the first web list template whose Name equals MStrListType
            ' supplies its numeric Type. Lists are then matched by comparing that number with
            ' their BaseTemplate.
            Dim ilbasetemplate As String
            Dim listTemplates As SPListTemplateCollection = web.ListTemplates
            Dim listtemplate As SPListTemplate
            For Each listtemplate In listTemplates
                If listtemplate.Name = MStrListType Then
                    ilbasetemplate = CStr(listtemplate.Type)
                    Exit For
                End If
            Next
            For Each list As SPList In listcollection
                ' processCancelRequest is checked before each list and before each subsite, so a
                ' cancel stops at the next boundary.
                If processCancelRequest Then Exit For
                If CInt(list.BaseTemplate) = CDbl(ilbasetemplate) Then
                    CollectListUsersReport(web, list, processCount, processIndex)
                End If
            Next
        End If
        ' Recursion into subsites happens only when the report is not limited to one list or to
        ' the connected site.
        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:          For Each subsite As SPWeb In web.Webs
                If processCancelRequest Then
                    subsite.Dispose()
                    Exit For
                End If
5:              Dim subsitelists As SPListCollection = subsite.Lists

                ' Each subsite restarts the count from its own list total. Because processIndex is
                ' ByRef, the caller's counter is also reset, so the progress percentage restarts
                ' per subsite.
                processCount = subsitelists.Count
                processIndex = 0
6:              EnumerateListsForUsersReport(subsite, subsitelists, processCount, processIndex)
                ' Each enumerated subsite is closed and disposed after its lists and descendants
                ' are processed. On cancel, it is disposed before leaving the loop.
                subsite.Close()
                subsite.Dispose()
                subsite = Nothing
                GC.Collect()
7:
            Next
        End If
        Exit Sub
Err_Renamed:
        ' The last numbered label (1 to 7) locates the failing step, and Resume Next keeps the
        ' enumeration going after logging.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err().Erl), CStr(Err().Number), Err().Description, "")
        Resume Next
    End Sub

End Class
