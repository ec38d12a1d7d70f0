Imports System.Data.OleDb
Imports System.IO
Imports ARKSPSupport.clsInfo


Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form
    'Unique Variables
    Private Function ProcessCriteriaString(ByVal AStrCriteria As String) As String
        ' Turns saved criteria text into a SQL condition fragment. Each line is split by
        ' GetPartsOfCondition, its operator and value are rewritten, and its field is wrapped in
        ' brackets. Every piece is added with a leading space, and an empty input returns an empty
        ' string.
        Dim LStrArray() As String
        Dim Count As Integer
        Dim LStrWhere As String
        Dim LStrField As String, LStrOperator As String, LStrValue As String, LStrBool As String
        Dim LStrGroup As String
        Dim LStrCriteria1 As String = ""

        ' One condition a line; a single condition has no line break and is a criterion too.
        If AStrCriteria <> "" Then
            LStrArray = Split(AStrCriteria, vbCrLf)
            For Count = 0 To UBound(LStrArray)
                Call GetPartsOfCondition(LStrArray(Count), LStrWhere, LStrGroup, LStrField, LStrOperator, LStrValue, LStrBool)
                ' Word operators become LIKE patterns. For example, "starts with" with "abc" gives
                ' Like abc%, and for like and not like the value "a*b?" becomes "a%b_". Any other
                ' operator is passed through unchanged.
                Select Case (LStrOperator)
                    Case "starts with"
                        LStrValue = LStrValue & "%"
                        LStrOperator = "Like"
                    Case "does not start with"
                        LStrValue = LStrValue & "%"
                        LStrOperator = "Not Like"
                    Case "ends with"
                        LStrValue = "%" & LStrValue
                        LStrOperator = "Like"
                    Case "does not end with"
                        LStrValue = "%" & LStrValue
                        LStrOperator = "Not Like"
                    Case "like", "not like"
                        LStrValue = Replace(Replace(LStrValue, "*", "%"), "?", "_")
                    Case Else

                End Select
                ' The field name decides how the value is written: bare for the numeric fields,
                ' wrapped in # for the date fields, and through Quotes for everything else.
                ' Tracing "AND ([Count] >= '5'))" gives " AND ( [Count] >= 5 ))".
                Select Case (LStrField)
                    Case "Port Number", "Sub Webs", "Site Groups", "Alerts", "Maximum Alerts", "Maximum Upload size (MB)", "Security Validation Time-out (mins)", "Current Number of Sites", "Site Level Warning", "Maximum Number of Sites", "Data Source Time-out (secs)", "Limit Response Size (KB)", "Disk Used (in MB)", "Disk Quota (in MB)", "Disk Warning (in MB)", "Web Size (in MB)", "Sub Webs", "Number of Lists", "Number of Alerts", "Number of Users", "Number of Site Groups", "Number of Folders", "Number of Items", "% Space Used in Site Quota", "List Size (MB)", "Number of Columns", "Size (in MB)", "Number of Versions", "Not used (in days)", "Number of Items", "Count", "Number of items", "Number of versions", "Quota (in MB)", "Recent Month Hits", "Total Hits", "Recent Days Hits", "Size (in KB)", "Current Version", "Recent Hits", "Recent Day Hits", "Total Hits", "Page Size (in KB)", "Total Size (in KB)", "Page Hits", "List Hits", "Item Hits", "Total Visit Count", "Visit Count", "Version ID"
                        LStrCriteria1 = LStrCriteria1 & " " & LStrWhere & " " & LStrGroup & " [" & LStrField & "] " & LStrOperator & " " & LStrValue & " " & LStrBool
                    Case "Last Accessed Date", "Last Modified Date", "Last Deleted Date", "Last Compilation", "Last Rule Update", "Recent Day", "Created On", "Created Date", "Last Modified", "Visited Date", "Deleted Date"
                        LStrCriteria1 = LStrCriteria1 & " " & LStrWhere & " " & LStrGroup & " [" & LStrField & "] " & LStrOperator & " #" & LStrValue & "# " & LStrBool
                    Case Else
                        LStrCriteria1 = LStrCriteria1 & " " & LStrWhere & " " & LStrGroup & " [" & LStrField & "] " & LStrOperator & " " & MObjGlobal.Quotes(LStrValue) & " " & LStrBool
                End Select
            Next Count
        End If
        Return LStrCriteria1
    End Function

    ''' <summary>
    ''' Runs one export pass. It may log the pass to tblReportDetails, then builds and runs the grid
    ''' query, formats the filter text for display, and hands the grid to the exporter. The caller
    ''' passes the same blnWriteToDatabase variable into every pass, so clearing it here means only
    ''' the first pass writes a log row.
    ''' </summary>
    Private Sub ExportBasedOnFileOption(ByVal LStrGroupBy As String, ByVal LStrDispCriteria As String, ByVal LStrCriteria As String, ByVal LStrQuery As String, ByVal blnIsArea As Boolean, ByVal blnIsLibrary As Boolean, ByVal AStrApplicable As String, ByVal AStrExportedPath As String, ByVal ExportPath As String, ByVal LObjRsCriteria As Object, ByVal ExportSettings As String, ByVal PrintSettings As String, ByVal AStrScope As String, ByVal LObjCn As Object, ByVal FileName As String, ByVal PublishURL As String, ByVal PublishOption As String, ByVal strReportName As String, ByRef blnPublished As Boolean, ByRef blnWriteToDatabase As Boolean, ByVal Format As String, ByVal PublishFormat As String, ByVal strListType As String)
        Dim LStrTopField As String, LStrNumRecs As String, LStrOperator As String
        On Error GoTo ErrHandler

        Dim LObjRsReportDetails As Object
        ' The raw text is kept because it is what gets displayed, while LStrCriteria is replaced
        ' further down by its SQL form.
        Dim LStrOriginalCriteria As String = LStrCriteria
        Dim LStrArr() As String
        Dim i As Integer
        If blnWriteToDatabase = True Then
            LObjRsReportDetails = MObjGlobal.OpenQuery("Select * from tblReportDetails", LObjCn)
            ' ADO state 1 means the recordset is open; if it did not open, nothing is logged and
            ' the flag stays True.
            If LObjRsReportDetails.State = 1 Then
                'Write Export details to tblReportDetails.
                LObjRsReportDetails.AddNew()
                LObjRsReportDetails.Fields("TaskName").value = LStrTaskName
                LObjRsReportDetails.Fields("ReportName").value = MStrTabName & " (" & MStrReportName & ")"
                LObjRsReportDetails.Fields("URL").value = MStrUrl
                LObjRsReportDetails.Fields("Criteria").value = LStrCriteria
                LObjRsReportDetails.Fields("ExportSettings").value = ExportSettings
                LObjRsReportDetails.Fields("FileOptions").value = MStrFileOption
                LObjRsReportDetails.Fields("Scope").value = MI_ConnectionType
                LObjRsReportDetails.Fields("Filter").value = LStrGroupBy
                If MBExport Then
                    ' A backslash is added only when the folder lacks one, so "Reports" and
                    ' "Reports\" both give "Reports\Usage.pdf".
                    LObjRsReportDetails.Fields("ExportedPath").value = IIf(AStrExportedPath.EndsWith("\"), AStrExportedPath & FileName, AStrExportedPath & "\" & FileName)
                Else
                    LObjRsReportDetails.Fields("ExportedPath").value = ""
                End If
                If PublishURL <> "" Then
                    ' The published name uses PublishFormat, which can differ from the export type
                    ' used in FileName.
                    LObjRsReportDetails.Fields("PublishedTo").value = PublishURL & "/" & strReportName & "." & PublishFormat
                Else
                    LObjRsReportDetails.Fields("PublishedTo").value = ""
                End If
                LObjRsReportDetails.Fields("IsApplicable").value = AStrApplicable
                LObjRsReportDetails.Fields("StartTime").value = RsDtStartTime
                LObjRsReportDetails.Update()
                LObjRsReportDetails.close()
                LObjRsReportDetails = Nothing
                blnWriteToDatabase = False
            End If
        End If
        Lbl_Report.Text = MStrReportName
        Lbl_Tab.Text = MStrTabName
        MStrTableName = GetTableName(MStrReportKey, Trim(MStrTabName), blnIsArea)

        ' The LStrDispCriteria passed in is always replaced here, with either the raw criteria or
        ' "None".
        If LStrCriteria <> "" Then
            LStrCriteria = ProcessCriteriaString(LStrCriteria)
            LStrDispCriteria = LStrOriginalCriteria
        Else
            LStrCriteria = ""
            LStrDispCriteria = "None"
        End If

        Call InitGrid()
        ' GetQuery receives the raw LStrGroupBy, which is why the display rewriting of the filter
        ' comes only after the grid is filled.
        LStrQuery = GetQuery(MStrReportName, Trim(MStrTabName), MBIsCustom, MStrReportKey, MStrTableName, LStrGroupBy, MStrUrl, MI_ConnectionType, LObjCn, strListType)
        If Len(LStrCriteria) > 0 Then ' Add criteria clause if it is present
            ' If "where" appears anywhere in the lowercased query, the criteria are joined with
            ' And; otherwise a Where clause is started. For example, "Select * from T" becomes
            ' "Select * from T Where  ( ... )".
            LStrQuery = LStrQuery & IIf(InStr(LCase(LStrQuery), "where") > 0, " And ", " Where ") & " ( " & LStrCriteria & " )"
        End If
        ' The Group BY clause is added after the criteria so that it follows any Where clause.
        If Trim(MStrTabName) = "List Hits Summary" Then
            LStrQuery = LStrQuery & " Group BY [List URL], [List Hits]"
        End If
        Call FillGrid(LStrQuery)
        If LStrGroupBy <> "" Then
            LStrArr = Split(LStrGroupBy, vbCrLf)
            Select Case (MStrTabName)
                Case "Newly Added Items", "Last Modified Items", "Last Deleted Items", "Last Deleted Items (Library only)", _
                    "List Visits", "Version History (Library only)", "Version History", _
                    "Top List Items", "Top List Size"
                    ' A multi-line filter holds the field on its first line and a count on its
                    ' second. The loop stops after its first pass, so only those two lines are
                    ' read.
                    If InStr(LStrGroupBy, vbCrLf) > 0 Then
                        'select the group by field
                        For i = 0 To UBound(LStrArr)
                            LStrTopField = LStrArr(i)
                            LStrNumRecs = LStrArr(i + 1)  'hence the number of records.
                            Exit For
                        Next
                        LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrTopField)
                    End If
                    ' For the version history tabs, the second line is a record count for ranking
                    ' instead of a number of days.
                    If (MStrTabName = "Version History") Or (MStrTabName = "Version History (Library only)") Then
                        LStrGroupBy = LStrGroupBy & ", " & vbTab & "Rank Top " & LStrNumRecs & " records"
                    Else
                        LStrGroupBy = LStrGroupBy & ", In" & vbTab & "Last " & LStrNumRecs & " days"
                    End If
                Case "List Hits Summary"
                    ' Here the whole filter is a day count, so "7" becomes "In", a tab, then "Last
                    ' 7 days".
                    LStrGroupBy = "In" & vbTab & "Last " & LStrGroupBy & " days"
                Case "Stale Lists"
                    ' A Stale Lists filter has three lines: field, operator and number. The
                    ' operator is joined directly to the number in the heading.
                    If InStr(LStrGroupBy, vbCrLf) > 0 Then
                        LStrArr = Split(LStrGroupBy, vbCrLf)
                        For i = 0 To UBound(LStrArr)
                            LStrTopField = LStrArr(i)
                            LStrOperator = LStrArr(i + 1)
                            LStrNumRecs = LStrArr(i + 2)
                            Exit For
                        Next
                    End If
                    LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrTopField) & vbTab & ", Stale Lists " & LStrOperator & LStrNumRecs & " days"
                Case Else
                    LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrGroupBy)
            End Select
        End If

        If MBExport Then
            ' The tab name loses its " (Library only)" and " (Site only)" suffixes, and an empty
            ' scope or filter is shown as "Not Applicable" or "None".
            MObjExporter.Export(Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), MStrUrl, LStrDispCriteria, IIf(AStrScope = "", "Not Applicable", AStrScope), IIf(LStrGroupBy = "", "None", LStrGroupBy))
        End If

        ' Printing needs both MBPrint and GBlnFullVersion, and it happens once; after that,
        ' MBlnPrinted blocks later passes.
        If Not MBlnPrinted Then
            If MBPrint And GBlnFullVersion Then
                PrintReport(MStrReportKey, MStrReportName, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), MStrUrl)
                MBlnPrinted = True
            End If
        End If
        ' The progress bar moves one step for each export pass.
        GProgress.PerformStep()
        Exit Sub
ErrHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' After the error is logged, execution continues at the statement after the one that
        ' failed. So a failed query or log write does not stop the grid fill, the export or the
        ' progress step.
        Resume Next
    End Sub

End Class
