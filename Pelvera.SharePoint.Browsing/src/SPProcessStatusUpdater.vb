' Wraps the status dialog for callers. Each StartProcess builds a fresh dialog bound to one
' long-lived event source, relays its ProcessStart and ProcessCancel events, and blocks until the
' dialog closes. Worker code in the ProcessStart handler reports progress through
' OnProcessStatusUpdate, which raises the event that the current dialog listens to. The
' dialog-backed properties act only while a process runs; otherwise the getters return False and
' the setters do nothing.
Imports System
Public Class SPProcessStatusUpdater
    Private WithEvents processStatusDialog As SPProcessStatusDialog
    Private eventSource As New SPProcessStatusUpdateEventSource
    Private _supportsCancel As Boolean
    Public Sub New(Optional ByVal supportsCancel As Boolean = False)
        _supportsCancel = supportsCancel
    End Sub
    ''' <summary>
    ''' These are the delegate types VB generates for the dialog's events, so handlers here have the
    ''' same signatures.
    ''' </summary>
    Public Event ProcessCancel As SPProcessStatusDialog.ProcessCancelEventHandler
    Public Event ProcessStart As SPProcessStatusDialog.ProcessStartEventHandler
    Private Sub processStatusDialog_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusDialog.ProcessStart
        ' The sender stays the dialog, so handlers receive the form that is showing the progress.
        RaiseEvent ProcessStart(sender, e)
    End Sub
    Private Sub processStatusDialog_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusDialog.ProcessCancel
        RaiseEvent ProcessCancel(sender, e)
    End Sub
    Public Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
        processStatusDialog = New SPProcessStatusDialog(eventSource, _supportsCancel)
        processStatusDialog.StartProcess(parent, processName, processStartInfo)
        ' Dropped after ShowDialog returns, so UpdaterUI is Nothing outside a run.
        processStatusDialog = Nothing
    End Sub
    Public Sub OnProcessStatusUpdate(ByVal statusText As String)
        ' The shared source outlives each run; when no dialog is listening, raising its event has
        ' no effect.
        eventSource.OnProcessStatusUpdate(statusText)
    End Sub
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
        eventSource.OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub
    Public ReadOnly Property UpdaterUI() As Windows.Forms.Form
        Get
            Return Me.processStatusDialog
        End Get
    End Property
    Public Property CanCancel() As Boolean
        Get
            If Not Me.processStatusDialog Is Nothing Then
                Return Me.processStatusDialog.CanCancel
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not Me.processStatusDialog Is Nothing Then
                Me.processStatusDialog.CanCancel = value
            End If
        End Set
    End Property
    Public Property ShowProgressBar() As Boolean
        Get
            If Not Me.processStatusDialog Is Nothing Then
                Return Me.processStatusDialog.ShowProgressBar
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not Me.processStatusDialog Is Nothing Then
                Me.processStatusDialog.ShowProgressBar = value
            End If
        End Set
    End Property
End Class
''' <summary>
''' Turns each report into a ProcessStatusUpdate event, raised synchronously on the caller's thread.
''' </summary>
Friend Class SPProcessStatusUpdateEventSource
    Implements IProcessStatusUpdatable
    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate
    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
    End Sub
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub
End Class
