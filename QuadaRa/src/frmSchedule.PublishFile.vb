Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

#Region "************************************************VARIABLE DECLARATIONS**************************************************"

#Region "Variables"
#Region " Windows Form Designer generated code "

#End Region

    'mbln

    'MStr
#End Region

#End Region
#Region " PublishBasedOnFileOption "

    ''' <summary>
    ''' Writes at most one tblReportDetails row, builds and runs the tab's query into the grid, and
    ''' turns the group-by value into display text for the export header. It then exports, and may
    ''' close and upload the file, and prints once. blnPublished and blnWriteToDatabase are ByRef so
    ''' the caller's flags stop repeated uploads and log rows; LStrDispCriteria and LStrQuery are
    ''' ByVal, so changes to them stay local.
    ''' </summary>
    Private Sub PublishBasedOnFileOption(ByVal LStrGroupBy As String, ByVal LStrDispCriteria As String, ByVal LStrCriteria As String, ByVal LStrQuery As String, ByVal blnIsArea As Boolean, ByVal blnIsLibrary As Boolean, ByVal AStrApplicable As String, ByVal AStrExportedPath As String, ByVal ExportPath As String, ByVal LObjRsCriteria As Object, ByVal ExportSettings As String, ByVal PrintSettings As String, ByVal AStrScope As String, ByVal LObjCn As Object, ByVal FileName As String, ByVal PublishURL As String, ByVal PublishOption As String, ByVal strReportName As String, ByRef blnPublished As Boolean, ByRef blnWriteToDatabase As Boolean, ByVal Format As String, ByVal strListType As String)

        Dim LStrFirstCol As String
        Dim LStrSecondCol As String
        Dim LStrThirdCol As String
        Dim Arr() As String
        Dim i As Integer
        Dim rs As Object

        On Error GoTo PanErr
        LStrDispCriteria = LStrCriteria

        ' The flag is cleared only after a row is saved, so later calls add no duplicate row; if
        ' the recordset is not open (State 1), it stays set.
        If blnWriteToDatabase = True Then

            rs = MObjGlobal.OpenQuery("Select * from tblReportDetails", LObjCn)

            If rs.State = 1 Then

                rs.AddNew
                rs.Fields("TaskName").value = LStrTaskName
                rs.Fields("ReportName").value = MStrTabName & " (" & MStrReportName & ")"
                rs.Fields("URL").value = MStrUrl
                rs.Fields("Criteria").value = LStrCriteria
                rs.Fields("ExportSettings").value = ExportSettings
                rs.Fields("FileOptions").value = MStrFileOption
                rs.Fields("Scope").value = MI_ConnectionType
                rs.Fields("Filter").value = LStrGroupBy

                If MBExport = True Then

                    ' Joins folder and file with exactly one backslash: "C:\Out" or "C:\Out\" with
                    ' "r.xls" both give "C:\Out\r.xls".
                    rs.Fields("ExportedPath").value = IIf(AStrExportedPath.EndsWith("\"), AStrExportedPath & FileName, AStrExportedPath & "\" & FileName)

                Else

                    rs.Fields("ExportedPath").value = ""

                End If


                If PublishURL <> "" Then

                    ' Records the published file location, for example report "Sales" with Format
                    ' "xls" gives PublishURL followed by "/Sales.xls".
                    rs.Fields("PublishedTo").value = PublishURL & "/" & strReportName & "." & Format

                Else

                    rs.Fields("PublishedTo").value = ""

                End If

                rs.Fields("IsApplicable").value = AStrApplicable
                rs.Fields("StartTime").value = RsDtStartTime

                rs.Update()
                rs.close()
                rs = Nothing

                blnWriteToDatabase = False

            End If

        End If

        Lbl_Report.Text = MStrReportName
        Lbl_Tab.Text = MStrTabName
        ' MStrTableName must be set here, before GetQuery, because the query builders read it.
        MStrTableName = ARKSPSupport.clsInfo.GetTableName(MStrReportKey, Trim(MStrTabName), blnIsArea)

        If LStrCriteria <> "" Then
            LStrCriteria = ProcessCriteriaString(LStrCriteria)
        Else
            LStrCriteria = ""
            LStrDispCriteria = "None"
        End If

        InitGrid()

        LStrQuery = GetQuery(MStrReportName, Trim(MStrTabName), MBIsCustom, MStrReportKey, MStrTableName, LStrGroupBy, MStrUrl, MI_ConnectionType, LObjCn, strListType)

        If Len(LStrCriteria) > 0 Then
            ' If the lowercased query text contains "where" anywhere, the criteria are joined with
            ' And; otherwise a Where clause is started.
            LStrQuery = LStrQuery & IIf(InStr(LCase(LStrQuery), "where") > 0, " And ", " Where ") & " ( " & LStrCriteria & " )"
        End If

        If Trim(MStrTabName) = "List Hits Summary" Then
            ' Added after the criteria so the Where clause comes before Group BY.
            LStrQuery = LStrQuery & " Group BY [List URL], [List Hits]"
        End If

        FillGrid(LStrQuery)

        ' The query is already built, so from here LStrGroupBy only becomes display text for the
        ' export.
        If LStrGroupBy <> "" Then

            Arr = Split(LStrGroupBy, vbCrLf)

            Select Case MStrTabName

                Case "Newly Added Items", "Last Modified Items", "Version History", "List Visits"

                    If InStr(LStrGroupBy, vbCrLf) > 0 Then

                        ' The loop runs once: Exit For keeps just the first two lines, a column
                        ' and a number. For "Title" and "30" the result is Group by with the
                        ' quoted "Title", then a tab-indented "In Last 30 days".
                        For i = 0 To UBound(Arr)

                            LStrFirstCol = Arr(i)
                            LStrSecondCol = Arr(i + 1)
                            Exit For

                        Next

                        LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrFirstCol)

                    End If

                    If MStrTabName = "Version History" Then

                        LStrGroupBy = LStrGroupBy & vbCrLf & vbTab & "Rank Top " & LStrSecondCol & " records"

                    Else

                        LStrGroupBy = LStrGroupBy & vbCrLf & vbTab & "In Last " & LStrSecondCol & " days"

                    End If

                Case "List Hits Summary"

                    ' The whole value is a day count, so "7" becomes "In Last 7 days".
                    LStrGroupBy = "In Last " & LStrGroupBy & " days"

                Case "Stale Lists"

                    If InStr(LStrGroupBy, vbCrLf) > 0 Then

                        Arr = Split(LStrGroupBy, vbCrLf)

                        For i = 0 To UBound(Arr)

                            LStrFirstCol = Arr(i)
                            LStrSecondCol = Arr(i + 1)
                            LStrThirdCol = Arr(i + 2)
                            Exit For

                        Next

                    End If

                    ' The second and third lines are joined with no space between them before "
                    ' days".
                    LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrFirstCol) & vbCrLf & vbTab & "Stale Lists " & LStrSecondCol & LStrThirdCol & " days"

                Case Else

                    LStrGroupBy = "Group by " & MObjGlobal.Quotes(LStrGroupBy)

            End Select

        End If

        If PublishURL <> "" Then

            ' Only publishing tasks export. The tab name loses its " (Library only)" and " (Site
            ' only)" suffixes. An empty scope shows as "Not Applicable" and an empty grouping as
            ' "None".
            MObjExporter.Export(Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), MStrUrl, LStrDispCriteria, IIf(AStrScope = "", "Not Applicable", AStrScope), IIf(LStrGroupBy = "", "None", LStrGroupBy))

        End If

        'For Scheduling
        If MStrFileOption = "SEPARATE FILE" Or MStrReportKey = "VIRTUALSERVER" Or MStrReportKey = "PORTAL" Or MStrReportKey = "SSO" Then

            ' For separate files and the VIRTUALSERVER, PORTAL and SSO keys, each call closes its
            ' export. The file is then uploaded at most once while blnPublished is false.
            If PublishURL <> "" Then

                ' The export is closed before the upload so the file on disk is complete.
                MObjExporter.CloseExport()
                MObjExporter = Nothing

                If blnPublished = False Then

                    ARKSPSupport.clsInfo.UploadFile(MObjGlobal, AStrExportedPath, strReportName & "." & Format, PublishURL, PublishOption)
                    blnPublished = True

                End If

            End If

        End If

        ' MBlnPrinted is a form field, so the report prints once at most, and only in the full
        ' version.
        If MBlnPrinted = False Then

            If MBPrint = True And GBlnFullVersion = True Then

                PrintReport(MStrReportKey, MStrReportName, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), MStrUrl)
                MBlnPrinted = True
            End If

        End If

        ' The progress bar moves one step per call. Errors are resumed, so this step also runs
        ' after a failure.
        GProgress.PerformStep()

        Exit Sub

        'Handling the Error
PanErr:
        ' Logs the failing line and error, then Resume Next goes on with the next statement.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")

        Resume Next

    End Sub


#End Region

#Region " SubQuery "
    ''' <summary>
    ''' Uses the form's current MStrUrl, so it must be set before this is called.
    ''' </summary>
    Private Function SubQuery(ByVal AStrConnectionType As Integer) As String
        Return ARKSPSupport.clsWSSFunctions.SubQuery(MObjGlobal, MStrUrl, AStrConnectionType)
    End Function
#End Region
#Region " SubQueryForList "
    ''' <summary>
    ''' blnJoin defaults to True and is passed straight through with the current MStrUrl.
    ''' </summary>
    Private Function SubQueryForList(ByVal strGroupBy As String, ByVal ReportName As String, Optional ByVal blnJoin As Boolean = True) As String
        Return ARKSPSupport.clsWSSFunctions.GetSubQueryForLists(MObjGlobal, MStrUrl, strGroupBy, ReportName, blnJoin)
    End Function
#End Region
End Class
