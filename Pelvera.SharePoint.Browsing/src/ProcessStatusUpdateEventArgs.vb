''' <summary>
''' Status text and percentage of one progress update. Without a percentage it is -1, a value
''' outside 0 to 100, so the status dialog leaves its progress bar where it was.
''' </summary>
Public Class ProcessStatusUpdateEventArgs
    Inherits EventArgs
    Private _statusText As String
    Private _percentageCompleted As Integer = -1
    Public Sub New(ByVal statusText As String)
        _statusText = statusText
    End Sub
    Public Sub New(ByVal statusText As String, ByVal percentageCompleted As Integer)
        _statusText = statusText
        _percentageCompleted = percentageCompleted
    End Sub
    Public ReadOnly Property StatusText() As String
        Get
            Return _statusText
        End Get
    End Property
    Public ReadOnly Property PercentageCompleted() As Integer
        Get
            Return _percentageCompleted
        End Get
    End Property
End Class
