' Gathers report rows into the MObj_Rs recordset and scans IIS logs for the current web. Document
' libraries are walked folder by folder. Other lists are read through paged, recursive queries.
' Only items created within the last MI_ListItems days are kept. Progress goes either to
' processStatusUpdater, as a percentage of processIndex over processCount, or to SetStatus when
' MBlnScheduleReportType is True, and processCancelRequest is checked inside every loop.
' GetListDeletedItems finds the virtual server's IIS log files and hands each one through
' CollectLogDetails and GetLogFiles to ProcessFile, which share the objIISLog, objDict and
' BlnProcess fields.
#Region ".Net NameSpace"


Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web
Imports System.IO
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Security.Principal
Imports System.Runtime.InteropServices
#End Region

Partial Public Class List
#Region "Properties"

#End Region

    ''' <summary>
    ''' Adds one row for each file in the folder that was created inside the window, then recurses
    ''' into every subfolder. processIndex is ByRef, so the count keeps growing across the whole
    ''' folder tree and is not reset for each level.
    ''' </summary>
    Private Sub CollectListNewlyAddedItems_Library(ByVal web As SPWeb, ByVal list As SPList, ByVal folder As SPFolder, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim objItem As SPFile
        Dim objSubFolder As SPFolder
        If MBlnScheduleReportType = False Then
            ' The percentage is processIndex / processCount * 100, so processIndex 5 of
            ' processCount 20 shows 25.
            Me.processStatusUpdater.OnProcessStatusUpdate("Retrieving newly added items information for '" + list.Title + "' in '" + web.Url + "'", (processIndex / processCount) * 100)
            Me.processStatusUpdater.OnProcessStatusUpdate("processing folder '" + folder.Name + "'", (processIndex / processCount) * 100)
        Else
            SetStatus(PObj_Status, "Retrieving newly added items information for '" + list.Title + "' in '" + web.Url + "'")
            SetStatus(PObj_Status, "processing folder '" + folder.Name + "'")
        End If
        For Each objItem In folder.Files
            If Me.processCancelRequest = True Then Exit For
            ' TimeCreated is UTC and is converted to the web's regional time before it is compared
            ' with Now. With MI_ListItems = 7, a file converted to three days ago gives DateDiff 3
            ' and is kept. The second test drops any file whose converted time is later than Now.
            ' DateDiff counts crossed calendar-day boundaries, not 24-hour spans.
            If (DateDiff(DateInterval.Day, web.RegionalSettings.TimeZone.UTCToLocalTime(objItem.TimeCreated), Now) < MI_ListItems) And web.RegionalSettings.TimeZone.UTCToLocalTime(objItem.TimeCreated) <= Now Then
                If MBlnScheduleReportType = False Then
                    ' The counter only moves in interactive mode and only for files that pass the
                    ' date filter.
                    processIndex = processIndex + 1
                    Me.processStatusUpdater.OnProcessStatusUpdate("processing file '" + objItem.Name + "'", (processIndex / processCount) * 100)
                Else
                    SetStatus(PObj_Status, "processing file '" + objItem.Name + "'")
                End If
                MObj_Rs.AddNew()
                MObj_Rs.Fields("SiteName").Value = MStr_Url
                MObj_Rs.Fields("ListName").Value = MStr_ListName
                MObj_Rs.Fields("Item URL").Value = objItem.Url
                ' TotalLength is in bytes and is divided by 1048576. 1572864 bytes gives "1.500",
                ' and 524288 bytes gives ".500" because "#" prints no leading zero.
                MObj_Rs.Fields("Size (in MB)").Value = Format(objItem.TotalLength / (1024 * 1024), "#.000")

                MObj_Rs.Fields("Created By").Value = objItem.Author.LoginName

                MObj_Rs.Fields("Created Date").Value = web.RegionalSettings.TimeZone.UTCToLocalTime(objItem.TimeCreated)

                ' Update commits the row started by AddNew, so both calls must stay paired for
                ' each file.
                MObj_Rs.Update()
            End If
        Next
        ' Subfolders are visited after the folder's own files, and a cancel stops further
        ' recursion at this level.
        For Each objSubFolder In folder.SubFolders
            If Me.processCancelRequest = True Then Exit For
            CollectListNewlyAddedItems_Library(web, list, objSubFolder, processCount, processIndex)
        Next
    End Sub
    ''' <summary>
    ''' Handles non-library lists. The item field used for the status text and the "Item URL" column
    ''' depends on the list template. On an error, the handler logs it with Err.Erl, which reports
    ''' the last numeric label reached.
    ''' </summary>
    Private Sub CollectListNewlyAddedItems_OtherLists(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim _webTitle As String
        Dim _url As String
        Dim _procedure As String
        Dim _listTitle As String
        Dim objItem As SPListItem
        Dim objItems As SPListItemCollection
        Dim objQuery As New SPQuery()
        ' A recursive scope returns items stored inside folders as well, so no folder walk is
        ' needed here.
        objQuery.ViewAttributes = "Scope='Recursive'"
        ' Items are fetched at most 1000 at a time. The loops below resume from
        ' ListItemCollectionPosition until no page is left.
        objQuery.RowLimit = 1000
        objQuery.Query = ""

        _webTitle = web.Title
        _url = web.Url
        _procedure = list.BaseTemplate.ToString
        _listTitle = list.Title
        If MBlnScheduleReportType = False Then
            Me.processStatusUpdater.OnProcessStatusUpdate("Retrieving newly added items information for '" + list.Title + "' in '" + web.Url + "'", (processIndex / processCount) * 100)
        Else
            SetStatus(PObj_Status, "Retrieving newly added items information for '" + list.Title + "' in '" + web.Url + "'")
        End If
        ' The three branches differ only in the field shown and stored: URL for Links lists,
        ' DisplayResponse for surveys, and Title for everything else.
        If list.BaseTemplate = SPListTemplateType.Links Then

                Do
1:                  objItems = list.GetItems(objQuery)
2:                  For Each objItem In objItems
                        ' Exit For leaves only the current page. The Do loop still requests the
                        ' remaining pages, and each of them exits at once.
                        If Me.processCancelRequest = True Then Exit For
3:                      If (DateDiff(DateInterval.Day, CDate(objItem("Created")), Now) < MI_ListItems) And objItem("Created") <= Now Then
4:                          If MBlnScheduleReportType = False Then
                                processIndex = processIndex + 1
5:                              Me.processStatusUpdater.OnProcessStatusUpdate("processing item '" + objItem("URL").ToString + "'", (processIndex / processCount) * 100)
                            Else
                                SetStatus(PObj_Status, "processing item '" + objItem("URL").ToString + "'")
                            End If
6:                          MObj_Rs.AddNew()
7:                          MObj_Rs.Fields("SiteName").Value = MStr_Url
8:                          MObj_Rs.Fields("ListName").Value = MStr_ListName
9:                          MObj_Rs.Fields("Item URL").Value = objItem("URL").ToString
10:                         MObj_Rs.Fields("Created By").Value = Mid(objItem("Author").ToString, InStr(objItem("Author").ToString, "#") + 1)
11:                         MObj_Rs.Fields("Created Date").Value = objItem("Created")
12:                         MObj_Rs.Update()
                        End If
                    Next
                    ' The position comes from the page just read. It is Nothing after the last
                    ' page, which ends the Do loop.
                    objQuery.ListItemCollectionPosition = objItems.ListItemCollectionPosition
                Loop Until objQuery.ListItemCollectionPosition Is Nothing

        ElseIf list.BaseTemplate = SPListTemplateType.Survey Then

                Do
                    objItems = list.GetItems(objQuery)
                    For Each objItem In objItems
                        If Me.processCancelRequest = True Then Exit For
                        ' Uses the same window rule as the library path, but here the Created
                        ' field value is compared directly, with no time zone conversion.
                        If (DateDiff(DateInterval.Day, CDate(objItem("Created")), Now) < MI_ListItems) And objItem("Created") <= Now Then
                            If MBlnScheduleReportType = False Then
                                processIndex = processIndex + 1
                                Me.processStatusUpdater.OnProcessStatusUpdate("processing item '" + objItem("DisplayResponse").ToString + "'", (processIndex / processCount) * 100)
                            Else
                                SetStatus(PObj_Status, "processing item '" + objItem("DisplayResponse").ToString + "'")
                            End If
                            MObj_Rs.AddNew()
                            MObj_Rs.Fields("SiteName").Value = MStr_Url
                            MObj_Rs.Fields("ListName").Value = MStr_ListName
                            MObj_Rs.Fields("Item URL").Value = objItem("DisplayResponse").ToString
                            MObj_Rs.Fields("Created By").Value = Mid(objItem("Author").ToString, InStr(objItem("Author").ToString, "#") + 1)
                            MObj_Rs.Fields("Created Date").Value = objItem("Created")
                            MObj_Rs.Update()
                        End If
                    Next
                    objQuery.ListItemCollectionPosition = objItems.ListItemCollectionPosition
                Loop Until objQuery.ListItemCollectionPosition Is Nothing

        Else

                Do
                    objItems = list.GetItems(objQuery)
                    For Each objItem In objItems
                        If Me.processCancelRequest = True Then Exit For
                        If (DateDiff(DateInterval.Day, CDate(objItem("Created")), Now) < MI_ListItems) And objItem("Created") <= Now Then
                            If MBlnScheduleReportType = False Then
                                processIndex = processIndex + 1
                                Me.processStatusUpdater.OnProcessStatusUpdate("processing item '" + objItem("Title").ToString + "'", (processIndex / processCount) * 100)
                            Else
                                SetStatus(PObj_Status, "processing item '" + objItem("Title").ToString + "'")
                            End If
                            MObj_Rs.AddNew()
                            MObj_Rs.Fields("SiteName").Value = MStr_Url
                            MObj_Rs.Fields("ListName").Value = MStr_ListName
                            ' For generic lists the Title, not a URL, goes into the "Item URL"
                            ' column.
                            MObj_Rs.Fields("Item URL").Value = objItem("Title").ToString
                            MObj_Rs.Fields("Created By").Value = Mid(objItem("Author").ToString, InStr(objItem("Author").ToString, "#") + 1)
                            MObj_Rs.Fields("Created Date").Value = objItem("Created")
                            MObj_Rs.Update()
                        End If
                    Next
                    objQuery.ListItemCollectionPosition = objItems.ListItemCollectionPosition
                Loop Until objQuery.ListItemCollectionPosition Is Nothing
        End If

13:     System.GC.Collect()
        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub
    ''' <summary>
    ''' Uses the web's virtual server to get its IIS instance ID and binds to that site's IIS
    ''' object. It stops with a logged message unless LogType is 1. It then builds the log folder
    ''' from GetIISLogPath, expanding environment variables and appending "\W3SVC" plus the ID, and
    ''' passes each file in that folder to CollectLogDetails.
    ''' </summary>
    Private Sub GetListDeletedItems()
        On Error GoTo Errhandler
        Dim MObj_VirtualServer As SPVirtualServer
        Dim MObj_AdminSite As SPGlobalAdmin
        Dim MLng_VirtualServerInstanceId As Long
        Dim objIIS As Object
        Dim iCount As Integer
        Dim arrFiles() As String
        Dim strFoldername As String
        Dim strLogFile As String
        Dim iFilecount As Integer
        Dim strLogFilePath As String

        ' Every exit below disposes this SPGlobalAdmin, including the cancel exit and the error
        ' handler.
        MObj_AdminSite = New SPGlobalAdmin
        MObj_VirtualServer = MObj_AdminSite.OpenVirtualServer(New Uri(M_Web.Url))
1:      MLng_VirtualServerInstanceId = MObj_VirtualServer.IISInstanceId
2:      objIIS = GetObject("IIS://LocalHost/W3SVC/" & MLng_VirtualServerInstanceId)
3:      If Not objIIS.LogType = 1 Then
4:          MObj_Global.Log_Error("Logging not enabled")
            If MObj_AdminSite IsNot Nothing Then MObj_AdminSite.Dispose()
            Exit Sub
5:      End If

6:      strFoldername = System.Environment.ExpandEnvironmentVariables(GetIISLogPath(MLng_VirtualServerInstanceId)) & "\W3SVC" & MLng_VirtualServerInstanceId
7:      arrFiles = Directory.GetFiles(strFoldername)
        ' The file count drives the percentage: the third of four files shows 75.
        iFilecount = arrFiles.Length

        'Collects the log files.
8:      For Each strLogFile In arrFiles
            If MBlnScheduleReportType = False Then
                ' iCount is incremented before the status call, so the first file already reports
                ' 1 of n.
                iCount = iCount + 1
                Me.processStatusUpdater.OnProcessStatusUpdate("Processing file '" + strLogFile + "'", (iCount / iFilecount) * 100)
            Else
                SetStatus(PObj_Status, "Processing file '" + strLogFile + "'")
            End If
            ' Cancellation is checked after the status update but before the file is processed.
            If Me.processCancelRequest = True Then
                If MObj_AdminSite IsNot Nothing Then MObj_AdminSite.Dispose()
                Exit Sub
            End If
9:          strLogFilePath = strLogFile
10:         CollectLogDetails(MObj_VirtualServer, strLogFilePath, objIIS, MLng_VirtualServerInstanceId)
11:     Next
        If MObj_AdminSite IsNot Nothing Then MObj_AdminSite.Dispose()
        Exit Sub
' Any failure ends the whole scan. It is not retried per file.
Errhandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' A failure is logged once and the remaining steps are skipped.
        If MObj_AdminSite IsNot Nothing Then MObj_AdminSite.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes a "/SHADOW/" segment and the last parenthesised part of a URL. For example,
    ''' "/a/SHADOW/Docs/r(3).doc" becomes "/a/Docs/r.doc": the text before the last "("
    ''' ("/a/Docs/r") is joined to the text after the last ")" (".doc").
    ''' </summary>
    Private Function ShadowToDocUrl(ByVal strUrl As String) As String
        On Error GoTo Errhandler
        Dim strtempClean As String

        ShadowToDocUrl = strUrl
        strtempClean = strUrl
        strtempClean = Replace(strUrl, "/SHADOW/", "/")
        ' If either parenthesis is missing, the function returns the input exactly as given, with
        ' "/SHADOW/" still in it, because the return value was set before the replacement.
        If (InStrRev(strtempClean, "(") = 0 Or InStrRev(strtempClean, ")") = 0) Then
            Exit Function
        End If
        strtempClean = Mid(strtempClean, 1, InStrRev(strtempClean, "(") - 1) & Mid(strtempClean, InStrRev(strtempClean, ")") + 1)
        ShadowToDocUrl = strtempClean
        Exit Function
Errhandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues after the failing statement, so the result stays whatever was last
        ' assigned.
        Resume Next
    End Function

    ''' <summary>
    ''' Before each call to GetLogFiles, creates a fresh IIS log scripting object and a
    ''' Scripting.Dictionary in shared fields and sets BlnProcess to True. Both objects are released
    ''' afterwards. Because the handler resumes, the release still runs after an error.
    ''' </summary>
    Private Sub CollectLogDetails(ByVal MObj_VirtualServer As SPVirtualServer, ByVal strLogFolder As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo Errhandler

1:      objIISLog = New IISLog.LogScriptingClass()
2:      objDict = CreateObject("Scripting.Dictionary")
3:      BlnProcess = True

4:      GetLogFiles(MObj_VirtualServer, strLogFolder, objIIS, iVirtualServerInstanceId)
5:      objIISLog = Nothing
        objDict = Nothing

        Exit Sub
Errhandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ''' <summary>
    ''' A path naming an existing file is processed on its own, and this is the case for every path
    ''' GetListDeletedItems passes in. Otherwise the path is treated as a folder and every "*.Log"
    ''' file in it is processed, stopping early on cancel or when BlnProcess is False after a file.
    ''' </summary>
    Private Sub GetLogFiles(ByVal MObj_VirtualServer As SPVirtualServer, ByVal strLogFolder As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo Errhandler
1:      If File.Exists(strLogFolder) Then
2:          ProcessFile(MObj_VirtualServer, strLogFolder, objIIS, iVirtualServerInstanceId)
            Return
        End If
        Dim arrFiles() As String
        Dim strFiles As String
3:      arrFiles = Directory.GetFiles(strLogFolder, "*.Log")
4:      For Each strFiles In arrFiles
            If Me.processCancelRequest = True Then Exit For
5:          ProcessFile(MObj_VirtualServer, strFiles, objIIS, iVirtualServerInstanceId)
6:          If BlnProcess = False Then Exit For
7:      Next
        Exit Sub
Errhandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues with the next statement after a failure, so inside the folder loop
        ' an error moves on to the next step.
        Resume Next
    End Sub
End Class
