' Builds report rows in the shared recordset MObj_Rs from SharePoint data: one row per list with
' its item count across a web tree, one row per list template for each site collection on a
' virtual server, and the newly added items of the current list. Every row is stamped with the
' instance's MStr_Url and MStr_ListName so it belongs to the current report. In scheduled mode the
' methods skip work whose data is already stored and report plain status text instead of a
' percentage. processCancelRequest is polled inside the loops to stop early, and every method logs
' errors through Log_Error and then resumes at the next statement.
Imports Microsoft.SharePoint
Imports System.Web

Imports Microsoft.SharePoint.Portal.SingleSignon
Imports System.Data.SqlClient

Imports Microsoft.SharePoint.Administration

Imports System.ComponentModel


Imports System.Reflection

Imports ARKSPParser

Imports System.Security.Principal

Partial Public Class List
#Region "Variables"

#End Region

#Region "Custom code"

    ''' <summary>
    ''' Adds a row for each matching list in listcollection and, unless the report is limited to the
    ''' connected list or site, recurses depth-first into every subweb with that subweb's own list
    ''' collection.
    ''' </summary>
    Private Sub EnumerateListsForTopFolderFileReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim subWeb As SPWeb
        Dim subListCollection As SPListCollection

        Dim objList As SPList
        Dim template As SPListTemplate
        Dim templateCollection As SPListTemplateCollection
        Dim strListTemplate As String

        ' "All" takes every list except the web template, list template and Web Part galleries.
        If StrComp(MStrListType, "All") = 0 Then
            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If objList.BaseTemplate <> SPListTemplateType.WebTemplateCatalog And objList.BaseTemplate <> SPListTemplateType.ListTemplateCatalog _
                    And objList.BaseTemplate <> SPListTemplateType.WebPartCatalog Then
                    CollectListTopFolderFileReport(web, objList, processCount, processIndex)
                End If
            Next
        Else
            ' Otherwise the first template whose Name equals MStrListType supplies the numeric
            ' Type that each list's BaseTemplate is compared against.
            templateCollection = web.ListTemplates
            For Each template In templateCollection
                If StrComp(template.Name, MStrListType) = 0 Then
                    strListTemplate = template.Type
                    Exit For
                End If
            Next
            For Each objList In listcollection
                If processCancelRequest Then Exit For
                ' The stored Type string is converted to a number so it can be compared with the
                ' BaseTemplate value.
                If objList.BaseTemplate = CDbl(strListTemplate) Then
                    CollectListTopFolderFileReport(web, objList, processCount, processIndex)
                End If
            Next
        End If

        ' Recursion happens only when both restriction flags are False.
        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:              For Each subWeb In web.Webs
                ' Cancelling exits before the Close and Dispose below run, so the subweb is
                ' disposed here instead.
                If processCancelRequest Then
                    subWeb.Dispose()
                    Exit For
                End If
5:                  subListCollection = subWeb.Lists
                ' Each subweb starts its own index at zero, because processCount holds only
                ' the current subweb's list count.
                processCount = subListCollection.Count
6:                  EnumerateListsForTopFolderFileReport(subWeb, subListCollection, processCount, 0)
                ' Each subweb is released once its whole subtree has been processed, and
                ' GC.Collect forces reclamation before the next sibling is opened.
                subWeb.Close()
                subWeb.Dispose()
                subWeb = Nothing
                GC.Collect()
7:              Next
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues with the statement after the failure, so one failing list or
        ' subweb does not end the walk.
        Resume Next
    End Sub

    ''' <summary>
    ''' processIndex is passed ByRef, so each increment here advances the caller's counter for the
    ''' later lists of the same web.
    ''' </summary>
    Private Sub CollectListTopFolderFileReport(ByVal web As SPWeb, ByVal objList As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim strListName As String
        Dim strListUrl As String
        strListUrl = Me.MStr_Url
        strListName = objList.Title

        If MBlnScheduleReportType = False Then
            ' Interactive progress is the fraction of lists done, e.g. the 3rd of 12 lists gives 3
            ' / 12 * 100 = 25.
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving top list items information for '" & strListName & "' in '" & web.Url & "'", processIndex / processCount * 100)
        Else
            ' In scheduled mode a list whose data CheckDataAvailability already reports is skipped
            ' without writing a row.
            If Me.CheckDataAvailability(web.Url, objList) Then
                Exit Sub
            End If
            modFunctions.SetStatus(PObj_Status, "Retrieving top list items information for '" & strListName & "' in '" & web.Url & "'")
        End If

7:          MObj_Rs.Addnew()                                'For New Update
2:          MObj_Rs.Fields("SiteName").Value = MStr_Url
3:          MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title

        MObj_Rs.Fields("Base Template").Value = objList.BaseTemplate.ToString

        MObj_Rs.Fields("List Name").Value = objList.Title
        ' Counts the entries of the list's Items collection.
        MObj_Rs.Fields("Number of Items").value = objList.Items.Count


        ' Commits the row started by Addnew.
        MObj_Rs.update()
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' For each site collection on the virtual server at MStr_Url, writes one row per template in
    ''' its root web's ListTemplates, followed by one row per custom template from
    ''' GetCustomListTemplates.
    ''' </summary>
    Private Sub GetListTemplatesDetails()
        On Error GoTo ErrHandler
        Dim ListTemplateCollection As SPListTemplateCollection
        Dim objListTemplate As SPListTemplate
        Dim StrListTempalteName As String
        Dim i As Integer
        Dim adminSPWeb As SPWeb
        Dim adminSPSite As SPSite
        Dim adminSPSiteCollection As SPSiteCollection
        Dim adminSPVirtualServer As SPVirtualServer
        Dim sitescount As Integer
        ' Sitecount starts at 0 and is incremented before each update, so with 4 site
        ' collections the values reported are 25, 50, 75 and 100.
        Dim Sitecount As Integer = 0
        Dim adminSPGlobalAdmin As SPGlobalAdmin
        Dim blnIgnoreErrors As Boolean = False

        If MBlnScheduleReportType = True Then
            ' A scheduled run stops at once if the table already holds rows for this SiteName and
            ' ListName.
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [SiteName]=" & MObj_Global.Quotes(MStr_Url) & " And ListName=" & MObj_Global.Quotes(MStr_ListName), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If

        adminSPGlobalAdmin = New SPGlobalAdmin
2:          adminSPVirtualServer = adminSPGlobalAdmin.OpenVirtualServer(New System.Uri(MStr_Url))
        adminSPSiteCollection = adminSPVirtualServer.Sites()

        ' The site collection count is the denominator for the progress percentage.
        sitescount = adminSPSiteCollection.Count
3:          For Each adminSPSite In adminSPSiteCollection
            If processCancelRequest Then Exit For

4:              If clsInfo.IsValidWeb(MObj_Global, adminSPSite.OpenWeb(), GStr_InvalidWebs) Then
5:                  adminSPWeb = New SPSite(adminSPSite.Url).OpenWeb()
                If MBlnScheduleReportType = False Then
                    ' Progress advances only for site collections that pass IsValidWeb.
                    Sitecount = Sitecount + 1
                    processStatusUpdater.OnProcessStatusUpdate("Retrieving list templates information for '" & adminSPWeb.Url & "'", Sitecount / sitescount * 100)
                Else
                    modFunctions.SetStatus(PObj_Status, "Retrieving list templates information for '" & adminSPWeb.Url & "'")
                End If
                ' Reset for each site, so an error at one site does not cut short the template
                ' rows of the next.
                blnIgnoreErrors = False

6:                  For i = 0 To adminSPWeb.ListTemplates.Count - 1
                    If processCancelRequest = True Then Exit For
                    ' Set by the error handler when the indexed template loop fails, which stops
                    ' this loop from writing further rows for the site.
                    If blnIgnoreErrors = True Then Exit For
7:                      MObj_Rs.AddNew()

                    MObj_Rs.Fields("SiteName").Value = MStr_Url
                    MObj_Rs.Fields("ListName").Value = MStr_ListName
8:                      MObj_Rs.Fields("Web URL").value = adminSPWeb.Url

10:                     MObj_Rs.Fields("Web Title").value = adminSPWeb.Title

11:                     MObj_Rs.Fields("List Template Title").value = adminSPWeb.ListTemplates.Item(i).InternalName
12:                     MObj_Rs.Fields("List Template Name").value = adminSPWeb.ListTemplates.Item(i).Name
13:                     MObj_Rs.Fields("List Template Type").value = adminSPWeb.ListTemplates.Item(i).Type.ToString
14:                     MObj_Rs.Fields("Description").value = adminSPWeb.ListTemplates.Item(i).Description
15:                     MObj_Rs.Fields("Is Custom Template").value = adminSPWeb.ListTemplates.Item(i).IsCustomTemplate
16:                     MObj_Rs.update()
17:                 Next
18:                 ListTemplateCollection = adminSPSite.GetCustomListTemplates(adminSPWeb)
19:                 For Each objListTemplate In ListTemplateCollection
                    ' The custom-template loop has no error flag, so a failing row is logged and
                    ' the loop continues.
                    If processCancelRequest = True Then Exit For

20:                     MObj_Rs.AddNew()
                    MObj_Rs.Fields("SiteName").Value = MStr_Url
                    MObj_Rs.Fields("ListName").Value = MStr_ListName
21:                     MObj_Rs.Fields("Web URL").value = adminSPWeb.Url
22:                     MObj_Rs.Fields("Web Title").value = adminSPWeb.Title
24:                     MObj_Rs.Fields("List Template Title").value = objListTemplate.InternalName
25:                     MObj_Rs.Fields("List Template Name").value = objListTemplate.Name
26:                     MObj_Rs.Fields("List Template Type").value = objListTemplate.Type.ToString
27:                     MObj_Rs.Fields("Description").value = objListTemplate.Description
28:                     MObj_Rs.Fields("Is Custom Template").value = objListTemplate.IsCustomTemplate
29:                     MObj_Rs.update()
30:                 Next
                ' Disposes the SPSite created with New SPSite for this web before the reference is
                ' cleared.
                adminSPWeb.Site.Dispose()
                adminSPWeb = Nothing
31:             End If
32:         Next

33:         If adminSPWeb IsNot Nothing Then
34:             adminSPWeb.Close()
            ' Releases any web reference still held once the loop is over.
            adminSPWeb.Dispose()
35:             adminSPWeb = Nothing
36:         End If
37:         adminSPVirtualServer = Nothing

        ' The global admin object is closed last, after the virtual server and site objects have
        ' been released.
        adminSPGlobalAdmin.Close()
        adminSPGlobalAdmin = Nothing
38:         GC.Collect()
        Exit Sub
ErrHandler:
        ' Only errors from the header of the indexed template loop set the flag; all other errors
        ' are logged and skipped.
        If Err.Erl = 6 Then
            blnIgnoreErrors = True
        End If
        Dim strErrContext As String = ""
        ' The context reads as "virtual server URL - site URL", and either part is left blank if
        ' that object was never assigned.
        If adminSPVirtualServer IsNot Nothing Then strErrContext = adminSPVirtualServer.Url.ToString()
        strErrContext = strErrContext & " - "
        If adminSPSite IsNot Nothing Then strErrContext = strErrContext & adminSPSite.Url.ToString()
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strErrContext)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the newly added items of M_List, choosing the library walk or the flat item walk
    ''' according to the list's base template.
    ''' </summary>
    Private Sub GetListNewlyAddedItemsDetails()
        On Error GoTo ErrHandler

        Dim i As Integer

        Dim iRootFilesCount As Integer

        If MBlnScheduleReportType = True Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [SiteName]=" & MObj_Global.Quotes(MStr_Url) & " And ListName=" & MObj_Global.Quotes(MStr_ListName), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If

        ' The running item index starts at 1 and is handed to the collector.
        i = 1
        M_Web.Lists.IncludeRootFolder = True
        ' Base templates 101, 109 and 115 are the document, picture and form library types, whose
        ' total is taken from the files under the root folder.
        If M_List.BaseTemplate = 101 Or M_List.BaseTemplate = 109 Or M_List.BaseTemplate = 115 Then

            GetFilesCount(M_List.RootFolder, iRootFilesCount)

5:              CollectListNewlyAddedItems_Library(M_Web, M_List, M_List.RootFolder, iRootFilesCount, i)
        Else
            ' Other lists use ItemCount as their total and are collected without walking any
            ' folders.
            iRootFilesCount = M_List.ItemCount
            CollectListNewlyAddedItems_OtherLists(M_Web, M_List, iRootFilesCount, i)

        End If

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region

End Class
