' Builds the criteria grid and the export grid of the task form from the selected reports.
' AddUrlsToCriteriaGrid turns each row of a site or list URL grid into a criteria row with a
' default summary, then calls ChangeReports to stamp scope and template onto matching criteria
' rows. LoadExportDetails walks the report tree and hands each report node to GridDetails, which
' adds one export row per qualifying saved-report child. grdTempExport serves as a settings cache
' keyed by the "saved name (report name)" label: GridDetails reads it through
' GetExportSettingFromGrid before filling a row, then AddReportToGrid inserts only labels it
' lacks. Routines with On Error log failures and return, keeping any rows already written.
#Region " Imports "

Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports System.ComponentModel

#End Region
Partial Public Class frmTask

    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Windows Form Designer generated code "

#End Region

#Region " Functions & Procedure "


    ''' <summary>
    ''' Row 0 of AObjGrd is skipped as a header. Columns read are 0 report name, 1 scope and 2 URL,
    ''' plus 3 template when AObjGrd is GrdListUrl. RemoveURLsFromCriteriaGrid runs once before the
    ''' loop, not per row.
    ''' </summary>
    Private Sub AddUrlsToCriteriaGrid(ByVal AObjGrd As Object, ByVal AStrTabList As String, ByVal AStrReportName As String)
        On Error GoTo Err_Renamed
        Dim iRow As Integer
        Dim StrCriteria As String = ""
        RemoveURLsFromCriteriaGrid(AObjGrd)
        Dim blnUrlIsNA As Boolean
        For iRow = 1 To AObjGrd.Rows - 1

            ' An "NA" URL is stored and matched as "All", so a row with URL "NA" yields criteria
            ' and ChangeReports lookups under "All".
            If CBool((AObjGrd.TextMatrix(iRow, 2) = "NA")) Then
                blnUrlIsNA = True
            Else
                blnUrlIsNA = False
            End If
            Dim TempURL As String = IIf(blnUrlIsNA, "All", AObjGrd.TextMatrix(iRow, 2))
            Dim StrCriteriaSummary As String
            ' Its Boolean result alone decides whether a new criteria row is appended. StrCriteria
            ' is written into column 2 of that new row.
            Dim blnCriteriaFound As Boolean = GetCriteriaFromGrid(CStr(AObjGrd.TextMatrix(iRow, 0)), False, StrCriteria, TempURL)
            ' New rows get column 0 name, 1 URL, 2 criteria, 3 empty, 5 template and 6 summary.
            ' Column 4 (scope) is left for ChangeReports below.
            If blnCriteriaFound = False Then
                grdCriteria.AddItem("")
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 0) = AObjGrd.TextMatrix(iRow, 0)
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 1) = TempURL
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 2) = StrCriteria
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 3) = ""
                ' The summary is picked by report-name prefix, tested in this order, so the first
                ' matching prefix wins. For example, "Stale Lists (A)" yields "Group By: Web URL",
                ' a blank line, then "Stale List >= 30 Days". Any other list report gets only
                ' "Group By: Web URL".
                If AObjGrd Is GrdListUrl Then
                    If AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Top List Items") = True Or AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Top List Size") = True Then
                        StrCriteriaSummary = "Group By: " + "Web URL" + vbNewLine + vbNewLine + "Top 10 Records"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Newly Added Items") Then
                        StrCriteriaSummary = "Group By: " + "Created Date" + vbNewLine + vbNewLine + "In Last 7 Days"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Last Modified Items") Then
                        StrCriteriaSummary = "Group By: " + "Modified Date" + vbNewLine + vbNewLine + "In Last 7 Days"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Last Deleted Items") Then
                        StrCriteriaSummary = "Group By: " + "Deleted Date" + vbNewLine + vbNewLine + "In Last 7 Days"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("List Visits") Then
                        StrCriteriaSummary = "Group By: " + "Item URL" + vbNewLine + vbNewLine + "In Last 7 Days"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("List Hits Summary") Then
                        StrCriteriaSummary = "In Last 7 Days"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Version History") Then
                        StrCriteriaSummary = "Group By: " + "Document URL" + vbNewLine + vbNewLine + "Top 10 Records"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Stale Lists") Then
                        StrCriteriaSummary = "Group By: " + "Web URL" + vbNewLine + vbNewLine + "Stale List >= 30 Days"
                    Else
                        StrCriteriaSummary = "Group By: " + "Web URL"
                    End If
                    grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = StrCriteriaSummary
                Else
                    ' Site-grid reports get a one-line grouping. Names matching none of these
                    ' prefixes get an empty summary.
                    If AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Page Visits") Then
                        grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = "Group By: " + "Virtual Server"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Site Users") Or AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Site Groups") Or AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Web Pages") Then
                        grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = "Group By: " + "Web URL"
                    ElseIf AObjGrd.TextMatrix(iRow, 0).ToString.StartsWith("Site Visitors") Then
                        grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = "Group By: " + "User"
                    Else
                        grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = ""
                    End If
                End If
                If AObjGrd Is GrdListUrl Then
                    grdCriteria.TextMatrix(grdCriteria.Rows - 1, 5) = AObjGrd.textmatrix(iRow, 3)
                Else
                    grdCriteria.TextMatrix(grdCriteria.Rows - 1, 5) = ""
                End If
            End If

            ' This runs for every row, including ones whose criteria already existed, so scope and
            ' template are refreshed even when no row was added. IsReport is False, so matching
            ' needs both name and URL.
            If AObjGrd Is GrdListUrl Then
                ChangeReports(CStr(AObjGrd.TextMatrix(iRow, 1)), CStr(AObjGrd.TextMatrix(iRow, 0)), False, TempURL, CStr(AObjGrd.TextMatrix(iRow, 3)))
            Else
                ChangeReports(CStr(AObjGrd.TextMatrix(iRow, 1)), CStr(AObjGrd.TextMatrix(iRow, 0)), False, TempURL, "")
            End If

        Next
        Exit Sub
' Failures are logged with the form and method name, and the loop stops; criteria rows added so
' far remain.
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Updates every matching criteria row, not just the first. With IsReport True only the name
    ''' must match and only scope (column 4) is set. With IsReport False both name and URL must
    ''' match, and template (column 5) is also set.
    ''' </summary>
    Private Sub ChangeReports(ByVal Scope As String, ByVal ReportName As String, ByVal IsReport As Boolean, ByVal URL As String, ByVal template As String)
        On Error GoTo Err_Renamed
        Dim iRow As Integer

        For iRow = 1 To grdCriteria.Rows - 1
            If IsReport = True Then
                If grdCriteria.TextMatrix(iRow, 0) = ReportName Then
                    grdCriteria.TextMatrix(iRow, 4) = Scope
                End If
            Else
                If grdCriteria.TextMatrix(iRow, 0) = ReportName And grdCriteria.TextMatrix(iRow, 1) = URL Then
                    grdCriteria.TextMatrix(iRow, 4) = Scope
                    grdCriteria.TextMatrix(iRow, 5) = template
                End If
            End If

        Next

        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Rebuilds GrdExport from nothing. Rows is set to 0, then a header row is added and fixed, so
    ''' data rows start at 1. Columns 3 and 5 to 9 are hidden but still carry publish options, URL,
    ''' report list, file settings, file name and publish type.
    ''' </summary>
    Private Sub LoadExportDetails()
        Dim iCol As Integer
        cmdEdit.Enabled = False
        Me.GrdExport.Cols = 10
        Me.GrdExport.Rows = 0
        Me.GrdExport.ColWidth(0) = 1900
        Me.GrdExport.ColWidth(1) = 1700
        Me.GrdExport.ColWidth(2) = 2400
        Me.GrdExport.ColHidden(3) = True
        Me.GrdExport.ColWidth(4) = 1700
        Me.GrdExport.ColHidden(5) = True
        Me.GrdExport.ColHidden(6) = True
        Me.GrdExport.ColHidden(7) = True
        Me.GrdExport.ColHidden(8) = True
        Me.GrdExport.ColHidden(9) = True
        Me.GrdExport.AddItem("Report Name" + vbTab + "Export Settings" + vbTab + "Publish Settings" + vbTab + "Publish Options" + vbTab + "Print Settings" + vbTab + "URL" + vbTab + "Report Name List" + vbTab + "File Settings" + vbTab + "File Name" + vbTab + "Publish Type")
        Me.GrdExport.FixedRows = 1
        For iCol = 0 To Me.GrdExport.Cols - 1
            Me.GrdExport.ColAlignment(iCol) = 0
        Next iCol

        Dim ANodeCategory As TreeNode

        Dim ANodeCategories As TreeNode
        ANodeCategories = Tv_ReportSelection.Nodes(0)
        ' The tree is read as three levels: top-level category nodes, linked by NextNode from
        ' Nodes(0), then their report children, each passed to GridDetails, which reads the
        ' saved-report grandchildren.
        Do While Not ANodeCategories Is Nothing

            If ANodeCategories.GetNodeCount(False) > 0 Then
                ANodeCategory = ANodeCategories.Nodes(0)
                Do While Not ANodeCategory Is Nothing
                    GridDetails(ANodeCategory)
                    ANodeCategory = ANodeCategory.NextNode
                Loop
            End If
            ANodeCategories = ANodeCategories.NextNode
        Loop

        ' More than one row means at least one data row below the header. The first is selected
        ' and editing is enabled only then.
        If GrdExport.Rows > 1 Then
            GrdExport.Row = 1
            cmdEdit.Enabled = True
        End If

        If Not CBool(MBGridInitialize) Then
            MBGridInitialize = True
        End If

    End Sub


    ''' <summary>
    ''' The report type, from ARKSPSupport.clsInfo.GetReportType, sets the default file option and
    ''' file-name pattern. Site types ("SITE", "Site", "Site/Area") and list types ("List", "LIST")
    ''' get "SEPARATE FILE". Anything else gets "SINGLE FILE", and Str stays Nothing because it has
    ''' no initializer.
    ''' </summary>
    Private Sub GridDetails(ByVal AReportNode As TreeNode)
        On Error GoTo Err_Renamed

        Dim AStrReportName As String = AReportNode.Text
        Dim ANodeSavedReport As TreeNode
        ' A report node with no children raises an error here; the handler logs it and no export
        ' rows are added for that report.
        ANodeSavedReport = AReportNode.Nodes(0)

        Dim StrReportType As String = ARKSPSupport.clsInfo.GetReportType(GObjGlobal, AStrReportName, GStrFilterDBName)

        Dim StrReportURL As String = ""
        Dim objGrd As AxVSFlex7U.AxVSFlexGrid
        objGrd = Nothing

        Dim StrFileOptions As String = ""
        Dim Str As String

        If CBool((StrReportType = "SITE")) Or CBool((StrReportType = "Site")) Or CBool((StrReportType = "Site/Area")) Then
            objGrd = grdSiteUrl
            StrFileOptions = "SEPARATE FILE"
            Str = "Report Category" + " - " + "Report Name" + " - " + "URL"
        ElseIf CBool((StrReportType = "List")) Or CBool((StrReportType = "LIST")) Then
            objGrd = GrdListUrl
            StrFileOptions = "SEPARATE FILE"
            Str = "Report Category" + " - " + "Report Name" + " - " + "URL"
        Else
            StrFileOptions = "SINGLE FILE"
            StrReportURL = ""
        End If

        ANodeSavedReport = (AReportNode.Nodes(0))
        Dim StrDefaultFileOptions As String = StrFileOptions
        Dim StrDefaultFileName As String = Str

        Do While Not ANodeSavedReport Is Nothing
            ' Only children whose ImageIndex is 17 become export rows. Others are skipped but
            ' still pass through the reset below.
            If ANodeSavedReport.ImageIndex = 17 Then

                GrdExport.AddItem("")
                ' The label "saved name (report name)" is the key into grdTempExport. For example,
                ' saved report "Q1" under "Site Users" becomes "Q1 (Site Users)".
                GrdExport.TextMatrix(GrdExport.Rows - 1, 0) = ANodeSavedReport.Text + " (" + AStrReportName + ")"
                ' This HTML export under the current directory's Export folder is only a default.
                ' A cached row with the same label replaces it.
                Dim AStrExportPath As String = "Export as: " + "HTML" + vbNewLine + vbNewLine + "Path: " + System.Environment.CurrentDirectory + "\Export"
                Dim AStrPrintSetting As String = ""
                Dim AStrPublishOption As String = ""
                Dim AStrPublishURL As String = ""
                Dim StrPublishFormat As String = ""

                ' Cached settings are read before the row is filled. AddReportToGrid then inserts
                ' into the cache only when the label is absent, so an existing cache entry is
                ' never overwritten from here.
                GetExportSettingFromGrid(ANodeSavedReport.Text + " (" + AStrReportName + ")", AStrExportPath, AStrPrintSetting, StrFileOptions, AStrPublishURL, AStrPublishOption, Str, StrPublishFormat)
                GrdExport.TextMatrix(GrdExport.Rows - 1, 1) = AStrExportPath
                GrdExport.TextMatrix(GrdExport.Rows - 1, 2) = AStrPublishURL
                GrdExport.TextMatrix(GrdExport.Rows - 1, 3) = AStrPublishOption
                GrdExport.TextMatrix(GrdExport.Rows - 1, 4) = AStrPrintSetting
                GrdExport.TextMatrix(GrdExport.Rows - 1, 7) = StrFileOptions
                GrdExport.TextMatrix(GrdExport.Rows - 1, 8) = Str
                GrdExport.TextMatrix(GrdExport.Rows - 1, 9) = StrPublishFormat
                AddReportToGrid(GrdExport.Rows - 1, ANodeSavedReport.Text + " (" + AStrReportName + ")", AStrExportPath, AStrPrintSetting, AStrPublishURL, AStrPublishOption, StrFileOptions, Str, StrPublishFormat)
                ' StrReportURL is only ever assigned "" in this method, so column 5 is always
                ' empty.
                GrdExport.TextMatrix(GrdExport.Rows - 1, 5) = StrReportURL

            End If
            StrReportURL = ""
            StrFileOptions = StrDefaultFileOptions
            Str = StrDefaultFileName
            ANodeSavedReport = ANodeSavedReport.NextNode
        Loop
        ' Row heights are fitted after all rows are written because export and summary texts
        ' contain line breaks.
        GrdExport.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        GrdExport.AutoSize(0, GrdExport.Cols - 1)
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Scans every cache row without exiting early. With duplicate labels the last match wins, and
    ''' with no match the ByRef arguments keep the values passed in. Cache columns 5, 6 and 7 map to
    ''' GrdExport columns 7, 8 and 9.
    ''' </summary>
    Private Sub GetExportSettingFromGrid(ByVal AStrReportName As String, ByRef AStrExportPath As String, ByRef AStrPrintSetting As String, ByRef AStrFileOption As String, ByRef AStrPublishURL As String, ByRef AStrPublishOption As String, ByRef AStrFileName As String, ByRef AStrPublishFormat As String)
        On Error GoTo Err_Renamed
        Dim iRow As Integer
        For iRow = 1 To grdTempExport.Rows - 1
            If grdTempExport.TextMatrix(iRow, 0) = AStrReportName Then
                AStrExportPath = grdTempExport.TextMatrix(iRow, 1)
                AStrPublishURL = grdTempExport.TextMatrix(iRow, 2)
                AStrPublishOption = grdTempExport.TextMatrix(iRow, 3)
                AStrPrintSetting = grdTempExport.TextMatrix(iRow, 4)
                AStrFileOption = grdTempExport.TextMatrix(iRow, 5)
                AStrFileName = grdTempExport.TextMatrix(iRow, 6)
                AStrPublishFormat = grdTempExport.TextMatrix(iRow, 7)
            End If
        Next
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Appends a cache row only when no row already has AStrReportName in column 0. The search
    ''' stops at the first match, and existing rows are left unchanged. Column order matches what
    ''' GetExportSettingFromGrid reads back.
    ''' </summary>
    Private Sub AddReportToGrid(ByVal iRow As Integer, ByVal AStrReportName As String, ByVal AStrExportPath As String, ByVal AStrPrintSetting As String, ByVal PublishURL As String, ByVal PublishOption As String, ByVal AStrFileOption As String, ByVal FileName As String, ByVal AStrPublishFormat As String)

        On Error GoTo Err_Renamed

        Dim bAdded As Boolean
        bAdded = False

        Dim iRowVal As Integer
        For iRowVal = 1 To grdTempExport.Rows - 1

            If grdTempExport.TextMatrix(iRowVal, 0) = AStrReportName Then

                bAdded = True

                Exit For

            End If

        Next

        If Not bAdded Then


            grdTempExport.AddItem("")

            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 0) = AStrReportName

            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 1) = AStrExportPath
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 2) = PublishURL
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 3) = PublishOption
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 4) = AStrPrintSetting
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 5) = AStrFileOption
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 6) = FileName
            grdTempExport.TextMatrix(grdTempExport.Rows - 1, 7) = AStrPublishFormat
        End If
        Exit Sub
Err_Renamed:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub
#End Region

End Class
