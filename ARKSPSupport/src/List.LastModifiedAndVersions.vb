' Gathers report data for SharePoint lists in three ways: items modified within the last
' MI_ListItems days, recent access taken from the web application's usage log files, and file
' version and size details for document and picture libraries. Modified items go as rows into the
' MObj_Rs recordset, while each log file goes to the parser, which writes into the database at
' MStr_DBPath. The version report either handles the connected list alone or walks lists and child
' webs recursively. A ByRef processIndex carries the progress count across these calls. Progress
' goes to processStatusUpdater, or to SetStatus when MBlnScheduleReportType is set, and errors are
' logged through MObj_Global.Log_Error before execution resumes.
Option Strict Off
Option Explicit On

Imports ARKSPParser
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.SPUtility
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.WebPartPages
Imports Pelvera.SharePoint.Browsing
Imports System.IO
Imports Microsoft.SharePoint.Administration

Partial Public Class List

    ''' <summary>
    ''' Adds one recordset row for each recently modified item of a list, reading the list in pages.
    ''' The three branches differ only in which field labels the item and fills "Item URL": URL for
    ''' link lists, DisplayResponse for surveys and Title for all other lists. SiteName and ListName
    ''' come from MStr_Url and MStr_ListName rather than from the web and list arguments.
    ''' </summary>
    Private Sub CollectListLastModifiedItems_OtherLists(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)

        ' A failing statement is logged and execution resumes at the next one, so one bad item
        ' does not stop the rest of the list. A page of items that cannot be fetched ends the list.
        On Error GoTo ErrHandler

        Dim _listItem As SPListItem
        Dim _listItems As SPListItemCollection
        Dim _query As New SPQuery
        Dim _fetchingPage As Boolean
        ' Recursive scope also returns items inside folders, and the empty Query applies no
        ' filter, so every item is read and the date test below does the selecting.
        _query.ViewAttributes = "Scope='Recursive'"
        ' At most 1000 items per page. The position of the next page is carried over at the end of
        ' each pass.
        _query.RowLimit = Convert.ToUInt32(1000)
        _query.Query = ""

        Dim WebTitle As String = web.Title
        Dim WebUrl As String = web.Url
        Dim listBaseTemplate As String = CType(list.BaseTemplate, SPListTemplateType).ToString
        Dim listTitle As String = list.Title

        If Not MBlnScheduleReportType Then
            ' Percent is processIndex / processCount * 100, so 250 of 1000 gives 25. processIndex
            ' is ByRef, so the count keeps growing across lists. With a processCount of zero the
            ' division is not finite and CInt raises an error, which the handler logs.
            processStatusUpdater.OnProcessStatusUpdate("Retrieving last modified items information for '" + list.Title + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
        Else
            SetStatus(PObj_Status, "Retrieving last modified items information for '" + list.Title + "' in '" + web.Url + "'")
        End If

        If list.BaseTemplate = SPListTemplateType.Links Then

            Do
                ' The flag is true only while GetItems runs. That lets the handler tell a failed
                ' page fetch, which exits, from a failed item, which resumes. Without it, Resume
                ' Next would go on into the loop with the previous page or Nothing.
                _fetchingPage = True
                _listItems = list.GetItems(_query)
                _fetchingPage = False

                For Each _listItem In _listItems
                    ' Items modified in the last MI_ListItems days are kept, as days are counted
                    ' by DateDiff. The second test drops items dated in the future.
                    If DateDiff(DateInterval.Day, CDate(_listItem("Modified")), Now()) < MI_ListItems And _listItem("Modified") <= Now Then
                        If Not MBlnScheduleReportType Then
                            processIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate("processing item '" + _listItem("URL").ToString + "'", CInt((processIndex / processCount) * 100))
                        Else
                            SetStatus(PObj_Status, "processing item '" + _listItem("URL").ToString + "'")
                        End If

                        'Insert the Item Details With the List and URL in RecordSet.
                        MObj_Rs.AddNew()
                        MObj_Rs.Fields("SiteName").Value = MStr_Url
                        MObj_Rs.Fields("ListName").Value = MStr_ListName
                        MObj_Rs.Fields("Item URL").Value = _listItem("URL").ToString
                        ' Editor holds "id;#name". With "5;#Some User", InStr finds '#' at 3 and
                        ' Mid from 4 gives "Some User". Without a '#', InStr gives 0 and the whole
                        ' value is kept.
                        MObj_Rs.Fields("Modified By").Value = Mid(_listItem("Editor").ToString, InStr(_listItem("Editor").ToString, "#") + 1)
                        MObj_Rs.Fields("Modified Date").Value = _listItem("Modified")
                        MObj_Rs.Update()
                    End If
                Next
                ' After the last page the position is Nothing, which ends the loop.
                _query.ListItemCollectionPosition = _listItems.ListItemCollectionPosition
            Loop Until (_query.ListItemCollectionPosition Is Nothing)
        ElseIf list.BaseTemplate = SPListTemplateType.Survey Then

            Do

                _fetchingPage = True
                _listItems = list.GetItems(_query)
                _fetchingPage = False
                For Each _listItem In _listItems
                    If DateDiff(DateInterval.Day, CDate(_listItem("Modified")), Now()) < MI_ListItems And _listItem("Modified") <= Now Then
                        If Not MBlnScheduleReportType Then
                            processIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate("processing item '" + _listItem("DisplayResponse").ToString + "'", CInt((processIndex / processCount) * 100))
                        Else
                            SetStatus(PObj_Status, "processing item '" + _listItem("DisplayResponse").ToString + "'")
                        End If

                        'Insert the Item Details With the List and URL in RecordSet.
                        MObj_Rs.AddNew()
                        MObj_Rs.Fields("SiteName").Value = MStr_Url
                        MObj_Rs.Fields("ListName").Value = MStr_ListName
                        ' Surveys have no URL field, so the response name fills the "Item URL"
                        ' column.
                        MObj_Rs.Fields("Item URL").Value = _listItem("DisplayResponse").ToString
                        MObj_Rs.Fields("Modified By").Value = Mid(_listItem("Editor").ToString, InStr(_listItem("Editor").ToString, "#") + 1)
                        MObj_Rs.Fields("Modified Date").Value = _listItem("Modified")
                        MObj_Rs.Update()
                    End If
                Next

                _query.ListItemCollectionPosition = _listItems.ListItemCollectionPosition

            Loop Until (_query.ListItemCollectionPosition Is Nothing)
        Else

            Do

                _fetchingPage = True
                _listItems = list.GetItems(_query)
                _fetchingPage = False
                For Each _listItem In _listItems
                    If DateDiff(DateInterval.Day, CDate(_listItem("Modified")), Now()) < MI_ListItems And _listItem("Modified") <= Now Then
                        If Not MBlnScheduleReportType Then
                            processIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate("processing item '" + _listItem("Title").ToString + "'", CInt((processIndex / processCount) * 100))
                        Else
                            SetStatus(PObj_Status, "processing item '" + _listItem("Title").ToString + "'")
                        End If

                        'Insert the Item Details With the List and URL in RecordSet.
                        MObj_Rs.AddNew()
                        MObj_Rs.Fields("SiteName").Value = MStr_Url
                        MObj_Rs.Fields("ListName").Value = MStr_ListName
                        ' Other lists store the item title in the "Item URL" column.
                        MObj_Rs.Fields("Item URL").Value = _listItem("Title").ToString
                        MObj_Rs.Fields("Modified By").Value = Mid(_listItem("Editor").ToString, InStr(_listItem("Editor").ToString, "#") + 1)
                        MObj_Rs.Fields("Modified Date").Value = _listItem("Modified")
                        MObj_Rs.Update()
                    End If
                Next

                _query.ListItemCollectionPosition = _listItems.ListItemCollectionPosition

            Loop Until (_query.ListItemCollectionPosition Is Nothing)

        End If

        GC.Collect()

        Exit Sub

ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        ' Only a failure inside GetItems ends the method. Any other failing statement is skipped.
        If _fetchingPage Then
            Exit Sub
        End If
        Resume Next
    End Sub


    ''' <summary>
    ''' Reads usage logs for the current list. It finds the top-level web, takes the virtual server
    ''' ID for its URL, and picks the log folder named by that ID under the usage log directory. It
    ''' then passes every file in that folder's date-named subfolders within range to the parser,
    ''' and logs its error codes.
    ''' </summary>
    Private Sub GetListLastAccessedItemsDetails()
        Dim increment As Integer
        Dim intCount As Integer

        On Error GoTo ErrHandler
        If MBlnScheduleReportType Then
            ' Both forms of SiteName are checked because rows written by the parser get M_Web.Url
            ' with a trailing slash. If such rows already exist, a scheduled run does no work.
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [ListName] =" & MObj_Global.Quotes(MStr_ListName) & " AND (SiteName=" & MObj_Global.Quotes(MStr_Url) & " OR SiteName=" & MObj_Global.Quotes(MStr_Url & "/") & ")", MStr_DBPath) Then
                Exit Sub
            End If
        End If

        Dim parentLevelWeb As SPWeb

        parentLevelWeb = M_Web

        ' Climbs ParentWeb until the top-level web, whose URL is used to open the virtual server.
        Do While Not parentLevelWeb.ParentWeb Is Nothing
            parentLevelWeb = parentLevelWeb.ParentWeb
        Loop

        Dim objGlobalAdmin As SPGlobalAdmin = New SPGlobalAdmin()
        Dim sharePointLogFilesDirectory As String = objGlobalAdmin.UsageSettings.LogFilesDirectory

        Dim objVirtualServer As SPVirtualServer = objGlobalAdmin.OpenVirtualServer(New System.Uri(parentLevelWeb.Url))
        Dim objVirtualServerID As Guid = objVirtualServer.VirtualServerId
        Dim strVirtualServerID As String = objVirtualServerID.ToString
        ' The admin object is disposed as soon as the log directory and server ID have been read.
        objGlobalAdmin.Dispose()
        objGlobalAdmin = Nothing
        objVirtualServer = Nothing

        increment = 1
        Dim folders() As String = Directory.GetDirectories(sharePointLogFilesDirectory)
        For Each logfile As String In folders
            ' The full paths are compared case-insensitively, so only the folder named by this
            ' server's ID is read.
            If logfile.ToLower = Path.Combine(sharePointLogFilesDirectory, strVirtualServerID).ToLower Then
                Dim subFolders() As String = Directory.GetDirectories(logfile)
                Dim folderCount As Integer = subFolders.Length
                For Each folder As String In subFolders
                    Dim strFilePath As String = folder
                    ' The last part of the path, after the directory separator.
                    Dim strFolderName As String = Path.GetFileName(strFilePath)
                    Dim arrFolderName As String() = Split(strFolderName, "-")
                    ' A folder name of the form year-month-day gives year, month and day in that
                    ' order. A name with fewer parts or non-numeric parts raises an error, which
                    ' goes to the handler.
                    Dim intYear As Integer = CInt(arrFolderName(0))
                    Dim intMonth As Integer = CInt(arrFolderName(1))
                    Dim intDay As Integer = CInt(arrFolderName(2))
                    Dim datFile As New DateTime(intYear, intMonth, intDay)
                    ' This uses <= while the item filters use <, so log folders from one more
                    ' day back are read.
                    If DateDiff(DateInterval.Day, datFile, Now()) <= MI_ListItems Then
                        Dim files() As String = Directory.GetFiles(folder)
                        For Each file As String In files
                            ' Cancellation is checked before each file and leaves the whole
                            ' method.
                            If processCancelRequest Then
                                Exit Sub
                            End If
                            If Not MBlnScheduleReportType Then
                                ' increment counts in-range folders, not files, so all files of
                                ' one folder show the same percent. With 10 subfolders, the third
                                ' in range shows 30, and the value can stay below 100 when some
                                ' folders fall outside the range.
                                processStatusUpdater.OnProcessStatusUpdate("processing file '" + file + "'", CInt((increment / folderCount) * 100))
                            Else
                                SetStatus(PObj_Status, "Processing file '" + file + "'")
                            End If
                            intCount = parser.Parse(MStr_TabName, file, MStr_DBPath, strFolderName, M_Web.Url & "/", MStr_ListName, M_RootFolderName, MI_Type)

                            ' 1 needs no action. The listed negative codes are logged with the
                            ' file path, and any other value passes silently.
                            Select Case intCount
                                Case 1
                                Case -1
                                    MObj_Global.Log_Error("File Parser - Create File - " & file)
                                Case -2
                                    MObj_Global.Log_Error("File Parser - File size is greater than 1 GB - " & file)
                                Case -3
                                    MObj_Global.Log_Error("File Parser - File is empty - " & file)
                                Case -4
                                    MObj_Global.Log_Error("File Parser - File Mapping - " & file)
                                Case -5
                                    MObj_Global.Log_Error("File Parser - Log File Corrupted - " & file)
                                Case -10
                                    MObj_Global.Log_Error("File Parser - Entry Size greater than max(Entry Size) - " & file)
                                Case -11
                                    MObj_Global.Log_Error("File Parser - Carraige return - " & file)
                                Case -12
                                    MObj_Global.Log_Error("File Parser - New line - " & file)
                                Case -13
                                    MObj_Global.Log_Error("File Parser - Entry equal to EntrySize - " & file)
                                Case -14
                                    MObj_Global.Log_Error("File Parser - RecordSet not opened - " & file)
                            End Select
                        Next
                        increment += 1
                    End If
                Next
            End If
        Next

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        ' Errors are logged and processing continues at the next statement, so one bad folder or
        ' file does not stop the scan.
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts the version and size report. Scheduled runs skip it when the table already has rows
    ''' for this site and list. Work happens only for a connected list: processCount goes to
    ''' GetFilesCount, which receives the list's root folder, and then to the collector as the total
    ''' for progress.
    ''' </summary>
    Private Sub GetListFileVersionAndSizeDetails()

        Dim processCount As Integer
        Dim processIndex As Integer

        On Error GoTo ErrHandler
        If MBlnScheduleReportType Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [SiteName]=" & MObj_Global.Quotes(MStr_Url) & " And ListName=" & MObj_Global.Quotes(MStr_ListName), MStr_DBPath) Then
                Exit Sub
            End If
        End If


        processIndex = 0
        ' Set on the web's list collection before M_List.RootFolder is read.
        M_Web.Lists.IncludeRootFolder = True

        If MB_IsConnectedListOnly Then
            GetFilesCount(M_List.RootFolder, processCount)

            CollectListFileVersionAndSizeReport(M_Web, M_List, processCount, processIndex)
        End If

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Picks the lists of one web for the version report, then recurses into child webs. "All"
    ''' selects document and picture libraries. Any other value of MStrListType is matched against
    ''' template names, and lists whose BaseTemplate equals that template's type number are used.
    ''' </summary>
    Private Sub EnumerateListsForFileVersionAndSizeReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo ErrHandler
        Dim list As SPList
        Dim listTemplate As SPListTemplate
        Dim templateCollection As SPListTemplateCollection
        Dim MStrTemplateID As String
        Dim childWeb As SPWeb
        Dim childWebLists As SPListCollection

        If StrComp(MStrListType, "All") = 0 Then
            For Each list In listcollection
                If processCancelRequest Then
                    Exit For
                End If
                If list.BaseTemplate = SPListTemplateType.PictureLibrary Or list.BaseTemplate = SPListTemplateType.DocumentLibrary Then
                    CollectListFileVersionAndSizeReport(web, list, processCount, processIndex)
                End If
            Next

        Else
            templateCollection = web.ListTemplates

            ' Template names are compared exactly, case included, and the first match wins.
            For Each listTemplate In templateCollection
                If StrComp(listTemplate.Name, MStrListType) = 0 Then
                    MStrTemplateID = CStr(listTemplate.Type)
                    Exit For
                End If
            Next

            For Each list In listcollection
                If processCancelRequest Then
                    Exit For
                End If
                ' BaseTemplate is compared as a number with the type found above.
                If list.BaseTemplate = CDbl(MStrTemplateID) Then
                    CollectListFileVersionAndSizeReport(web, list, processCount, processIndex)
                End If
            Next

        End If

        ' Child webs are visited only when the report is tied neither to the connected list nor to
        ' a list in the connected site.
        If Not MB_IsConnectedListOnly And Not MB_IsListInConnectedSite Then

            For Each childWeb In web.Webs
                If processCancelRequest Then
                    ' When cancelled, the current child web is disposed before the loop is left.
                    childWeb.Dispose()
                    Exit For
                End If

                childWebLists = childWeb.Lists
                ' processCount is ByVal, so resetting it to the child's list count affects only
                ' that child's branch, while processIndex keeps counting through the ByRef chain.
                processCount = childWebLists.Count

                EnumerateListsForFileVersionAndSizeReport(childWeb, childWebLists, processCount, processIndex)
                ' Each child web is closed and disposed once its subtree has been handled.
                childWeb.Close()
                childWeb.Dispose()
                childWeb = Nothing
                GC.Collect()

            Next

        End If


        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Finds the library's folder and hands it to StoreFileVersion. For a connected list the folder
    ''' is found by MStr_ListName; otherwise the internal name from clsInfo.GetLibInternalName is
    ''' used.
    ''' </summary>
    Private Sub CollectListFileVersionAndSizeReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo ErrHandler
        Dim objSpDocLibFolder As SPFolder
        Dim CollPath As New Microsoft.VisualBasic.Collection
        Dim colFolder As New Microsoft.VisualBasic.Collection

        If MB_IsConnectedListOnly Then
            objSpDocLibFolder = web.GetFolder(MStr_ListName)
        Else
            objSpDocLibFolder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
        End If

        StoreFileVersion(web, list, objSpDocLibFolder, processCount, processIndex)

        GC.Collect()

        Exit Sub


ErrHandler:
        ' Unlike the other handlers, this one logs MStr_Url as extra context.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, MStr_Url)
        Resume Next

    End Sub
End Class
