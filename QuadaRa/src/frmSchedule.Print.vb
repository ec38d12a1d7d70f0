Option Strict Off
Option Explicit On

Imports ARKSPPreview

Partial Public Class frmSchedule

    ''' <summary>
    ''' Prints the report now in vsFlexgrd (the tab of AStrReportName, for AStrUrl) to the task's
    ''' printer MStrPrinterName. The callers print only for a full version (GBlnFullVersion).
    ''' </summary>
    Private Sub PrintReport(ByVal AStrReportKey As String, ByVal AStrReportName As String, ByVal AStrTabName As String, ByVal AStrUrl As String)
        Dim ObjPrint As clsGridPrint
        On Error GoTo ErrHandler
1:
        ObjPrint = New clsGridPrint(vsFlexgrd, AStrReportName, AStrTabName & IIf(AStrUrl <> "", " - " & AStrUrl, ""))
2:
        ObjPrint.PrintReport(MStrPrinterName)
        Exit Sub
ErrHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, AStrReportKey & ", " & AStrReportName & ", " & AStrTabName & ", " & AStrUrl & ", " & MStrPrinterName)
    End Sub

    ''' <summary>
    ''' Returns the export folder AStrPath, creating its folder hierarchy when it is missing (as
    ''' clsGlobal.CheckAndCreateDir). When it can't be created the failure is logged with
    ''' AStrLabel, and the path is returned as given.
    ''' </summary>
    Private Function IsURLExist(ByVal AStrPath As String, ByVal AStrLabel As String) As String
        If Not MObjGlobal.CheckAndCreateDir(AStrPath) Then
            MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", "The folder can't be created: " & AStrPath, AStrLabel)
        End If
        Return AStrPath
    End Function

End Class
