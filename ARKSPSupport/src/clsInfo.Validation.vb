Imports Microsoft.SharePoint
Imports System.IO
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SiteData
Imports Microsoft.SharePoint.Portal.Singlesignon
Imports JalreNo.clsGlobal
Imports Microsoft.Win32
Imports ARKSPParser.clsDBParserBase

Partial Public Class clsInfo


    ''' <summary>
    ''' Returns "" only when the opened web's URL equals the requested one, ignoring case; otherwise
    ''' it returns a non-empty message, so callers treat any non-empty result as invalid.
    ''' </summary>
    Public Shared Function IsValidUrl(ByVal AObjGlobal As JalreNo.clsGlobal, ByVal AStrUrl As String) As String
        'Handles normalization of url
        Dim _SPWeb As SPWeb = Nothing
        Dim _SpSite As SPSite = Nothing
        If AStrUrl.EndsWith("/") Then AStrUrl = Mid(AStrUrl, 1, Len(AStrUrl) - 1)
        Try
1:          _SpSite = New SPSite(AStrUrl)
            _SPWeb = _SpSite.OpenWeb
3:          If LCase(_SPWeb.Url) = LCase(AStrUrl) Then
                Return ""
            Else
                AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, "Custom - The specified url '" & AStrUrl & "' does not exist.", AStrUrl)
                Return "..."
            End If
        Catch oSPE As SPException
            AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, oSPE.ErrorCode, oSPE.Message, AStrUrl)
            Return oSPE.Message
        Catch ex As Exception
            AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrUrl)
            Return ex.Message
        Finally
            If Not _SPWeb Is Nothing Then _SPWeb.Dispose()
            If Not _SpSite Is Nothing Then _SpSite.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns False on any error, without logging, so an unreachable URL reads as "not an area"
    ''' rather than failing.
    ''' </summary>
    Public Shared Function IsArea(ByRef AObj_Global As JalreNo.clsGlobal, ByVal Url As String) As Boolean
        On Error GoTo ErrLabel
1:
        Dim Str_Url As String = Url
        Dim Arr_Url As Object
        Dim Str_Context As String
        Dim Byt_TMID As System.Guid
        Dim objTopMngr As TopologyManager
        Dim _Area As Area
        Dim _SpSite As SPSite = Nothing
        Dim WebObj As SPWeb = Nothing
        Arr_Url = Str_Url.Split("/")
2:      If UBound(Arr_Url) = 2 Then Return False
3:      If Ubound(Arr_Url) = 3 And Trim(Arr_Url(3)) = "" Then Return False
4:
5:      Str_Context = Arr_Url(0).ToString & "//" & Arr_Url(2).ToString

6:      _SpSite = New SPSite(Url)
        ' A web using the "SPS" template counts as an area without asking the area manager.
        WebObj = _SpSite.OpenWeb
7:      If WebObj.WebTemplate = "SPS" Then WebObj.Dispose() : _SpSite.Dispose() : Return True
8:      GetCntxt(AObj_Global, Str_Context)
9:      objTopMngr = New TopologyManager
10:     Byt_TMID = WebObj.ID
        _Area = Nothing
11:     _Area = AreaManager.GetArea(GetCntxt(AObj_Global, Str_Context), Byt_TMID)
        WebObj.Dispose()
        _SpSite.Dispose()
12:     Return True
' Reaching the end of the area lookup without an error is what makes a web an area; a failed
' lookup lands here.
ErrLabel:
        If Not WebObj Is Nothing Then WebObj.Dispose()
        If Not _SpSite Is Nothing Then _SpSite.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' If the single sign-on configuration cannot be read, it is reported as not configured.
    ''' </summary>
    Public Shared Function IsSingleSignOnConfigured() As Boolean
        On Error GoTo L_Err

        Return Configuration.IsSSOConfigured

L_Err:
        Return False
    End Function
    ''' <summary>
    ''' These area helpers return False both when the flag is unset and when reading it raises.
    ''' </summary>
    Friend Shared Function IsKeyWordItem(ByVal A_Ara As Area) As Boolean
        On Error GoTo L_Err

        If A_Ara.IsKeywordItem Then
            Return True
        End If

L_Err:
        Return False
    End Function

    Friend Shared Function ISSpsWebTemplate(ByVal A_Ara As Area) As Boolean
        On Error GoTo L_Err

        If A_Ara.Web.WebTemplate = "SPS" Then
            Return True
        End If
L_Err:
        Return False
    End Function

    Friend Shared Function IsSystemArea(ByVal A_Ara As Area) As Boolean
        On Error GoTo L_Err

        If A_Ara.System Then
            Return True
        End If

L_Err:
        Return False
    End Function

    ''' <summary>
    ''' The URL gets a trailing slash so it can equal a virtual server URL, ignoring case. A
    ''' matching server counts only in the Ready state. Errors are logged and give False.
    ''' </summary>
    Public Shared Function IsURLVirtualServer(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_URL As String) As Boolean
        On Error GoTo Errlabel
        Dim AObj_GAdmin As New Microsoft.SharePoint.Administration.SPGlobalAdmin
        Dim AObj_VServCol As Microsoft.SharePoint.Administration.SPVirtualServerCollection
        Dim AObj_VS As Microsoft.SharePoint.Administration.SPVirtualServer

        AStr_URL = IIf(AStr_URL.EndsWith("/"), AStr_URL, AStr_URL & "/")

1:      AObj_VServCol = AObj_GAdmin.VirtualServers
2:      For Each AObj_VS In AObj_VServCol
3:          If LCase(AObj_VS.Url.ToString) = LCase(AStr_URL) Then
4:              If (AObj_VS.State = Administration.SPVirtualServerState.Ready) Then
5:                  Return True
7:              End If
8:          End If
        Next
9:      Return False
Errlabel:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_URL)
        Return False

    End Function

    Public Shared Function IsValidWeb(ByRef AObj_Global As JalreNo.clsGlobal, ByVal a_web As SPWeb, ByRef AStr_InvalidWebs As String) As Boolean
        On Error GoTo Errlabel
1:
        If a_web.WebTemplate = "" OrElse a_web.Configuration = -1 Then
            'WSS Site cannot be enumerated
            'below the condition will also fail on valid WSS site-collections
            '2003 Blank  Template/65500
            '2007 Blank Template/ 0
            '2007 V2V-redirect/ -1

2:          If InStr(AStr_InvalidWebs, a_web.Url) <= 0 Then AStr_InvalidWebs &= a_web.Url & ","
            Return False
        End If
        Return True

Errlabel:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url)
        If InStr(AStr_InvalidWebs, a_web.Url) <= 0 Then AStr_InvalidWebs &= a_web.Url & ","
        Return False
    End Function

    Structure FileTypeStructure

        Public lngTypeCount As Long

        Public strFileType As String

    End Structure

    ''' <summary>
    ''' Field members are resolved at run time, so a member missing on the passed object is logged
    ''' and gives False.
    ''' </summary>
    Friend Shared Function IsProperField(ByRef AObj_Global As JalreNo.clsGlobal, ByVal AObj_Field As Object) As Boolean
        On Error GoTo Errlabel
        Select Case AObj_Field.Type
            Case SPFieldType.Attachments, SPFieldType.Computed, SPFieldType.Counter, SPFieldType.Error, _
                SPFieldType.File, SPFieldType.GridChoice, SPFieldType.Guid, SPFieldType.Integer, _
                SPFieldType.Invalid, SPFieldType.ModStat, SPFieldType.Threading
                Return False
        End Select
        ' Calculated fields are accepted even when read-only; other types must be both writable
        ' and visible.
        If AObj_Field.Type = SPFieldType.Calculated Or (Not (AObj_Field.ReadOnlyField) And Not (AObj_Field.Hidden)) Then Return True
        Return False
Errlabel:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObj_Field.Title & " - " & AObj_Field.TypeAsString)
        Return False
    End Function

    ''' <summary>
    ''' No error handler here, so failures opening the site reach the caller. WSS-only mode never
    ''' reports a portal.
    ''' </summary>
    Public Shared Function IsPortal(ByVal AStrUrl As String) As Boolean
        Dim AObj_Web As SPWeb
        Dim AObj_SSite As SPSite
        AObj_SSite = New SPSite(AStrUrl)
        AObj_Web = AObj_SSite.OpenWeb()
        If GB_IsWss = False And AObj_Web.WebTemplate = "SPS" Then
            AObj_Web.Dispose()
            AObj_SSite.Dispose()
            AObj_Web = Nothing
            Return True
        End If
        AObj_Web.Dispose()
        AObj_SSite.Dispose()
        AObj_Web = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Catalog lists and template 212 are excluded first. The type-name checks also accept document
    ''' and picture library objects whose base template is not listed. A non-zero InStr position
    ''' counts as True in the Or chain.
    ''' </summary>
    Public Shared Function IsLibrary(ByVal AObj_List As SPList) As Boolean
        If AObj_List.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or AObj_List.BaseTemplate = SPListTemplateType.WebPartCatalog Or AObj_List.BaseTemplate = SPListTemplateType.WebTemplateCatalog Then Return False
        If AObj_List.BaseTemplate = 212 Then Return False
        'Document Library -- 101,Form Library-- 115 ,Picture library --109   
        Return (AObj_List.BaseTemplate = SPListTemplateType.DocumentLibrary Or AObj_List.BaseTemplate = SPListTemplateType.XMLForm _
        Or InStr(AObj_List.GetType.ToString, "SPDocumentLibrary") Or AObj_List.BaseTemplate = SPListTemplateType.PictureLibrary _
        Or InStr(AObj_List.GetType.ToString, "SPPictureLibrary"))
    End Function

    ''' <summary>
    ''' In WSS-only mode every web is valid. Otherwise reading the alert count is the test of
    ''' whether the web can be enumerated.
    ''' </summary>
    Public Shared Function IsValidSite(ByVal AObj_Global As JalreNo.clsGlobal, ByVal _SPWeb As SPWeb, ByRef AStr_InvalidWebs As String) As Boolean
        'Funciton return false if site is not a valid SharePoint site or does not have alerts enumerable. Function accepts the site without adding to invalid webs list
        On Error GoTo Errlabel
        Dim _Count As Integer
        If GB_IsWss Then Return True 'Sends True for the blank sites in WSS server
        If IsArea(AObj_Global, _SPWeb.Url) Then Return True
1:
2:      _Count = _SPWeb.Alerts.Count
        'Beyond this point all webs are valid
        GC.Collect()
        Return True
Errlabel:
        ' Erl 2 is the alert count read. Errors at other points return False without logging or
        ' adding to the invalid list.
        If Err.Erl = 2 Then
            'This will be concluded that web in invalid web
            AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, _SPWeb.Url)
            If InStr(AStr_InvalidWebs, _SPWeb.Url) <= 0 Then AStr_InvalidWebs &= _SPWeb.Url & ","
            Return False
        End If
    End Function

    ''' <summary>
    ''' The virtual server counts as working when its root web opens and its URL can be read; any
    ''' failure is logged and gives False.
    ''' </summary>
    Public Shared Function IsVirtualServerInConfigDb(ByRef AObj_Global As Object, ByVal AObj_Vserver As Microsoft.SharePoint.Administration.SPVirtualServer) As Boolean
        'this function checks wether virtual server object created for given Url is working by enumerating base server of virtual server
        On Error GoTo Errlabel
1:
        Dim Str_Url As String
        Dim AObj_Web As SPWeb = Nothing
        Dim AObj_Site As SPSite = Nothing
        AObj_Site = New SPSite(AObj_Vserver.Url.ToString)
        AObj_Web = AObj_Site.OpenWeb
2:      Str_Url = AObj_Web.Url
3:      AObj_Web.Dispose()
        AObj_Site.Dispose()
4:      AObj_Web = Nothing
5:      GC.Collect()
6:      Return True
Errlabel:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObj_Vserver.Url.ToString)
        If Not AObj_Web Is Nothing Then AObj_Web.Dispose()
        If Not AObj_Site Is Nothing Then AObj_Site.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' The site counts as present when its web opens; a failure is logged and the URL is added once
    ''' to the invalid list.
    ''' </summary>
    Public Shared Function IsWebSiteInConfigDB(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_URL As String, ByRef AStr_InvalidWebs As String) As Boolean
        On Error GoTo Errlabel
        Dim AObj_Web As SPWeb = Nothing
        Dim AObj_Site As SPSite = Nothing
        Dim Url As String
        AObj_Site = New SPSite(AStr_URL)
        AObj_Web = AObj_Site.OpenWeb
        Url = AObj_Web.Url
        AObj_Web.Close()
        AObj_Web.Dispose()
        AObj_Site.Dispose()
        AObj_Web = Nothing
        System.GC.Collect()
        Return True
Errlabel:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_URL)
        If InStr(AStr_InvalidWebs, AStr_URL) <= 0 Then AStr_InvalidWebs &= AStr_URL & ","
        If Not AObj_Web Is Nothing Then AObj_Web.Dispose()
        If Not AObj_Site Is Nothing Then AObj_Site.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' PublishOption must match "Don't Overwrite", "Overwrite" or "Create a new version" exactly;
    ''' any other value uploads nothing. The upload name is the part of srcFile\FileName after the
    ''' last backslash, e.g. "C:\r\a.htm" gives "a.htm".
    ''' </summary>
    Public Shared Sub UploadFile(ByVal AObjGlobal As JalreNo.clsGlobal, ByVal srcFile As String, ByVal FileName As String, ByVal siteURL As String, ByVal PublishOption As String)
        'Random Repository on varied sites 
        On Error GoTo ErrLabel
1:
        '1.Upload the file to the site 
        Dim objReadStream As System.IO.FileStream
        Dim bytFileContent() As Byte
        Dim lngLength As Long
        objReadStream = System.IO.File.OpenRead(srcFile + "\" + FileName)
2:      lngLength = objReadStream.Length
3:      ReDim bytFileContent(lngLength - 1)
4:      objReadStream.Read(bytFileContent, 0, lngLength)
5:      objReadStream.Close()
6:      Dim objSPWeb As SPWeb
        Dim objSPSite As SPSite
        Dim objSPFolder As SPFolder
        ' siteURL both opens the web and names the destination folder: a folder inside that site,
        ' or the site itself, whose root folder has an empty Url, so its files take no leading "/".
        objSPSite = New SPSite(siteURL)
        objSPWeb = objSPSite.OpenWeb
7:      objSPFolder = objSPWeb.GetFolder(siteURL)
        Dim strFolderUrl As String = IIf(objSPFolder.Url = "", "", objSPFolder.Url + "/")
8:      If objSPFolder.Exists = False Then
9:          AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, "Unable to find the destination Folder. Ensure the folder exists.", siteURL)
            objSPWeb.Dispose()
            objSPSite.Dispose()
10:         Exit Sub
11:     End If

12:     Select Case PublishOption
            ' An existing file is kept and reported. Overwrite deletes it before adding. A new
            ' version is added only when the file is not checked out.
            Case "Don't Overwrite"
14:             If objSPWeb.GetFile(strFolderUrl + FileName).Exists = False Then
15:                 objSPWeb.Files.Add(strFolderUrl + Mid(srcFile + "\" + FileName, InStrRev(srcFile + "\" + FileName, "\") + 1), bytFileContent, True)
16:             Else
17:                 AObjGlobal.Log_Error("File " & AObjGlobal.Quotes(FileName) & " already exists in " & AObjGlobal.Quotes(siteURL))
18:             End If
19:         Case "Overwrite"
20:             If objSPWeb.GetFile(strFolderUrl + FileName).Exists = True Then
21:                 objSPWeb.GetFolder(objSPFolder.Url).Files.Delete(FileName)
22:                 objSPWeb.Files.Add(strFolderUrl + Mid(srcFile + "\" + FileName, InStrRev(srcFile + "\" + FileName, "\") + 1), bytFileContent, True)
23:             Else
24:                 objSPWeb.Files.Add(strFolderUrl + Mid(srcFile + "\" + FileName, InStrRev(srcFile + "\" + FileName, "\") + 1), bytFileContent, True)
25:             End If
26:         Case "Create a new version"
27:             If objSPWeb.GetFile(strFolderUrl + FileName).Exists = True Then
28:                 If objSPWeb.GetFile(strFolderUrl + FileName).CheckOutStatus = SPFile.SPCheckOutStatus.None Then
29:                     objSPWeb.Files.Add(strFolderUrl + Mid(srcFile + "\" + FileName, InStrRev(srcFile + "\" + FileName, "\") + 1), bytFileContent, True)
30:                 Else
31:                     AObjGlobal.Log_Error("File " + AObjGlobal.Quotes(FileName) + " already exists in " + AObjGlobal.Quotes(siteURL) + " and is checked out. Please check-in the file and re-publish the report.")
32:                 End If
33:             Else
34:                 objSPWeb.Files.Add(strFolderUrl + Mid(srcFile + "\" + FileName, InStrRev(srcFile + "\" + FileName, "\") + 1), bytFileContent, True)
35:             End If
36:     End Select
        objSPWeb.Close()
        objSPSite.Dispose()
        objSPWeb = Nothing
        Exit Sub
ErrLabel:
        AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "Publish - " & siteURL)
        If Err.Erl <= 4 Then
            If Not objReadStream Is Nothing Then objReadStream.Close()
            Exit Sub
        End If
        ' Execution resumes after each logged failure past reading the source file, so later
        ' steps, including closing the web, still run.
        Resume Next
    End Sub

End Class
