' Builds the LIST report for a SharePoint web or a single list and writes rows into a database
' table chosen by the tab name. The constructor resolves the target web from a URL, and also the
' list when the type is 1. SetTabName must run before GetDetails, because the tab name picks both
' the table and the collection branch. GetDetails runs Collect_List_Information either through the
' status updater's ProcessStart event (interactive) or directly (scheduled). That method opens the
' database, records permission failures, dispatches on the tab name and finally disposes the web
' and its site, so an instance serves one collection run.
Imports ARKSPParser.clsDOM
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint

Partial Public Class List
    Inherits System.Object
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind ProcessStart and ProcessCancel; in
    ''' interactive mode, starting this updater is what triggers collection.
    ''' </summary>
    Private WithEvents processStatusUpdater As New SPProcessStatusUpdater(True)
    ''' <summary>
    ''' Status target passed to SetStatus in scheduled mode; it is reset to vbNullString at the end
    ''' of construction.
    ''' </summary>
    Public PObj_Status As Object
#Region "Class Variables"
    'Defines class name
    Private Const Name As String = "Support.clsList"

    'Defines Report Name
    Private Const MCStr_RepName As String = "LIST"

    'Holds the Application directory
    Private MStr_AppDir As String

    Private MStr_DBPath As String
    Private MObj_Global As JalreNo.clsGlobal
    Private MStr_TabName As String
    Private MI_ListItems As Integer
    ''' <summary>
    ''' True means a scheduled run: tables are not cleared, the updater is bypassed and progress
    ''' goes through SetStatus.
    ''' </summary>
    Private MBlnScheduleReportType As Boolean

    'Variables used to obtain details
    Private MObj_Cn As Object
    ''' <summary>
    ''' Opened over the report table with "Where 1=2", so it returns the table's columns and no
    ''' rows.
    ''' </summary>
    Private MObj_Rs As Object

    Private MB_IsArea As Boolean

    Private M_Web As SPWeb
    Private M_List As SPList
    Private M_RootFolderName As String
    Private MStr_WebPath As String
    Private MStr_ListName As String

    'TypeOFList
    '1 - only the connected list
    '2 - lists in the connected site
    '3 - lists in the connected site and its sub sites
    Private MI_Type As Integer
    ''' <summary>
    ''' Derived from the type in the constructor, so at most one flag is true; 4 sets the all-sites
    ''' flag, and values outside 1 to 4 leave all four false.
    ''' </summary>
    Private MB_IsConnectedListOnly As Boolean = False
    Private MB_IsListInConnectedSite As Boolean = False
    Private MB_IsListInConnectedSiteAndSubSite As Boolean = False
    Private MB_AllSitesInVirtualServer As Boolean = False

    'Holds the table Name used for retreiving details
    Private MStrListType As String
    Private MStr_Url As String
    Private MStr_TableName As String

    Private Const C_Shadow_Folder As String = "SHADOW"
    Private objIISLog As IISLog.LogScriptingClass
    Private objDict As Object
    Private BlnProcess As Boolean = True
    Private LogFileName As String
#End Region

#Region "Global Variables"

    ''' <summary>
    ''' Permission failures are appended as "url," so the text keeps a trailing comma.
    ''' </summary>
    Private GStr_Error As String
    Private GStr_PermError As String
    Private GStr_InvalidWebs As String

#End Region

#Region "Initialize Class"
    Private processCancelRequest As Boolean
    Friend Sub New(ByVal ABlnScheduleReportType As Boolean, _
                     ByRef AObj_Global As JalreNo.clsGlobal, _
                     ByVal AStr_DBPath As String, _
                     ByVal AStr_Path As String, _
                     ByVal ABln_IsArea As Boolean, _
                     ByVal AI_Type As Integer, ByVal AStrListType As String, _
                     ByVal intItems As Integer)
        'Setting Error Handler
        On Error GoTo ErrHandler

        MObj_Global = AObj_Global
        MStr_DBPath = AStr_DBPath
        MB_IsArea = ABln_IsArea
        MStr_Url = AStr_Path
        MB_IsConnectedListOnly = AI_Type = 1
        MB_IsListInConnectedSite = AI_Type = 2
        MB_IsListInConnectedSiteAndSubSite = AI_Type = 3
        MB_AllSitesInVirtualServer = AI_Type = 4
        MI_Type = AI_Type
        MBlnScheduleReportType = ABlnScheduleReportType
        MStrListType = AStrListType
        MI_ListItems = intItems
        If MB_IsConnectedListOnly = True Then
            'You need the Path and the List name
            'Take a complete copy of the path first
            MStr_WebPath = Mid(MStr_Url, 1, (InStrRev(MStr_Url, "/", -1) - 1))
            ' The comparison is lowercased and a slash is appended, so a trailing "Lists" segment
            ' in any case is removed, while a library URL such as ".../site/Shared Documents"
            ' already yields the web path.
            If LCase(MStr_WebPath & "/").EndsWith("/lists/") Then
                MStr_WebPath = Mid(MStr_WebPath, 1, (InStrRev(MStr_WebPath, "/", -1) - 1))
            End If
            'Get the list name
            MStr_ListName = Mid(MStr_Url, InStrRev(MStr_Url, "/", -1) + 1)

            'Now open the site and try to get the list details
            M_Web = (New SPSite(MStr_WebPath)).OpenWeb()
            ' Set before the list lookup so the returned list carries its root folder, whose URL
            ' is stored just below.
            M_Web.Lists.IncludeRootFolder = True
            M_List = clsInfo.GetListByInternalName(MObj_Global, M_Web, MStr_ListName)
            M_RootFolderName = M_List.RootFolder.Url
        Else
            M_Web = (New SPSite(MStr_Url)).OpenWeb()
        End If

        PObj_Status = vbNullString

        Exit Sub
' The handler logs the error and leaves without Resume, so construction can end with the web or
' list unset.
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")

    End Sub
#End Region

#Region "Setting Tab Name as Type of Users"
    ''' <summary>
    ''' The table name is computed here and computed again at the start of collection from the same
    ''' tab name.
    ''' </summary>
    Public Sub SetTabName(ByVal AStr_TabName As String)
        MStr_TabName = AStr_TabName
        MStr_TableName = clsInfo.GetTableName(MCStr_RepName, AStr_TabName, False)
    End Sub
#End Region

#Region "Collecting Version Related Details of the web"
    Public Sub GetDetails()
        ' Interactive runs enable cancelling and hand control to the updater, whose ProcessStart
        ' handler performs the collection.
        If MBlnScheduleReportType = False Then
            processStatusUpdater.CanCancel = True
            processStatusUpdater.StartProcess(Nothing, "", Nothing)
        Else
            Collect_List_Information()
        End If

    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Collect_List_Information()
    End Sub

    ''' <summary>
    ''' The numbered labels 1 to 3 give Err.Erl a value, so a logged error shows which step failed:
    ''' opening the connection, opening the recordset or checking permissions. Interactive runs
    ''' clear all tables first. Scheduled runs add to what is already there.
    ''' </summary>
    Public Sub Collect_List_Information()
        Dim StrSQL As String

        'Setting Error Handler
        On Error GoTo ErrHandler

        'Clearing existing data
        If MBlnScheduleReportType = False Then clsInfo.ClearAllTables(MObj_Global, MStr_DBPath)

        'Getting User specific table Name
        MStr_TableName = clsInfo.GetTableName(MCStr_RepName, MStr_TabName, False)

        'Open Connection Object
1:      MObj_Cn = MObj_Global.OpenConnection(MStr_DBPath)

        'Open Recordset object
2:      MObj_Rs = MObj_Global.OpenQuery("select * from " & MStr_TableName & " Where 1=2", MObj_Cn)

        'Check for permissions
        If MB_IsConnectedListOnly Then
3:          If clsInfo.HasListPermission(MObj_Global, M_List.Lists.Web, MStr_TabName) <> "" Then
                ' A non-empty result from the permission check counts as a failure, and the web
                ' URL is recorded.
                GStr_PermError = GStr_PermError & M_List.Lists.Web.Url & ","
            End If
        Else
            If clsInfo.HasListPermission(MObj_Global, M_Web, MStr_TabName) <> "" Then
                GStr_PermError = GStr_PermError & M_Web.Url & ","
            End If
        End If

        If MBlnScheduleReportType = False Then
            processStatusUpdater.OnProcessStatusUpdate("Collecting details...")
        Else
            Call SetStatus(PObj_Status, "Collecting details")
        End If


        ' A tab name that matches no case collects nothing and goes straight to the release.
        Select Case MStr_TabName
            Case "List Summary"
                GetListSummaryDetails()
            Case "List General Settings"
                GetListGeneralDetails()
            Case "Columns"
                GetListColumnsDetails()
            Case "Views"
                GetListViewDetails()
            Case "File Types"
                GetListFileTypesDetails()
            Case "List Templates"
                GetListTemplatesDetails()
            Case "All Folder Items"
                GetListFolderItemsDetails()
            ' These three tabs share one collector.
            Case "Unused Lists", "Stale Lists", "Top List Size"
                GetListUnusedDetails()
            Case "Top List Items"
                GetListTopFolderFileDetails()
            Case "Date Last Modified"
                GetFrequentlyAccessedListDetails()
            Case "Newly Added Items"
                GetListNewlyAddedItemsDetails()
            Case "Last Modified Items"
                GetListLastModifiedItemsDetails()

            Case "Last Deleted Items", "Last Deleted Items (Library only)"
                GetListDeletedItems()
            ' The shared recordset and connection are closed and set to Nothing here, so the
            ' cleanup after ReleaseWeb skips them. A new connection is then opened after the rows
            ' are written, and per-group counts are stamped back onto the rows.
            Case "List Visits", "List Hits Summary"
                'Close the recordset and open the appropriate 
                MObj_Rs.Close
                MObj_Rs = Nothing

                MObj_Cn.Close()
                MObj_Cn = Nothing

                GetListLastAccessedItemsDetails()
                Dim TempCn As Object, TempRs As Object
                TempCn = MObj_Global.OpenConnection(MStr_DBPath)
                'updating hits
                If MStr_TabName = "List Visits" Then
                    ' Example: rows with Item URL a, a, b group to a:2 and b:1, so every "a" row
                    ' gets Item Hits 2 and the "b" row gets 1. Rows with an empty URL are skipped.
                    TempRs = MObj_Global.OpenQuery("Select [Item URL], count([Item URL]) as Hits" & _
                                                            " from " & MStr_TableName & _
                                                            " Group By [Item URL]", TempCn)

                    ' Leaves the collection, releasing the web, when the grouped query gives no open
                    ' recordset; ADO state 1 means open.
                    If TempRs Is Nothing Then TempCn.Close() : GoTo ReleaseWeb
                    If TempRs.State <> 1 Then TempCn.Close() : GoTo ReleaseWeb

                    Do While TempRs.EOF = False
                        If TempRs.Fields("Item URL").value.ToString <> "" Then
                            StrSQL = "UPDATE " & MStr_TableName & " SET [Item Hits] = " & TempRs.Fields("Hits").value.ToString & " WHERE [Item URL] = " & MObj_Global.Quotes(TempRs.Fields("Item URL").Value)
                            TempCn.Execute(StrSQL)
                        End If
                        TempRs.MoveNext()
                    Loop
                    If Not TempRs Is Nothing Then If TempRs.State <> 0 Then TempRs.close()
                    'updated sitename & user hits

                    TempRs = MObj_Global.OpenQuery("Select A.[Accessed By], B.[UserHits], A.[SiteName] from " & _
                                            MStr_TableName & " A," & _
                                            "(select [Accessed By], count([Accessed By]) as UserHits, [SiteName] from " & MStr_TableName & " Group by [Accessed By], [SiteName]) B " & _
                                            " Where(A.[SiteName] = B.[SiteName] and A.[Accessed By] = B.[Accessed By])", TempCn)
                    If TempRs Is Nothing Then TempCn.Close() : GoTo ReleaseWeb
                    If TempRs.State <> 1 Then TempCn.Close() : GoTo ReleaseWeb

                    ' The join returns one row per detail row, not per group. A user with 3 rows
                    ' on site S produces 3 identical updates, each setting User Hits to 3 for that
                    ' user and site.
                    Do While TempRs.EOF = False
                        StrSQL = "UPDATE " & MStr_TableName & " SET [User Hits] = " & TempRs.Fields("UserHits").value.ToString & " WHERE [SiteName] = " & MObj_Global.Quotes(TempRs.Fields("SiteName").Value) & " AND [Accessed By] = " & MObj_Global.Quotes(TempRs.Fields("Accessed By").Value)
                        TempCn.Execute(StrSQL)
                        TempRs.MoveNext()
                    Loop

                    If Not TempRs Is Nothing Then If TempRs.State <> 0 Then TempRs.close()

                    'upadating date hits
                    TempRs = MObj_Global.OpenQuery("Select A.[Accessed Date], B.[DateHits], A.[SiteName] from " & _
                                           MStr_TableName & " A," & _
                                           "(select [Accessed Date], count([Accessed Date]) as DateHits, [SiteName] from " & MStr_TableName & " Group by [Accessed Date], [SiteName]) B " & _
                                           " Where(A.[SiteName] = B.[SiteName] and A.[Accessed Date] = B.[Accessed Date])", TempCn)
                    If TempRs Is Nothing Then TempCn.Close() : GoTo ReleaseWeb
                    If TempRs.State <> 1 Then TempCn.Close() : GoTo ReleaseWeb

                    ' Same pattern keyed on date and site: 2 visits on one date to site S set Date
                    ' Hits to 2 on both rows.
                    Do While TempRs.EOF = False
                        StrSQL = "UPDATE " & MStr_TableName & " SET [Date Hits] = " & TempRs.Fields("DateHits").value.ToString & " WHERE [SiteName] = " & MObj_Global.Quotes(TempRs.Fields("SiteName").Value) & " AND [Accessed Date] = " & MObj_Global.Quotes(TempRs.Fields("Accessed Date").Value)
                        TempCn.Execute(StrSQL)
                        TempRs.MoveNext()
                    Loop
                Else

                    ' "List Hits Summary" counts rows per List URL instead of per item, and again
                    ' skips empty URLs.
                    TempRs = MObj_Global.OpenQuery("Select [List URL], count([List URL]) as Hits" & _
                                                                " from " & MStr_TableName & " Group By [List URL]", TempCn)

                    If TempRs Is Nothing Then TempCn.Close() : GoTo ReleaseWeb
                    If TempRs.State <> 1 Then TempCn.Close() : GoTo ReleaseWeb

                    Do While TempRs.EOF = False
                        If TempRs.Fields("List URL").value.ToString <> "" Then
                            StrSQL = "UPDATE " & MStr_TableName & " SET [List Hits] = " & TempRs.Fields("Hits").value.ToString & " WHERE [List URL] = " & MObj_Global.Quotes(TempRs.Fields("List URL").Value)
                            TempCn.Execute(StrSQL)
                        End If
                        TempRs.MoveNext()
                    Loop
                End If
                ' Closes whichever recordset the chosen branch opened last, then its connection.
                TempRs.close()
                TempRs = Nothing
                TempCn.Close()
                TempCn = Nothing
            Case "List Users"
                GetListUsersDetails()
            Case "Version History"
                GetListFileVersionAndSizeDetails()
        End Select
' Reached after every branch and after the early exits in the hits code. The site is read before
' the web is closed so that both can be disposed.
ReleaseWeb:
        Dim M_Site As SPSite = M_Web.Site
        M_Web.Close()
        M_Web.Dispose()
        M_Site.Dispose()
        M_Web = Nothing
        System.GC.Collect()

        ' The Nothing checks matter because the hits branch has already released these objects.
        If Not MObj_Rs Is Nothing Then
            MObj_Rs.Close()
            MObj_Rs = Nothing
        End If

        If Not MObj_Cn Is Nothing Then
            MObj_Cn.Close()
            MObj_Cn = Nothing
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues after the failing statement, so an error in one step still lets
        ' later steps, and the release, run.
        Resume Next

    End Sub

    ''' <summary>
    ''' Records the cancel request and disables further cancelling, setting e.Cancel to False.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        processCancelRequest = True
        processStatusUpdater.CanCancel = False
        e.Cancel = False
        Exit Sub
    End Sub

#End Region


    ''' <summary>
    ''' Returns the error text as Object, Nothing if it was never assigned.
    ''' </summary>
    ReadOnly Property Errors() As Object
        Get
            Errors = GStr_Error
        End Get
    End Property

    ReadOnly Property PermErrors() As Object
        Get
            ' Comma-separated URLs of webs or lists whose permission check failed, or Nothing when
            ' none failed.
            PermErrors = GStr_PermError
        End Get
    End Property

#Region "General Information for the Web"

    ''' <summary>
    ''' A connected list counts as one list; otherwise every list in the web is enumerated, with the
    ''' count and a counter starting at 0 passed on.
    ''' </summary>
    Private Sub GetListSummaryDetails()
        On Error GoTo ErrHandler
        Dim MCounter As Integer = 0
        Dim MNoOfLists As Integer

        If MB_IsConnectedListOnly = True Then
            MNoOfLists = 1
1:          CollectListSummaryReport(M_Web, M_List, MNoOfLists, MCounter)

        Else
            Dim MObj_Lists As SPListCollection

            'Get the SPWeb lists
2:          MObj_Lists = M_Web.Lists
            ' The count is taken once, before enumeration, and passed along with the counter
            ' starting at 0.
            MNoOfLists = MObj_Lists.Count

            'Enumerate all the lists in this web
3:          EnumerateListsForSummaryReport(M_Web, MObj_Lists, MNoOfLists, MCounter)

        End If

        Exit Sub
ErrHandler:
        ' Logs and resumes after the failing step, so a failed count or enumeration does not stop
        ' the caller.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region
End Class
