Public Class frmReportUrl

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub chkSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.Click
        'Following code is used to select all URL's in the LstURL list view
        'Check the check state of chkSelectAll and then use a for loop to set the checked property
        Dim lvItem As ListViewItem
        ' Click fires after the box has toggled, so CheckState is already the new state;
        ' Indeterminate changes no items.
        If chkSelectAll.CheckState = CheckState.Checked Then
            'Set the check state property of all List items to True
            For Each lvItem In LstURL.Items
                ' Each assignment raises the list's ItemCheck and ItemChecked events once per
                ' item.
                lvItem.Checked = True
            Next
            'If the check state of chkSelectAll is unchecked then it will set the check state
            'property of all the items to False
        ElseIf chkSelectAll.CheckState = CheckState.Unchecked Then
            For Each lvItem In LstURL.Items
                lvItem.Checked = False
            Next
        End If
    End Sub
End Class 'frmReportUrl
