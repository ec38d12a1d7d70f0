' Builds rows in the report recordset MObj_Rs from SharePoint lists: permission rows for each
' list's users and site groups, and a last-modified summary row per list, walking sub-sites
' recursively. The entry methods start at M_Web, take the list count as the progress total, and
' pass a ByRef index down to the collectors. For interactive runs each collector increments that
' index and reports a percentage; scheduled runs (MBlnScheduleReportType) set a status text
' instead and can skip a list through CheckDataAvailability. Loops check processCancelRequest to
' stop early. Every error is logged through MObj_Global.Log_Error, and execution then resumes at
' the next statement, with the numbered labels supplying the Err.Erl value that is logged.
Option Strict Off
Option Explicit On

Imports ARKSPParser
Imports Microsoft.SharePoint

Partial Public Class List
#Region "Global Constants and Variables"

    'Public variable to get the last status

    'Holds the name of current class

    'Variable to hold the scheduler Passed Parameter to decide the Report Run is regular or Scheduled

    'Report Record set

    'SharePoint Object

    'Variable to hold Pass List Name

    'Flag to indicate if the Connected List Only Lists

    'Flag to indicate if the List exists in Connected Web

    'List Type

    'lists Url

#End Region

    'cancel status

#Region "List Users"
    'Collect List Users Report
    Private Sub CollectListUsersReport(web As SPWeb, list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        ' Errors jump to ErrHandler, which logs them and resumes at the next statement, so one
        ' failing field or list does not end the report.
        On Error GoTo ErrHandler
        Dim perm As SPPermission
        Dim permissions As SPPermissionCollection
        Dim rights As SPRights
        Dim user As SPUser
        Dim users As SPUserCollection
        Dim blnError As Boolean
        Dim permissionCount As Integer
        Dim userCount As Integer
        Dim blnFound As Boolean

        ' Only scheduled runs consult CheckDataAvailability; when it returns True, no rows are
        ' written for this list.
        If (MBlnScheduleReportType) Then
            If CheckDataAvailability(web.Url, list) Then
                Exit Sub
            End If
        End If

        ' Cleared before the numbered steps, because ErrHandler is the only place that sets it.
        blnError = False
1:
        permissions = list.Permissions
2:
        users = list.Lists.Web.Users
3:
        ' Counting the permissions is the step under label 3. If it raises error 5 there,
        ' ErrHandler sets blnError, and the whole report block below is skipped for this list.
        permissionCount = permissions.Count
4:
        userCount = users.Count

        If (blnError = False) Then
            If (MBlnScheduleReportType = False) Then
                ' processIndex is ByRef, so the caller sees the increment. With 3 of 12 lists
                ' reached, the percentage is CInt(3 / 12 * 100) = 25.
                processIndex += 1
                processStatusUpdater.OnProcessStatusUpdate("Retrieving list users information for '" + list.Title + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
            Else
                SetStatus(PObj_Status, "Retrieving list users information for '" + list.Title + "' in '" + web.Url + "'")
            End If

            'Users who hold a permission on the list
7:
            ' Every user of the parent web is compared with every permission on the list, so the
            ' work grows with users times permissions. A user with no permission on the list
            ' produces no row.
            For Each user In users

                If (processCancelRequest) Then
                    Exit For
                End If
9:
                For Each perm In permissions

                    If (processCancelRequest) Then
                        Exit For
                    End If
10:
                    If (blnError) Then
                        Exit For
                    End If
11:
                    ' A match on member ID means this permission belongs to this user, so one
                    ' "User" row is added for the pair.
                    If (user.ID = perm.Member.ID) Then
12:
                        rights = perm.PermissionMask
13:
                        ' A fixed constant is subtracted from the user's mask before it is stored.
                        ' Site-group rows below keep the mask as it is.
                        rights = rights - 134283264
14:
                        ' AddNew opens a new record, and the field values take effect only when
                        ' Update is called at the end of the block.
                        MObj_Rs.AddNew()
15:
                        MObj_Rs.Fields("Sitename").Value = MStr_Url
16:
                        MObj_Rs.Fields("Listname").Value = MStr_ListName
                        MObj_Rs.Fields("Web URL").Value = web.Url
                        MObj_Rs.Fields("Web Title").Value = web.Title
                        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString()
                        MObj_Rs.Fields("List Name").Value = list.Title
17:
                        MObj_Rs.Fields("Type").Value = "User"
18:
                        MObj_Rs.Fields("Permission(s)").Value = user.LoginName
19:
                        MObj_Rs.Fields("E-mail").Value = user.Email
20:
                        MObj_Rs.Fields("Display Name").Value = user.Name
21:
                        MObj_Rs.Fields("Rights").Value = rights.ToString()
22:
                        MObj_Rs.Update()
23:
                    End If
24:
                Next
28:
            Next

            'Permissions that belong to site groups
31:
            ' Second pass: a permission whose member matches no web user is reported as a "Site
            ' Group" row, so each permission lands in exactly one of the two row types.
            For Each perm In permissions
33:
                ' Reset for each permission, because the flag is set only by a match in the inner
                ' loop.
                blnFound = False
34:
                For Each user In users
35:
                    If (user.ID = perm.Member.ID) Then
36:
                        blnFound = True
37:
                        Exit For
38:
                    End If
39:
                Next
40:
                If (blnFound = False) Then
41:
                    MObj_Rs.AddNew()
42:
                    MObj_Rs.Fields("Sitename").Value = MStr_Url
43:
                    MObj_Rs.Fields("Listname").Value = MStr_ListName
                    MObj_Rs.Fields("Web URL").Value = web.Url
                    MObj_Rs.Fields("Web Title").Value = web.Title
                    MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString()
                    MObj_Rs.Fields("List Name").Value = list.Title
44:
                    MObj_Rs.Fields("E-mail").Value = ""
45:
                    MObj_Rs.Fields("Display Name").Value = ""
46:
                    MObj_Rs.Fields("Type").Value = "Site Group"
47:
                    ' For group rows, the member's string form takes the place of a login name,
                    ' and e-mail and display name are left empty.
                    MObj_Rs.Fields("Permission(s)").Value = perm.Member.ToString()
48:
                    MObj_Rs.Fields("Rights").Value = perm.PermissionMask.ToString()
49:
                    MObj_Rs.Update()
50:
                End If
53:
            Next
55:
            ' Released only after both passes, since the second pass still iterates both
            ' collections.
            permissions = Nothing
56:
            users = Nothing
        End If

        GC.Collect()

        GoTo EventExitSub
ErrHandler:
        ' Only error 5 raised after label 3 marks the list as unreadable. All other errors are
        ' logged and then skipped past.
        If Err.Erl = 3 And Err.Number = 5 Then
            blnError = True
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, MStr_Url)
        ' Resume Next continues after the statement that failed, so a failed field assignment
        ' still lets Update run for that row.
        Resume Next
EventExitSub:

    End Sub
#End Region

#Region "Frequently Accessed Lists"
    'Function for collecting frequently accessed list details
    Private Sub GetFrequentlyAccessedListDetails()
        On Error GoTo ErrHandler
        Dim ListCollection As SPListCollection
        Dim ProcessCount As Integer
        ' The index starts at 0 and is incremented before each status message is shown.
        Dim ProcessIndex As Integer = 0

        'Get the Total Number of Items for Process Status
2:
        ' The top web's list count is the first progress total, and the recursion recalculates it
        ' for each sub-site.
        ListCollection = M_Web.Lists
        ProcessCount = ListCollection.Count

        'Call the function, which writes the info to Database
3:
        ' The index starts at 0 and is shared by reference through the whole recursion.
        Me.EnumerateFrequentlyAccessedListsReport(M_Web, ListCollection, ProcessCount, ProcessIndex)

        GoTo EventExitSub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
EventExitSub:
    End Sub

    'Recurseive function for collecting frequently accessed list details
    Private Sub EnumerateFrequentlyAccessedListsReport(web As SPWeb, listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim list As SPList
        Dim templateCollection As SPListTemplateCollection
        Dim template As SPListTemplate
        Dim strListTypeID As String = Nothing

        ' "All" takes every list except the site-template, list-template and web-part catalogs.
        ' Any other value is treated as a list template name.
        If (MStrListType = "All") Then
            For Each list In listcollection

                If (processCancelRequest) Then
                    Exit For
                End If

                If (list.BaseTemplate <> SPListTemplateType.WebTemplateCatalog) And _
                   (list.BaseTemplate <> SPListTemplateType.ListTemplateCatalog) And _
                   (list.BaseTemplate <> SPListTemplateType.WebPartCatalog) Then

                    CollectFrequentlyAccessedListReport(web, list, processCount, processIndex)

                End If
            Next
        Else
            ' Looks up the template with exactly this name and keeps its type number as text. If
            ' no name matches, strListTypeID stays Nothing.
            templateCollection = web.ListTemplates
            For Each template In templateCollection
                If (template.Name = MStrListType) Then
                    strListTypeID = CStr(template.Type)
                    Exit For
                End If
            Next


            For Each list In listcollection

                If (processCancelRequest) Then
                    Exit For
                End If

                ' Only lists whose base template equals the looked-up template type are collected.
                If (list.BaseTemplate = CDbl(strListTypeID)) Then
                    CollectFrequentlyAccessedListReport(web, list, processCount, processIndex)
                End If

            Next
        End If


        'Check, if the Go to connected site Only 'Yes' or 'No'. If 'No', then go for sub sites
        If ((MB_IsConnectedListOnly = False) And (MB_IsListInConnectedSite = False)) Then

            Dim subweb As SPWeb

4:
            ' Sub-sites are visited only when the report is neither limited to the connected list
            ' nor looking at a list in the connected site.
            For Each subweb In web.Webs


                ' The sub-web must be closed and disposed before leaving early, since no code
                ' after the loop releases it.
                If (processCancelRequest) Then
                    subweb.Close()
                    subweb.Dispose()
                    Exit For
                End If
5:
                ' The new total is the index already reached plus this sub-web's list count. With
                ' index 12 and 8 lists, the total becomes 20, so the percentage runs from 60 up to
                ' 100 within this sub-site.
                listcollection = subweb.Lists

                ' The progress total is the index reached so far plus this sub-web's list count.
                processCount = processIndex + listcollection.Count
6:
                ' Recursion passes processIndex by reference and processCount by value, so the
                ' index keeps growing across sub-sites while each level sets its own total.
                EnumerateFrequentlyAccessedListsReport(subweb, listcollection, processCount, processIndex)

                ' Each sub-web is released as soon as its subtree has been reported, which keeps
                ' only one open web per recursion level.
                subweb.Close()
                subweb.Dispose()
                subweb = Nothing
                GC.Collect()
7:
            Next

        End If

        GoTo EventExitSub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
EventExitSub:


    End Sub
    'Collect Frequently Accessed List Report
    Private Sub CollectFrequentlyAccessedListReport(web As SPWeb, list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim listtitle As String
        Dim SiteUrl As String
        Dim listFolder As SPFolder


        ' As in the user report, a scheduled run skips this list when CheckDataAvailability
        ' returns True.
        If (MBlnScheduleReportType) Then
            If CheckDataAvailability(web.Url, list) Then
                Exit Sub
            End If
        End If

        SiteUrl = MStr_Url
        listtitle = list.Title


        If (MB_IsConnectedListOnly) Then

            listFolder = web.GetFolder(MStr_ListName)

        Else
            If (clsInfo.IsLibrary(list)) Then
                listFolder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
            Else
                listFolder = web.GetFolder("lists/" + clsInfo.GetLibInternalName(MObj_Global, list))
            End If
        End If


        If (MBlnScheduleReportType = False) Then
            processIndex += 1
            ' The percentage is based on the running index, against the total set by the current
            ' recursion level.
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Summary information for '" + listtitle + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
        Else
            SetStatus(PObj_Status, "Retrieving Summary information for '" + listtitle + "' in '" + web.Url + "'")
        End If
3:
        MObj_Rs.AddNew()
4:
        ' SiteName and ListName hold the report's connected URL and list name, while Web URL and
        ' List Name identify the list actually being read.
        MObj_Rs.Fields("SiteName").Value = SiteUrl
5:
        MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title
36:
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString()
        MObj_Rs.Fields("List Name").Value = listtitle

        'get the last modified Date
25:
        ' LastItemModifiedDate is in UTC, so it is converted using the time zone in the regional
        ' settings of the list's own web.
        MObj_Rs.Fields("Last Modified Date").Value = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate)
56:
        ' If any assignment above failed, the error is logged and Update still saves the row with
        ' the fields that were set.
        MObj_Rs.Update()

        GoTo EventExitSub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
EventExitSub:

    End Sub
#End Region

#Region "List Top Folder Details"

    Private Sub GetListTopFolderFileDetails()
        On Error GoTo ErrHandler
        Dim ListCollection As SPListCollection
        Dim ProcessCount As Integer
        Dim ProcessIndex As Integer = 0

        'Get the Total Number of Items for Process Status
2:
        ' The top web's list count is the initial progress total, and the index starts at 0.
        ListCollection = M_Web.Lists
        ProcessCount = ListCollection.Count

        'Call the function, which writes the info to Database
3:
        ' The enumeration writes its rows directly to MObj_Rs, so nothing is returned here.
        Me.EnumerateListsForTopFolderFileReport(M_Web, ListCollection, ProcessCount, ProcessIndex)

        GoTo EventExitSub
ErrHandler:
        ' An empty string is logged where the user report logs MStr_Url.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
EventExitSub:
    End Sub


#End Region


End Class
