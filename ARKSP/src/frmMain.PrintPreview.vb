Option Strict Off
Option Explicit On

Imports ARKSPPreview

Partial Public Class frmMain

    ''' <summary>
    ''' Toolbar and menu "Preview" (Ctrl+G) shows the pages of the active report window's grid in
    ''' the print-preview dialog; "Print" (Ctrl+P) asks for the printer in the print dialog and
    ''' prints them. The pages carry the window's title, the selected tab's name, the header row
    ''' and every row of the grid. An evaluation licence can't print: Print shows the version
    ''' restrictions, and the preview has no Print button.
    ''' </summary>
    Public Sub PreparePrintPreview(ByVal AStrMode As String)
        Dim ObjPrint As clsGridPrint
        On Error GoTo ErrHandler

        If Objfrm Is Nothing Then Exit Sub
        If AStrMode = "Print" And GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Then
            ShowVersionRestrictions()
            Exit Sub
        End If
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MessageBox.Show("No printer is installed.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
1:
        ObjPrint = New clsGridPrint(Objfrm.VSFlexGrd, Objfrm.Text, Objfrm.PortalTab.SelectedTab.Text)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
2:
        If AStrMode = "Preview" Then
            ObjPrint.ShowPreview(Me, GVSSEvalType <> FENNODEXEvalType.FENNODEXEvalTypeEval)
        Else
3:
            ObjPrint.PrintReport("", True, Me)
        End If
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl()), CStr(Err.Number), Err.Description, AStrMode)
    End Sub

End Class
