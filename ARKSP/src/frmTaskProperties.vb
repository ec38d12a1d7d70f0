' Shows the properties of the task selected in MFrmSchedule's grid and lets the user step to the
' previous or next task. On load and on each step, the schedule grid's current row is read.
' LoadPropertiesInGrid fills the header text boxes from that row and from a scheduler COM object.
' It then adds one row to grdProperties for each tblCriteria record of the task, joined with the
' matching tblSchedule record. txtTaskName.Tag holds the current schedule row number and is the
' state the step handlers read and move; SetGridProperties must run before each load because it
' resets the grid to its header row.
Imports ARKSPSupport
Partial Public Class frmTaskProperties
    ''' <summary>
    ''' Supplies the task list and current row; it must be assigned before the form loads, since
    ''' Load dereferences it at once.
    ''' </summary>
    Public MFrmSchedule As frmSchedule

    Public MFrmTask As frmTask

    Dim blnUp As Boolean 'button (up) clicked

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Row 0 of the schedule grid is treated as a header, so Up is disabled on row 1 and Down on
    ''' the last row before the current task is loaded and its row stored in the Tag.
    ''' </summary>
    Private Sub frmTaskSummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        ' Cleared first; it receives the schedule row number only after the properties have been
        ' loaded.
        txtTaskName.Tag = "" 'row number

        SetGridProperties()
        With MFrmSchedule
            If .GrdSchedule.Row = 1 Then
                cmdUpTask.Enabled = False
                cmdUpTask.FlatStyle = FlatStyle.Flat
            End If

            If .GrdSchedule.Row = .GrdSchedule.Rows - 1 Then
                cmddownTask.Enabled = False
                cmddownTask.FlatStyle = FlatStyle.Flat
            End If


            ' Column 0 of the schedule grid holds the task name.
            Call LoadPropertiesInGrid(.GrdSchedule.TextMatrix(.GrdSchedule.Row, 0))
            txtTaskName.Tag = .GrdSchedule.Row

        End With

        ClearStatus()
        Exit Sub
L0:
        ' Erl reports the last numeric line label reached, so the log can place the failure.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Erl, Err.Number, Err.Description, "")
        ClearStatus()
        ' Continues with the statement after the failing one, so one failed step does not stop the
        ' form from opening.
        Resume Next
    End Sub

    Private Sub cmdUpTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpTask.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        blnUp = False
        ' Freezes drawing of the form while the grid is rebuilt; every exit path below releases it
        ' with 0.
        LockWindowUpdate(Me.Handle.ToInt32)
        ' The grid is cleared before the bounds checks, so an early exit leaves it empty.
        Call grdProperties.Clear()

        ' The checks use the row before it moves: from row 2 the move lands on row 1, so Up is
        ' disabled ahead of time.
        If MFrmSchedule.GrdSchedule.Row = 2 Then
            cmdUpTask.Enabled = False
            cmdUpTask.FlatStyle = FlatStyle.Flat
        End If

        If MFrmSchedule.GrdSchedule.Row <> MFrmSchedule.GrdSchedule.Rows - 2 Then
            cmddownTask.Enabled = True
            cmddownTask.FlatStyle = FlatStyle.Standard
        End If

        ' Tag is the current row; when Tag - 1 is 0 there is no task row above, so nothing is
        ' loaded.
        If txtTaskName.Tag - 1 = 0 Then
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            LockWindowUpdate(0)
            Exit Sub
        End If

        ' Stops when the stored row lies past the schedule grid's row count.
        If MFrmSchedule.GrdSchedule.Rows < Me.txtTaskName.Tag - 1 Then
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            LockWindowUpdate(0)
            Exit Sub
        End If

        ' The schedule grid's selection is moved because LoadPropertiesInGrid reads the text boxes
        ' from GrdSchedule.Row, not from its argument.
        MFrmSchedule.GrdSchedule.Row = CInt(Me.txtTaskName.Tag - 1)
        SetStatus("Loading task properties for " & GObjGlobal.Quotes(MFrmSchedule.GrdSchedule.TextMatrix(MFrmSchedule.GrdSchedule.Row, 0)))

        SetGridProperties()
        Call LoadPropertiesInGrid(MFrmSchedule.GrdSchedule.TextMatrix(MFrmSchedule.GrdSchedule.Row, 0))

        ' Tag is decremented only after a successful load; for example, Tag 3 loads row 2 and then
        ' becomes 2.
        Me.txtTaskName.Tag -= 1
        LockWindowUpdate(0)
        ClearStatus()
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmddownTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmddownTask.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        blnUp = True
        LockWindowUpdate(Me.Handle.ToInt32)
        Call grdProperties.Clear()

        ' From row Rows - 2 the move lands on the last row Rows - 1, so Down is disabled in
        ' advance.
        If MFrmSchedule.GrdSchedule.Row = MFrmSchedule.GrdSchedule.Rows - 2 Then
            cmddownTask.Enabled = False
            cmddownTask.FlatStyle = FlatStyle.Flat
        End If

        If MFrmSchedule.GrdSchedule.Row >= 1 Then
            cmdUpTask.Enabled = True
            cmdUpTask.FlatStyle = FlatStyle.Standard
        End If

        ' Stops when the next row would pass the last row; with Rows = 5 and Tag = 4, 4 < 5 holds
        ' and the handler exits.
        If MFrmSchedule.GrdSchedule.Rows - 1 < Me.txtTaskName.Tag + 1 Then
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            LockWindowUpdate(0)
            ClearStatus()
            Exit Sub
        End If

        ' Tag is numeric after a load, so Tag + 1 is an arithmetic step to the next schedule row.
        MFrmSchedule.GrdSchedule.Row = Me.txtTaskName.Tag + 1
        SetStatus("Loading task properties for " & GObjGlobal.Quotes(MFrmSchedule.GrdSchedule.TextMatrix(MFrmSchedule.GrdSchedule.Row, 0)))

        SetGridProperties()
        Call LoadPropertiesInGrid(MFrmSchedule.GrdSchedule.TextMatrix(MFrmSchedule.GrdSchedule.Row, 0))

        Me.txtTaskName.Tag = Me.txtTaskName.Tag + 1
        cmdUpTask.Enabled = True

        LockWindowUpdate(0)

        ClearStatus()
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' A click on the header row (MouseRow 0) sorts by the clicked column, unless
    ''' ChangeScheduleSortOrder returns False; clicks on other rows only reset the cursor.
    ''' </summary>
    Private Sub grdProperites_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdProperties.ClickEvent
        On Error GoTo L0
        If grdProperties.MouseRow = 0 Then
            If ChangeScheduleSortOrder(grdProperties, grdProperties.MouseCol) = False Then Exit Sub
            Call ScheduleSort(grdProperties, grdProperties.MouseCol)
        Else
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        Exit Sub
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Erl, Err.Number, Err.Description, "")
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Turns on word wrap and recomputes row heights across all columns, so cells holding several
    ''' CrLf-separated lines show in full; LoadPropertiesInGrid also calls it directly.
    ''' </summary>
    Private Sub grdProperties_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdProperties.AfterUserResize
        grdProperties.WordWrap = True
        grdProperties.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdProperties.AutoSize(0, grdProperties.Cols - 1)
    End Sub

    ''' <summary>
    ''' Setting Rows to 0 wipes the previous task's rows; the header is then added back as the only
    ''' fixed row across nine columns.
    ''' </summary>
    Sub SetGridProperties()
        grdProperties.Cols = 9
        grdProperties.Rows = 0
        grdProperties.ColWidth(0) = 1200 'Report Name
        grdProperties.ColWidth(1) = 1400 'URL
        grdProperties.ColWidth(2) = 1200 'Scope
        grdProperties.ColWidth(3) = 1200 'Filter
        grdProperties.ColWidth(4) = 1200 'Options
        grdProperties.ColWidth(5) = 1200 'Export settings
        grdProperties.ColWidth(6) = 1400 'Publish Settings
        grdProperties.ColWidth(7) = 1000 'Print settings
        grdProperties.ColWidth(8) = 1000 'File settings

        ' Each tab-separated part fills one cell, in the same column order as the widths above.
        grdProperties.AddItem("Report Name" & vbTab & "URL" & vbTab & "Scope" & vbTab & "Filter" & vbTab & "Options" & vbTab & "Export Settings" & vbTab & "Publish Settings" & vbTab & "Print Settings" & vbTab & "File Settings")
        grdProperties.FixedRows = 1
        Dim intCtr As Integer
        For intCtr = 0 To grdProperties.Cols - 1
            grdProperties.ColAlignment(intCtr) = 0
        Next
    End Sub

    ''' <summary>
    ''' On error, it logs the failure, closes the query and connection, and clears the status
    ''' without resuming, so the grid keeps whatever rows were added before the failure.
    ''' </summary>
    Sub LoadPropertiesInGrid(ByVal AStrTaskName As String)
        '**************************************************************************************************
        ' Action:   Loads task properties for the selected task in the grid
        ' Inputs:   Task name
        ' Outputs:  None
        '**************************************************************************************************
        On Error GoTo L0
        With MFrmSchedule

            Dim StrScheduleTaskName, StrScheduleName, StrRunAs, StrScheduleDescription As String

            ' Callers must set GrdSchedule.Row to the task first, as the step handlers do.
            StrScheduleTaskName = .GrdSchedule.TextMatrix(.GrdSchedule.Row, 0)
            StrRunAs = IIf(.GrdSchedule.TextMatrix(.GrdSchedule.Row, 1) = "", "", .GrdSchedule.TextMatrix(.GrdSchedule.Row, 1))

            StrScheduleDescription = GetScheduleDescription(StrScheduleTaskName)

            Me.Text = "Task Properties - [" & StrScheduleTaskName & "]"

            txtTaskName.Text = StrScheduleTaskName
            txtRunAs.Text = StrRunAs
            txtScheduleType.Text = StrScheduleDescription

            Dim ObjFENNODEXScheduleJob As Object
            Dim ObjFENNODEXScheduleJobSec As Object

            ' The scheduler is reached by late binding through its ProgID; ScheduleHandle is set
            ' before Job returns the named job whose run times are read.
            ObjFENNODEXScheduleJob = CreateObject("VSSSCHEDULEMGR.JobScheduler")

            ObjFENNODEXScheduleJob.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

            ObjFENNODEXScheduleJobSec = ObjFENNODEXScheduleJob.Job(StrScheduleTaskName)

            ' Tabs in the run-time text become spaces, and the text "0/0/0 0:00" is shown as
            ' "Never".
            txtLastRunTime.Text = IIf(ObjFENNODEXScheduleJobSec.LastRunTime.ToString.Trim.Replace(vbTab, " ") = "0/0/0 0:00", "Never", ObjFENNODEXScheduleJobSec.LastRunTime.ToString.Trim.Replace(vbTab, " "))

            txtNextRunTime.Text = ObjFENNODEXScheduleJobSec.NextRunTime.ToString.Trim.Replace(vbTab, " ")

            ' Releases both COM references before the database work starts.
            ObjFENNODEXScheduleJobSec = Nothing
            ObjFENNODEXScheduleJob = Nothing

        End With

        Dim ClnConnection, ClnQuery As Object
        ClnConnection = GObjGlobal.OpenConnection(GStrFilterDBName)
        ' Single quotes are doubled so the task name fits in the SQL literal; for example, Q1's
        ' becomes Q1''s.
        ClnQuery = GObjGlobal.OpenQuery("Select * from tblCriteria where TaskName = '" & Replace(AStrTaskName, "'", "''") & "'", ClnConnection)
        ' The progress bar is sized to the record count and advanced once per record.
        MDIform.InitiateProgressBar(CInt(ClnQuery.RecordCount))
        Dim StrCriteria, StrFinalCrit, StrCriteria01, StrScope, StrFilter, StrOptions As String
        Dim StrScheduleReportName, StrScheduleUrl, StrScheduleTabName, StrScheduleStatus, StrRptType As String
        Dim I, J As Integer
        Dim ClnScheduleRs, ClnScheduleUserRs As Object
        Dim StrExporttType, StrPath, StrPublishType, StrPublishToserver, StrPublishTo, StrPublishFileOption, StrFileExtension, StrFileOption, StrFileMask As String
        Dim AStrTempInt1, TStrTempInt2 As Integer
        Dim StrDeliveryConditions() As String
        Dim StrExportSettings, StrPublishSettings, StrPrintSettings, StrFileSettings As String
        Dim StrCriteriaName As String
        While ClnQuery.EOF = False
            ' Reset for each criteria record so text from one record does not run into the next.
            StrCriteria01 = "" : StrFinalCrit = ""
            StrCriteria = ClnQuery("Criteria").Value.ToString
            StrScheduleReportName = ClnQuery("ReportName").Value.ToString
            StrScheduleUrl = ClnQuery("URL").Value.ToString
            StrScope = ClnQuery("Scope").Value.ToString

            StrRptType = clsInfo.GetReportType(GObjGlobal, StrScheduleReportName, GStrFilterDBName)

            StrScheduleTabName = ClnQuery("TabName").Value.ToString
            ' The Filter field's CrLf-separated lines drive the Options column below.
            StrDeliveryConditions = Split(ClnQuery("Filter").Value.ToString, vbCrLf)

            ' Splitting and rejoining with CrLf gives the criteria text with its lines joined by
            ' CrLf.
            Dim strtemp() As String = Split(StrCriteria, vbCrLf)
            For I = 0 To strtemp.GetUpperBound(0)
                StrCriteria01 = IIf(StrCriteria01 = "", strtemp(I), StrCriteria01 & vbCrLf & strtemp(I))
            Next

16:         For J = 0 To StrDeliveryConditions.GetUpperBound(0)
17:             StrFinalCrit = IIf(StrFinalCrit = "", StrDeliveryConditions(J), StrFinalCrit & vbCrLf & StrDeliveryConditions(J))
            Next

            grdProperties.AddItem("")
            ' The combined "TabName (ReportName)" text is also the key used to find the
            ' tblSchedule row.
            grdProperties.TextMatrix(grdProperties.Rows - 1, 0) = StrScheduleTabName & " (" & StrScheduleReportName & ")"
            grdProperties.TextMatrix(grdProperties.Rows - 1, 1) = StrScheduleUrl
            grdProperties.TextMatrix(grdProperties.Rows - 1, 2) = StrScope
            grdProperties.TextMatrix(grdProperties.Rows - 1, 3) = StrCriteria01

            StrOptions = ""
            If StrScheduleTabName.StartsWith("Last Modified Items") = True Or StrScheduleTabName.StartsWith("Newly Added Items") = True Or StrScheduleTabName.StartsWith("Last Deleted Items") = True Or StrScheduleTabName.StartsWith("List Visits") = True Then
                For TStrTempInt2 = 0 To UBound(StrDeliveryConditions)
                    StrOptions = "Group By: " & StrDeliveryConditions(0) & vbCrLf & vbCrLf & "In Last " & StrDeliveryConditions(1) & " Days"
                    Exit For
                Next
                grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = StrOptions
            ElseIf StrScheduleTabName.StartsWith("List Hits Summary") = True Then
                ' Here the whole Filter value is the day count.
                grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = "In Last " & ClnQuery("Filter").Value.ToString & " Days"

            ElseIf StrScheduleTabName.StartsWith("Version History") = True Or StrScheduleTabName.StartsWith("Top List Items") = True Or StrScheduleTabName.StartsWith("Top List Size") = True Then
                For TStrTempInt2 = 0 To UBound(StrDeliveryConditions)
                    StrOptions = "Group By: " & StrDeliveryConditions(0) & vbCrLf & vbCrLf & "Top " & StrDeliveryConditions(1) & " Records"
                    Exit For
                Next
                grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = StrOptions
            ElseIf StrScheduleTabName.StartsWith("Stale Lists") = True Then
                For TStrTempInt2 = 0 To UBound(StrDeliveryConditions)
                    StrOptions = "Group By: " & StrDeliveryConditions(0) & vbCrLf & vbCrLf & "Stale Lists " & StrDeliveryConditions(1) & " " & StrDeliveryConditions(2) & " Days"
                    Exit For
                Next
                grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = StrOptions
            Else

                ' For every other tab, the whole Filter text becomes the group-by, or the cell is
                ' left with the empty StrOptions.
                If StrFinalCrit = "" Then
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = StrOptions
                Else
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 4) = "Group By: " & StrFinalCrit
                End If
            End If

            'Export tag
            If Not ClnScheduleRs Is Nothing Then ClnScheduleRs.Close()
            ' The previous record's result set is closed before this one opens, and it matches on
            ' both the task and the combined report name.
            ClnScheduleRs = GObjGlobal.OpenQuery("Select * from tblSchedule where TaskName =" & GObjGlobal.Quotes(AStrTaskName) & " and ReportName =" & GObjGlobal.Quotes(StrScheduleTabName & " (" & StrScheduleReportName & ")"), ClnConnection)

            ' When no tblSchedule row matches, columns 5 to 8 stay blank.
            If ClnScheduleRs.Eof = False Then

                ' Export settings are shown only when an export path is set.
                If ClnScheduleRs("ExportPath").Value.ToString <> "" Then
                    StrExportSettings = "Export as: " & ClnScheduleRs("ExportType").Value.ToString & vbCrLf & vbCrLf & "Path: " & ClnScheduleRs("ExportPath").Value.ToString
                Else
                    StrExportSettings = ""
                End If
                grdProperties.TextMatrix(grdProperties.Rows - 1, 5) = StrExportSettings

                'publish settings

                If StrScheduleUrl = "" Then
                    StrPrintSettings = ""
                Else
                    ' FileOption and the file mask are read only for rows that have a URL, and
                    ' they feed the File Settings column rather than the Print Settings column.
                    StrPrintSettings = ClnScheduleRs("FileOption").Value.ToString
                    StrFileMask = ClnScheduleRs("File Name").Value.ToString
                End If

                StrPublishTo = ClnScheduleRs("Publish to").Value.ToString
                StrPublishFileOption = ClnScheduleRs("Publish Option").Value.ToString
                StrFileExtension = ClnScheduleRs("Publish Type").Value.ToString

                ' The Publish Settings column is filled only when a publish target is set.
                If StrPublishTo = "" Then
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 6) = ""
                Else
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 6) = "Publish as: " & StrFileExtension & vbCrLf & vbCrLf & "URL: " & StrPublishTo & vbCrLf & vbCrLf & "File option: " & StrPublishFileOption
                End If

                ' The Print Settings column shows only the printer name.
                grdProperties.TextMatrix(grdProperties.Rows - 1, 7) = ClnScheduleRs("PrinterName").Value.ToString
                If StrPrintSettings <> "" Then
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 8) = "File option: " & StrPrintSettings & vbCrLf & vbCrLf & "File mask: " & StrFileMask
                Else
                    grdProperties.TextMatrix(grdProperties.Rows - 1, 8) = ""
                End If
            End If

            ' Selection is reset to the first data row after each added row.
            grdProperties.Row = 1
            grdProperties.Col = 0
            MDIform.UpdateProgressBar()
            ClnQuery.MoveNext()

        End While
        ' The last result set, the query and the connection are closed only after the loop, since
        ' every pass reuses the same connection.
        If Not ClnScheduleRs Is Nothing Then ClnScheduleRs.Close()
        ClnScheduleRs = Nothing

        ClnQuery.Close()
        ClnQuery = Nothing
        ClnConnection.Close()
        ClnConnection = Nothing


        ' Column widths are fitted first, so the row heights computed by the resize handler use
        ' the final widths.
        grdProperties.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
        grdProperties.AutoSize(0, grdProperties.Cols - 1)

        grdProperties_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
        ClearStatus()
        Exit Sub
L0:
        ' The result set opened inside the loop is not closed on this path.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Erl, Err.Number, Err.Description, "")
        If Not ClnQuery Is Nothing Then ClnQuery.Close()
        If Not ClnConnection Is Nothing Then ClnConnection.Close()
        ClearStatus()

    End Sub
End Class
