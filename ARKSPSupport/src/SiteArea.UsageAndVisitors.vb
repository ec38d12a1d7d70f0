' Copies each SharePoint web's last-month usage data into report tables: file hits and per-user
' rows go through the shared MObj_Rs recordset, and per-web hit summaries go into
' tblSite_TempUsage. Each Collect routine picks the scope. With MB_IsVS set, it opens every site
' collection on the virtual server at MStr_Url and calls a Load routine for each web from AllWebs;
' otherwise it starts one Load call at MObj_Site, which recurses into child webs. Every Load
' routine skips SPSBWEB webs, webs failing the clsInfo checks and, on scheduled runs, webs already
' in MStr_TableName, then reports progress and writes rows. processIndex is passed ByRef so the
' progress count spans the whole walk, and processCancelRequest is polled in every loop to stop
' early.
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.Drawing
Imports System.IO
Imports System.Web
Imports Microsoft.SharePoint.WebControls
Imports Interop.IISLog
Imports JalreNo.Logger.clsLogger

Partial Public Class SiteArea
    ''' <summary>
    ''' Late-bound connection that LoadUsageSummary passes to MObj_Global.OpenQuery to open its own
    ''' recordset on tblSite_TempUsage.
    ''' </summary>
    Private MObj_Cn As Object

#Region "File Usage Methods"
    ''' <summary>
    ''' Writes one MObj_Rs row per usage row of a_web, or one placeholder row when there are none,
    ''' then walks the child webs.
    ''' </summary>
    Private Sub LoadFileUsage(ByVal a_web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        '*****************************************************************************************
        'Procedure	:	Save the file usage details
        '
        'Description:	Recursive function enumerates the usage details of all documents and subsites, 
        '               and then calls itself with sub-site info
        '*****************************************************************************************
        On Error GoTo errHandler
        If a_web Is Nothing Then Exit Sub

        Dim Added As Boolean
        Dim Found() As DataRow
        Dim intCount As Integer
        Dim R As DataRow
        Dim DT As DataTable
        Dim subWeb As SPWeb

        ' Returning here also skips every child of an SPSBWEB web, because the recursion below is
        ' never reached.
        If a_web.WebTemplate = "SPSBWEB" Then Exit Sub


        ' VB's Or does not short-circuit, so IsValidWeb runs even when the config DB check has
        ' already failed.
        If Not ARKSPSupport.clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) Or Not ARKSPSupport.clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) Then
            Exit Sub
        End If



        ' On scheduled runs, a web whose URL already has rows in MStr_TableName is skipped, so
        ' running the job again adds no duplicate rows.
        If MBlnScheduleReportType = True Then
            If CBool(MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath)) = True Then Exit Sub
        End If


        If MBlnScheduleReportType = False Then
            ' processIndex is passed ByRef, so the count carries across the recursion. It starts
            ' at 0 and is raised before each report. With processCount 4, the first web shows
            ' CInt(1 / 4 * 100) = 25 percent.
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving File Usage information for '" & a_web.Url & "'", CInt(processIndex / processCount * 100))
        Else
            ' Scheduled runs report only a status message and no percentage.
            SetStatus(PObj_Status, "Retrieving File Usage information for '" & a_web.Url & "'")
        End If

        Added = False
        DT = New DataTable("SiteUsage")

        DT = a_web.GetUsageData(SPUsageReportType.url, SPUsagePeriodType.lastMonth)

        ' When GetUsageData returns Nothing, no row is written for this web, not even the
        ' placeholder, but its children are still visited.
        If DT Is Nothing Then GoTo DisposeWeb

        'Populate the web information in the grid
        Found = DT.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
        ' A Nothing filter and sort with CurrentRows returns every row that is not deleted, in
        ' table order.
        For Each R In Found
            'Cancel action 
            If processCancelRequest Then Exit For
            MObj_Rs.addnew()
            MObj_Rs("Site").value = a_web.Url
            MObj_Rs("Web Title").value = a_web.Title
            MObj_Rs("Web URl").value = a_web.Url
            ' Fields are mapped by column position, not by name.
            For intCount = 0 To DT.Columns.Count - 1
                Select Case intCount
                    Case 0
                        ' Columns 0 and 1 are joined as column 1, "/", column 0. A row with
                        ' "a.doc" and "Shared Documents" gives "Shared Documents/a.doc", which is
                        ' why Case 1 writes nothing.
                        MObj_Rs("File Url").value = R(1).ToString & "/" & R(0).ToString
                    Case 1
                    Case 2
                        MObj_Rs("Total Hits").value = R(intCount).ToString
                    Case 3
                        MObj_Rs("Recent Month Hits").value = R(intCount).ToString
                    Case 4
                        MObj_Rs("Recent Day").value = R(intCount).ToString
                    ' Columns 5 and up all write to Recent Day Hits, so the last such column wins.
                    Case Else
                        MObj_Rs("Recent Day Hits").value = R(intCount).ToString
                End Select
            Next
            MObj_Rs.update()
            Added = True
        Next R
        ' A web with no usage rows still gets one row with an empty File URL, so it appears in the
        ' report. A cancel before the first row also lands here.
        If Added = False Then
            MObj_Rs.AddNew()
            MObj_Rs("Site").value = a_web.Url
            MObj_Rs("Web Title").value = a_web.Title
            MObj_Rs("Web URl").value = a_web.Url

            MObj_Rs("File URL").value = ""
            MObj_Rs.Update()
        End If
        DT = Nothing

DisposeWeb:

        ' Recursion happens only in single-site mode. In virtual-server mode the caller already
        ' gets every web from AllWebs, so recursing would report child webs twice. When
        ' MB_IsConnected is set, only the starting web is read.
        If MB_IsVS = False And MB_IsConnected = False Then
            For Each subWeb In a_web.Webs
                'Cancel action 
                If processCancelRequest Then Exit For
                ' Jumping to SkipSub still closes and disposes the skipped child.
                If subWeb.WebTemplate = "SPSBWEB" Then GoTo SkipSub
                LoadFileUsage(subWeb, processCount, processIndex)

Skipsub:
                ' Each child web is closed and disposed after its whole subtree is done, so only
                ' the webs on the current path stay open.
                subWeb.Close()
                subWeb.Dispose()

                subWeb = Nothing
                GC.Collect()
            Next
        End If
        GC.Collect()
        Exit Sub
errHandler:
        ' Resume Next continues at the statement after the failing one, so one bad row or child
        ' web is logged and the walk goes on.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString())
        Resume Next
    End Sub
#End Region

#Region "Visited User Methods"
    ''' <summary>
    ''' Fills the user report for the whole virtual server or for the subtree under MObj_Site,
    ''' setting processCount before the first LoadUsers call.
    ''' </summary>
    Private Sub CollectForVisitedUsers()
        Dim processCount As Integer
        ' Starting at 0 means the first web reported is index 1.
        Dim processIndex As Integer = 0
        '1. Go through the Site Collections one by one
        '2. Then go through each Web in the Site Collection and load to the Database
        'Load Recursively
        If MB_IsVS = True Then
            Dim objGlobalAdmin As New SPGlobalAdmin
            Dim VirtualServer As SPVirtualServer
            ' SPGlobalAdmin gives access to the virtual server, whose Sites lists every site
            ' collection on it.
            VirtualServer = objGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))

            Dim sC As SPSiteCollection
            sC = VirtualServer.Sites

            Dim WebCol As SPWebCollection

            Dim oSPSite As SPSite
            Dim oSPWeb As SPWeb

            ' Counts webs across all site collections, so the percentage runs over the whole
            ' server and not per collection.
            processCount = VSWebsCount()

            For Each oSPSite In sC
                'Cancel action 
                If processCancelRequest Then Exit For

                WebCol = oSPSite.AllWebs
                For Each oSPWeb In WebCol
                    'Cancel action 
                    If processCancelRequest Then
                        oSPWeb.Close()
                        oSPWeb.Dispose()
                        Exit For
                    End If
                    ' MB_IsVS is set here, so LoadUsers does not recurse.
                    LoadUsers(oSPWeb, processCount, processIndex)

                    oSPWeb.Close()
                    oSPWeb.Dispose()

                    oSPWeb = Nothing
                    GC.Collect()
                Next
                ' The site collection is closed only after all of its webs have been disposed.
                oSPSite.Close()
                oSPSite.Dispose()

                oSPSite = Nothing
                GC.Collect()
            Next

            VirtualServer = Nothing
            objGlobalAdmin.Dispose()
            objGlobalAdmin = Nothing

        Else
            ' Single-site mode: LoadUsers recurses through MObj_Site's children, and GetWebCount
            ' supplies the total for the percentage.
            processCount = GetWebCount(MObj_Site)
            LoadUsers(MObj_Site, processCount, processIndex)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as LoadFileUsage but with the user report. Columns are copied by position rather
    ''' than mapped by name.
    ''' </summary>
    Private Sub LoadUsers(ByVal a_web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        '*****************************************************************************************
        'Procedure	:	Save the Users details
        '
        'Description:	Recursive function enumerates the Users of all documents and subsites, 
        '               and then calls itself with sub-site info
        '*****************************************************************************************
        On Error GoTo errHandler
        If a_web Is Nothing Then Exit Sub

        Dim Added As Boolean
        Dim Found() As DataRow
        Dim intCount As Integer
        Dim R As DataRow
        Dim DT As DataTable
        Dim subWeb As SPWeb
        If a_web.WebTemplate = "SPSBWEB" Then Exit Sub

        If Not ARKSPSupport.clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) Or Not ARKSPSupport.clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) Then
            Exit Sub
        End If

        If MBlnScheduleReportType = True Then
            If CBool(MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath)) = True Then Exit Sub
        End If

        Added = False

        If MBlnScheduleReportType = False Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Users information for '" & a_web.Url & "'", CInt(processIndex / processCount * 100))
        Else
            SetStatus(PObj_Status, "Retrieving Users information for '" & a_web.Url & "'")
        End If

        ' The user report lists last-month usage per user for this web.
        DT = a_web.GetUsageData(SPUsageReportType.user, SPUsagePeriodType.lastMonth)

        If DT Is Nothing Then GoTo DisposeWeb

        'Populate the web information in the grid
        Found = DT.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
        For Each R In Found
            'Cancel action 
            If processCancelRequest Then Exit For
            MObj_Rs.AddNew()
            MObj_Rs("Site").Value = a_web.Url
            MObj_Rs("Web Title").Value = a_web.Title
            MObj_Rs("Web URl").Value = a_web.Url

            For intCount = 0 To DT.Columns.Count - 1
                ' Usage column n goes to field n+3, after Site, Web Title and Web URl, which fill
                ' fields 0 to 2. Column 0 lands in field 3. Appending "" makes the value a string.
                MObj_Rs.Fields(intCount + 3).Value = R(intCount).ToString & ""
            Next
            MObj_Rs.Update()
            Added = True
        Next R
        If Added = False Then
            MObj_Rs.AddNew()
            MObj_Rs("Site").Value = a_web.Url
            MObj_Rs("Web Title").Value = a_web.Title
            MObj_Rs("Web URl").Value = a_web.Url
            ' Placeholder row with an empty User so a web without user usage still appears.
            MObj_Rs("User").Value = ""
            MObj_Rs.Update()

        End If
DisposeWeb:
        ' Same recursion rule as LoadFileUsage: only single-site mode and not connected.
        If MB_IsConnected = False And MB_IsVS = False Then
            For Each subWeb In a_web.Webs
                'Cancel action 
                If processCancelRequest Then Exit For
                If subWeb.WebTemplate = "SPSBWEB" Then GoTo SkipSub
                LoadUsers(subWeb, processCount, processIndex)
SkipSub:
                subWeb.Close()
                subWeb.Dispose()
                subWeb = Nothing
                GC.Collect()
            Next
        End If
        GC.Collect()
        Exit Sub
errHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString())
        Resume Next
    End Sub
#End Region

#Region "Site Hits Summary"
    ''' <summary>
    ''' Same scope selection as CollectForVisitedUsers, but each web goes to LoadUsageSummary.
    ''' </summary>
    Private Sub CollectForSiteHitsSummary()
        Dim processCount As Integer
        Dim processIndex As Integer = 0
        '1. Go through the Site Collections one by one
        '2. Then go through each Web in the Site Collection and load to the Database
        'Load Recursively
        If MB_IsVS = True Then
            Dim objGlobalAdmin As New SPGlobalAdmin
            Dim VirtualServer As SPVirtualServer
            VirtualServer = objGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))

            Dim sC As SPSiteCollection
            sC = VirtualServer.Sites

            Dim WebCol As SPWebCollection

            Dim oSPSite As SPSite
            Dim oSPWeb As SPWeb

            processCount = VSWebsCount()

            For Each oSPSite In sC
                'Cancel action 
                If processCancelRequest Then Exit For

                WebCol = oSPSite.AllWebs
                For Each oSPWeb In WebCol
                    'Cancel action 
                    If processCancelRequest Then
                        oSPWeb.Close()
                        oSPWeb.Dispose()
                        Exit For
                    End If
                    LoadUsageSummary(oSPWeb, processCount, processIndex)

                    oSPWeb.Close()
                    oSPWeb.Dispose()

                    oSPWeb = Nothing
                    GC.Collect()
                Next
                oSPSite.Close()
                oSPSite.Dispose()

                oSPSite = Nothing
                GC.Collect()
            Next

            VirtualServer = Nothing
            objGlobalAdmin.Dispose()
            objGlobalAdmin = Nothing

        Else
            processCount = GetWebCount(MObj_Site)
            LoadUsageSummary(MObj_Site, processCount, processIndex)
        End If

    End Sub

    ''' <summary>
    ''' Writes per-web hit rows to tblSite_TempUsage through its own recordset rather than MObj_Rs,
    ''' and writes no placeholder row when a web has no data.
    ''' </summary>
    Private Sub LoadUsageSummary(ByVal a_web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        '*****************************************************************************************
        'Procedure	:	Save the site usage summary details
        '
        'Description:	Recursive function enumerates the usage details of all documents and subsites, 
        '               and then calls itself with sub-site info
        '*****************************************************************************************
        On Error GoTo errHandler
        If a_web Is Nothing Then Exit Sub


        If a_web.WebTemplate = "SPSBWEB" Then Exit Sub

        Dim Added As Boolean
        Dim Found() As DataRow
        Dim R As DataRow
        Dim DT As DataTable
        Dim currWeb As SPWeb
        Dim objRSUsage As Object

        If Not ARKSPSupport.clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) Or Not ARKSPSupport.clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) Then
            Exit Sub
        End If

        If MBlnScheduleReportType = True Then
            If CBool(MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath)) = True Then Exit Sub
        End If



        Added = False

        If MBlnScheduleReportType = False Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Site Usage Summary information for '" & a_web.Url & "'", CInt(processIndex / processCount * 100))
        Else
            SetStatus(PObj_Status, "Retrieving Site Usage Summary information for '" & a_web.Url & "'")
        End If

        ' Reads the same user report as LoadUsers and keeps only the hit columns below.
        DT = a_web.GetUsageData(SPUsageReportType.user, SPUsagePeriodType.lastMonth)

        If DT Is Nothing Then GoTo DisposeWeb

        'Populate the web information in the grid
        Found = DT.Select(Nothing, Nothing, DataViewRowState.CurrentRows)

        ' The condition 1=2 matches no rows, so this opens an empty recordset with the table's
        ' fields that is used only for adding rows.
        objRSUsage = MObj_Global.OpenQuery("select * from  tblSite_TempUsage Where 1=2", MObj_Cn)
        ' If the recordset cannot be opened, this web's rows are skipped but its children are
        ' still visited.
        If objRSUsage Is Nothing Then GoTo DisposeWeb

        For Each R In Found
            'Cancel action 
            If processCancelRequest Then Exit For
            objRSUsage.AddNew()
            objRSUsage("Web URL").Value = a_web.Url
            objRSUsage("Web Title").Value = a_web.Title
            ' Usage columns 1 to 4 are stored by position, and column 0 is not kept.
            objRSUsage("Total Hits").Value = R(1)
            objRSUsage("Recent Month Hits").Value = R(2)
            objRSUsage("Recent Day").Value = R(3)
            objRSUsage("Recent Day Hits").Value = R(4)
            objRSUsage.Update()
        Next R
        ' The recordset is closed for each web, so every recursive call opens and closes its own.
        objRSUsage.Close()
        objRSUsage = Nothing
DisposeWeb:
        If MB_IsConnected = False And MB_IsVS = False Then
            For Each currWeb In a_web.Webs
                'Cancel action 
                If processCancelRequest Then Exit For
                If currWeb.WebTemplate = "SPSBWEB" Then GoTo SkipSub
                ' processIndex is shared ByRef, so the child's progress continues from this web's
                ' count.
                LoadUsageSummary(currWeb, processCount, processIndex)
SkipSub:
                currWeb.Close()
                currWeb.Dispose()
                currWeb = Nothing
                GC.Collect()
            Next
        End If
        GC.Collect()
        Exit Sub
errHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString())
        Resume Next
    End Sub
#End Region


End Class
