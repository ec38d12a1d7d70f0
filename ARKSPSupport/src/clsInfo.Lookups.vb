' Shared lookup helpers for the partial clsInfo class that answer questions about SharePoint
' sites, lists, portals and report settings. Report tab fields and report keys are read from a
' database through the connection and query helpers on clsGlobal, while list, library, template
' and profile lookups open an SPSite/SPWeb from a URL, walk its collections, then close and
' dispose the web before returning. Portal lookups go from a URL through the virtual server and
' portal topology to a PortalContext, which LoadUserProfileFields uses to build the shared
' MUserProfileFields string. Most failures are logged through Log_Error and turned into an empty,
' False or Nothing result.
Imports JalreNo.clsGlobal
Imports System.Data.OleDb
Imports System.Web.HttpApplicationState
Imports Microsoft.SharePoint
Imports System.Xml
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports System.IO
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.Portal.UserProfiles

Partial Public Class clsInfo

#Region "Variables"
#End Region

    ''' <summary>
    ''' Returns the TabFields values of every TblReportTabs row for the report and tab, joined with
    ''' ";". For example, rows "Title" and "Url" give "Title;Url;", and the trailing separator is
    ''' cut to leave "Title;Url". No rows, no connection or a failed query give "".
    ''' </summary>
    Private Shared Function GetCustomFields(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_ReportName As String, ByVal AStr_TabName As String, ByVal AStr_GlobalDbPath As String)
        On Error GoTo ErrProc

        Dim ObjCn As Object
        Dim objRs As Object
        Dim LStr_RetValue As String = ""

        ' When GB_IsWss is not True the tab titles are looked up under their site-only names, so
        ' "List Users" becomes "List Users (Site only)" and "Users" becomes "Users (Site only)".
        ' Other tab names are left as they are.
        If Not GB_IsWss = True Then
            Select Case AStr_TabName
                Case "Users"
                    AStr_TabName = "Users (Site only)"
                Case "Cross-site Groups", "List Users", "Web Pages"
                    AStr_TabName = AStr_TabName & " (Site only)"
            End Select
        End If

        ObjCn = AObj_Global.OpenConnection(AStr_GlobalDbPath)
        If ObjCn Is Nothing Then Return ""

        objRs = AObj_Global.OpenQuery("Select TabFields from TblReportTabs Where ReportName=" & AObj_Global.Quotes(AStr_ReportName) & "and TabTitle=" & AObj_Global.Quotes(AStr_TabName), ObjCn)
        If objRs Is Nothing Then
            ObjCn.close()
            ObjCn = Nothing
            Return ""
        End If

        If objRs.Eof = False Then
            Do While objRs.eof = False
                LStr_RetValue = LStr_RetValue & objRs("TabFields").Value & ";"
                objRs.MoveNext()
            Loop
            LStr_RetValue = Mid$(LStr_RetValue, 1, Len(LStr_RetValue) - 1)
        End If
        objRs.Close()
        objRs = Nothing
        ObjCn.close()
        ObjCn = Nothing
        Return LStr_RetValue
' Logs the error and closes whichever of the recordset and connection were opened, so that a
' failure part way through does not leave the database connection open.
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        If Not objRs Is Nothing Then objRs.Close()
        If Not ObjCn Is Nothing Then ObjCn.close()
        Return ""
    End Function

    'Removed MilliSeconds...for match result list
    Public Shared Function StripMilliSeconds(ByVal ADate As Date) As DateTime
        ' Subtracts the millisecond component, so 10:15:30.678 becomes 10:15:30.000. Values then
        ' compare equal to the same time stored to whole seconds.
        Return ADate.AddMilliseconds(-1 * ADate.Millisecond)
    End Function

    'Get the list template threm from list type
    Public Shared Function GetListTemplate(ByVal strURL As String, ByVal strListType As String) As String
        ' The web is closed and disposed below after the scan. If no template has the given
        ' display name, the unassigned string comes back as Nothing.
        Dim _WebApp As SPWeb = New SPSite(strURL).OpenWeb

        Dim vLists As SPListTemplateCollection = _WebApp.ListTemplates

        Dim oList As SPListTemplate
        Dim LStr_RetValue As String
        For Each oList In vLists
            If oList.Name = strListType Then
                LStr_RetValue = oList.Type.ToString
                Exit For
            End If
        Next oList

        _WebApp.Close()
        _WebApp.Dispose()
        _WebApp = Nothing
        GC.Collect()
        Return LStr_RetValue
    End Function

    'Get the connection context
    Friend Shared Function GetCntxt(ByRef AObj_Global As JalreNo.clsGlobal, ByVal AStr_Url As String)
        ' Returns the PortalContext of the portal whose virtual server serves the URL, or Nothing
        ' when no portal matches or an error is raised. The error is logged with the URL.
        On Error GoTo ErrProc

        '1.Get PortalSite
        '2.Get PortalContext
        '3.Get virtual server
        Dim LUri_Url As New System.Uri(AStr_Url)

        Dim spAdmin As New Microsoft.SharePoint.Administration.SPGlobalAdmin()
        Dim vs As Microsoft.SharePoint.Administration.SPVirtualServer = spAdmin.OpenVirtualServer(LUri_Url)

        'Determine the portalsite
        Dim LObj_PortalTopologyManager As New Microsoft.SharePoint.Portal.Topology.TopologyManager()

        Dim LObj_PortalSite As Microsoft.SharePoint.Portal.Topology.PortalSite
        Dim LObj_LocalSite As Microsoft.SharePoint.Portal.Topology.PortalSite
        For Each LObj_PortalSite In LObj_PortalTopologyManager.PortalSites
            If LObj_PortalSite.VirtualServer.ID.Equals(vs.VirtualServerId) Then
                LObj_LocalSite = LObj_PortalSite
                Exit For
            ElseIf LObj_PortalSite.ID.Equals(vs.VirtualServerId) Then
                LObj_LocalSite = LObj_PortalSite
                Exit For
            End If
        Next

        LObj_PortalTopologyManager = Nothing
        spAdmin = Nothing
        vs = Nothing

        If LObj_LocalSite Is Nothing Then
            Return Nothing
        End If

        Return Microsoft.SharePoint.Portal.PortalApplication.GetContext(LObj_PortalSite.ID)
ErrProc:
        With AObj_Global
            .Log_Error(Name, "1." & System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_Url)
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' ID is a zero-based index into the child nodes of the first TimeZones element of
    ''' timezone.xml, and the Name attribute of that child is returned. There is no error handler,
    ''' so a missing file or an index with no node raises to the caller.
    ''' </summary>
    Friend Shared Function GetTimeZone(ByRef AObj_Global As JalreNo.clsGlobal, ByVal ID As Int16) As String
        Dim xmlDom As New XmlDataDocument()
        ' With XmlResolver set to Nothing, the load does not fetch any external resources that the
        ' XML refers to.
        xmlDom.XmlResolver = Nothing
        Dim localPath As String = GetInstallPath(AObj_Global)
        ' GetInstallPath returns only a drive such as "C:", so the fixed folder path is appended
        ' to it.
        xmlDom.Load(localPath & "\Program Files\Common Files\Microsoft Shared\web server extensions\60\CONFIG\timezone.xml")
        Dim oNodes As XmlNodeList = xmlDom.DocumentElement.GetElementsByTagName("TimeZones")
        Dim oNode As XmlNode = oNodes(0)
        Dim nChildNode As XmlNode = oNode.ChildNodes(ID)
        Dim sName As String = nChildNode.Attributes("Name").Value
        Return sName
    End Function

    ''' <summary>
    ''' Reads the Path property of the _vti_adm virtual directory on the IIS site of the SharePoint
    ''' admin port through the IIS provider. Only the first two characters are kept, so "C:\Program
    ''' Files\..." gives "C:".
    ''' </summary>
    Friend Shared Function GetInstallPath(ByRef AObj_Global As JalreNo.clsGlobal) As String
        On Error GoTo ErrProc
        Dim spadmin As New Microsoft.SharePoint.Administration.SPGlobalAdmin
        Dim DirObject As Object
        Dim StrPath As String
        DirObject = GetObject("IIS://" & System.Environment.MachineName & "/w3svc/" & spadmin.AdminPortIISInstanceId.ToString & "/ROOT/_vti_adm")
        StrPath = DirObject.Get("Path")
        StrPath = StrPath.Substring(0, 2)

        Return StrPath
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Reading Items forces the list items to load. Any exception is logged, an SPException with
    ''' its error code and the list location, and the function returns False. True means the load
    ''' succeeded.
    ''' </summary>
    Friend Shared Function CanRetriveProperies(ByRef AObj_Global As JalreNo.clsGlobal, ByVal AObj_List As SPList) As Boolean
        Dim speException As SPException
        Dim nItems As SPListItemCollection
        Try
            nItems = AObj_List.Items
        Catch sException As SPException
            speException = sException
            AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, speException.ErrorCode.ToString, AObj_List.ParentWeb.Url & "\" & AObj_List.Title)
            GC.Collect()
            Return False
        Catch ex As Exception
            AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, ex.Message)
            GC.Collect()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Counts only the fields that IsProperField accepts. A list with no fields returns 0 without
    ''' the scan, and on error the message is logged and execution resumes at the next statement.
    ''' </summary>
    Friend Shared Function GetColCount(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AObj_List As SPList) As Integer
        On Error GoTo ErrProc
        GetColCount = 0
        GetColCount = AObj_List.Fields.Count
        If Not GetColCount = 0 Then
            GetColCount = 0
            Dim objct As SPField
            Dim objcnCol As SPFieldCollection
            objcnCol = AObj_List.Fields
            For Each objct In objcnCol
                If IsProperField(AObj_Global, objct) Then
                    GetColCount = GetColCount + 1
                End If
            Next
            objcnCol = Nothing
        End If
        GC.Collect()
        Exit Function
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObj_List.ParentWeb.Url & "/" & AObj_List.Title)
        Resume Next
    End Function


    ''' <summary>
    ''' Returns SrcReportKey from tblReportHdr for the named report. When the report has no row, the
    ''' key comes from GetReportKey instead, and a failed connection or query gives "".
    ''' </summary>
    Public Shared Function GetReportType(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStrReportName As String, ByVal AStr_Path As String) As String
        Dim ObjCn As Object
        Dim objRs As Object

        ObjCn = AObj_Global.OpenConnection(AStr_Path)
        If ObjCn Is Nothing Then Return ""


        objRs = AObj_Global.OpenQuery("Select SrcReportKey from tblReportHdr where ReportName =" & AObj_Global.Quotes(AStrReportName), ObjCn)
        If objRs Is Nothing Then
            ObjCn.Close()
            ObjCn = Nothing
            Return ""
        End If
        Dim LStr_RetValue As String
        If (objRs.Eof = False) Then
            LStr_RetValue = objRs("SrcReportKey").value.ToString
        Else
            LStr_RetValue = clsInfo.GetReportKey(AStrReportName)
        End If
        objRs.close()
        objRs = Nothing

        ObjCn.Close()
        ObjCn = Nothing

        Return LStr_RetValue
    End Function

    ''' <summary>
    ''' Returns the root folder URL of the first list, in collection order, whose root folder URL is
    ''' a case-insensitive prefix of DocURL. For example, "Shared Documents/Sub/a.doc" gives "Shared
    ''' Documents". When nothing matches, the result is Nothing.
    ''' </summary>
    Public Shared Function GetRootFolderName(ByVal ItemURL As String, ByVal DocURL As String) As String
        Dim sWeb As SPWeb = New SPSite(ItemURL).OpenWeb
        ' IncludeRootFolder is set before the lists are read so that RootFolder is available on
        ' each list in the loop.
        sWeb.Lists.IncludeRootFolder = True
        Dim colDesLists As SPListCollection = sWeb.Lists
        Dim sList As SPList
        ' retrieve lists from site collection
        For Each sList In colDesLists
            If DocURL.ToLower.StartsWith(sList.RootFolder.Url.ToLower) Then
                GetRootFolderName = sList.RootFolder.Url
                Exit For
            End If
        Next
        sWeb.Close()
        sWeb.Dispose()
        sWeb = Nothing
        GC.Collect()
    End Function

    ''' <summary>
    ''' Builds MUserProfileFields from the user profile properties of every portal found on the
    ''' farm's virtual servers. The value begins with "Portal URL|Portal Name|" and is followed by
    ''' the distinct property names separated by "|".
    ''' </summary>
    Public Shared Sub LoadUserProfileFields(ByVal AObj_Global As JalreNo.clsGlobal)
        On Error GoTo ErrProc

        Dim spAdmin As New Microsoft.SharePoint.Administration.SPGlobalAdmin()
        Dim spVS As Microsoft.SharePoint.Administration.SPVirtualServerCollection = spAdmin.VirtualServers
        Dim spWeb As SPWeb
        Dim LStr_Url As String
        Dim LStr_Name As String
        Dim LBool_No As Boolean
        Dim LInt_Inc As Integer

        LBool_No = False
        Dim strUserProps As String = "" 'return variable
        For LInt_Inc = 0 To spVS.Count - 1
            ' A virtual server is only used when it is Ready, which also rules out Error, and when
            ' IsVirtualServerInConfigDb accepts it.
            If Not spVS(LInt_Inc).State = Microsoft.SharePoint.Administration.SPVirtualServerState.Error And spVS(LInt_Inc).State = Microsoft.SharePoint.Administration.SPVirtualServerState.Ready Then
                If IsVirtualServerInConfigDb(AObj_Global, spVS(LInt_Inc)) Then
                    LStr_Url = spVS(LInt_Inc).Url.ToString
                    LStr_Name = spVS(LInt_Inc).Description

                    spWeb = New SPSite(LStr_Url).OpenWeb
                    ' Only webs whose top-level template is "SPS" are treated as portals.
                    ' MObj_Context is overwritten for each one, so it ends up holding the context
                    ' of the last portal processed.
                    If spWeb.WebTemplate.ToUpper = "SPS" Then
                        MObj_Context = GetCntxt(AObj_Global, spVS(LInt_Inc).Url.ToString)
                        Dim spCntxt As Microsoft.SharePoint.Portal.PortalContext
                        spCntxt = GetCntxt(AObj_Global, LStr_Url)

                        ' When no context is found the whole sub exits, leaving MUserProfileFields
                        ' as it was before and skipping any remaining virtual servers.
                        If IsNothing(spCntxt) Then
                            spWeb.Close()
                            spWeb.Dispose()
                            spWeb.Site.Dispose()
                            Exit Sub
                        End If

                        Dim spMngr As Microsoft.SharePoint.Portal.UserProfiles.UserProfileManager
                        Dim spProp As Microsoft.SharePoint.Portal.UserProfiles.Property
                        Dim spPropCol As Microsoft.SharePoint.Portal.UserProfiles.PropertyCollection

                        'Create user profile property from context
                        spMngr = New Microsoft.SharePoint.Portal.UserProfiles.UserProfileManager(spCntxt)

                        Dim props As Microsoft.SharePoint.Portal.UserProfiles.PropertyCollection = spMngr.Properties()

                        'Walk through all fields and add the field names to the return string
                        spPropCol = spMngr.Properties
                        For Each spProp In spPropCol
                            Select Case spProp.Name
                                ' The identity properties UserProfile_GUID, SID and ADGuid are
                                ' left out of the field list.
                                Case "UserProfile_GUID", "SID", "ADGuid"
                                Case Else
                                    ' Names already in the list are skipped, comparing whole names
                                    ' in lower case, so a property shared by several portals is
                                    ' listed once.
                                    If InStr("|" & LCase$(strUserProps) & "|", "|" & LCase$(spProp.Name) & "|") = 0 Then
                                        strUserProps = strUserProps & IIf(strUserProps = "", spProp.Name, "|" & spProp.Name)
                                    End If
                            End Select
                        Next
                        spMngr = Nothing
                        spPropCol = Nothing
                        spProp = Nothing
                        props = Nothing
                    End If
                    spWeb.Close()
                    spWeb.Dispose()
                    spWeb = Nothing
                    GC.Collect()
                End If
            End If
        Next
        ' With two portals exposing AccountName and FirstName, and AccountName and Manager, the
        ' value is "Portal URL|Portal Name|AccountName|FirstName|Manager". With no properties at
        ' all it ends in "|".
        MUserProfileFields = "Portal URL|Portal Name|" & strUserProps
        Exit Sub
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
    End Sub
    ''' <summary>
    ''' Appends " OR [SiteName] = &lt;quoted url&gt;" for this area's web and then recurses into
    ''' each qualifying subarea, so strQuery is passed ByRef and grows across the whole tree.
    ''' Because each addition begins with OR, the caller's string must already hold a first
    ''' condition.
    ''' </summary>
    Public Shared Function EnumerateAreasForQuery(ByVal AObjGlobal As JalreNo.clsGlobal, ByVal Area As Microsoft.SharePoint.Portal.SiteData.Area, ByRef strQuery As String) As String
        Dim sWeb As SPWeb
        sWeb = New SPSite(Area.Web.Url).OpenWeb
        strQuery = strQuery & " OR [SiteName] =" & AObjGlobal.Quotes(sWeb.Url)
        sWeb.Close()
        sWeb.Dispose()
        sWeb.Site.Dispose()
        sWeb = Nothing
        Dim subarea As Microsoft.SharePoint.Portal.SiteData.Area
        For Each subarea In Area.Areas
            ' A subarea is visited when it is neither a keyword item nor a system area, or when
            ' its web uses the "SPS" template.
            If (Not subarea.IsKeywordItem And Not subarea.System) Or subarea.Web.WebTemplate.ToUpper = "SPS" Then
                EnumerateAreasForQuery(AObjGlobal, subarea, strQuery)
            End If
        Next subarea
        Return strQuery
    End Function

    ''' <summary>
    ''' Looking up a name that is not in Lists.Item raises an error, which jumps to ErrProc. There
    ''' the error is logged, the web is disposed, and the function's default False is returned, so
    ''' False covers both a missing list and any other failure.
    ''' </summary>
    Public Shared Function CheckForList(ByVal AObjGlobal As JalreNo.clsGlobal, ByVal AStrUrl As String, ByVal AStrListName As String) As Boolean
        On Error GoTo ErrProc
        Dim LObj_Web As SPWeb = New SPSite(AStrUrl).OpenWeb
        Dim LObj_SPList As SPList
        LObj_SPList = LObj_Web.Lists.Item(AStrListName)
        CheckForList = Not LObj_SPList Is Nothing
        LObj_SPList = Nothing
        LObj_Web.Close()
        LObj_Web.Dispose()
        LObj_Web = Nothing
        GC.Collect()
        Exit Function
ErrProc:
        AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrUrl)
        If Not LObj_Web Is Nothing Then
            LObj_Web.Close()
            LObj_Web.Dispose()
            LObj_Web.Site.Dispose()
        End If
    End Function
    Public Shared Function CheckForLibrary(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_Url As String) As Boolean
        Dim LStr_WebUrl As String = Mid$(AStr_Url, 1, InStrRev(AStr_Url, "/") - 1)
        If LCase(LStr_WebUrl & "/").EndsWith("/lists/") Then
            LStr_WebUrl = Mid$(LStr_WebUrl, 1, InStrRev(LStr_WebUrl, "/") - 1)
        End If
        Dim LStr_LibName As String = Mid$(AStr_Url, InStrRev(AStr_Url, "/") + 1)

        Dim LObj_WebApp As SPWeb = New SPSite(LStr_WebUrl).OpenWeb
        Dim LObj_List As SPList = GetListByInternalName(AObj_Global, LObj_WebApp, LStr_LibName)
        ' The list is found by root folder name rather than title, and the result is False when no
        ' list has that folder.
        If LObj_List Is Nothing Then CheckForLibrary = False Else CheckForLibrary = IsLibrary(LObj_List)
        LObj_WebApp.Close()
        LObj_WebApp.Dispose()
        LObj_WebApp.Site.Dispose()
        LObj_WebApp = Nothing
        GC.Collect()
    End Function

    Public Shared Function GetListType(ByVal AStr_Url As String, ByVal AStr_ListName As String) As String
        Dim LObj_WebApp As SPWeb = New SPSite(AStr_Url).OpenWeb
        Dim LObj_List As SPList = LObj_WebApp.Lists.Item(AStr_ListName)
        ' Returns the name of the list's BaseTemplate value, such as "DocumentLibrary". A list
        ' name not in the web raises to the caller, since there is no handler.
        Dim templateid As String = LObj_List.BaseTemplate.ToString()
        LObj_List = Nothing
        LObj_WebApp.Close()
        LObj_WebApp.Dispose()
        LObj_WebApp = Nothing
        GC.Collect()
        Return templateid
    End Function

    ''' <summary>
    ''' Returns the first list whose root folder name equals AStr_ListName ignoring case, or
    ''' Nothing. The caller keeps ownership of AObj_Web and must dispose it, and on error the
    ''' message is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetListByInternalName(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AObj_Web As SPWeb, ByVal AStr_ListName As String) As SPList
        On Error GoTo ErrProc
        Dim sList As SPList
        Dim colDesLists As SPListCollection = AObj_Web.Lists
        colDesLists.IncludeRootFolder = True
        ' retrieve lists from site collection

        For Each sList In colDesLists
            If String.Compare(sList.RootFolder.Name, AStr_ListName, True) = 0 Then
                colDesLists = Nothing
                Return sList
            End If
        Next
        colDesLists = Nothing
        Return Nothing
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AObj_Web.Url & "/" & AStr_ListName)
    End Function

    ''' <summary>
    ''' Matches the given name against each list's root folder name, ignoring case, and returns that
    ''' list's Title. When no list matches or an error is raised, "" is returned.
    ''' </summary>
    Public Shared Function GetListInternalName(ByVal AObjGlobal As JalreNo.clsGlobal, ByVal AStrLibDisplayName As String, ByVal AStrURL As String) As String
        On Error GoTo ErrProc
        Dim sList As SPList
        Dim colDesLists As SPListCollection
        Dim sWeb As SPWeb
        Dim sRetVal As String = ""
        sWeb = New SPSite(AStrURL).OpenWeb
        colDesLists = sWeb.Lists
        colDesLists.IncludeRootFolder = True
        ' retrieve lists from site collection
        For Each sList In colDesLists
            If String.Compare(sList.RootFolder.Name, AStrLibDisplayName, True) = 0 Then
                sRetVal = sList.Title
                Exit For
            End If
        Next
        colDesLists = Nothing
        sWeb.Close()
        sWeb.Dispose()
        sWeb.Site.Dispose()
        sWeb = Nothing
        GC.Collect()
        Return sRetVal
ErrProc:
        AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        Return ""
    End Function

    ''' <summary>
    ''' Derives the library's folder name from DefaultViewUrl. For example, "/site/Shared
    ''' Documents/Forms/AllItems.aspx" loses the page to give ".../Shared Documents/Forms", the
    ''' "Forms" segment is dropped, and the last segment "Shared Documents" remains. A list view
    ''' such as "/site/Lists/Tasks/AllItems.aspx" gives "Tasks".
    ''' </summary>
    Public Shared Function GetLibInternalName(ByVal AObj_Global As JalreNo.clsGlobal, ByVal ASPList As SPList) As String
        On Error GoTo ErrProc
        Dim LStr_LibName As String
        With ASPList
            ' An empty DefaultViewUrl skips the parsing, and the unassigned name is returned as
            ' Nothing.
            If Not .DefaultViewUrl = "" Then
                LStr_LibName = .DefaultViewUrl
                LStr_LibName = Mid$(LStr_LibName, 1, InStrRev(LStr_LibName, "/") - 1)
                If (LStr_LibName & "/").EndsWith("/Forms/") Then
                    LStr_LibName = Mid$(LStr_LibName, 1, InStrRev(LStr_LibName, "/") - 1)
                End If
                LStr_LibName = Mid$(LStr_LibName, InStrRev(LStr_LibName, "/") + 1)
            End If
        End With
        GC.Collect()
        Return LStr_LibName
ErrProc:
        AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, ASPList.Title & " [" & ASPList.ParentWeb.Url & " ]")
        Return ""
    End Function

End Class
