' Implements a form that deletes old task history, keeping either the latest N runs of each task
' or the runs from the last N days, or both. The Cleanup button validates the inputs into
' RetainRecordCount and RetainRecordDate, locks the controls and starts CleanupTaskHistory on a
' worker thread. For each task name, that method works out how many of the newest runs to keep and
' hands the count to ClearTaskHistory, which deletes the rest along with their report rows and
' folders. Progress is raised as ProcessStatusUpdate events, which this same form handles on its
' UI thread. When the run ends, successfully or not, the worker uses Invoke to unlock the
' controls.
Imports System.Threading
Imports System.IO
Imports System.ComponentModel
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Application
Public Class frmCleanupTaskHistory
    Implements IProcessStatusUpdatable

#Region " Fields "

    ''' <summary>
    ''' Set to True when a cleanup starts and never cleared here, so IsDirty stays True for the rest
    ''' of the form's life once any cleanup has been run.
    ''' </summary>
    Private _isDirty As Boolean = False

    Private maxTaskHistoryCount As Integer = 7
    Private maxTaskHistoryDays As Integer = 7

#End Region

#Region "Initialize"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        invalidateControlsCallBack = New BooleanCallback(AddressOf InvalidateControls)
    End Sub
#End Region

#Region " Private Events"
    Private Sub TaskHistoryCleaner_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While a cleanup runs, InvalidateControls(False) has disabled cmdClose, so closing the
        ' form is refused until the worker re-enables it.
        e.Cancel = Not cmdClose.Enabled
    End Sub
    Private Sub CleanupOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDays.CheckedChanged, chkRuns.CheckedChanged
        InvalidateControls()
    End Sub
    Private Sub cmdCleanup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCleanup.Click
        If ValidateRetainRecords() Then
            _isDirty = True
            ' Controls are locked before the thread starts, so a second click can't start a
            ' parallel run.
            InvalidateControls(False)
            Dim thr As New Thread(AddressOf CleanupTaskHistory)
            thr.Start()
            CleanupDate = Now()
        End If
    End Sub
    Private Sub RetainText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRuns.KeyPress, txtDays.KeyPress
        ' Only digits and control keys such as Backspace reach the boxes, so typed input is always
        ' a non-negative whole number or empty.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    Private Sub RetainText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDays.TextChanged, txtRuns.TextChanged
        InvalidateControls()
    End Sub
#End Region

#Region "Private Properties & Procedures"
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
    End Property
    ''' <summary>
    ''' Passing False locks every input and shows the progress bar. Passing True (the default)
    ''' restores the inputs, and the Cleanup button then depends on the rule at the next step.
    ''' </summary>
    Private Sub InvalidateControls(Optional ByVal bEnabled As Boolean = True)
        chkRuns.Enabled = bEnabled
        chkDays.Enabled = bEnabled
        txtRuns.Enabled = chkRuns.Checked And bEnabled
        txtDays.Enabled = chkDays.Checked And bEnabled
        lblRuns.Enabled = bEnabled
        lbldays.Enabled = bEnabled
        ' Cleanup is enabled only if at least one option is checked and each enabled box holds
        ' non-blank text. For example, with Runs checked and "5" typed and Days unchecked, this
        ' gives True And True And True, so the button is enabled.
        Dim Enabled As Boolean = (IIf(txtRuns.Enabled, txtRuns.Text.Trim.Length > 0, True) And IIf(txtDays.Enabled, txtDays.Text.Trim.Length > 0, True) And (chkRuns.Checked Or chkDays.Checked)) And bEnabled
        cmdCleanup.Enabled = Enabled
        cmdClose.Enabled = bEnabled
        CleanupProgress.Visible = Not bEnabled
    End Sub
    ''' <summary>
    ''' Fills RetainRecordCount and RetainRecordDate for the worker. It returns False after the
    ''' first bad box, so the Days box is not checked if Runs fails. Empty or too-large text makes
    ''' Convert.ToInt32 throw, which is caught here. The Finally block focuses and selects the box
    ''' whether or not it passed.
    ''' </summary>
    Private Function ValidateRetainRecords() As Boolean
        Dim retVal As Boolean = True
        If chkRuns.Checked Then
            Try
                RetainRecordCount = Convert.ToInt32(txtRuns.Text)
            Catch ex As Exception
                MessageBox.Show("Specify valid number of runs", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                retVal = False
            Finally
                txtRuns.Focus()
                txtRuns.SelectAll()
            End Try
        End If
        If retVal And chkDays.Checked Then
            Try
                Dim days As Integer
                days = Convert.ToInt32(txtDays.Text)
                ' For example, 7 days gives midnight of the date seven days before today, and runs
                ' at or after that moment are kept.
                RetainRecordDate = System.DateTime.Today.AddDays(days * -1)
            Catch ex As Exception
                MessageBox.Show("Specify valid number of days", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                retVal = False
            Finally
                txtDays.Focus()
                txtDays.SelectAll()
            End Try
        End If
        Return retVal
    End Function
    Private Sub CleanupTaskHistory()
        ' An error stops the run, and the failure is shown in the status label.
        On Error GoTo CleanupFailed
        ' The option states are read once at the start, so the whole run uses the same choices.
        Dim bByRun As Boolean = chkRuns.Checked
        Dim bByDate As Boolean = chkDays.Checked
        Cursor.Current = Cursors.WaitCursor
        OnProcessStatusUpdate("Preparing to clean...")
        Dim objConnection As Object = GObjGlobal.OpenConnection(GStrFilterDBName)
        Dim objRs As Object
        If objConnection IsNot Nothing Then
            ' Get the list of task names
            objRs = GObjGlobal.OpenQuery("Select distinct TaskName from tblSchedule", objConnection)
            If objRs IsNot Nothing Then
                Dim strTaskName As String
                Dim strQueryString As String
                Dim objRsRuns As Object, nRetainRuns As Integer
                While objRs.Eof = False
                    strTaskName = objRs("TaskName").value.ToString
                    OnProcessStatusUpdate("Cleaning task history... '" + strTaskName + "'")
                    ' Sorting newest first lets ClearTaskHistory keep the first N rows by skipping
                    ' them.
                    strQueryString = "SELECT * FROM tblTaskHistory WHERE [TaskName] = " + GObjGlobal.Quotes(strTaskName) + " ORDER BY [TaskRunTime] DESC"
                    If bByRun Then
                        ' When both options are checked, this pass deletes first. The date pass
                        ' below then queries again and sees only the runs that remain.
                        Me.ClearTaskHistory(strTaskName, strQueryString, RetainRecordCount)
                    End If
                    If bByDate Then
                        ' Runs are newest first: those since RetainRecordDate are counted and kept.
                        objRsRuns = GObjGlobal.OpenQuery(strQueryString, objConnection)
                        nRetainRuns = 0
                        Do Until objRsRuns.Eof
                            ' For example, with runs 1, 3 and 10 days old and a limit of 7 days,
                            ' the count stops at 2, so only the 10-day-old run is deleted.
                            If CDate(objRsRuns("TaskRunTime").value) < RetainRecordDate Then Exit Do
                            nRetainRuns = nRetainRuns + 1
                            objRsRuns.MoveNext()
                        Loop
                        objRsRuns.Close()
                        Me.ClearTaskHistory(strTaskName, strQueryString, nRetainRuns)
                    End If
                    objRs.MoveNext()
                End While
            End If
        End If
        objRs.Close()
        objRs = Nothing
        objConnection.Close()
        objConnection = Nothing
        OnProcessStatusUpdate("Completed.")
        ' This runs on the worker thread, so the controls are unlocked through Invoke on the UI
        ' thread.
        Me.Invoke(invalidateControlsCallBack, True)
        Cursor.Current = Cursors.Default
        Exit Sub
CleanupFailed:
        ' This also catches errors rethrown from ClearTaskHistory, so every failure ends with the
        ' controls unlocked and the error text shown.
        If objConnection IsNot Nothing Then objConnection.Close()
        OnProcessStatusUpdate("Cleanup failed: " + Err.Description)
        Me.Invoke(invalidateControlsCallBack, True)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens its own connection, skips the first nMoveRecords rows of queryString and deletes every
    ''' row after them.
    ''' </summary>
    Private Sub ClearTaskHistory(ByVal taskName As String, ByVal queryString As String, ByVal nMoveRecords As Integer)
        ' A failing statement stops the loop, and the error is passed on to the caller.
        On Error GoTo ClearFailed
        Dim recCount As Integer, recProcessed As Integer
        Dim sTime As Date, sTaskFolder As String
        Dim objConnection As Object
        objConnection = GObjGlobal.OpenConnection(GStrFilterDBName)
        Dim objRs As Object
        If objConnection IsNot Nothing Then
            objRs = GObjGlobal.OpenQuery(queryString, objConnection)
            If Not objRs.Eof Then
                objRs.Move(nMoveRecords)
            End If
            recProcessed = 0
            ' This is the number of rows to delete and the base for the percentage. For example,
            ' with 10 rows and 3 kept, recCount is 7, and the 7th deletion reports 100.
            recCount = objRs.RecordCount - nMoveRecords
            Do Until objRs.Eof
                sTime = objRs("TaskRunTime").value
                sTaskFolder = objRs("TaskFolder").value.ToString
                ' Rows are matched on task name plus run time formatted to the second, so every
                ' history and report row of that task in the same second is removed together.
                objConnection.Execute("Delete * from tblTaskHistory where TaskName=" + GObjGlobal.Quotes(taskName) + " and Format([TaskRunTime], 'yyyyMMddHHmmss')= " + GObjGlobal.Quotes(Format(sTime, "yyyyMMddHHmmss")))
                objConnection.Execute("Delete * from tblReportDetails where TaskName=" + GObjGlobal.Quotes(taskName) + " and Format([StartTime], 'yyyyMMddHHmmss')= " + GObjGlobal.Quotes(Format(sTime, "yyyyMMddHHmmss")))
                recProcessed = recProcessed + 1
                OnProcessStatusUpdate("Cleaning task history... - '" + taskName + "'", CInt((recProcessed / recCount) * 100))
                If Directory.Exists(sTaskFolder) Then
                    ' The run's folder is deleted together with everything inside it.
                    Directory.Delete(sTaskFolder, True)
                End If
                objRs.MoveNext()
            Loop
        End If
        objRs.Close()
        objRs = Nothing
        objConnection.close()
        objConnection = Nothing
        Exit Sub
ClearFailed:
        ' The exception is captured before the connection is closed, and then rethrown so that
        ' CleanupTaskHistory's handler reports it.
        Dim failure As Exception = Err.GetException()
        If objConnection IsNot Nothing Then objConnection.close()
        Throw failure
    End Sub

#End Region

#Region "Privates"
    ''' <summary>
    ''' Written on the UI thread by ValidateRetainRecords before the worker starts, and only read by
    ''' the worker.
    ''' </summary>
    Private RetainRecordCount As Integer
    Private RetainRecordDate As Date
    Private invalidateControlsCallBack As BooleanCallback
#End Region

#Region " Delegates "
    Private Delegate Sub BooleanCallback(ByVal value As Boolean)
    Private Delegate Sub StatusUpdateCallback(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStatusUpdateEventArgs)
#End Region

#Region "IProcessStatusUpdate Events"
    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStatusUpdateEventArgs) Implements Pelvera.SharePoint.Browsing.IProcessStatusUpdatable.ProcessStatusUpdate
    'Declared to be the implementation of interface elements , which need not be explicitly called
#End Region

#Region "IProcessStatusUpdate Methods"
    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String) Implements Pelvera.SharePoint.Browsing.IProcessStatusUpdatable.OnProcessStatusUpdate
        'Raise an event, from the searchable object, notifying that it's processing state has changed.
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
    End Sub
    Public Overloads Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements Pelvera.SharePoint.Browsing.IProcessStatusUpdatable.OnProcessStatusUpdate
        'Raise an event, from the searchable object, notifying that it's processing state has changed.
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub
#End Region

#Region "IProcessStatusUpdate UI"
    ''' <summary>
    ''' Pointing WithEvents at the form itself lets it handle its own ProcessStatusUpdate events
    ''' without any outside subscriber.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusUpdatable = Me
    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        ' Events raised on the worker thread are passed to the UI thread through a synchronous
        ' Invoke of this same handler, so the worker waits until the label is updated.
        If Me.InvokeRequired Then
            Me.Invoke(New StatusUpdateCallback(AddressOf updatableObject_ProcessStatusUpdate), sender, e)
            Return
        End If
        lblStatus.Text = e.StatusText
        lblStatus.Refresh()
        ' Only non-negative percentages move the progress bar, and a status given without a
        ' percentage leaves the bar where it is.
        If e.PercentageCompleted >= 0 Then CleanupProgress.Value = e.PercentageCompleted
    End Sub
#End Region
End Class
