' Fills the shared recordset MObj_Rs with report rows: one usage summary per web from
' tblSite_TempUsage, and one row for each shared web part on the .aspx pages in document
' libraries. Collection either walks every site collection of the virtual server at MStr_Url (when
' MB_IsVS is set) or starts at MObj_Site and recurses into subwebs. Progress uses a counter passed
' ByRef through every call, so the percentage keeps rising across webs. Each loop level polls
' processCancelRequest. Errors in LoadWebPages are logged with the last numbered label and
' execution resumes at the next statement.
#Region "  Imports  "

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports Microsoft.SharePoint.Portal
Imports System.Security.Principal
Imports System.Math
Imports System.Data
Imports System.Net.Mail
Imports JalreNo
Imports Pelvera.SharePoint.Browsing

#End Region

Partial Public Class SiteArea
#Region " Global Variables/Constants "

#Region "PVt Var"
    'Passing DatabasePath

#End Region
#End Region

#Region "Starting Site Usage Report"



    ''' <summary>
    ''' Subquery A sums total and month hits per web and takes its latest Recent Day. Subquery B
    ''' sums Recent Day Hits per web and day. The join on Recent Day keeps only the latest day's
    ''' row. Example: a web with day 1 at 5 hits and day 2 at 3 hits gives Recent Day 2 with 3
    ''' Recent Day Hits.
    ''' </summary>
    Private Sub LoadSummaryToMainTable()

        Dim L_Rs As Object

        L_Rs = MObj_Global.OpenQuery("Select  A.[Web URL], A.[Web Title], A.[Total Hits], " & _
                        "A.[Recent Month Hits],   A.[Recent Day], B.[Recent Day Hits]  " & _
                        "From (  " & _
                            "Select   [Web URL], [Web Title], Sum([Total Hits]) As [Total Hits],   " & _
                            "Sum([Recent Month Hits]) as [Recent Month Hits], " & _
                            "Max([Recent Day]) as [Recent Day]  " & _
                            "From tblSite_TempUsage  " & _
                            "Group By [Web URL], [Web Title]  " & _
                        ") A, (  " & _
                            "Select   [Web URL], [Web Title], [Recent Day], Sum([Recent Day Hits]) As [Recent Day Hits]  " & _
                            "From tblSite_TempUsage  " & _
                            "Group By [Web URL], [Web Title], [Recent Day]  " & _
                             "HAVING [Recent Day] = Max([Recent Day])  " & _
                        ") B  " & _
                        "Where A.[Web URL] = B.[Web URL]  " & _
                        "And A.[Web Title] = B.[Web Title]  " & _
                        "And A.[Recent Day] = B.[Recent Day]", MObj_Cn)

        ' If the query returns no recordset, MObj_Rs is left unchanged.
        If L_Rs Is Nothing Then Exit Sub

        While Not L_Rs.Eof

            MObj_Rs.AddNew()
            ' Site and Web URl both receive the same Web URL value.
            MObj_Rs("Site").Value = L_Rs("Web URL").Value.ToString
            MObj_Rs("Web Title").Value = L_Rs("Web Title").Value.ToString
            MObj_Rs("Web URl").Value = L_Rs("Web URL").Value.ToString
            MObj_Rs("Total Hits").Value = L_Rs("Total Hits").Value
            MObj_Rs("Recent Month Hits").Value = L_Rs("Recent Month Hits").Value
            MObj_Rs("Recent Day").Value = L_Rs("Recent Day").Value
            MObj_Rs("Recent Day Hits").Value = L_Rs("Recent Day Hits").Value
            MObj_Rs.Update()
            L_Rs.MoveNext()
        End While

        L_Rs.Close()
        L_Rs = Nothing

    End Sub

#End Region

    'SR_3.5_Impelement_Scheduled_Report(Start)

#Region "Collect Web Pages"

    Private Sub CollectForWebPages()

        If MB_IsVS Then

            Dim L_Web As SPWeb
            Dim L_VS As New SPGlobalAdmin
            Dim L_Site As SPSite
            Dim L_Site_Collection As SPSiteCollection

            Dim L_VirtualServer As SPVirtualServer = L_VS.OpenVirtualServer(New Uri(MStr_Url))
            L_Site_Collection = L_VirtualServer.Sites
            ' VSWebsCount supplies the denominator for the progress percentage. The index starts
            ' at 0 and is raised inside LoadWebPages through ByRef.
            Dim L_nProcessCount As Integer = VSWebsCount()

            Dim L_nProcessIndex As Integer

            For Each L_Site In L_Site_Collection
                If processCancelRequest Then Exit For
                ' AllWebs already lists every web in the collection, and LoadWebPages only
                ' recurses when MB_IsVS is False, so no web is visited twice here.
                For Each L_Web In L_Site.AllWebs
                    ' On cancel the current web is disposed before leaving; the outer loop then
                    ' stops at its own check.
                    If processCancelRequest Then
                        L_Web.Close()
                        L_Web.Dispose()
                        Exit For
                    End If

                    LoadWebPages(L_Web, L_nProcessCount, L_nProcessIndex)

                    L_Web.Close()
                    L_Web.Dispose()
                    L_Web = Nothing

                    GC.Collect()
                Next

                L_Site.Close()
                L_Site.Dispose()
                L_Site = Nothing

                GC.Collect()

            Next

            L_VirtualServer = Nothing

            L_VS.Dispose()
            L_VS = Nothing

        Else
            Dim L_nProcessCount As Integer

            ' Here the count covers MObj_Site and its subwebs, which LoadWebPages visits
            ' recursively.
            L_nProcessCount = GetWebCount(MObj_Site)

            Dim L_nProcessIndex As Integer

            LoadWebPages(MObj_Site, L_nProcessCount, L_nProcessIndex)

        End If

    End Sub

    ''' <summary>
    ''' Adds rows for one web and, outside virtual-server and connected modes, for all its subwebs.
    ''' Webs that fail the filters still have their subwebs processed, except portal or area webs,
    ''' which exit completely.
    ''' </summary>
    Private Sub LoadWebPages(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)

        ' The numbered labels exist so Err.Erl can report the last label reached, both for the log
        ' and for the error-5 test in the handler.
        On Error GoTo Err_Trap

        If A_Web Is Nothing Then Exit Sub

        Dim L_List As SPList
        Dim L_File As SPFile
        Dim L_ListItemWebPart As Microsoft.SharePoint.WebPartPages.WebPart

        Dim L_blnIsPortalWeb As Boolean

        ' SPSBWEB webs contribute no pages of their own, but their subwebs are still processed.
        If A_Web.WebTemplate = "SPSBWEB" Then
            GoTo ProcessSubWebs
        End If

        ' Outside WSS, portal and area webs return at once, so none of their subwebs are visited.
        If clsInfo.GB_IsWss = False Then
            If clsInfo.IsPortal(A_Web.Url) Or _
                    clsInfo.IsArea(MObj_Global, A_Web.Url) = True Then
                Exit Sub
            End If
        End If

        If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = False Or _
                    clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) = False Then
            GoTo ProcessSubWebs
        End If

        If clsInfo.IsValidSite(MObj_Global, A_Web, GStr_ConfigDBError) = False Then
            GoTo ProcessSubWebs
        End If

        ' In scheduled mode, a web that already has rows in MStr_TableName at MStr_DBPath is
        ' skipped, so a rerun adds no duplicate rows for it.
        If MBlnScheduleReportType = True Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & _
                                    " where [Site]=" & _
                                        MObj_Global.Quotes(A_Web.Url), MStr_DBPath) Then
                GoTo ProcessSubWebs
            End If
        End If

        L_blnIsPortalWeb = False

        ' Interactive runs advance the shared index and report a percentage, e.g. the 3rd of 12
        ' webs gives 25. Scheduled runs only set status text and leave the index unchanged.
        If Not MBlnScheduleReportType Then
            processIndex += 1

            processStatusUpdater.OnProcessStatusUpdate("Retrieving Web Pages information for '" & A_Web.Url & "'", processIndex / processCount * 100)
        Else
            modFunctions.SetStatus(PObj_Status, "Retrieving Web Pages information for '" & A_Web.Url & "'")
        End If

1:
        Dim L_Lists As SPListCollection = A_Web.GetListsOfType(SPBaseType.DocumentLibrary)

2:
        For Each L_List In L_Lists
            If processCancelRequest Then Exit For
            ' The handler sets this flag when error 5 occurs after label 2. The flag makes that
            ' iteration skip its body, and it is cleared at the end of each pass.
            If Not L_blnIsPortalWeb Then
3:
                ' Only lists whose base template is below 200 pass, and the listed template
                ' numbers are excluded.
                If L_List.BaseTemplate < 200 And _
                           L_List.BaseTemplate <> -1 And _
                           L_List.BaseTemplate <> 111 And _
                           L_List.BaseTemplate <> 114 And _
                           L_List.BaseTemplate <> 113 Then
                    If L_List.Items.Count > 0 Then
                        ' Use function on SPList to extract datatable 
                        ' this extracts all the metadata about the list items (including file name and id)
                        Dim L_dataTable As DataTable = L_List.Items.GetDataTable()

                        If L_dataTable IsNot Nothing Then

                            Dim dr As DataRow, adrList() As DataRow

4:
                            ' DataTable.Select with a % wildcard keeps only items whose file name
                            ' ends in .aspx.
                            adrList = L_dataTable.Select("LinkFilename Like '%.aspx'")

5:
                            For Each dr In adrList
                                If processCancelRequest Then Exit For
                                L_File = Nothing
                                ' Use id to access the WEBFILE file itself
6:
                                ' The ID column maps the row back to its list item so the SPFile
                                ' can be reached.
                                L_File = L_List.GetItemById(CInt(dr("ID"))).File
                                If L_File Is Nothing Then Continue For

                                Dim webParts As SPWebPartCollection
                                webParts = Nothing

7:
                                ' Only web parts in shared storage are read; personal
                                ' customizations are not included.
                                webParts = L_File.GetWebPartCollection(Microsoft.SharePoint.WebPartPages.Storage.Shared)
                                If webParts Is Nothing Then Continue For

8:
                                For Each L_ListItemWebPart In webParts
                                    If processCancelRequest Then Exit For

10:
                                    ' Each web part adds one row that repeats the page's details.
                                    ' A page with no web parts adds none.
                                    MObj_Rs.AddNew()

11:
                                    MObj_Rs.Fields("Site").Value = A_Web.Url
12:
                                    MObj_Rs.Fields("Web Url").Value = A_Web.Url
13:
                                    MObj_Rs.Fields("Web Title").Value = A_Web.Title
14:
                                    ' Drops the last five characters, the .aspx extension:
                                    ' Home.aspx becomes Home.
                                    MObj_Rs.Fields("Web Page Title").Value = Left(L_File.Name, Len(L_File.Name) - 5)

15:
                                    MObj_Rs.Fields("Web Page Url").Value = L_File.Url

16:
                                    MObj_Rs.Fields("Author").Value = L_File.Author.ToString

17:
                                    MObj_Rs.Fields("Web Part Title").Value = L_ListItemWebPart.Title

18:
                                    ' The UTC timestamps are converted to the web's regional time
                                    ' zone before milliseconds are stripped.
                                    MObj_Rs.Fields("Created On").Value = clsInfo.StripMilliSeconds(A_Web.RegionalSettings.TimeZone.UTCToLocalTime(L_File.TimeCreated))

19:
                                    MObj_Rs.Fields("Last Modified").Value = clsInfo.StripMilliSeconds(A_Web.RegionalSettings.TimeZone.UTCToLocalTime(L_File.TimeLastModified))

20:
                                    ' Bytes are converted to KB and rounded to two places: 1536
                                    ' bytes gives 1.50, while 512 bytes gives .50 because the
                                    ' format has no leading digit.
                                    MObj_Rs.Fields("Page Size (in KB)").Value = Format(Round(L_File.Length / 1024, 2), "#.00")

21:
                                    MObj_Rs.Fields("Total Size (in KB)").Value = Format(Round(L_File.TotalLength / 1024, 2), "#.00")

22:
                                    MObj_Rs.Update()

                                Next L_ListItemWebPart
                            Next dr

                        End If
                    End If
                End If
            End If
            L_blnIsPortalWeb = False
        Next

ProcessSubWebs:
        ' Recursion happens only in single-site mode. In virtual-server mode AllWebs already
        ' covers the subwebs.
        If MB_IsVS = False And MB_IsConnected = False Then
            For Each L_Web As SPWeb In A_Web.Webs
                If processCancelRequest Then Exit For

                LoadWebPages(L_Web, processCount, processIndex)

                L_Web.Close()
                L_Web.Dispose()
                L_Web = Nothing

                GC.Collect()
            Next
        End If

        GC.Collect()

        Exit Sub

Err_Trap:
        ' Error 5 reached after label 2 is treated as a portal web, so that list is skipped.
        If Err.Erl = 2 And Err.Number = 5 Then
            L_blnIsPortalWeb = True
        End If

        ' Every error is logged with the web URL and label, then Resume Next continues. A failing
        ' field assignment therefore leaves the row with the remaining fields filled.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, A_Web.Url.ToString)
        Resume Next
    End Sub

#End Region

#Region "Collect User info as Web Parts"

    ''' <summary>
    ''' Same two modes as CollectForWebPages, but in virtual-server mode only the root web of each
    ''' site collection is passed to GetWebParts. The progress index starts explicitly at 0.
    ''' </summary>
    Private Sub CollectForWebParts()
        Dim L_nProcessCount As Integer
        Dim L_nProcessIndex As Integer = 0
        If MB_IsVS Then
            Dim L_Web As SPWeb
            Dim L_VS As New SPGlobalAdmin
            Dim L_Site As SPSite

            Dim L_Site_Collection As SPSiteCollection

            Dim L_VirtualServer As SPVirtualServer = L_VS.OpenVirtualServer(New Uri(MStr_Url))
            L_Site_Collection = L_VirtualServer.Sites

            L_nProcessCount = VSWebsCount()

            For Each L_Site In L_Site_Collection
                If processCancelRequest Then Exit For
                ' A separate SPSite is opened from the collection URL to get the root web, and it
                ' is disposed along with the enumerated site.
                Dim L_RootSite As New SPSite(L_Site.Url.ToString)
                L_Web = L_RootSite.OpenWeb

                GetWebParts(L_Web, L_nProcessCount, L_nProcessIndex)

                L_Web.Close()
                L_Web.Dispose()
                L_Web = Nothing
                L_RootSite.Dispose()

                L_Site.Close()
                L_Site.Dispose()
                L_Site = Nothing
                GC.Collect()
            Next

            L_VirtualServer = Nothing

            L_VS.Dispose()
            L_VS = Nothing
        Else
            L_nProcessCount = GetWebCount(MObj_Site)

            GetWebParts(MObj_Site, L_nProcessCount, L_nProcessIndex)

        End If

    End Sub
#End Region
End Class
