' Collects each web's web part catalog entries and site templates into the shared recordset
' MObj_Rs, and provides recursive helpers that count webs and folders and total file sizes in KB.
' Each collector first checks the web against the configuration database and the validity checks
' in clsInfo, then writes rows with AddNew, field assignment and Update. Progress goes either to
' processStatusUpdater as processIndex over processCount in percent, or to SetStatus. processIndex
' is passed by reference so it accumulates across calls, and most loops stop once
' processCancelRequest is set. Opened SharePoint objects are closed or disposed, followed by a
' forced garbage collection.
Imports System.IO
Imports System.Web
Imports Microsoft.Sharepoint
Imports System.Runtime.InteropServices.Marshal
Imports System.Web.UI.WebControls
Imports System.Reflection
Imports Microsoft.Sharepoint.Administration
Imports ARKSPParser


Partial Public Class SiteArea


#Region "Collect webparts"
    ''' <summary>
    ''' Writes one row per item in the web part catalog of the web's site collection, or a single
    ''' placeholder row when nothing is found; any runtime error is logged and execution resumes at
    ''' the next statement.
    ''' </summary>
    Private Sub GetWebParts(ByVal a_web As Microsoft.SharePoint.SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler

        If a_web Is Nothing Then Exit Sub
        If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, a_web.Url, GStr_ConfigDBError) Or Not clsInfo.IsValidWeb(MObj_Global, a_web, GStr_InvalidWebs) Then Exit Sub
        If Not clsInfo.IsValidSite(MObj_Global, a_web, GStr_ConfigDBError) Then Exit Sub
        ' In scheduled mode a web that already has rows in the report table is skipped, so a rerun
        ' does not add duplicate rows for it.
        If MBlnScheduleReportType Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(a_web.Url), MStr_DBPath) Then
                Exit Sub
            End If
        End If

        Dim b_Found As Boolean = False
        Dim x_Index As Integer

ReloadSites:

        ' A separate SPSite is opened from the web's URL because the catalog belongs to the site
        ' collection, so webs in the same collection report the same catalog entries.
        Dim oSPSite As New Microsoft.SharePoint.SPSite(a_web.Url.ToString)
        Dim o_List As Microsoft.SharePoint.SPList
        If MBlnScheduleReportType Then
            processIndex += 1
            ' The counter rises before the report: with processCount 20 and processIndex 4 on
            ' entry, the index becomes 5 and 25 percent is shown.
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Web Parts information for '" & a_web.Url & "'", (processIndex / processCount) * 100)
        Else
            SetStatus(PObj_Status, "Retrieving Web Parts information for '" & a_web.Url & "'")
        End If
        o_List = oSPSite.GetCatalog(SPListTemplateType.WebPartCatalog)

        If Not o_List Is Nothing Then

            For x_Index = 0 To o_List.ItemCount - 1
                If processCancelRequest Then Exit For
                MObj_Rs.AddNew()
                MObj_Rs.Fields("Site").value = a_web.Url
                MObj_Rs.Fields("Web Title").value = a_web.Title
                MObj_Rs.Fields("Web Url").value = a_web.Url

                MObj_Rs.Fields("Parent Folder").value = o_List.Items(x_Index).File.ParentFolder.ToString()
                MObj_Rs.Fields("Web Part Title").value = o_List.Items(x_Index).File.Title
                MObj_Rs.Fields("Web Part Name").value = o_List.Items(x_Index).File.Name
                MObj_Rs.Fields("Author").value = Nvl(o_List.Items(x_Index).File.Author)
                MObj_Rs.Fields("Created On").value = o_List.Items(x_Index).File.TimeCreated.ToString()
                MObj_Rs.Fields("Last Modified").value = o_List.Items(x_Index).File.TimeLastModified.ToString()
                ' Bytes become KB rounded to two places; 3072 bytes gives "3.00", and 512 bytes
                ' gives ".50" because the "#" placeholder drops the leading zero.
                MObj_Rs.Fields("Size (in KB)").value = Format(Math.Round(o_List.Items(x_Index).File.Length / 1024, 2), "#.00")
                MObj_Rs.Update()
                b_Found = True
            Next x_Index

        End If


        ' If GetCatalog fails, Resume Next leaves o_List as Nothing and this branch still runs, so
        ' the web appears in the report with empty web part fields.
        If b_Found = False Or o_List Is Nothing Then


            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").value = a_web.Url
            MObj_Rs.Fields("Web Title").value = a_web.Title
            MObj_Rs.Fields("Web Url").value = a_web.Url
            MObj_Rs.Fields("Parent Folder").value = ""
            MObj_Rs.Fields("Web Part Title").value = ""
            MObj_Rs.Fields("Web Part Name").value = ""
            MObj_Rs.Fields("Author").value = ""
            MObj_Rs.update()

        End If
        oSPSite.Dispose()
        oSPSite = Nothing

        System.GC.Collect()

        Exit Sub

ErrHandler:
        ' The web's URL is logged for context, and Resume Next continues with the following
        ' statement, so a failing field assignment still lets the rest of the row be saved.
        MObj_Global.Log_Error(Name, MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, a_web.Url.ToString())
        Resume Next
    End Sub

    ''' <summary>
    ''' Walks every site collection of the virtual server at MStr_Url, passing each root web to
    ''' GetSiteTemplates with the total web count from VSWebsCount as the progress denominator.
    ''' </summary>
    Private Sub CollectForSiteTemplates()

        Dim VirWeb As SPVirtualServer
        Dim sitecoll As SPSiteCollection
        Dim myWeb As SPWeb
        ' This starts at 0 and GetSiteTemplates adds 1 before reporting, so with 10 webs the first
        ' site reports 10 percent.
        Dim lngCount As Integer = 0
        Dim MVS_WebsCount As Integer

        Dim objSP As New SPGlobalAdmin

        VirWeb = objSP.OpenVirtualServer(New Uri(MStr_Url))
        sitecoll = VirWeb.Sites
        MVS_WebsCount = VSWebsCount()

        For Each site As SPSite In sitecoll
            If processCancelRequest Then Exit For

            ' Only the root web of each collection is passed on, and it is closed and disposed
            ' right after GetSiteTemplates returns.
            myWeb = site.OpenWeb

            GetSiteTemplates(myWeb, MVS_WebsCount, lngCount)

            myWeb.Close()
            myWeb.Dispose()
            myWeb = Nothing
            site.Close()
            site.Dispose()
            site = Nothing
            System.GC.Collect()
        Next

        VirWeb = Nothing
        objSP.Dispose()
        objSP = Nothing

    End Sub

    ''' <summary>
    ''' Writes one row per template available to the web in its language, taken first from
    ''' GetWebTemplates and then from GetCustomWebTemplates, and logs and resumes on errors.
    ''' </summary>
    Private Sub GetSiteTemplates(ByVal Web As Microsoft.SharePoint.SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)

        On Error GoTo Err_Handler

        If Web Is Nothing Then Exit Sub
        If Not clsInfo.IsWebSiteInConfigDB(MObj_Global, Web.Url, GStr_ConfigDBError) Or Not clsInfo.IsValidWeb(MObj_Global, Web, GStr_InvalidWebs) Then Exit Sub
        If Not clsInfo.IsValidSite(MObj_Global, Web, GStr_ConfigDBError) Then Exit Sub

        ' Unlike GetWebParts, this check runs in both modes, so a web that already has rows in the
        ' table is never collected twice.
        If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(Web.Url), MStr_DBPath) Then
            Exit Sub
        End If
        ' Here the percentage update is used when not in scheduled mode, and SetStatus is used in
        ' scheduled mode.
        If Not MBlnScheduleReportType Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving site templates information for '" & Web.Url & "'", (processIndex / processCount) * 100)
        Else
            SetStatus(PObj_Status, "Retrieving site templates information for '" & Web.Url & "'")
        End If

        Dim ws As Microsoft.SharePoint.SPWeb
        Dim site As New SPSite(Web.Url)
        ws = site.OpenWeb
        Dim sitecollout As Microsoft.SharePoint.SPWebTemplateCollection
        ' Templates are filtered by the web's language. Both the site definitions and the custom
        ' templates are written, and each row carries its IsCustomTemplate flag.
        sitecollout = site.GetWebTemplates(ws.Language)

        For Each template As SPWebTemplate In sitecollout
            If processCancelRequest Then Exit For
            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").value = ws.Url
            MObj_Rs.Fields("Web Url").value = ws.Url
            MObj_Rs.Fields("Web Title").value = ws.Title
            MObj_Rs.Fields("Site Template Title").value = template.Title
            MObj_Rs.Fields("Site Template Name").value = template.Name
            MObj_Rs.Fields("Description").value = template.Description
            MObj_Rs.Fields("Is Custom Template").value = template.IsCustomTemplate
            MObj_Rs.update()

        Next
        sitecollout = Nothing
        ' The reference is replaced by the custom templates for the same language, and the same
        ' fields are written for each.
        sitecollout = site.GetCustomWebTemplates(ws.Language)

        For Each template As SPWebTemplate In sitecollout
            If processCancelRequest Then Exit For
            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").value = ws.Url
            MObj_Rs.Fields("Web Url").value = ws.Url
            MObj_Rs.Fields("Web Title").value = ws.Title
            MObj_Rs.Fields("Site Template Title").value = template.Title
            MObj_Rs.Fields("Site Template Name").value = template.Name
            MObj_Rs.Fields("Description").value = template.Description
            MObj_Rs.Fields("Is Custom Template").value = template.IsCustomTemplate
            MObj_Rs.update()
        Next
        sitecollout = Nothing

        If Not ws Is Nothing Then
            ws.Close()
            ws = Nothing
        End If
        site.Dispose()
        site = Nothing

        System.GC.Collect()

        Exit Sub
Err_Handler:
        MObj_Global.Log_Error(Name, MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Web.Url.ToString())
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the number of webs in the tree rooted at A_Web, counting the web itself; a web with
    ''' two leaf subwebs returns 3.
    ''' </summary>
    Private Function GetWebCount(ByVal A_Web As Microsoft.Sharepoint.SPWeb) As Double

        On Error GoTo Err_Handler

        Dim sWeb As Microsoft.Sharepoint.SPWeb
        Dim cnt As Double = 0

        cnt += 1

        ' Each child web is closed and disposed right after its subtree is counted, so only one
        ' branch of the tree stays open at a time.
        For Each sWeb In A_Web.Webs

            cnt += GetWebCount(sWeb)
            sWeb.Close()
            sWeb.Dispose()
            sWeb = Nothing
            System.GC.Collect()

        Next

        Return cnt

' On error the count gathered so far is returned, so a failure partway through gives a partial
' total instead of raising.
Err_Handler:
        MObj_Global.Log_Error(Name, MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, A_Web.Url)
        Return cnt

    End Function


    ''' <summary>
    ''' Returns the KB total of every file in the folder and its subfolders, counting each file's
    ''' TotalLength plus the size of each stored version.
    ''' </summary>
    Private Function CalculateListSize(ByVal ASPFolder As Microsoft.Sharepoint.SPFolder, ByVal ASPWeb As Microsoft.Sharepoint.SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer) As Double
        On Error GoTo Err_Handler
        Dim aSPFile As Microsoft.Sharepoint.SPFile
        Dim aSPSubFolder As Microsoft.Sharepoint.SPFolder
        Dim lngVerIndex As Integer
        Dim dblSize As Double = 0
        If IsNothing(ASPWeb) Then Exit Function
        If IsNothing(ASPFolder) Then Exit Function
        If Not MBlnScheduleReportType Then
            ' processIndex is not changed in this function, so the percentage stays the same while
            ' the whole folder tree is walked.
            processStatusUpdater.OnProcessStatusUpdate("Processing folder '" & ASPFolder.Name & "' in " & ASPWeb.Url, (processIndex / processCount) * 100)
        Else
            SetStatus(PObj_Status, "Processing folder '" & ASPFolder.Name & "' in " & ASPWeb.Url)
        End If
        For Each aSPFile In ASPFolder.Files
            If processCancelRequest Then Exit For
            If Not MBlnScheduleReportType Then
                processStatusUpdater.OnProcessStatusUpdate("Processing file '" & aSPFile.Name & "' in " & ASPWeb.Url, (processIndex / processCount) * 100)
            Else
                SetStatus(PObj_Status, "Processing file '" & aSPFile.Name & "' in " & ASPWeb.Url)
            End If
            ' Each value is rounded to two places before it is added: a 2048-byte file with one
            ' 1024-byte version adds 2.00 and 1.00, giving 3.00.
            dblSize += CDbl(Format((aSPFile.TotalLength / 1024), "0.00"))

            For lngVerIndex = 0 To aSPFile.Versions.Count - 1
                dblSize += CDbl(Format((aSPFile.Versions.Item(lngVerIndex).Size / 1024), "0.00"))
            Next
        Next

        For Each aSPSubFolder In ASPFolder.SubFolders
            If processCancelRequest Then Exit For
            If Not IsNothing(aSPSubFolder) Then
                ' The recursion shares the same counters, and each subfolder's total is added to
                ' this folder's sum.
                dblSize += CalculateListSize(aSPSubFolder, ASPWeb, processCount, processIndex)
            End If
        Next

        Return dblSize
' Errors are logged with the web's URL and execution resumes, so one unreadable file or version
' leaves its size out but does not stop the walk.
Err_Handler:
        MObj_Global.Log_Error(Name, MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, ASPWeb.Url)
        Resume Next
    End Function

    ''' <summary>
    ''' Counts the folder itself plus all its descendant folders; a folder with two empty subfolders
    ''' returns 3, and a cancel returns the partial count reached so far.
    ''' </summary>
    Private Function CountListFolders(ByVal ASPFolder As Microsoft.SharePoint.SPFolder) As Long

        Dim aSPSubFolder As Microsoft.SharePoint.SPFolder
        Dim lngCount As Long = 1

        For Each aSPSubFolder In ASPFolder.SubFolders
            If processCancelRequest Then Return lngCount
            lngCount += CountListFolders(aSPSubFolder)
        Next
        Return lngCount
    End Function
#End Region
End Class
