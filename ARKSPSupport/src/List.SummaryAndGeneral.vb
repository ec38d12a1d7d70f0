' Builds two per-list reports, a summary and a general-settings report, by adding one row per list
' to the shared recordset MObj_Rs. GetListGeneralDetails either reports the single connected list
' or walks the whole web tree. Each Enumerate method filters a web's lists by MStrListType and
' hands each match to its Collect method, which adds and fills the row. The Enumerate methods then
' recurse into sub-webs unless the run is limited to the connected list or its site. Progress is
' tracked through processIndex, passed ByRef through every call, and processCancelRequest is
' checked before each list and each sub-site. Every method logs errors through
' MObj_Global.Log_Error and resumes at the next statement.
#Region "Namespace Imports"
Imports System
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
Imports System.Web
Imports System.Drawing
Imports System.Web.UI

Imports vk = System.Windows.Forms.Keys
Imports vm = System.Windows.Forms.SendKeys

Imports WSSAuth
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports ARKSPParser
Imports System.Security.AccessControl
#End Region

Partial Public Class List

#Region "Module Constants for Logging"
#End Region



#Region "List Summary Report"
#End Region


#Region "Functions"

#Region "List Summary Report"

    ''' <summary>
    ''' Reports the lists of one web, then descends through its sub-webs depth first. processIndex
    ''' is shared across the whole walk. processCount is reset per sub-web, so progress percentages
    ''' restart against that sub-web's total.
    ''' </summary>
    Private Sub EnumerateListsForSummaryReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo ErrHandler

        Dim LIst As SPList, listTemplate As SPListTemplate, listTemplateCollection As SPListTemplateCollection
        Dim ListtempType As String
        Dim subweb As SPWeb
        Dim subListCollection As SPListCollection

        ' With "All", every list is reported except the web template, list template and Web Part
        ' catalogs. Otherwise only lists whose BaseTemplate equals the type of the first template
        ' named MStrListType are reported.
        If MStrListType = "All" Then
            For Each LIst In listcollection
                If Me.processCancelRequest = True Then
                    Exit For
                End If

                If Not (LIst.BaseTemplate = SPListTemplateType.WebTemplateCatalog Or LIst.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or LIst.BaseTemplate = SPListTemplateType.WebPartCatalog) Then
                    ' Generate the Report
                    CollectListSummaryReport(web, LIst, processCount, processIndex)
                End If
            Next LIst
        Else
            listTemplateCollection = web.ListTemplates

            ' The template name is looked up in this web's own ListTemplates, so the lookup is
            ' repeated for each sub-web visited.
            For Each listTemplate In listTemplateCollection
                If listTemplate.Name = MStrListType Then
                    ListtempType = listTemplate.Type
                    Exit For
                End If
            Next

            For Each LIst In listcollection
                If Me.processCancelRequest = True Then
                    Exit For
                End If

                If LIst.BaseTemplate = ListtempType Then
                    ' Generate the Report
                    CollectListSummaryReport(web, LIst, processCount, processIndex)
                End If
            Next
        End If

        If Not MB_IsConnectedListOnly And Not MB_IsListInConnectedSite Then
4:
            ' Sub-webs are skipped entirely when only the connected list or only the connected
            ' site is being reported.
            For Each subweb In web.Webs
                If Me.processCancelRequest = True Then
                    ' A sub-web taken from the enumeration must be disposed even when the loop is
                    ' abandoned on cancel.
                    subweb.Dispose()
                    Exit For
                End If
5:
                subListCollection = subweb.Lists
                ' Example: if processIndex is 5 and the sub-web has 4 lists, processCount becomes
                ' 9, so that sub-web's lists report progress from 6/9 upward.
                processCount = processIndex + subListCollection.Count
6:
                ' processIndex is passed by reference, so the running count carries across
                ' sub-sites. processCount is passed by value and holds the running index plus
                ' this sub-site's list count.
                EnumerateListsForSummaryReport(subweb, subListCollection, processCount, processIndex)
                ' Each sub-web is closed and disposed right after its subtree is reported, and a
                ' collection is forced, so only one branch of opened webs is held at a time.
                subweb.Close()
                subweb.Dispose()
                subweb = Nothing
                GC.Collect()
7:
            Next
        End If

        Exit Sub

ErrHandler:
        ' Err.Erl reports the last numeric line label passed before the error. Resume Next then
        ' continues the walk with the next statement.
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one summary row for a list. In scheduled mode, the list is skipped with no row and no
    ''' progress step when CheckDataAvailability returns True for this web URL and list.
    ''' </summary>
    Private Sub CollectListSummaryReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim Lngsize As Long
        Dim ListSize As Double
        Dim folder As SPFolder
        Dim listName, strWebUrl As String

        On Error GoTo ErrHandler

        If MBlnScheduleReportType = True Then
            If CheckDataAvailability(web.Url, list) Then
                Exit Sub
            End If
        End If

        strWebUrl = MStr_Url
        listName = list.Title

        ' The folder measured by GetListSize depends on the list kind. The connected list uses
        ' MStr_ListName, a library uses its internal name at the web root, and any other list uses
        ' its internal name under "lists/".
        If MB_IsConnectedListOnly Then
            folder = web.GetFolder(MStr_ListName)
        Else
            If clsInfo.IsLibrary(list) Then
                folder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
            Else
                folder = web.GetFolder("lists/" & clsInfo.GetLibInternalName(MObj_Global, list))
            End If
        End If

        Lngsize = 0
        ListSize = 0

        ' Only interactive runs advance processIndex and report a percentage. Example: index 3 of
        ' 8 gives CInt(37.5), which is 38 under banker's rounding. Scheduled runs only set a
        ' status text.
        If Not MBlnScheduleReportType Then
            processIndex = processIndex + 1
            Call Me.processStatusUpdater.OnProcessStatusUpdate("Retrieving Summary information for '" & listName & "' in '" & web.Url & "'", CInt(processIndex / processCount * 100))
        Else
            Call SetStatus(PObj_Status, "Retrieving Summary information for '" & listName & "' in '" & web.Url & "'")
        End If

        ' GetListSize fills Lngsize and ListSize through its arguments. Both are zeroed just
        ' before so that values from the previous list do not carry over.
        Call GetListSize(folder, Lngsize, ListSize, processCount, processIndex)
3:
        ' AddNew must come before the field assignments, and Update must come after them to commit
        ' the row. On an error, Resume Next still reaches Update with whatever fields were set.
        MObj_Rs.AddNew()
4:
        MObj_Rs.Fields("SiteName").Value = strWebUrl
5:
        MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title
36:
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
        MObj_Rs.Fields("List Name").Value = listName
48:
        MObj_Rs.Fields("Number of Columns").Value = clsInfo.GetColCount(MObj_Global, list)
        If Not MB_IsArea Then
54:
            MObj_Rs.Fields("Number of users").Value = GetUserCount(list)
        End If

        If clsInfo.IsLibrary(list) Then
6:
            ' The folder count is Lngsize, as filled by GetListSize, minus 2. It is written for
            ' libraries only.
            MObj_Rs.Fields("Number of Folders").Value = Lngsize - 2
        End If
12:
        MObj_Rs.Fields("Number of Items").Value = list.ItemCount
18:
        ' ListSize is divided by 1024 for the MB column and formatted with two decimals. For
        ' example, 2560 gives "2.50".
        MObj_Rs.Fields("Size of the List (in MB)").Value = Format(ListSize / 1024, "#.00")
24:
        ' Both dates are converted from UTC into the time zone of the list's parent web.
        MObj_Rs.Fields("Last Modified Date").Value = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemModifiedDate)
30:
        MObj_Rs.Fields("Last Deleted Date").Value = list.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(list.LastItemDeletedDate)
56:
        MObj_Rs.Update()
        Exit Sub

ErrHandler:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

#End Region

#Region "List General Details"

    ''' <summary>
    ''' Entry point for the general-settings report. The connected-list mode reports exactly one
    ''' list, so its progress runs from 1 of 1. Otherwise the total starts as the top web's list
    ''' count.
    ''' </summary>
    Private Sub GetListGeneralDetails()
        On Error GoTo ErrHandler

        Dim processCount As Integer
        Dim processIndex As Integer

        ' The index starts at 0 and is raised before each report, so the first list
        ' reports 1 of processCount.
        processIndex = 0
        If MB_IsConnectedListOnly Then
            processCount = 1
1:
            Call CollectListGeneralReport(M_Web, M_List, processCount, processIndex)
        Else
2:
            Dim listcollection As SPListCollection = M_Web.Lists
            processCount = listcollection.Count
3:
            EnumerateListsForGeneralReport(M_Web, listcollection, processCount, processIndex)
        End If
        Exit Sub

ErrHandler:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same traversal, filtering and sub-web disposal as EnumerateListsForSummaryReport. The only
    ''' difference is that matching lists go to CollectListGeneralReport.
    ''' </summary>
    Private Sub EnumerateListsForGeneralReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo ErrHandler

        Dim LIst As SPList, listTemplate As SPListTemplate, listTemplateCollection As SPListTemplateCollection
        Dim ListtempType As String
        Dim subweb As SPWeb
        Dim subListCollection As SPListCollection

        If MStrListType = "All" Then
            For Each LIst In listcollection
                If Me.processCancelRequest = True Then
                    Exit For
                End If

                If Not (LIst.BaseTemplate = SPListTemplateType.WebTemplateCatalog Or LIst.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or LIst.BaseTemplate = SPListTemplateType.WebPartCatalog) Then
                    ' Generate the Report
                    CollectListGeneralReport(web, LIst, processCount, processIndex)
                End If
            Next LIst
        Else
            listTemplateCollection = web.ListTemplates

            For Each listTemplate In listTemplateCollection
                If listTemplate.Name = MStrListType Then
                    ListtempType = listTemplate.Type
                    Exit For
                End If
            Next

            For Each LIst In listcollection
                If Me.processCancelRequest = True Then
                    Exit For
                End If

                If LIst.BaseTemplate = ListtempType Then
                    ' Generate the Report
                    CollectListGeneralReport(web, LIst, processCount, processIndex)
                End If
            Next
        End If

        If Not MB_IsConnectedListOnly And Not MB_IsListInConnectedSite Then
4:
            For Each subweb In web.Webs
                If Me.processCancelRequest = True Then
                    subweb.Dispose()
                    Exit For
                End If
5:
                subListCollection = subweb.Lists
                ' Resets the progress total to the running index plus this sub-web's list count.
                ' For example, index 10 and 3 lists give 13.
                processCount = processIndex + subListCollection.Count
6:
                EnumerateListsForGeneralReport(subweb, subListCollection, processCount, processIndex)
                subweb.Close()
                subweb.Dispose()
                subweb = Nothing
                GC.Collect()
7:
            Next
        End If

        Exit Sub

ErrHandler:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one general-settings row for a list. Most values come from ListProperties, and which
    ''' columns are filled depends on the list kind.
    ''' </summary>
    Private Sub CollectListGeneralReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim strListName, strWebUrl As String
        Dim bLibrary As Boolean
        Dim isSchedule As Boolean
        Dim bSurvey As Boolean

        On Error GoTo ErrHandler

        If MBlnScheduleReportType = True Then
            If CheckDataAvailability(web.Url, list) Then
                Exit Sub
            End If
        End If

        strWebUrl = MStr_Url
        strListName = list.Title
        bLibrary = clsInfo.IsLibrary(list)
        ' Lists with BaseTemplate 1100 additionally get the e-mail, read access and edit access
        ' columns.
        isSchedule = (list.BaseTemplate = 1100)
        bSurvey = (list.BaseTemplate = SPListTemplateType.Survey)

        If Not MBlnScheduleReportType Then
            processIndex = processIndex + 1
            Call Me.processStatusUpdater.OnProcessStatusUpdate("Retrieving General Settings information for '" & strListName & "' in '" & web.Url & "'", CInt(processIndex / processCount * 100))
        Else
            Call SetStatus(PObj_Status, "Retrieving General Settings information for '" & strListName & "' in '" & web.Url & "'")
        End If
3:
        MObj_Rs.AddNew()
4:
        MObj_Rs.Fields("SiteName").Value = strWebUrl
5:
        MObj_Rs.Fields("ListName").Value = MStr_ListName
6:
        MObj_Rs.Fields("Web URL").Value = web.Url
7:
        MObj_Rs.Fields("Web Title").Value = web.Title
8:
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
9:
        MObj_Rs.Fields("List Name").Value = strListName
10:
        MObj_Rs.Fields("Web Address").Value = ListProperties(list, "Web Address")
11:
        ' Libraries get the document template and versioning columns, with versioning shown as
        ' "Yes" or "No". Other lists get the attachments column instead.
        If bLibrary = True Then
12:
            MObj_Rs.Fields("Document Template").Value = ListProperties(list, "Document Template")
13:
            MObj_Rs.Fields("Generate Versions").Value = IIf(list.EnableVersioning = True, "Yes", "No")
14:
        Else
15:
            MObj_Rs.Fields("Attachments Enabled").Value = ListProperties(list, "Attachments Enabled")
16:
        End If
17:
        MObj_Rs.Fields("Description").Value = list.Description
18:
        MObj_Rs.Fields("On Quick Launch Bar").Value = ListProperties(list, "On Quick Launch Bar")
19:
        ' Surveys get the two survey-specific columns. Every other list gets the content approval
        ' column.
        If Not bSurvey Then
20:
            MObj_Rs.Fields("Content Approval Required").Value = ListProperties(list, "Content Approval Required")
21:
        Else
            If bSurvey Then
22:
                MObj_Rs.Fields("Show user names in survey results").Value = ListProperties(list, "Show user names in survey results")
23:
                MObj_Rs.Fields("Allow multiple responses").Value = ListProperties(list, "Allow multiple responses")
24:
            End If
        End If
25:
        If isSchedule Then
26:
            MObj_Rs.Fields("Send e-mail to person assigned to issue").Value = ListProperties(list, "Send e-mail to person assigned to issue")
27:
            MObj_Rs.Fields("Read Access").Value = ListProperties(list, "Read access")
28:
            MObj_Rs.Fields("Edit Access").Value = ListProperties(list, "Edit access")
29:
        End If
30:
        ' Permission inheritance is left empty when MB_IsArea is set, matching the user count in
        ' the summary report.
        If Not MB_IsArea Then
31:
            MObj_Rs.Fields("Permission Inheritance").Value = ListProperties(list, "Permission Inheritance")
32:
        End If
33:
        MObj_Rs.Update()
        GC.Collect()
        Exit Sub

ErrHandler:
        ' The log entry adds the report URL and connected list name for context, then processing
        ' resumes at the next statement.
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strWebUrl & " - " & MStr_ListName)
        Resume Next
    End Sub

#End Region

#End Region

End Class
