' Event data for the status dialog. ProcessStartEventArgs carries the name and start object that
' are handed to the worker's ProcessStart handler. ProcessCancelEventArgs lets a ProcessCancel
' handler vote to cancel, and the dialog reads that vote back through the assembly-only field
' after the event returns.
Imports System
Public Class ProcessStartEventArgs
    Inherits EventArgs
    Private _processName As String = Nothing
    Private _processStartInfo As Object
    Public Sub New(ByVal processStartInfo As Object)
        _processStartInfo = processStartInfo
    End Sub
    Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
        _processName = processName
        _processStartInfo = processStartInfo
    End Sub
    Public ReadOnly Property ProcessName() As String
        Get
            Return _processName
        End Get
    End Property
    Public ReadOnly Property ProcessStartInfo() As Object
        Get
            Return _processStartInfo
        End Get
    End Property
End Class
Public Class ProcessCancelEventArgs
    Inherits EventArgs
    Friend _cancel As Boolean
    Friend _processName As String
    Friend Sub New(ByVal processName As String, ByVal cancel As Boolean)
        _processName = processName
        _cancel = cancel
    End Sub
    Public ReadOnly Property ProcessName() As String
        Get
            Return _processName
        End Get
    End Property
    ''' <summary>
    ''' Handlers can only write this. The dialog reads the result from _cancel, which it creates as
    ''' False, so leaving it unset lets the work continue.
    ''' </summary>
    Public WriteOnly Property Cancel() As Boolean
        Set(ByVal Value As Boolean)
            _cancel = Value
        End Set
    End Property
End Class
