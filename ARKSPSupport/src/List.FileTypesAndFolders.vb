' Builds per-list report data for a SharePoint web by walking its lists, filtering them by base
' template, and recursing into subsites. There are three such walks: file-type counts, folder/item
' details, and the unused, stale or top-size reports. Each Enumerate method selects lists and
' calls a per-list Collect method, then recurses into web.Webs with processIndex passed ByRef, so
' progress numbering continues across the whole site tree. Per-list methods either send a
' percentage to processStatusUpdater or, when MBlnScheduleReportType is set, set a status text
' instead. Errors are logged through MObj_Global.Log_Error with the numbered line from Err.Erl,
' and apart from GetFileTypes, execution resumes at the next statement.
Imports Microsoft.SharePoint
Imports System.Web
Imports System.IO
Imports Microsoft.SharePoint.Utilities
Imports System.Web.Security.AntiXss
Imports JalreNo
Imports Pelvera.SharePoint.Browsing

Partial Public Class List




    ''' <summary>
    ''' Reports file types for the lists in web, then for its subsites. With MStrListType "All" only
    ''' lists whose base template is 109 or 101 are processed. Otherwise the template whose Name
    ''' equals MStrListType supplies the Type that each list's BaseTemplate is compared against.
    ''' processCount is only the progress denominator, while processIndex is shared ByRef with every
    ''' callee.
    ''' </summary>
    Private Sub EnumerateListsForFileTypesReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        ' Resuming at the next statement means one failing list or subsite is logged and the walk
        ' carries on.
        On Error GoTo PROC_ERR

        Dim objList As SPList
        Dim enumtypes As SPListTemplate
        Dim objlisttype As SPListTemplateCollection
        Dim WebNew As SPWeb
        Dim CollNew As SPListCollection
        Dim LangTypeVal As String

        If MStrListType = "All" Then
            For Each objList In listcollection
                ' Cancellation is checked before each list. After Exit For the subsite loop below
                ' still starts, but its own check exits at the first subsite.
                If processCancelRequest Then Exit For
                If objList.BaseTemplate = 109 Or objList.BaseTemplate = 101 Then
                    Call CollectListFileTypesReport(web, objList, processCount, processIndex)
                Else
                    GoTo next_list
                End If
next_list:
            Next
        Else
            objlisttype = web.ListTemplates
            ' Stops at the first template whose Name matches, and if none matches LangTypeVal
            ' stays unassigned.
            For Each enumtypes In objlisttype
                If enumtypes.Name = MStrListType Then
                    LangTypeVal = enumtypes.Type
                    Exit For
                Else
                    GoTo next_type
                End If
next_type:
            Next

            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If objList.BaseTemplate = LangTypeVal Then
                    Call CollectListFileTypesReport(web, objList, processCount, processIndex)
                Else
                    GoTo next_list1
                End If
next_list1:
            Next
        End If

        ' Subsites are walked only when the report is neither for a single connected list nor for
        ' a list inside a connected site.
        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:          For Each WebNew In web.Webs
                If processCancelRequest Then
                    ' The enumerated subsite must be disposed here because the normal Close and
                    ' Dispose after the recursive call are skipped by Exit For.
                    WebNew.Dispose()
                    Exit For
                End If
5:              CollNew = WebNew.Lists
                ' processCount becomes the index reached so far plus this subsite's list count.
                ' processIndex is passed ByRef, so it keeps counting across all webs.
                processCount = processIndex + CollNew.Count
6:              Call EnumerateListsForFileTypesReport(WebNew, CollNew, processCount, processIndex)
                ' Each subsite is closed and disposed only after the recursive call for its whole
                ' subtree has returned.
                WebNew.Close()
                WebNew.Dispose()
                WebNew = Nothing
                GC.Collect()
7:          Next
        End If
PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Writes one recordset row per distinct file type in one list. In scheduled mode the list is
    ''' skipped when CheckDataAvailability returns True, and processIndex is then not incremented.
    ''' The root folder is MStr_ListName for a connected list, otherwise the internal name returned
    ''' by clsInfo.GetLibInternalName.
    ''' </summary>
    Private Sub CollectListFileTypesReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)


        On Error GoTo PROC_ERR
        Dim folder As SPFolder
        Dim returnCollFT As New Collection
        Dim returnCollFTCount As New Collection
        Dim returnOneFT As String

        If Me.MBlnScheduleReportType Then If CheckDataAvailability(web.Url, list) Then Exit Sub
        If MB_IsConnectedListOnly = True Then
            folder = web.GetFolder(MStr_ListName)
        Else
            folder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
        End If

        If Me.MBlnScheduleReportType = False Then
            processIndex += 1
            ' The '/' operator yields a Double, so with processIndex 3 and processCount 12 the bar
            ' receives 25 rather than the 0 that integer division would give.
            processStatusUpdater.OnProcessStatusUpdate("Retrieving File Types information for '" & list.Title & "' in '" & web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(Me.PObj_Status, "Retrieving File Types information for '" & list.Title & "' in '" & web.Url & "'")
        End If

        'for each item row in the folder
        Call GetFileTypes(folder, returnCollFT, returnCollFTCount)

1:      For Each returnOneFT In returnCollFT
            ' returnCollFT holds each extension once, keyed by itself, and returnCollFTCount holds
            ' its count under the same key, so the Item lookup below finds the matching count.
            ' Every row repeats the site, web and list columns next to the type and count, and
            ' Update commits it before the next AddNew.
            MObj_Rs.AddNew()

3:          MObj_Rs.Fields("SiteName").Value = Me.MStr_Url
4:          MObj_Rs.Fields("ListName").Value = MStr_ListName
            MObj_Rs.Fields("Web URL").Value = web.Url
            MObj_Rs.Fields("Web Title").Value = web.Title
            MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
            MObj_Rs.Fields("List Name").Value = list.Title

5:          MObj_Rs.Fields("File Type").Value = returnOneFT
6:          MObj_Rs.Fields("Count").Value = returnCollFTCount.Item(returnOneFT)

7:          MObj_Rs.Update()

        Next



        GC.Collect()

PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Me.MStr_Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Recursively tallies file extensions in a folder and all its subfolders into the two ByRef
    ''' Collections. Every recursion level shares them, so counts accumulate for the whole list.
    ''' AClnFileTypes stores each extension once with itself as key, and AClnFileTypesCnt stores the
    ''' running count under the same key. Collection keys compare case-insensitively, so "PDF" and
    ''' "pdf" share one entry.
    ''' </summary>
    Private Sub GetFileTypes(ByVal ASPFolder As SPFolder, ByRef AClnFileTypes As Collection, ByRef AClnFileTypesCnt As Collection)
        On Error GoTo PROC_ERR

        Dim AObjFile As SPFile
        Dim folder As SPFolder
        Dim blnIsNew As Boolean
        Dim intCount As Long
        Dim strFoundType As String

        Dim strFileType As String


1:      For Each AObjFile In ASPFolder.Files
            If processCancelRequest Then Exit For
2:          strFileType = AObjFile.Url
            ' Keeps everything after the last dot. For "Docs/a.docx", Len is 11 and InStrRev gives
            ' 7, so Right takes 4 characters, "docx". A URL with no dot gives InStrRev 0, so the
            ' whole URL is kept.
            strFileType = Right(strFileType, Len(strFileType) - (InStrRev(strFileType, ".")))

            ' Only the error handler sets this True. Looking up a missing key on the next line
            ' raises an error at label 3, and the handler sets the flag and resumes at intCount =
            ' 1. A first occurrence is therefore added to both collections with count 1.
            blnIsNew = False
3:          strFoundType = AClnFileTypes(strFileType)
            intCount = 1

4:          If blnIsNew Then
                AClnFileTypes.Add(Key:=strFileType, Item:=strFileType)
            Else
                ' A Collection item cannot be replaced in place, so the count is read, removed and
                ' re-added plus one. For example, a third .docx file turns 2 into 3.
                intCount = AClnFileTypesCnt(strFileType) + 1
                AClnFileTypesCnt.Remove(strFileType)
            End If
            AClnFileTypesCnt.Add(Key:=strFileType, Item:=intCount)
        Next

        ' Subfolders are handled after this folder's own files and feed the same two collections.
        For Each folder In ASPFolder.SubFolders
            If processCancelRequest Then Exit For
            Call GetFileTypes(folder, AClnFileTypes, AClnFileTypesCnt)
        Next

PROC_EXIT:
        Exit Sub
PROC_ERR:
        ' Any error marks the current type as new, but only a failure at label 3, the missing-key
        ' lookup, resumes. Other errors are logged and the method returns, so the remaining files
        ' and subfolders of this folder are not counted.
        blnIsNew = True
        If Err.Erl = 3 Then
            Resume Next
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub


    'folder and files information Start

    Private Sub GetListFolderItemsDetails()
        On Error GoTo PROC_ERR

        Dim WebListsCollection As SPListCollection
        Dim lngListsCount As Integer
        ' The index starts at 0 and is incremented before each report, so the first list reports 1
        ' / count.
        Dim processIndex As Integer = 0
        ' A single connected list counts as 1, so in interactive mode its one progress update is 1
        ' / 1 * 100.
        If (Me.MB_IsConnectedListOnly = True) Then
            lngListsCount = 1
1:          Call CollectListFolderItemsReport(Me.M_Web, Me.M_List, lngListsCount, processIndex)
        Else
2:          WebListsCollection = Me.M_Web.Lists
            lngListsCount = WebListsCollection.Count
3:          Call EnumerateListsForAllFolderItemsReport(Me.M_Web, WebListsCollection, lngListsCount, processIndex)
        End If

PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Follows the same walk as the file-types enumeration: the same template filter, cancellation
    ''' checks and subsite recursion with a shared processIndex. Here each selected list goes to
    ''' CollectListFolderItemsReport.
    ''' </summary>
    Private Sub EnumerateListsForAllFolderItemsReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo PROC_ERR

        Dim objList As SPList
        Dim enumtypes As SPListTemplate
        Dim objlisttype As SPListTemplateCollection
        Dim WebNew As SPWeb
        Dim CollNew As SPListCollection
        Dim LangTypeVal As String

        If MStrListType = "All" Then
            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If objList.BaseTemplate = 109 Or objList.BaseTemplate = 101 Then
                    Call CollectListFolderItemsReport(web, objList, processCount, processIndex)
                Else
                    GoTo next_list
                End If
next_list:      Next
        Else
            objlisttype = web.ListTemplates
            For Each enumtypes In objlisttype
                If enumtypes.Name = MStrListType Then
                    LangTypeVal = enumtypes.Type
                    Exit For
                Else
                    GoTo next_type
                End If
next_type:      Next

            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If objList.BaseTemplate = LangTypeVal Then
                    Call CollectListFolderItemsReport(web, objList, processCount, processIndex)
                Else
                    GoTo next_list1
                End If
next_list1:     Next
        End If

        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:          For Each WebNew In web.Webs
                If processCancelRequest Then
                    WebNew.Dispose()
                    Exit For
                End If
5:              CollNew = WebNew.Lists
                ' With processIndex at 5 and a subsite of 4 lists, that subsite's progress runs
                ' against 9. Because processCount is ByVal, the new value reaches only the
                ' recursive call and the next loop iteration, never the caller.
                processCount = processIndex + CollNew.Count

6:              Call EnumerateListsForAllFolderItemsReport(WebNew, CollNew, processCount, processIndex)
                WebNew.Close()
                WebNew.Dispose()
                WebNew = Nothing
                GC.Collect()
7:          Next
        End If
PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles one list for the folder/items report. The list is skipped in scheduled mode when
    ''' CheckDataAvailability returns True, and the root folder is resolved as in the file-types
    ''' report. The folder is then counted with EnumurateFolderCount, progress or status is updated,
    ''' and the folder is handed to EnumurateFolder.
    ''' </summary>
    Private Sub CollectListFolderItemsReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo PROC_ERR

        Dim folder As SPFolder
        Dim returnCollFileCnt As New Collection
        Dim returnCollFolderCnt As New Collection
        Dim lngItemsCount As Integer


        If Me.MBlnScheduleReportType Then If CheckDataAvailability(web.Url, list) Then Exit Sub
        If (Me.MB_IsConnectedListOnly = True) Then
            folder = web.GetFolder(MStr_ListName)
        Else
            folder = web.GetFolder(clsInfo.GetLibInternalName(MObj_Global, list))
        End If

2:      Call EnumurateFolderCount(folder, lngItemsCount)


        'update progressbar
        If Me.MBlnScheduleReportType = False Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving General Settings information for '" & list.Title & "' in '" & web.Url & "'", processIndex / processCount * 100)
        Else
            SetStatus(Me.PObj_Status, "Retrieving General Settings information for '" & list.Title & "' in '" & web.Url & "'")
        End If

3:      Call EnumurateFolder(web, list, folder)
        GC.Collect()

PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Me.MStr_Url)
        Resume Next
    End Sub


    'folder and files information End

    Private Sub GetListUnusedDetails()


        On Error GoTo PROC_ERR
        Dim WebListsCollection As SPListCollection
        Dim lngListsCount As Integer
        Dim processIndex As Integer = 0

        ' The unused and stale tabs always enumerate the whole web, even when a single connected
        ' list is selected. Other tabs honour MB_IsConnectedListOnly and send a connected list
        ' straight to CollectListTopSizeReport.
        Select Case MStr_TabName
            Case "Unused Lists", "Stale Lists"
                WebListsCollection = Me.M_Web.Lists
                lngListsCount = WebListsCollection.Count
                Call EnumerateListsUnusedReport(Me.M_Web, WebListsCollection, lngListsCount, processIndex)

            Case Else
                If (Me.MB_IsConnectedListOnly = True) Then
                    lngListsCount = 1
1:                  Call CollectListTopSizeReport(Me.M_Web, Me.M_List, lngListsCount, processIndex)
                Else
                    WebListsCollection = Me.M_Web.Lists
                    lngListsCount = WebListsCollection.Count
                    Call EnumerateListsUnusedReport(Me.M_Web, WebListsCollection, lngListsCount, processIndex)
                End If
        End Select

PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same walk as the other enumerators, but the "All" filter is inverted: every list except base
    ''' templates 114, 113 and 111 is processed. MStr_TabName chooses the per-list collector, and a
    ''' tab name matching none of the three cases calls nothing for any list.
    ''' </summary>
    Private Sub EnumerateListsUnusedReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo PROC_ERR

        Dim objList As SPList
        Dim enumtypes As SPListTemplate
        Dim objlisttype As SPListTemplateCollection
        Dim WebNew As SPWeb
        Dim CollNew As SPListCollection
        Dim LangTypeVal As String

        If MStrListType = "All" Then
            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If Not ((objList.BaseTemplate = 114) Or (objList.BaseTemplate = 113) Or (objList.BaseTemplate = 111)) Then
                    Select Case MStr_TabName
                        Case "Unused Lists"
                            Call CollectListUnusedReport(web, objList, processCount, processIndex)
                        Case "Stale Lists"
                            Call CollectListStaleReport(web, objList, processCount, processIndex)
                        Case "Top List Size"
                            Call CollectListTopSizeReport(web, objList, processCount, processIndex)
                    End Select
                Else
                    GoTo next_list
                End If
next_list:
            Next
        Else
            objlisttype = web.ListTemplates
            For Each enumtypes In objlisttype
                If enumtypes.Name = MStrListType Then
                    LangTypeVal = enumtypes.Type
                    Exit For
                Else
                    GoTo next_type
                End If
next_type:
            Next

            For Each objList In listcollection
                If processCancelRequest Then Exit For
                If objList.BaseTemplate = LangTypeVal Then
                    Select Case MStr_TabName
                        Case "Unused Lists"
                            Call CollectListUnusedReport(web, objList, processCount, processIndex)
                        Case "Stale Lists"
                            Call CollectListStaleReport(web, objList, processCount, processIndex)
                        Case "Top List Size"
                            Call CollectListTopSizeReport(web, objList, processCount, processIndex)
                    End Select
                Else
                    GoTo next_list1
                End If
next_list1:
            Next
        End If

        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:          For Each WebNew In web.Webs
                If processCancelRequest Then
                    WebNew.Dispose()
                    Exit For
                End If
5:              CollNew = WebNew.Lists
                ' processCount becomes the index reached so far plus this subsite's list count.
                processCount = processIndex + CollNew.Count
6:              Call EnumerateListsUnusedReport(WebNew, CollNew, processCount, processIndex)
                ' As in the other enumerators, a subsite's whole subtree is reported before it is
                ' closed and the next sibling subsite is opened.
                WebNew.Close()
                WebNew.Dispose()
                WebNew = Nothing
                GC.Collect()
7:          Next
        End If
PROC_EXIT:
        Exit Sub
PROC_ERR:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

End Class
