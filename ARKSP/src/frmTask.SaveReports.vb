' Saves a task's report selections into database tables and sets the task form's default schedule.
' SetDefaultSchedule resets the schedule controls and the shared GTaskInfo record. The three Save
' methods share one pattern. Each opens a connection to GStrFilterDBName, adds one record per grid
' row under the trimmed task name, and advances the MDI progress bar once per row. Errors are
' logged through GObjGlobal.Log_Error together with the offending row's text.
#Region " Imports "

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

#End Region


Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region " Class Vaiables Declaration "

#End Region

#Region " General Functional Methods "
    ''' <summary>
    ''' Resets every schedule control and the GTaskInfo fields, so it can be called again to discard
    ''' earlier edits.
    ''' </summary>
    Private Sub SetDefaultSchedule()
        ' Because the handler ends in Resume Next, a failing step is logged and the rest of the
        ' defaults are still applied.
        On Error GoTo PROC_ERR
1:      txtRunas.Text = IIf(Trim(MStrUserName) = "", Environ("USERDOMAIN") & "\" & Environ("USERNAME"), MStrUserName)
2:      dtpStartTime.Value = DateAdd(DateInterval.Second, 300, Date.Now)
        ' Start time defaults to five minutes from now, shown without seconds; for example 14:58
        ' gives 15:03. Set through Value: Mono's picker rejects any text.
        dtpStartTime.Value = Date.Parse(VB6.Format(dtpStartTime.Value, "hh:mm"))
3:      cboScheduleTask.SelectedIndex = 0
4:      UdDay.Value = 1
5:      UDWeek.Value = 1
        ' Clears all weekday boxes, then ticks only index 1 as the single default day.
        Dim intIndex As Integer
6:      For intIndex = 0 To chkday.UBound
7:          chkday(intIndex).CheckState = System.Windows.Forms.CheckState.Unchecked
8:      Next
9:      chkday(1).CheckState = System.Windows.Forms.CheckState.Checked

10:     OptDay.Checked = True
11:     OptDay_CheckedChanged(OptDay, New System.EventArgs())
12:     UDMonthDay.Value = 1
13:     cboWeek.SelectedIndex = 0
14:     cboday.SelectedIndex = 0
15:     DtpOnce.Value = Now
16:     UDMin.Value = 10
17:     GTaskInfo.GStrStartDate = Today
18:     GTaskInfo.GBEndDate = False
19:     GTaskInfo.GBRepeat = False
20:     GTaskInfo.GStrMonthsSel = ""
        ' Builds the all-months selection from the current culture's uppercased month names.
        ' Months 1 to 11 each get a " | " suffix and December is appended bare, giving "JANUARY |
        ' FEBRUARY | ... | DECEMBER" with no trailing separator.
        Dim intMonth As Short
21:     For intMonth = 1 To 11
22:         GTaskInfo.GStrMonthsSel = GTaskInfo.GStrMonthsSel & UCase(MonthName(intMonth)) & " | "
23:     Next
24:     GTaskInfo.GStrMonthsSel = GTaskInfo.GStrMonthsSel & UCase(MonthName(12))

        Exit Sub
PROC_ERR:
        ' Err.Erl reports the numeric label of the last labelled statement reached, which locates
        ' the failing step.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes each Virtual Server grid row as a TblVirtualServer record. Grid columns 0, 1 and 2
    ''' map to ReportName, Scope and URL.
    ''' </summary>
    Private Sub SaveVirtualServerReports()
        On Error GoTo PROC_ERR
        Dim IntForLoop As Integer
        ' Declared as Object, so the connection and recordset members are bound at run time.
        Dim objCon As Object

1:      objCon = GObjGlobal.OpenConnection(GStrFilterDBName)

2:      If Not (objCon Is Nothing) Then
            ' The recordset is filled only when State is 1, the open state. Otherwise nothing is
            ' written, but the connection is still closed.
            Dim objRecord As Object
3:          objRecord = GObjGlobal.OpenQuery("Select * from TblVirtualServer", objCon)
4:          If objRecord.state = 1 Then
5:              For IntForLoop = 1 To grdVirtualServer.Rows - 1
6:                  objRecord.AddNew()
7:                  objRecord("TaskName").Value = Trim(TxtTaskName.Text)
8:                  objRecord("ReportName").Value = grdVirtualServer.TextMatrix(IntForLoop, 0)
                    objRecord("Scope").Value = grdVirtualServer.TextMatrix(IntForLoop, 1)
                    objRecord("URL").Value = grdVirtualServer.TextMatrix(IntForLoop, 2)
34:                 objRecord.Update()
                    ' Called once per saved row, so the bar moves by the number of grid rows minus
                    ' the header.
                    MDIform.UpdateProgressBar()
35:             Next
37:             objRecord.Close()
38:             objRecord = Nothing
36:         End If
40:         objCon.Close()
41:         objCon = Nothing
39:     End If
        ' Skips the handler on success. The handler has no Resume, so an error ends the method,
        ' and records updated before it are not undone here.
        Exit Sub
PROC_ERR:
        Dim strRow As String = ""
        ' After a completed loop IntForLoop equals Rows, so the guard prevents an out-of-range
        ' read. With 4 rows the loop covers 1 to 3 and stops at 4. An error before the loop leaves
        ' the index at 0, so the header row's text is logged.
        If IntForLoop < grdVirtualServer.Rows Then strRow = grdVirtualServer.TextMatrix(IntForLoop, 0) & "         " & grdVirtualServer.TextMatrix(IntForLoop, 2)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strRow)
        ' Closing the connection also closes the recordset opened on it.
        If Not (objCon Is Nothing) Then
            ' Closes the connection only if it is still open, so the cleanup itself raises no
            ' further error.
            If objCon.State = 1 Then objCon.Close()
            objCon = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the Virtual Server save, reading grdSiteUrl into TblSiteArea.
    ''' </summary>
    Private Sub SaveSiteAreaReports()
        On Error GoTo PROC_ERR
        Dim IntForLoop As Integer
        Dim objCon As Object

1:      objCon = GObjGlobal.OpenConnection(GStrFilterDBName)

2:      If Not (objCon Is Nothing) Then
            Dim objRecord As Object
3:          objRecord = GObjGlobal.OpenQuery("Select * from TblSiteArea", objCon)
4:          If objRecord.state = 1 Then
5:              For IntForLoop = 1 To grdSiteUrl.Rows - 1
6:                  objRecord.AddNew()
7:                  objRecord("TaskName").Value = Trim(TxtTaskName.Text)
8:                  objRecord("ReportName").Value = grdSiteUrl.TextMatrix(IntForLoop, 0)
                    objRecord("Scope").Value = grdSiteUrl.TextMatrix(IntForLoop, 1)
                    objRecord("URL").Value = grdSiteUrl.TextMatrix(IntForLoop, 2)
34:                 objRecord.Update()
                    MDIform.UpdateProgressBar()
35:             Next
37:             objRecord.Close()
38:             objRecord = Nothing
36:         End If
40:         objCon.Close()
41:         objCon = Nothing
39:     End If
        Exit Sub
PROC_ERR:
        Dim strRow As String = ""
        If IntForLoop < grdSiteUrl.Rows Then strRow = grdSiteUrl.TextMatrix(IntForLoop, 0) & "         " & grdSiteUrl.TextMatrix(IntForLoop, 2)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strRow)
        ' Unlike the Virtual Server handler, this one leaves objCon set after closing it.
        If Not (objCon Is Nothing) AndAlso objCon.State = 1 Then objCon.Close()
    End Sub

    ''' <summary>
    ''' Same flow, reading GrdListUrl into TblList with one extra column.
    ''' </summary>
    Private Sub SaveListReports()
        On Error GoTo PROC_ERR
        Dim IntForLoop As Integer
        Dim objCon As Object

1:      objCon = GObjGlobal.OpenConnection(GStrFilterDBName)

2:      If Not (objCon Is Nothing) Then
            Dim objRecord As Object
3:          objRecord = GObjGlobal.OpenQuery("Select * from TblList", objCon)
4:          If objRecord.state = 1 Then
5:              For IntForLoop = 1 To GrdListUrl.Rows - 1
6:                  objRecord.AddNew()
7:                  objRecord("TaskName").Value = Trim(TxtTaskName.Text)
8:                  objRecord("ReportName").Value = GrdListUrl.TextMatrix(IntForLoop, 0)
                    objRecord("Scope").Value = GrdListUrl.TextMatrix(IntForLoop, 1)
                    objRecord("URL").Value = GrdListUrl.TextMatrix(IntForLoop, 2)
                    ' Column 3 holds the list template, stored only for list reports.
                    objRecord("ListTemplate").Value = GrdListUrl.TextMatrix(IntForLoop, 3)
34:                 objRecord.Update()
                    MDIform.UpdateProgressBar()
35:             Next
37:             objRecord.Close()
38:             objRecord = Nothing
36:         End If
40:         objCon.Close()
41:         objCon = Nothing
39:     End If
        Exit Sub
PROC_ERR:
        Dim strRow As String = ""
        ' The logged text still uses only columns 0 and 2, so the template is not recorded.
        If IntForLoop < GrdListUrl.Rows Then strRow = GrdListUrl.TextMatrix(IntForLoop, 0) & "         " & GrdListUrl.TextMatrix(IntForLoop, 2)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, strRow)
        If Not (objCon Is Nothing) AndAlso objCon.State = 1 Then objCon.Close()
    End Sub

#End Region


End Class
