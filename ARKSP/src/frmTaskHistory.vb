' Shows the run history of scheduled tasks from tblTaskHistory in an upper grid and, for the
' selected run, the per-report details from tblReportDetails in a lower summary grid. On load, the
' task combo is filled from the schedule form's grid. Any change to either combo rebuilds the
' history grid in one of two column layouts, by task name or by start time, and moving the
' selection in that grid calls LoadSummary. LoadSummary stores the task name, task folder and
' folder stamp in fields that the delete action later uses to build a folder path. Errors are
' logged through GObjGlobal.Log_Error.
Option Explicit On 
Imports System.Reflection
Imports VSFlex7U
Imports System.IO
Imports System.ComponentModel
Public Class frmTaskHistory
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be set before the form loads, because Load reads the task names from its GrdSchedule
    ''' grid.
    ''' </summary>
    Public MObjFrmSch As frmSchedule
    ''' <summary>
    ''' Set by LoadSummary to the task name of the selected history row; the delete action uses it
    ''' as a folder name under the startup path.
    ''' </summary>
    Public strTaskName As String
    Public MblnTaskHistoryClosed As Boolean = True
    ''' <summary>
    ''' TaskFolder value of the run that LoadSummary last found, which is also the source of
    ''' strDTStamp.
    ''' </summary>
    Private strTaskFolder As String
    ''' <summary>
    ''' Last segment of strTaskFolder, such as "Run1" from "D:\Runs\Run1"; the delete action joins
    ''' it with strTaskName to find the run's folder.
    ''' </summary>
    Private strDTStamp As String
    ''' <summary>
    ''' False means the summary grid may not match the selected history row, so the next click on
    ''' the history grid reloads it; RowColChange and that click set it back to True.
    ''' </summary>
    Private blnLoaded As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Fills the task combo with "All" followed by each schedule row's first cell, then preselects
    ''' the task on the schedule form's current row. Setting cmbShowby.SelectedIndex fires
    ''' cmb_SelectedIndexChanged when the index changes, and that handler builds the history grid.
    ''' As a result, the Rows check below sees loaded data and can show the summary straight away.
    ''' </summary>
    Private Sub frmTaskHistory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resume Next in the handler logs a failing step and carries on with the next one, so the
        ' form still opens with whatever was filled.
        On Error GoTo ErrHandler
        1: If cmbTasks.Items.Count > 0 Then cmbTasks.Items.Clear()
        2: cmbTasks.Items.Add("All")
        ' Counting starts at 1 because row 0 of the schedule grid is its header.
        Dim intSchCount As Integer
        3: For intSchCount = 1 To MObjFrmSch.GrdSchedule.Rows - 1
            4: cmbTasks.Items.Add(MObjFrmSch.GrdSchedule.TextMatrix(intSchCount, 0))
        5: Next
        6: cmbTasks.Text = MObjFrmSch.GrdSchedule.TextMatrix(MObjFrmSch.GrdSchedule.Row, 0)
        7: cmbShowby.SelectedIndex = 0
        ' Resets the summary grid to just its header before LoadSummary appends rows to it.
        SetGridProperties()
        10: If grdTaskHistory.Rows > 1 Then LoadSummary()
        Exit Sub
ErrHandler:
        ' Err.Erl locates the failing statement by its label, and GetCurrentMethod supplies this
        ' method's name for the log entry.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the summary grid as nine columns with only a header row. Columns 5 to 8 are hidden
    ''' and hold file options, the task folder stamp, scope and the group-by text for each report.
    ''' LoadSummary only appends rows, so callers run this first to drop the previous run's rows.
    ''' </summary>
    Public Sub SetGridProperties()
        grdSummary.Cols = 9
        grdSummary.Rows = 0
        grdSummary.ColWidth(0) = 2000
        grdSummary.ColWidth(1) = 2000
        grdSummary.ColWidth(2) = 1300
        grdSummary.ColWidth(3) = 1700
        grdSummary.ColWidth(4) = 1500
        grdSummary.ColHidden(5) = True
        grdSummary.ColHidden(6) = True
        grdSummary.ColHidden(7) = True
        grdSummary.ColHidden(8) = True
        ' The tab-separated header is added as row 0, and FixedRows = 1 then keeps it out of
        ' sorting and selection.
        grdSummary.AddItem("Report Name" & vbTab & "URL" & vbTab & "Criteria" & vbTab & "Export File" & vbTab & "Published to" & vbTab & "File Options" & vbTab & "TaskFolder" & vbTab & "Scope" & vbTab & "GroupBy")
        grdSummary.FixedRows = 1
        Dim intColCount As Integer
        For intColCount = 0 To grdSummary.Cols - 1
            grdSummary.ColAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
        Next
    End Sub

    ''' <summary>
    ''' Task-name layout: name in column 0, start and end times in columns 1 and 2, then the "View
    ''' Log" and "Delete" link columns 3 and 4. LoadSummary, the delete action and
    ''' grdSummary_ClickEvent read the name and times by these indexes whenever cmbShowby is at
    ''' index 0.
    ''' </summary>
    Public Sub SetGridProperties_TaskName()
        grdTaskHistory.Cols = 5
        grdTaskHistory.Rows = 0
        grdTaskHistory.ColWidth(0) = 2500
        grdTaskHistory.ColWidth(1) = 2000
        grdTaskHistory.ColDataType(1) = DataTypeSettings.flexDTDate
        grdTaskHistory.ColWidth(2) = 2000
        grdTaskHistory.ColDataType(2) = DataTypeSettings.flexDTDate
        grdTaskHistory.ColWidth(3) = 1000
        grdTaskHistory.ColWidth(4) = 1000
        grdTaskHistory.AddItem("Task Name" & vbTab & "Start Time" & vbTab & "End Time" & vbTab & "View Log" & vbTab & "Action")
        grdTaskHistory.FixedRows = 1
        grdTaskHistory.Col = 0
        Dim intColCount As Integer
        For intColCount = 0 To grdTaskHistory.Cols - 1
            grdTaskHistory.ColAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
        Next
    End Sub
    ''' <summary>
    ''' Start-time layout: start in column 0, end in column 1, task name in column 2. The link
    ''' columns stay at 3 and 4, so the cursor and click handling for them works the same in both
    ''' layouts.
    ''' </summary>
    Public Sub SetGridProperties_StartTime()
        grdTaskHistory.Cols = 5
        grdTaskHistory.Rows = 0
        grdTaskHistory.ColWidth(0) = 2000
        grdTaskHistory.ColDataType(0) = DataTypeSettings.flexDTDate
        grdTaskHistory.ColWidth(1) = 2000
        grdTaskHistory.ColDataType(1) = DataTypeSettings.flexDTDate
        grdTaskHistory.ColWidth(2) = 2500
        grdTaskHistory.ColWidth(3) = 1000
        grdTaskHistory.ColWidth(4) = 1000
        grdTaskHistory.AddItem("Start Time" & vbTab & "End Time" & vbTab & "Task Name" & vbTab & "View Log" & vbTab & "Action")
        grdTaskHistory.FixedRows = 1
        grdTaskHistory.Col = 0
        Dim intColCount As Integer
        For intColCount = 0 To grdTaskHistory.Cols - 1
            grdTaskHistory.ColAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
        Next
    End Sub

    ''' <summary>
    ''' Loads history rows for the task-name layout. When index 0 ("All") is selected, every run is
    ''' read ordered by task name; otherwise only runs of the chosen task are read. Before a record
    ''' is added, the existing grid rows are scanned for one with the same task name and run time,
    ''' so two identical records appear once. Each row's RowData holds the path of the run's error
    ''' log, which LoadSummary opens when the View Log column is current.
    ''' </summary>
    Private Sub LoadTaskHistoryDetails_TaskName()
        On Error GoTo ErrHandler
        ' Reset to False after every record, so each record starts its own duplicate scan.
        Dim blnFound As Boolean = False
        Dim objGrdCount As Integer
        Dim objRec, objCon As Object
        1: objCon = GObjGlobal.OpenConnection(GStrFilterDBName)
        2: If Not objCon Is Nothing Then
            3: If cmbTasks.SelectedIndex = 0 Then
                4: objRec = GObjGlobal.OpenQuery("Select * from tblTaskHistory order by TaskName", objCon)
            5: Else
                6: objRec = GObjGlobal.OpenQuery("Select * from tblTaskHistory where TaskName = " & GObjGlobal.Quotes(cmbTasks.Text), objCon)
            7: End If
            8: Do Until objRec.EOF
                9: For objGrdCount = 1 To grdTaskHistory.Rows - 1
                    10: If StrComp(grdTaskHistory.TextMatrix(objGrdCount, 0), objRec.fields("TaskName").value.ToString()) = 0 And (grdTaskHistory.TextMatrix(objGrdCount, 1) = objRec.fields("TaskRunTime").Value) Then
                        11: blnFound = True
                        12: Exit For
                    13: End If
                15: Next
                16: If blnFound = False Then
                    17: grdTaskHistory.AddItem("")
                    18: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 0) = objRec.fields("TaskName").value.ToString()
                    19: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 1) = objRec.fields("TaskRunTime").Value
                    20: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 2) = objRec.fields("TaskEndTime").Value
                    21: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 3) = "View Log"
                    grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 4) = "Delete"
                    ' For example, a TaskFolder of "D:\Runs\T1" stores
                    ' "D:\Runs\T1\PRTErrorLog.txt".
                    grdTaskHistory.RowData(grdTaskHistory.Rows - 1) = objRec.fields("TaskFolder").Value.ToString() & "\PRTErrorLog.txt"
                22: End If
                23: blnFound = False
                ' Advances the main window's progress bar once per record read, including records
                ' skipped as duplicates.
                MDIform.UpdateProgressBar()
                24: objRec.MoveNext()
            25: Loop
            26: objRec.Close()
            27: objRec = Nothing
            28: objCon.Close()
            29: objCon = Nothing
        30: End If
        ' Styling only runs when data rows exist, because the cell range starts at row 1. Columns
        ' 3 and 4 of every data row are shown blue and underlined as links.
        If grdTaskHistory.Rows > 1 Then
            31: grdTaskHistory.Cell(CellPropertySettings.flexcpForeColor, 1, 3, grdTaskHistory.Rows - 1, 4) = RGB(0, 0, 255)
            32: grdTaskHistory.Cell(CellPropertySettings.flexcpFontUnderline, 1, 3, grdTaskHistory.Rows - 1, 4) = True
            Dim intColCount As Integer
            33: For intColCount = 0 To grdTaskHistory.Cols - 1
                34: grdTaskHistory.FixedAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
                35: grdTaskHistory.ColAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
            36: Next
        End If
        ' Sizes the columns to fit the loaded text. The resize handler is then called directly,
        ' passing Nothing, to turn on word wrap and fit the row heights as well.
        grdTaskHistory.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth
        grdTaskHistory.AutoSize(0, grdTaskHistory.Cols - 1)
        Call grdTaskHistory_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same load as the task-name version but for the start-time layout. "All" is ordered by run
    ''' time, and the duplicate check compares both the name in column 2 and the start time in
    ''' column 0 as text. Unlike the task-name version, this one does not advance the progress bar.
    ''' </summary>
    Private Sub LoadTaskHistoryDetails_StartTime()
        On Error GoTo ErrHandler
        Dim blnFound As Boolean = False
        Dim objGrdCount As Integer
        Dim objRec, objCon As Object
        1: objCon = GObjGlobal.OpenConnection(GStrFilterDBName)
        2: If Not objCon Is Nothing Then
            3: If cmbTasks.SelectedIndex = 0 Then
                4: objRec = GObjGlobal.OpenQuery("Select * from tblTaskHistory order by TaskRunTime", objCon)
            5: Else
                6: objRec = GObjGlobal.OpenQuery("Select * from tblTaskHistory where TaskName = " & GObjGlobal.Quotes(cmbTasks.Text), objCon)
            7: End If
            8: Do Until objRec.EOF
                9: For objGrdCount = 1 To grdTaskHistory.Rows - 1
                    10: If StrComp(grdTaskHistory.TextMatrix(objGrdCount, 2), objRec.fields("TaskName").value.ToString()) = 0 And StrComp(grdTaskHistory.TextMatrix(objGrdCount, 0), objRec.fields("TaskRunTime").value.ToString()) = 0 Then
                        11: blnFound = True
                        12: Exit For
                    13: End If
                15: Next
                16: If blnFound = False Then
                    17: grdTaskHistory.AddItem("")
                    18: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 0) = objRec.fields("TaskRunTime").value
                    19: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 1) = objRec.fields("TaskEndTime").value
                    20: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 2) = objRec.fields("TaskName").Value.ToString()
                    21: grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 3) = "View Log"
                    grdTaskHistory.TextMatrix(grdTaskHistory.Rows - 1, 4) = "Delete"
                    ' Same log path as in the task-name layout, so the View Log handling does not
                    ' depend on the layout.
                    grdTaskHistory.RowData(grdTaskHistory.Rows - 1) = objRec.fields("TaskFolder").Value.ToString() & "\PRTErrorLog.txt"
                22: End If
                23: blnFound = False
                24: objRec.MoveNext()
            25: Loop
            26: objRec.Close()
            27: objRec = Nothing
            28: objCon.Close()
            29: objCon = Nothing
        30: End If

        ' Link styling and alignment match the task-name load, because columns 3 and 4 are the
        ' links in both layouts.
        If grdTaskHistory.Rows > 1 Then
            31: grdTaskHistory.Cell(CellPropertySettings.flexcpForeColor, 1, 3, grdTaskHistory.Rows - 1, 4) = RGB(0, 0, 255)
            32: grdTaskHistory.Cell(CellPropertySettings.flexcpFontUnderline, 1, 3, grdTaskHistory.Rows - 1, 4) = True
            Dim intColCount As Integer
            33: For intColCount = 0 To grdTaskHistory.Cols - 1
                34: grdTaskHistory.FixedAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
                35: grdTaskHistory.ColAlignment(intColCount) = AlignmentSettings.flexAlignLeftTop
            36: Next
        End If
        ' Autosize plus the direct resize call makes wrapped text fit after every reload.
        grdTaskHistory.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth
        grdTaskHistory.AutoSize(0, grdTaskHistory.Cols - 1)
        Call grdTaskHistory_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Fills the summary grid for the selected history row. Which columns hold the name and times
    ''' depends on cmbShowby's index. The run is looked up by task name plus start and end times
    ''' formatted as yyyyMMddHHmmss, so the match is exact to the second and ignores fractions. Its
    ''' reports are found in tblReportDetails by task name and StartTime stamp. This handler has no
    ''' Resume, so any error logs once and ends the load, leaving whatever rows were already added.
    ''' </summary>
    Private Sub LoadSummary()
        On Error GoTo ErrHandler
        Dim objCon, objRecCriteria, objRecTask As Object
        Dim strReportName As String = ""
        Dim strStale1, strStale2 As String
        Dim strPath As String = ""
        Dim strURL, strFileOptions, strGroupBy, strCriteria, strStatus As String
        Dim strPublishedTo As String = ""
        Dim strWhere As String = ""
        13: objCon = GObjGlobal.OpenConnection(GStrFilterDBName)
        14: If Not objCon Is Nothing Then
            ' These hold Date values despite the str prefix, so Format can turn them into 14-digit
            ' stamps.
            Dim strTaskRunTime, strTaskEndTime, strStartTime As Date
            15: If cmbShowby.SelectedIndex = 0 Then
                16: Me.strTaskName = grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)
                ' CDate parses the text that the history load wrote into the grid; the query then
                ' compares that value, formatted the same way, with the stored time.
                strTaskRunTime = CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 1))
                strTaskEndTime = CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 2))
                17: objRecTask = GObjGlobal.OpenQuery("Select * from tblTaskHistory where TaskName = " & GObjGlobal.Quotes(Me.strTaskName) & " And  Format(TaskRunTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strTaskRunTime, "yyyyMMddHHmmss")) & "  And  Format(TaskEndTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strTaskEndTime, "yyyyMMddHHmmss")), objCon)
                ' Report details are tied to a run by task name and by StartTime equal to the
                ' run's start time to the second; two times differing only in milliseconds give
                ' the same stamp.
                strWhere = "where TaskName = " & GObjGlobal.Quotes(Me.strTaskName) & " And  Format(StartTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strTaskRunTime, "yyyyMMddHHmmss"))
            18: Else
                19: Me.strTaskName = grdTaskHistory.TextMatrix(grdTaskHistory.Row, 2)
                ' The start-time layout holds the start in column 0 and the end in column 1, so
                ' the same queries are built from those cells.
                strStartTime = CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0))
                strTaskEndTime = CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 1))
                objRecTask = GObjGlobal.OpenQuery("Select * from tblTaskHistory where TaskName = " & GObjGlobal.Quotes(Me.strTaskName) & " And  Format(TaskRunTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strStartTime, "yyyyMMddHHmmss")) & "  And  Format(TaskEndTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strTaskEndTime, "yyyyMMddHHmmss")), objCon)
                strWhere = "where TaskName = " & GObjGlobal.Quotes(Me.strTaskName) & " And  Format(StartTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(strStartTime, "yyyyMMddHHmmss"))
            21: End If
            22: If Not objRecTask.Eof Then
                23: Me.strTaskFolder = objRecTask.fields("TaskFolder").value.ToString()
                ' LastIndexOf is zero-based, so adding 2 gives the one-based Mid start just after
                ' the last backslash; for "A\B" the index is 1, the start is 3 and the result is
                ' "B".
                strDTStamp = Mid(strTaskFolder, Me.strTaskFolder.LastIndexOf("\") + 2)
                26: objRecCriteria = GObjGlobal.OpenQuery("Select * from tblReportDetails " & strWhere, objCon)
                27: Do Until objRecCriteria.Eof()
                    strReportName = objRecCriteria.fields("ReportName").value.ToString
                    strURL = objRecCriteria.fields("URL").value.ToString
                    strCriteria = objRecCriteria.fields("Criteria").value.ToString
                    strPath = objRecCriteria.fields("ExportSettings").value.ToString
                    strFileOptions = objRecCriteria.fields("FileOptions").value.ToString
                    strGroupBy = objRecCriteria.fields("Filter").value.ToString
                    strPath = objRecCriteria.fields("ExportedPath").value.ToString
                    strPublishedTo = objRecCriteria.fields("PublishedTo").value.ToString
                    strStatus = objRecCriteria.fields("IsApplicable").value.ToString
                    ' Reports marked "NA" are not shown, but the record pointer still advances
                    ' below.
                    If StrComp(strStatus, "NA") <> 0 Then
                        ' The report type is the text after the last " - ". The zero-based index
                        ' plus 4 skips the three separator characters and converts to Mid's
                        ' one-based start. For "Sales - Site Users" the index is 5, the start is 9
                        ' and the type is "Site Users".
                        Dim strReportType As String = Mid(strReportName, strReportName.LastIndexOf(" - ") + 4)
                        ' For user and group reports, the Filter field is shown as a quoted
                        ' group-by value.
                        If StrComp(strReportType, "Portal Users") = 0 Or StrComp(strReportType, "List Users") = 0 Or StrComp(strReportType, "List Users (Site only)") = 0 Or StrComp(strReportType, "Site Groups") = 0 Or StrComp(strReportType, "Site Visitors") = 0 Or StrComp(strReportType, "Site Users") = 0 Then
                            strGroupBy = "Group by " & GObjGlobal.Quotes(strGroupBy)
                        ElseIf StrComp(strReportType, "Top List Size") = 0 Or StrComp(strReportType, "Top Versions") = 0 Or StrComp(strReportType, "Top Versions (Library only)") = 0 Or StrComp(strReportType, "Top Folders and Files") = 0 Or StrComp(strReportType, "Top Level Folder Items (Library only)") = 0 Then
                            ' For top-N reports, the Filter field is treated as a count, so "10"
                            ' becomes "Rank top 10 records".
                            strGroupBy = "Rank top " & strGroupBy & " records"
                        ElseIf StrComp(strReportType, "Stale Lists") = 0 Then
                            ' For Stale Lists, Filter holds two values separated by CRLF. The loop
                            ' takes the first and second parts, then exits on its first pass, so
                            ' parts "A" and "B" give "Stale List A B days".
                            If InStr(strGroupBy, vbCrLf) > 0 Then
                                Dim strSplitArr() As String
                                strSplitArr = Split(strGroupBy, vbCrLf)
                                For Valcount As Integer = 0 To UBound(strSplitArr)
                                    strStale1 = strSplitArr(Valcount)
                                    strStale2 = strSplitArr(Valcount + 1)
                                    Exit For

                                Next
                            End If
                            strGroupBy = "Stale List " & strStale1 & " " & strStale2 & " days"
                        End If
                        ' One summary row is added for each applicable report. The URL column is
                        ' left blank when the file options are "SINGLE FILE".
                        grdSummary.AddItem("")
                        29: grdSummary.TextMatrix(grdSummary.Rows - 1, 0) = strReportName
                        If StrComp(strFileOptions, "SINGLE FILE") = 0 Then
                            30: grdSummary.TextMatrix(grdSummary.Rows - 1, 1) = ""
                        Else
                            grdSummary.TextMatrix(grdSummary.Rows - 1, 1) = strURL
                        End If
                        31: grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = strCriteria
                        32: grdSummary.TextMatrix(grdSummary.Rows - 1, 3) = strPath
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 4) = strPublishedTo
                        33: grdSummary.TextMatrix(grdSummary.Rows - 1, 5) = strFileOptions
                        ' Uses the same last folder segment as strDTStamp, so the hidden column
                        ' holds the run's stamp.
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 6) = Mid(Me.strTaskFolder, Me.strTaskFolder.LastIndexOf("\") + 2)
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 7) = objRecCriteria.fields("Scope").value.ToString
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 8) = strGroupBy
                        36: grdSummary.Cell(CellPropertySettings.flexcpForeColor, grdSummary.Rows - 1, 3) = RGB(0, 0, 255)
                        37: grdSummary.Cell(CellPropertySettings.flexcpFontUnderline, grdSummary.Rows - 1, 3) = True
                        ' The export file and published-to columns are styled as links;
                        ' grdSummary_ClickEvent opens them.
                        grdSummary.Cell(CellPropertySettings.flexcpForeColor, grdSummary.Rows - 1, 4) = RGB(0, 0, 255)
                        grdSummary.Cell(CellPropertySettings.flexcpFontUnderline, grdSummary.Rows - 1, 4) = True
                    End If
                    ' MoveNext sits outside the "NA" check, so skipped reports still advance the
                    ' loop.
                    objRecCriteria.MoveNext()
                39: Loop
                40: objRecCriteria.close()
                41: objRecCriteria = Nothing
            45: End If
            46: grdSummary.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth
            47: grdSummary.AutoSize(0, grdSummary.Cols - 1)
            ' The direct resize call turns on word wrap so multi-line criteria fit their rows.
            Call grdSummary_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
            48: objRecTask.close()
            49: objRecTask = Nothing
            50: objCon.close()
            51: objCon = Nothing
        52: End If
        56: If grdTaskHistory.Col = 3 And grdTaskHistory.Row <> 0 Then
            57: Dim strFilePath As String = CStr(grdTaskHistory.RowData(grdTaskHistory.Row))
            ' When the View Log column of a data row is current, the stored log path is opened
            ' through the shell's file association. Because RowColChange calls this method,
            ' clicking a View Log cell reloads the summary and opens the log in one step.
            If File.Exists(strFilePath) Then
                76: Diagnostics.Process.Start(strFilePath)
                Exit Sub
            Else
                System.Windows.Forms.MessageBox.Show("Unable to find the folder. Ensure the folder exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If
        Exit Sub
ErrHandler:
        ' No Resume follows, so the method ends here after logging.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Reruns the combo handler to reload both grids from the database, showing a wait cursor
    ''' meanwhile.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call cmb_SelectedIndexChanged(Nothing, New EventArgs)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Shared by both combos. It empties both grids, restores the summary header, then rebuilds the
    ''' history grid in the layout chosen by cmbShowby's text. After that it selects the first data
    ''' row if there is one.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbShowby.SelectedIndexChanged, cmbTasks.SelectedIndexChanged
        On Error GoTo ErrHandler
        1: grdTaskHistory.Rows = 0
        ' Setting Rows to 0 removes the header too; SetGridProperties adds it back.
        grdSummary.Rows = 0
        SetGridProperties()
        2: If StrComp(cmbShowby.Text, "Task Name") = 0 Then
            3: SetGridProperties_TaskName()
            4: Call LoadTaskHistoryDetails_TaskName()
        5: Else
            6: SetGridProperties_StartTime()
            7: Call LoadTaskHistoryDetails_StartTime()
        8: End If
        9: If grdTaskHistory.Rows > 1 Then
            grdTaskHistory.Row = 1
        End If
        Call ClearStatus()
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' ClearStatus runs on the error path as well as on success.
        Call ClearStatus()
    End Sub

    ''' <summary>
    ''' Clicks outside cells do nothing, and so do clicks on the header of the link columns. A click
    ''' on another header sorts the grid and shows the summary of row 1. A click in the Delete
    ''' column asks for confirmation, deletes the run's records and optionally its folder, then
    ''' removes the grid row. Any other click reloads the summary only when blnLoaded is False.
    ''' </summary>
    Private Sub grdTaskHistory_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdTaskHistory.ClickEvent
        On Error GoTo ErrHandler
        1: If grdTaskHistory.MouseRow = -1 Or grdTaskHistory.MouseCol = -1 Then Exit Sub
        If grdTaskHistory.MouseRow = 0 And (grdTaskHistory.MouseCol = 3 Or grdTaskHistory.MouseCol = 4) Then Exit Sub
        ' ChangeScheduleSortOrder returning False cancels the sort.
        If grdTaskHistory.MouseRow = 0 AndAlso grdTaskHistory.Rows > 1 Then
            If ChangeScheduleSortOrder(grdTaskHistory, grdTaskHistory.MouseCol) = False Then Exit Sub
            Call ScheduleSort(Me.grdTaskHistory, grdTaskHistory.MouseCol)
            grdTaskHistory.Row = 1
            ' Keeps only the header row so LoadSummary's appended rows are the only data.
            grdSummary.Rows = 1
            Call LoadSummary()
            Exit Sub
        ElseIf grdTaskHistory.Col = 4 Then
            ' Uses the current column rather than MouseCol, since the click has already moved the
            ' current cell to the clicked one.
            If MessageBox.Show("This action will delete the task folder with the corresponding date and time stamp. " & vbCrLf & vbCrLf & "Are you sure you want to delete?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim objCon As Object
                objCon = GObjGlobal.OpenConnection(GStrFilterDBName)
                If Not objCon Is Nothing Then
                    ' The run time is read from the grid as a date, so Format gives its stamp (Mono returns the pattern for text).
                    If cmbShowby.SelectedIndex = 0 Then
                        ' In the task-name layout, the name is in column 0 and the run time in
                        ' column 1. History and report records whose stamps match to the second
                        ' are deleted together.
                        objCon.Execute("Delete * from tblTaskHistory where TaskName =" & GObjGlobal.Quotes(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)) & " And  Format(TaskRunTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 1)), "yyyyMMddHHmmss")))
                        objCon.Execute("Delete * from tblReportDetails where TaskName=" & GObjGlobal.Quotes(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)) & " And  Format(StartTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 1)), "yyyyMMddHHmmss")))
                    Else
                        ' In the start-time layout, the name is in column 2 and the run time in
                        ' column 0.
                        objCon.Execute("Delete * from tblTaskHistory where TaskName =" & GObjGlobal.Quotes(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 2)) & " And  Format(TaskRunTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)), "yyyyMMddHHmmss")))
                        objCon.Execute("Delete * from tblReportDetails where TaskName=" & GObjGlobal.Quotes(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 2)) & " And  Format(StartTime, 'yyyyMMddHHmmss') =" & GObjGlobal.Quotes(Format(CDate(grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)), "yyyyMMddHHmmss")))
                    End If
                    objCon.Close()
                    objCon = Nothing
                End If
                ' The folder path is the startup path, then "Power Reports", then strTaskName,
                ' then strDTStamp. Both fields come from the last LoadSummary, which RowColChange
                ' runs when the row is selected, and Delete removes the folder recursively.
                If MessageBox.Show("Do you want to delete the task related folders?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    If Directory.Exists(Application.StartupPath + "\Power Reports\" + Me.strTaskName + "\" + Me.strDTStamp) Then
                        Directory.Delete(Application.StartupPath + "\Power Reports\" + Me.strTaskName + "\" + Me.strDTStamp, True)
                    End If
                End If
                ' Selects the row above the removed one: deleting row 3 of 5 selects row 2.
                ' Deleting row 1 gives Row 0, which is then moved to row 1 when data remains.
                Dim i As Integer = grdTaskHistory.Row
                grdTaskHistory.RemoveItem(grdTaskHistory.Row)
                ' When only the header remains, the summary is cut back to its header and nothing
                ' is reloaded.
                If grdTaskHistory.Rows = 1 Then
                    grdSummary.Rows = 1
                    Exit Sub
                End If
                grdTaskHistory.Row = i - 1
                If grdTaskHistory.Row = 0 And grdTaskHistory.Rows = 1 Then
                    Exit Sub
                ElseIf grdTaskHistory.Row = 0 And grdTaskHistory.Rows > 1 Then
                    grdTaskHistory.Row = 1
                End If
                ' Forces the reload below so the summary shows the newly selected row.
                Me.blnLoaded = False
            Else
                Exit Sub
            End If
        End If
        ' Reloads the summary once and marks it loaded, so later clicks on the same row skip the
        ' database.
        If Me.blnLoaded = False Then
            SetGridProperties()
            If grdTaskHistory.Rows > 1 Then
                LoadSummary()
            End If
            Me.blnLoaded = True
        End If
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over the link columns of data rows, and the default cursor elsewhere.
    ''' </summary>
    Private Sub grdTaskHistory_MouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseMoveEvent) Handles grdTaskHistory.MouseMoveEvent
        If grdTaskHistory.MouseRow = 0 Or grdTaskHistory.MouseRow = -1 Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If grdTaskHistory.MouseCol = 3 Or grdTaskHistory.MouseCol = 4 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Reloads the summary whenever the current cell changes, except on the header of the link
    ''' columns. LockWindowUpdate stops the form redrawing during the rebuild, and passing 0
    ''' releases it. Setting blnLoaded stops the click that caused this change from loading a second
    ''' time.
    ''' </summary>
    Private Sub grdTaskHistory_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdTaskHistory.RowColChange
        If grdTaskHistory.Row = -1 Or grdTaskHistory.Col = -1 Then Exit Sub
        If grdTaskHistory.Row = 0 And (grdTaskHistory.Col = 3 Or grdTaskHistory.Col = 4) Then Exit Sub
        If grdTaskHistory.Rows > 1 Then
            LockWindowUpdate(Me.Handle.ToInt32)
            SetGridProperties()
            LoadSummary()
            LockWindowUpdate(CLng(0))
            Me.blnLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' A header click sorts the summary grid. A click on column 3 opens the exported file when it
    ''' exists and shows a message otherwise. A click on column 4 opens the published-to target with
    ''' the Open verb and no existence check.
    ''' </summary>
    Private Sub grdSummary_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSummary.ClickEvent
        Dim strTaskName As String
        On Error GoTo ErrHandler
        If grdSummary.MouseRow = -1 Or grdSummary.MouseCol = -1 Then Exit Sub
        1: If grdSummary.MouseRow = 0 Then
            2: If ChangeScheduleSortOrder(grdSummary, grdSummary.MouseCol) = False Then Exit Sub
            3: Call ScheduleSort(Me.grdSummary, grdSummary.MouseCol)
            4: Exit Sub
        End If
        If StrComp(cmbShowby.Text, "Task Name") = 0 Then
            strTaskName = grdTaskHistory.TextMatrix(grdTaskHistory.Row, 0)
        Else
            strTaskName = grdTaskHistory.TextMatrix(grdTaskHistory.Row, 2)
        End If
        9: Dim objProc As New System.Diagnostics.Process
        6: If grdSummary.Col = 3 Then
            ' An empty path exits before the cursor is changed.
            If StrComp(grdSummary.TextMatrix(grdSummary.Row, 3), "") = 0 Then
                Exit Sub
            End If
7:
            10: System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            18: objProc.StartInfo.FileName = grdSummary.TextMatrix(grdSummary.Row, 3)
            19: objProc.StartInfo.Verb = "Open"
            If File.Exists(grdSummary.TextMatrix(grdSummary.Row, 3)) Then
                objProc.Start()
            Else
                System.Windows.Forms.MessageBox.Show("Unable to open the file. Ensure the file exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        ElseIf grdSummary.Col = 4 Then
            20: objProc.StartInfo.FileName = grdSummary.TextMatrix(grdSummary.Row, 4)
            21: objProc.StartInfo.Verb = "Open"
            objProc.Start()
        23: End If
        24: Call ClearStatus()
        ' Restores the cursor after an open, or after a click that opened nothing.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Call ClearStatus()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The hand cursor appears only when the link column's cell has text.
    ''' </summary>
    Private Sub grdSummary_MouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseMoveEvent) Handles grdSummary.MouseMoveEvent
        If grdSummary.MouseRow = 0 Or grdSummary.MouseRow = -1 Then Exit Sub
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If grdSummary.MouseCol = 3 Or grdSummary.MouseCol = 4 Then
            If StrComp(grdSummary.TextMatrix(grdSummary.Row, grdSummary.MouseCol), "") <> 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand
            Else
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Also called directly with Nothing after each load. Its arguments are not used, and it turns
    ''' on word wrap and sizes both column widths and row heights.
    ''' </summary>
    Private Sub grdSummary_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdSummary.AfterUserResize
        grdSummary.WordWrap = True
        grdSummary.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth Or AutoSizeSettings.flexAutoSizeRowHeight
        grdSummary.AutoSize(0, grdSummary.Cols - 1)
    End Sub

    ''' <summary>
    ''' Same wrap and autosize as the summary grid, applied to the history grid.
    ''' </summary>
    Private Sub grdTaskHistory_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdTaskHistory.AfterUserResize
        grdTaskHistory.WordWrap = True
        grdTaskHistory.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth Or AutoSizeSettings.flexAutoSizeRowHeight
        grdTaskHistory.AutoSize(0, grdTaskHistory.Cols - 1)
    End Sub
End Class
