Option Strict Off
Option Explicit On

Partial Public Class frmlistdetails
    Inherits System.Windows.Forms.Form
    'Whether true or false is used to define whether Normal or Custom Report

#Region "cTab Click Code"
    Private Sub PortalTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortalTab.SelectedIndexChanged
        If PortalTab.SelectedTab Is Nothing Then Exit Sub
        If PortalTab.SelectedTab.Text = "" Then Exit Sub
        ' The flag blocks re-entry while a tab is loading. If InitDisplay or GetInfo throws, it
        ' stays True and later tab changes exit here.
        If MBDataCollection = True Then Exit Sub

        MDIform.Status.Panels(0).Width = 0
        MDIform.Status.Panels(1).Width = 0
        MBDataCollection = True


        'change here to bring controls to intial position
        txtNumrec.Text = ""
        txttop.Text = ""

        txtNumrec.Refresh()
        txttop.Refresh()

        txtReportName.Text = PortalTab.SelectedTab.Text
        ' Only the first tab change repaints the whole form. Later ones skip the repaint.
        If blnRefresh = False Then Me.Refresh()
        blnRefresh = True
        Call InitDisplay()
        Call GetInfo()
        MBDataCollection = False
    End Sub


#End Region

#Region "vsFlexGrid Code"
    Public Sub vsFlexgrd_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles VSFlexGrd.AfterUserResize
        'List wise information

        VSFlexGrd.WordWrap = True
        VSFlexGrd.AutoSizeMode = 1
        ' After a resize, columns 0 through Cols - 1 are sized again.
        VSFlexGrd.AutoSize(0, VSFlexGrd.Cols - 1)
    End Sub

    Private Sub VSFlexgrd_ClickEvent(ByVal sender As Object, ByVal e As EventArgs) Handles VSFlexGrd.ClickEvent
        ' Row 0 is the header row. Clicks on data rows do not sort.
        If VSFlexGrd.MouseRow <> 0 Then Exit Sub
        ' Sorts only when ChangeSortOrder returns True.
        If ChangeSortOrder(VSFlexGrd, VSFlexGrd.MouseCol) = False Then Exit Sub
        Call DoSort(VSFlexGrd, VSFlexGrd.MouseCol)
    End Sub
#End Region

    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumrec.KeyPress, txttop.KeyPress, txtItems.KeyPress
        ' Accepts digits 0-9 (codes 48-57) and Backspace (code 8). Every other key is dropped.
        If (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Or Asc(e.KeyChar) = 8 Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub cmdGo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGo.Click
        'If no value then take 10 else take the value of the count
        If Val(txtNumrec.Text) = 0 Or IsNumeric(txtNumrec.Text) = False Then
            txtNumrec.Text = 10
        End If

        ' Val returns a Double, which is converted to Integer here. "25" gives 25.
        intTopListItems = Val(txtNumrec.Text)
        Call BuildQuery()
    End Sub


    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGo.Click
        'Code to perform the action when the user wants to control a stale list data
        'Arguments - None
        'Purpose - Perform the stale list action

        'If no value then take 10 else take the value of the count
        If Val(txttop.Text) = 0 Or IsNumeric(txttop.Text) = False Then
            txttop.Text = 10
        End If

        intStaleList = Val(txttop.Text)

        Call BuildQuery()
    End Sub


    Private Sub cmdGoItems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGoItems.Click
        'Show the number of items in the pie chart
        'If no value then take 7 else take the value of the count
        If Val(txtItems.Text) = 0 Or IsNumeric(txtItems.Text) = False Then
            txtItems.Text = 7
        End If

        ' The limit is checked after the default, so an empty box becomes 7 and passes. A value
        ' over 30 exits and leaves intItems unchanged.
        If Val(txtItems.Text) > 30 Then
            MessageBox.Show("Enter a value less than or equal to 30", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        intItems = Val(txtItems.Text)
        Call GetInfo()
    End Sub

    Private Sub CmbGrpBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGrpBy.SelectedIndexChanged
        'Handles the event when the value in the Group By combo changes
        MStrGrpText = cmbGrpBy.Text

        ' Rebuilds only while the combo has focus. A change made from code updates MStrGrpText but
        ' runs no query.
        If Me.ActiveControl Is cmbGrpBy Then Call BuildQuery()
    End Sub

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding the query text.
    ''' </summary>
    Function QueryForCols(ByVal AStrReportName As String)
        'Returns the query to be executed for extracting the fields to be displayed
        If MBIsCustom = True Then
            QueryForCols = "Select TabFields from tblReportTabs Where ReportName =" & GObjGlobal.Quotes(AStrReportName) & "and TabTitle =" & GObjGlobal.Quotes(PortalTab.SelectedTab.Text)
        Else
            ' The condition 1=2 matches no row, so only the table's column layout comes back.
            QueryForCols = "Select * from " & MStrTable & " Where 1=2"
        End If
    End Function

    Function QueryForRows()
        'Returns the query to be executed for extracting the records
        If PortalTab.SelectedTab.Text = "List Hits Summary" Then
            ' Every type except 3 groups all list URLs with no filter. Type 3 keeps rows for this
            ' list under Path.
            If MIType <> 3 Then
                QueryForRows = "Select [List URL]" & " from " & MStrTable & " Group By [List URL]"
            Else '-Sub sites
                QueryForRows = "Select [List URL]" & " from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND ([List URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR " & _
                " [List URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, "", PortalTab.SelectedTab.Text, False) & ") Group By [List URL]"

            End If
        ElseIf MStrGrpText <> "" Then
            If PortalTab.SelectedTab.Text = "List Visits" Then
                'Selects data from main table
                If MIType = 3 Then
                    QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND ([Item URL]  LIKE " & GObjGlobal.Quotes(Path & "%") & " OR " & _
                    " [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, cmbGrpBy.Text, PortalTab.SelectedTab.Text, False) & ") Group By " & BracketName(MStrGrpText)
                Else
                    QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Group By " & BracketName(MStrGrpText)
                End If

            ElseIf PortalTab.SelectedTab.Text = "Last Deleted Items" Then
                If MIType = 3 Then
                    ' SiteName must equal Path, with or without a trailing slash.
                    QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND ([SiteName]=" & GObjGlobal.Quotes(Path) & " OR " & _
               " [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")" & GetSubQueryForLists(GObjGlobal, Path, cmbGrpBy.Text, PortalTab.SelectedTab.Text, False) & ") Group By " & BracketName(MStrGrpText)

                ElseIf MIType = 2 Then
                    ' Type 2 uses the same site match but adds no GetSubQueryForLists clause.
                    QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND ([SiteName]=" & GObjGlobal.Quotes(Path) & " OR " & _
              " [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")" & ")" & " Group By " & BracketName(MStrGrpText)
                Else
                    ' Other types match item URLs below Path followed by a slash.
                    QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ") Group By " & BracketName(MStrGrpText)
                End If
            Else
                QueryForRows = "Select " & BracketName(MStrGrpText) & " from " & MStrTable & " Group By " & BracketName(MStrGrpText)
            End If
        Else
            ' With no group-by column chosen, rows are grouped by web URL.
            QueryForRows = "Select [Web URL]" & " from " & MStrTable & " Group By [Web URL]"
        End If
    End Function

    ''' <summary>
    ''' Wraps a column name for the query. For example, Col]A becomes [Col]]A].
    ''' </summary>
    Private Function BracketName(ByVal AStrName As String) As String
        'Returns the column name enclosed in brackets, with closing brackets doubled
        Return "[" & AStrName.Replace("]", "]]") & "]"
    End Function
End Class
