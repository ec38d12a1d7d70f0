Imports System.IO
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration

Partial Public Class List

#Region "Last Modified Items"
    Private Sub GetListLastModifiedItemsDetails()
        On Error GoTo ErrHandler

        Dim i As Integer

        Dim iRootFilesCount As Integer

        If MBlnScheduleReportType = True Then
            ' Scheduled runs do not repeat a report already stored for this site and list.
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [SiteName]=" & MObj_Global.Quotes(MStr_Url) & " And ListName=" & MObj_Global.Quotes(MStr_ListName), MStr_DBPath) = True Then
                Exit Sub
            End If
        End If

        i = 1
        M_Web.Lists.IncludeRootFolder = True
        ' Libraries are walked file by file under the root folder; all other lists by item.
        If M_List.BaseTemplate = 101 Or M_List.BaseTemplate = 109 Or M_List.BaseTemplate = 115 Then

            GetFilesCount(M_List.RootFolder, iRootFilesCount)

5:          CollectListLastModifiedItems_Library(M_Web, M_List, M_List.RootFolder, iRootFilesCount, i)
        Else
            iRootFilesCount = M_List.ItemCount
            CollectListLastModifiedItems_OtherLists(M_Web, M_List, iRootFilesCount, i)

        End If

        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds a row for each file in this folder last modified within the last MI_ListItems days
    ''' (the rule of CollectListLastModifiedItems_OtherLists), then recurses into subfolders.
    ''' </summary>
    Private Sub CollectListLastModifiedItems_Library(ByVal web As SPWeb, ByVal list As SPList, ByVal folder As SPFolder, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim objItem As SPFile
        Dim objSubFolder As SPFolder
        Dim datModified As Date

        If MBlnScheduleReportType = False Then
            Me.processStatusUpdater.OnProcessStatusUpdate("Retrieving last modified items information for '" + list.Title + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
            Me.processStatusUpdater.OnProcessStatusUpdate("processing folder '" + folder.Name + "'", CInt((processIndex / processCount) * 100))
        Else
            SetStatus(PObj_Status, "Retrieving last modified items information for '" + list.Title + "' in '" + web.Url + "'")
            SetStatus(PObj_Status, "processing folder '" + folder.Name + "'")
        End If
        For Each objItem In folder.Files
            If Me.processCancelRequest = True Then Exit For
            datModified = web.RegionalSettings.TimeZone.UTCToLocalTime(objItem.TimeLastModified)
            If DateDiff(DateInterval.Day, datModified, Now) < MI_ListItems And datModified <= Now Then
                If MBlnScheduleReportType = False Then
                    processIndex = processIndex + 1
                    Me.processStatusUpdater.OnProcessStatusUpdate("processing file '" + objItem.Name + "'", CInt((processIndex / processCount) * 100))
                Else
                    SetStatus(PObj_Status, "processing file '" + objItem.Name + "'")
                End If
                MObj_Rs.AddNew()
                MObj_Rs.Fields("SiteName").Value = MStr_Url
                MObj_Rs.Fields("ListName").Value = MStr_ListName
                MObj_Rs.Fields("Item URL").Value = objItem.Url
                MObj_Rs.Fields("Version ID").Value = Mid(objItem.Properties("vti_sourcecontrolversion"), 2)
                MObj_Rs.Fields("Size (in MB)").Value = Format(objItem.TotalLength / (1024 * 1024), "#.000")
                MObj_Rs.Fields("Modified By").Value = objItem.ModifiedBy.LoginName
                MObj_Rs.Fields("Modified Date").Value = datModified
                MObj_Rs.Update()
            End If
        Next
        For Each objSubFolder In folder.SubFolders
            If Me.processCancelRequest = True Then Exit For
            CollectListLastModifiedItems_Library(web, list, objSubFolder, processCount, processIndex)
        Next
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' The choices of a choice column, separated by ", "; "" for every other column type.
    ''' </summary>
    Private Function GetOptionalValues(ByVal list As SPList, ByVal field As SPField) As String
        On Error GoTo ErrHandler
        Dim strChoice As String
        GetOptionalValues = ""
        If field.Type = SPFieldType.Choice Or field.Type = SPFieldType.MultiChoice Then
            For Each strChoice In CType(field, SPFieldMultiChoice).Choices
                If GetOptionalValues <> "" Then GetOptionalValues = GetOptionalValues & ", "
                GetOptionalValues = GetOptionalValues & strChoice
            Next
        End If
        Exit Function
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, list.Title & " - " & field.Title)
        Resume Next
    End Function

    ''' <summary>
    ''' Adds the number of files in the folder and all its subfolders to IntCount.
    ''' </summary>
    Private Sub GetFilesCount(ByVal Folder As SPFolder, ByRef IntCount As Integer)
        On Error GoTo ErrHandler
        Dim ChildFolder As SPFolder
        IntCount = IntCount + Folder.Files.Count
        For Each ChildFolder In Folder.SubFolders
            GetFilesCount(ChildFolder, IntCount)
        Next
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Folder.Url)
        Resume Next
    End Sub
#End Region

#Region "Deleted Items"
    ''' <summary>
    ''' Reads LogFileDirectory from the site's IIS metabase node. Returns "" on any failure after
    ''' logging it.
    ''' </summary>
    Private Function GetIISLogPath(ByVal iVirtualServerInstanceId As Long) As String
        Dim objIIS As Object
        Dim strPath As String

        Try
1:          objIIS = GetObject("IIS://" & "LocalHost" & "/W3SVC/" & iVirtualServerInstanceId)
2:          strPath = objIIS.Get("LogFileDirectory")
        Catch ex As Exception
            MObj_Global.Log_Error(ex.Message)
            objIIS = Nothing
            Return ""
        End Try

        objIIS = Nothing
        Return strPath
    End Function

    ''' <summary>
    ''' A deleted document is moved into the SHADOW folder of its library, so a request for
    ''' ".../SHADOW/name(n).ext" records its deletion. Each such request in scope (the connected
    ''' list's root folder, the web, its sub webs or the virtual server, by type) within the last
    ''' MI_ListItems days adds one row to tblList_Deleted_Items, once per document URL and file.
    ''' </summary>
    Private Sub ProcessFile(ByVal MObj_VirtualServer As SPVirtualServer, ByVal AStrLogFile As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo Errhandler
        Dim strStem As String
        Dim strDocUrl As String
        Dim strScope As String
        Dim datDeleted As Date

        ' Server-relative path the document must lie under, e.g. "/sites/a/Shared Documents/";
        ' the whole virtual server for type 4.
        strScope = "/"
        If Not MB_AllSitesInVirtualServer Then strScope = New Uri(M_Web.Url).AbsolutePath.TrimEnd("/") & "/"
        If MB_IsConnectedListOnly Then strScope = strScope & M_RootFolderName & "/"

1:      LogFileName = Mid(AStrLogFile, InStrRev(AStrLogFile, "\") + 1)
2:      objIISLog.OpenLogFile(AStrLogFile, IISLog.IOMode.ForReading, "W3SVC", iVirtualServerInstanceId, "W3C Extended Log File Format")
3:      objIISLog.ReadLogRecord()
4:      While (objIISLog.AtEndOfLog = False) And (BlnProcess)
            If processCancelRequest Then Exit While
5:          strStem = System.Web.HttpUtility.UrlDecode(DBNVL(objIISLog.URIStem, True).ToString)
6:          If InStr(strStem, "/" & C_Shadow_Folder & "/", CompareMethod.Text) > 0 Then
7:              strDocUrl = ShadowToDocUrl(strStem)
                datDeleted = objIISLog.DateTime.ToLocalTime
8:              If strDocUrl.ToLower.StartsWith(strScope.ToLower) And DateDiff(DateInterval.Day, datDeleted, Now) < MI_ListItems _
                        AndAlso Not objDict.Exists(strDocUrl) AndAlso InWebScope(strDocUrl) Then
9:                  objDict.Add(strDocUrl, LogFileName)
                    MObj_Rs.AddNew()
                    MObj_Rs.Fields("SiteName").Value = MStr_Url
                    MObj_Rs.Fields("ListName").Value = MStr_ListName
                    MObj_Rs.Fields("Deleted Date").Value = datDeleted
                    MObj_Rs.Fields("Item URL").Value = New Uri(M_Web.Url).GetLeftPart(UriPartial.Authority) & strDocUrl
                    MObj_Rs.Fields("Deleted By").Value = DBNVL(objIISLog.UserName, False)
10:                 MObj_Rs.Update()
                End If
            End If
11:         objIISLog.ReadLogRecord()
        End While
        objIISLog.CloseLogFiles(IISLog.IOMode.ForReading)
        Exit Sub
Errhandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AStrLogFile)
        Resume Next
    End Sub
    ''' <summary>
    ''' Whether the web holding a server-relative document URL is in the report's scope: type 2
    ''' the connected web itself, type 3 it or a web below it in its site collection; the
    ''' connected list (1) and the whole virtual server (4) need no look-up.
    ''' </summary>
    Private Function InWebScope(ByVal AStrDocUrl As String) As Boolean
        Dim objSite As SPSite
        Dim strWebUrl As String
        If Not (MB_IsListInConnectedSite Or MB_IsListInConnectedSiteAndSubSite) Then Return True
        objSite = New SPSite(New Uri(New Uri(M_Web.Url), AStrDocUrl).ToString)
        strWebUrl = objSite.OpenWeb().Url.TrimEnd("/")
        If MB_IsListInConnectedSite Then Return String.Equals(strWebUrl, M_Web.Url.TrimEnd("/"), StringComparison.OrdinalIgnoreCase)
        Return String.Equals(objSite.Url.TrimEnd("/"), M_Web.Site.Url.TrimEnd("/"), StringComparison.OrdinalIgnoreCase) _
            AndAlso (strWebUrl & "/").ToLower.StartsWith(M_Web.Url.TrimEnd("/").ToLower & "/")
    End Function
#End Region

End Class
