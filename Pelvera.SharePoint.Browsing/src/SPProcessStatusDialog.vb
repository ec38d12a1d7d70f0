' Modal progress dialog that runs one job on a background thread and cannot be closed until that
' job ends. StartProcess stores the name and start object and shows the dialog, and OnShown starts
' a thread that raises ProcessStart, where the handler does the work. Progress arrives through the
' IProcessStatusUpdatable event and is marshalled onto the UI thread. When the handler returns or
' throws, CloseMe runs on the UI thread, which permits closing and ends ShowDialog. The Cancel
' button suspends the thread, asks ProcessCancel handlers, and then either resumes or aborts it.
Imports System
Imports System.Windows.Forms
Imports Pelvera.Application.Logging
Public Class SPProcessStatusDialog
    Private WithEvents updatableObject As IProcessStatusUpdatable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal processStatusUpdatable As IProcessStatusUpdatable, Optional ByVal supportsCancel As Boolean = False)
        Me.New()
        Me.updatableObject = processStatusUpdatable
        Me.CancelPanel.Visible = supportsCancel
        If supportsCancel Then
            Me.StatusProgress.Dock = DockStyle.Top
        End If
    End Sub
#Region "Events"
    Public Event ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)
    Public Event ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs)
#End Region
#Region "Private Members"
    Private processName As String
    Private processStartInfo As Object
    Private previousStatusText As String
    Private processThread As Threading.Thread
    ''' <summary>
    ''' Gate checked by OnClosing; only CloseMe sets it, so the window's close box is refused while
    ''' work runs.
    ''' </summary>
    Private CanCloseUpdater As Boolean = False
#End Region
#Region "ProcessStatusDialog Properties"
    Public Property ShowProgressBar() As Boolean
        Get
            Return Me.StatusProgress.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.StatusProgress.Visible = Value
        End Set
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean
        Get
            Return Me.CancelPanel.Visible
        End Get
    End Property
    Public Property CanCancel() As Boolean
        Get
            Return Me.cmdCancel.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.cmdCancel.Enabled = Value
        End Set
    End Property
    Public Property ProcessStatusUpdatable() As IProcessStatusUpdatable
        Get
            Return Me.updatableObject
        End Get
        Set(ByVal Value As IProcessStatusUpdatable)
            Me.updatableObject = Value
        End Set
    End Property

#End Region
#Region "StartProcessing()"
    Private Sub StartProcessing()
        Dim stopProcessing As Boolean = False
        Try
            ' The ProcessStart handlers run on this worker thread, and the dialog stays modal
            ' until they return.
            RaiseEvent ProcessStart(Me, New ProcessStartEventArgs(Me.processName, Me.processStartInfo))
        Catch ex As Threading.ThreadAbortException
            ' The abort comes from cmdCancel_Click, whose UI thread is then blocked in Join on
            ' this thread, so invoking CloseMe here would wait forever; the cancel path closes the
            ' dialog itself.
            stopProcessing = True
            If Not ErrorLogger.ActiveErrorLogWriter Is Nothing Then
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPProcessStatusDialog", "StartProcessing - ThreadAbortException", Me.processName, ex.Message)
            End If
        Catch ex As Exception
            If Not ErrorLogger.ActiveErrorLogWriter Is Nothing Then
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPProcessStatusDialog", "StartProcessing", Me.processName, ex.Message)
            End If
        Finally
            If Not stopProcessing Then
                Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
            End If
        End Try
    End Sub
    Private Sub CloseMe(ByVal sender As Object, ByVal e As EventArgs)
        CanCloseUpdater = True
        ' Setting DialogResult on a modal form closes it, which ends ShowDialog in StartProcess.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Return
    End Sub
#End Region
    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        ' Raised on the worker thread: the bar and label are updated on the dialog's own thread, as
        ' Mono's drawing is not safe across threads (painting from both corrupted its memory).
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() updatableObject_ProcessStatusUpdate(sender, e)))
            Return
        End If
        ' Values outside 0 to 100, such as -1 or 150, leave the bar where it was.
        If e.PercentageCompleted >= 0 And e.PercentageCompleted <= 100 Then
            Me.StatusProgress.Value = e.PercentageCompleted
        End If
        ' Repaints only when the text changes. VB treats Nothing and an empty string as equal, so
        ' an empty first status leaves the label unchanged.
        If Me.previousStatusText <> e.StatusText Then
            Me.lblStatus.Text = e.StatusText
            Me.lblStatus.Refresh()
            Me.previousStatusText = e.StatusText
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        'the thread work is suspended. Work is continued if the cancellation is aborted
        Me.processThread.Suspend()
        Dim processCancelEventArg As New ProcessCancelEventArgs(Me.processName, False)
        RaiseEvent ProcessCancel(sender, processCancelEventArg)
        ' Handlers set Cancel to True to stop; the default False resumes the work.
        If processCancelEventArg._cancel Then
            'Thread is terminated
            'Or may be the thread is already finished
            If Me.processThread.IsAlive Then
                ' The suspended thread must be resumed before the abort can take effect. Join then
                ' waits for the worker's catch block to finish, so the thread is gone before the
                ' dialog closes.
                Me.processThread.Resume()
                Me.processThread.Abort()
                Me.processThread.Join()
                Me.cmdCancel.Enabled = False
                Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
            End If
        Else
            'thread will be continued
            Me.processThread.Resume()
        End If
    End Sub
#Region "Public Methods"
    Public Sub StartProcess(ByVal parent As Object, ByVal processStartInfo As Object)
        Me.processName = ""
        Me.processStartInfo = processStartInfo
        ' Blocks until CloseMe ends the dialog, so the work is over when this returns.
        Me.ShowDialog(parent)
    End Sub
    Public Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
        Me.processName = processName
        Me.processStartInfo = processStartInfo
        Me.ShowDialog(parent)
    End Sub
#End Region
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' Shown, not Activated: Mono raises no Activated without a window manager (Xvfb). Static in
        ' an instance method is kept per dialog, so each dialog starts its thread once only.
        Static started As Boolean = False
        MyBase.OnShown(e)
        Me.Refresh()
        Me.Select()
        If Not started Then
            started = True
            Dim threadStarted As Boolean = False
            processThread = New System.Threading.Thread(AddressOf Me.StartProcessing)
            Try
                processThread.Start()
                threadStarted = True
            Finally
                ' If Start throws, the dialog is closed at once instead of staying up as an
                ' unclosable modal window, and the exception still propagates.
                If Not threadStarted Then
                    'process has not been started to execute
                    'Since thread corresponding to this process is not running
                    Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
                End If
            End Try
        End If
    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Any close before CloseMe, including the user's close box, is cancelled.
        e.Cancel = Not CanCloseUpdater
        MyBase.OnClosing(e)
    End Sub
End Class
