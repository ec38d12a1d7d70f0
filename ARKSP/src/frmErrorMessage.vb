' Ticking the checkbox clears the main form's error-alert menu item, and the dialog flag follows
' that item.
Option Strict Off
Option Explicit On
Public Class frmErrorMessage

    Private Sub chkOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOption.CheckedChanged
        MDIform.mnuErrAlert.Checked = Not chkOption.Checked
        ' Read from the menu item so both settings agree before the menus refresh.
        CanShowDialog = MDIform.mnuErrAlert.Checked
        ShowMenuStates()
    End Sub

End Class
