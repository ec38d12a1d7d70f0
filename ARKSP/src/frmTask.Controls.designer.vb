Imports Microsoft.VisualBasic.Compatibility

Partial Class frmTask
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents PnlEdit As System.Windows.Forms.Panel
    Friend WithEvents chkday As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdRemoveURL As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveReport As System.Windows.Forms.Button
End Class
