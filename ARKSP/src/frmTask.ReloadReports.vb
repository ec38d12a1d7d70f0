' Refills the task form's grids from a task's saved rows: site-area reports, list reports,
' criteria, and export and schedule settings are each read from their own table, filtered by task
' name, with one grid row appended per record. Each reload method takes a connection from the
' caller, walks the recordset to EOF, advances the main form's progress bar once per record, then
' sizes the grid. Errors are logged through GObjGlobal.Log_Error with Err.Erl, which reports the
' numeric label of the failing statement, and Resume Next carries on with the following statement.
' Two helpers look up a report's source key in the filter database and check a chosen day of month
' against the selected months.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one row to grdSiteUrl for each tblSiteArea record of the task (report name, scope,
    ''' URL); existing rows are not cleared here. With a Nothing connection no rows are added, but
    ''' the columns are still resized.
    ''' </summary>
    Private Sub ReloadSiteAreaReports(ByVal AObjCn As Object, ByVal AStrTaskName As String)
        On Error GoTo PROC_ERR
        Dim LObjRs1 As Object

1:      If Not AObjCn Is Nothing Then

2:          LObjRs1 = GObjGlobal.OpenQuery("Select * from tblSiteArea where TaskName = " & GObjGlobal.Quotes(AStrTaskName), AObjCn)
3:          While Not LObjRs1.EOF
30:             grdSiteUrl.AddItem("")
31:             grdSiteUrl.TextMatrix(grdSiteUrl.Rows - 1, 0) = LObjRs1("ReportName").Value.ToString()
32:             grdSiteUrl.TextMatrix(grdSiteUrl.Rows - 1, 1) = LObjRs1("Scope").Value.ToString()
33:             grdSiteUrl.TextMatrix(grdSiteUrl.Rows - 1, 2) = LObjRs1("URL").Value.ToString()

                ' Advances the main form's progress bar once per record read.
                MDIform.UpdateProgressBar()
                LObjRs1.MoveNext()
            End While
            LObjRs1.Close()
            LObjRs1 = Nothing
        End If
        ' Column widths are fitted to the content of every column once all rows are in.
        grdSiteUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
        grdSiteUrl.AutoSize(0, grdSiteUrl.Cols - 1)

        Exit Sub
' Logs the failure, then resumes after the failing statement, so a bad field leaves its cell as
' the empty string given by AddItem and the loop continues.
PROC_ERR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub

    ''' <summary>
    ''' Same pattern as the site-area reload, over tblList, with a fourth column for ListTemplate.
    ''' </summary>
    Private Sub ReloadListReports(ByVal AObjCn As Object, ByVal AStrTaskName As String)
        On Error GoTo PROC_ERR
        Dim LObjRs1 As Object

1:      If Not AObjCn Is Nothing Then
2:          LObjRs1 = GObjGlobal.OpenQuery("Select * from tblList where TaskName = " & GObjGlobal.Quotes(AStrTaskName), AObjCn)
3:          While Not LObjRs1.EOF
30:             GrdListUrl.AddItem("")
31:             GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 0) = LObjRs1("ReportName").Value.ToString()
32:             GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 1) = LObjRs1("Scope").Value.ToString()
33:             GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 2) = LObjRs1("URL").Value.ToString()
34:             GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 3) = LObjRs1("ListTemplate").Value.ToString()
                MDIform.UpdateProgressBar()
                LObjRs1.MoveNext()
            End While
            LObjRs1.Close()
            LObjRs1 = Nothing
        End If
        GrdListUrl.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
        GrdListUrl.AutoSize(0, GrdListUrl.Cols - 1)

        Exit Sub
PROC_ERR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next

    End Sub

    ''' <summary>
    ''' Builds one grdCriteria row per tblCriteria record: a "Tab (Report)" label, URL, criteria
    ''' text, filter text, scope, list template, and a summary in column 6 whose wording depends on
    ''' the tab name prefix. Unlike the other reloads, it does not check the connection for Nothing.
    ''' </summary>
    Private Sub ReloadCriteria(ByVal AObjCn As Object, ByVal AStrTaskName As String)
        On Error GoTo PROC_ERR
        Dim LStrTabName As String
        Dim i As Integer
        Dim LStrCriteria() As String
        Dim LObjRs As Object
        Dim LStrCriteria1 As String
        Dim LStrSelected As String
        Dim LStrFilter() As String
        Dim LStrURL As String, lStrGroupBy As String
        Dim LStrReportName As String
        Dim LStrFilterText As String = ""
        Dim LBoolLast30 As String = False

1:      LObjRs = GObjGlobal.OpenQuery("Select * from tblCriteria where TaskName =" & GObjGlobal.Quotes(AStrTaskName), AObjCn)
2:      While Not LObjRs.EOF

            ' These accumulators are declared once outside the loop, so they are reset for each
            ' record, or text from the previous record would carry over.
            lStrGroupBy = ""
            LStrFilterText = ""
            LBoolLast30 = False

3:          LStrCriteria1 = LObjRs("Criteria").Value.ToString()
4:          LStrReportName = LObjRs("ReportName").Value.ToString()
5:          LStrURL = LObjRs("URL").Value.ToString()
6:          LStrTabName = LObjRs("TabName").Value.ToString()

7:          LStrFilter = Split(LObjRs("Filter").Value.ToString(), vbCrLf)

12:         LStrCriteria = Split(LStrCriteria1, vbCrLf)

13:         For i = 0 To UBound(LStrCriteria)
14:             lStrGroupBy = IIf(lStrGroupBy = "", LStrCriteria(i), lStrGroupBy & vbCrLf & LStrCriteria(i))
15:
            Next

16:         For i = 0 To UBound(LStrFilter)
17:             LStrFilterText = IIf(LStrFilterText = "", LStrFilter(i), LStrFilterText & vbCrLf & LStrFilter(i))
            Next
            ' Grid properties are applied only while the grid is still empty, before its first row
            ' is added.
            If grdCriteria.Rows = 0 Then
                SetGridProperties()
            End If
            grdCriteria.AddItem("")
            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 0) = LStrTabName & " (" & LStrReportName & ")"
            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 1) = LStrURL

            ' lStrGroupBy is the criteria text split on CRLF and joined back. Leading empty lines
            ' drop out because a piece is absorbed while the accumulator is still empty, so CRLF &
            ' "Owner" becomes "Owner".
            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 2) = lStrGroupBy
            If LBoolLast30 Then grdCriteria.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, grdCriteria.Rows - 1, 2) = RGB(255, 0, 0)
            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 3) = LStrFilterText

            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 4) = LObjRs("Scope").Value.ToString()
            grdCriteria.TextMatrix(grdCriteria.Rows - 1, 5) = LObjRs("List Template").Value.ToString()
            Dim lStrSubject As String = ""

            ' The subject reads the first two filter lines as the group-by field and a day count;
            ' filter "Author" CRLF "30" gives "Group By: Author", a blank line, then "In Last 30
            ' Days". The loop body runs once because of Exit For. With fewer than two filter lines
            ' the index raises an error, Resume Next skips the assignment, and the cell gets the
            ' empty subject.
            If LStrTabName.StartsWith("Last Modified Items") Or LStrTabName.StartsWith("Newly Added Items") Or LStrTabName.StartsWith("List Visits") Or LStrTabName.StartsWith("Last Deleted Items") Then
                For i = 0 To UBound(LStrFilter)
                    lStrSubject = "Group By: " & LStrFilter(0) & vbCrLf & vbCrLf & "In Last " & LStrFilter(1) & " Days"
                    Exit For
                Next
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = lStrSubject
            ElseIf LStrTabName.StartsWith("List Hits Summary") Then
                ' This branch uses the raw Filter field as the day count without splitting it.
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = "In Last " & LObjRs("Filter").Value.ToString() & " Days"
            ElseIf LStrTabName.StartsWith("Version History") Or LStrTabName.StartsWith("Top List Items") Or LStrTabName.StartsWith("Top List Size") Then
                For i = 0 To UBound(LStrFilter)
                    lStrSubject = "Group By: " & LStrFilter(0) & vbCrLf & vbCrLf & "Top " & LStrFilter(1) & " Records"
                    Exit For
                Next
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = lStrSubject
            ElseIf LStrTabName.StartsWith("Stale Lists") Then
                ' Stale Lists reads three filter lines: the group-by field, then two values placed
                ' before "Days".
                For i = 0 To UBound(LStrFilter)
                    lStrSubject = "Group By: " & LStrFilter(0) & vbCrLf & vbCrLf & "Stale Lists " & LStrFilter(1) & " " & LStrFilter(2) & " Days"
                    Exit For
                Next
                grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = lStrSubject
            Else
                ' Any other tab shows the whole rejoined filter text as the group-by, or nothing
                ' when the filter is empty.
                If (LStrFilterText = "") Then
                    grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = ""
                Else
                    grdCriteria.TextMatrix(grdCriteria.Rows - 1, 6) = "Group By: " & LStrFilterText
                End If
            End If

            MDIform.UpdateProgressBar()
            LObjRs.MoveNext()
        End While
        LObjRs.Close()
        LObjRs = Nothing

        ' Rows are sized by height because the criteria and summary cells hold multi-line text.
        grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdCriteria.AutoSize(0, grdCriteria.Cols - 1)

        Exit Sub
PROC_ERR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, LStrURL)
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds one grdTempExport row per tblSchedule record, holding the full report label plus text
    ''' summaries of the export, publish, printer and file settings.
    ''' </summary>
    Private Sub ReloadExportDetails(ByVal AObjCn As Object, ByVal AStrTaskName As String)
        On Error GoTo PROC_ERR

        Dim LObjRs As Object
        Dim LStrExportOption As String
        Dim LStrPageOption As String
        Dim LStrPrinter As String
        Dim LStrFileOption As String
        Dim LStrPublish As String
        Dim LStrPublishOption As String
        Dim LStrPublishPath As String
        Dim LStrCategory As String
        Dim LBoolFlag As Boolean = False
        Dim LStrpos As String
        Dim LINc As Integer = 0
        ' The report name is the text inside the last " (" with its final character dropped. For
        ' "Top List Size (Sales)", " (" is at zero-based 13, so Mid starts at one-based 16 and
        ' yields "Sales)", then "Sales". Without " (" the index is -1, so the first and last
        ' characters are cut instead.
        Dim LStrTmp As Object, LStrTmp1 As String, LStrTmp2 As String, LStrFileName As String, LStrPublishType As String, LStrReportName As String

1:      If Not AObjCn Is Nothing Then
2:          LObjRs = GObjGlobal.OpenQuery("Select * from tblSchedule where TaskName = " & GObjGlobal.Quotes(AStrTaskName), AObjCn)
3:          While Not LObjRs.EOF
4:              LStrTmp1 = LObjRs("ReportName").value.ToString()
5:              LStrReportName = Mid(LStrTmp1, LStrTmp1.LastIndexOf(" (") + 3)
6:              LStrReportName = Mid(LStrReportName, 1, Len(LStrReportName) - 1)

7:              LStrCategory = GetReportCategory(LStrReportName)


8:              If LObjRs("ExportType").Value.ToString() = "" Or LObjRs("ExportPath").Value.ToString() = "" Then
                    ' The export summary stays blank unless both ExportType and ExportPath are
                    ' filled.
                    LStrExportOption = ""
                Else
9:                  LStrExportOption = "Export as: " & LObjRs("ExportType").Value.ToString() & vbCrLf & vbCrLf & "Path: " & LObjRs("ExportPath").Value.ToString()
                End If

10:             LStrPrinter = LObjRs("PrinterName").Value.ToString()
11:             LStrFileOption = LObjRs("FileOption").value.ToString()

12:             LStrPublish = LObjRs("Publish to").value.ToString()
13:             LStrPublishOption = LObjRs("Publish Option").value.ToString()
14:             LStrFileName = LObjRs("File Name").value.ToString()
                LStrPublishType = LObjRs("Publish Type").value.ToString()

                ' The publish summary is built only when a publish URL is set; the publish type
                ' and option still fill their own columns either way.
                If LStrPublish <> "" Then
                    LStrPublishPath = "Publish as: " & LStrPublishType & vbCrLf & vbCrLf & "URL: " & LStrPublish & vbCrLf & vbCrLf & "File Option: " & LStrPublishOption
                Else
                    LStrPublishPath = ""
                End If

                ' Column 0 keeps the full stored label, not the extracted report name.
                grdTempExport.AddItem("")
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 0) = LStrTmp1
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 1) = LStrExportOption
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 2) = LStrPublishPath
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 3) = LStrPublishOption
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 4) = LStrPrinter
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 5) = LStrFileOption
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 6) = LStrFileName
                grdTempExport.TextMatrix(grdTempExport.Rows - 1, 7) = LStrPublishType


                MDIform.UpdateProgressBar()
                LObjRs.MoveNext()

            End While
            LObjRs.Close()
            LObjRs = Nothing
        End If

        Exit Sub
PROC_ERR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, LStrTmp)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the SrcReportKey from tblReportHdr for the report name, or the name itself when no
    ''' header row matches. It opens and closes its own connection to the filter database on every
    ''' call, so one connection is made per schedule record.
    ''' </summary>
    Private Function GetReportCategory(ByVal AStrReportName As String) As String
        On Error GoTo PROC_ERR
        Dim LObjCn As Object, LObjRs As Object

1:      LObjCn = GObjGlobal.OpenConnection(GStrFilterDBName)
2:      If Not LObjCn Is Nothing Then
3:          LObjRs = GObjGlobal.OpenQuery("Select SrcReportKey from tblReportHdr where ReportName=" & GObjGlobal.Quotes(AStrReportName), LObjCn)
4:          If Not LObjRs.Eof Then
5:              GetReportCategory = LObjRs.Fields("SrcReportKey").Value.ToString
6:
            Else
7:              GetReportCategory = AStrReportName
8:
            End If
9:
        End If

        ' If the connection could not be opened, the recordset is Nothing here, this Close raises
        ' an error, and the handler returns "".
        LObjRs.Close()
        LObjRs = Nothing
        LObjCn.Close()
        LObjCn = Nothing

        Exit Function
PROC_ERR:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Clears the active error so that On Error Resume Next takes effect during cleanup; each
        ' Close is skipped when its object is Nothing, and any failure is ignored.
        On Error GoTo -1
        On Error Resume Next
        If Not LObjRs Is Nothing Then LObjRs.Close()
        LObjRs = Nothing
        If Not LObjCn Is Nothing Then LObjCn.Close()
        LObjCn = Nothing
        Return ""
    End Function
    ''' <summary>
    ''' Returns True when the day in UDMonthDay forms a valid date with at least one month from the
    ''' pipe-separated list in GTaskInfo.GStrMonthsSel, using the current year. Otherwise it warns
    ''' the user and returns False.
    ''' </summary>
    Private Function ValidDayofMonth() As Boolean
        Dim LsTmp() As String
        Dim i As Integer
        LsTmp = Split(GTaskInfo.GStrMonthsSel, "|")
        For i = 0 To UBound(LsTmp)
            If IsDate(UDMonthDay.Text & "/" & Trim(LsTmp(i)) & "/" & Year(Now)) Then
                Exit For
            End If
        Next i

        ' i exceeds UBound only when no month passed. An empty selection splits into one empty
        ' piece, fails IsDate, and ends here.
        If i > UBound(LsTmp) Then
            MessageBox.Show("The day of the month specified does not occur in any of the months specified.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True

    End Function

End Class
