''' <summary>
''' An object whose long-running work reports its progress through ProcessStatusUpdate, e.g. to
''' SPProcessStatusDialog or to a form that shows its own status label and progress bar.
''' </summary>
Public Interface IProcessStatusUpdatable
    Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs)
    Sub OnProcessStatusUpdate(ByVal statusText As String)
    Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
End Interface
