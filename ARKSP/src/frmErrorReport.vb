Partial Public Class frmErrorReport
    Inherits System.Windows.Forms.Form

#Region " On Form Load "
    'Purpose                : On form load set each row height and widthe.
    '                       Loop through collection and assign value to each rows.
    'Arguments              : ByVal Sender As Object, ByVal e As System.EventArgs, Object of Error report form is Objfrm and its names is ErrorReport
    '                       : Object of Recordset GRstForm, 
    '                       : Objects GRstForm
    'Return Type            : None
    'Date of Creation       : 01 April 2005
    'Date of Modification   : -
    Private Sub frmErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VstrSQL As String
        Dim VConErrorReport As Object
        Dim VRstErrorReport As Object
        Dim VlngIndex As Integer

        'Set grid properties
        grdErrorReports.Cols = 5
        ' Starting from zero rows makes the header added by AddItem row 0, which FixedRows = 1
        ' then freezes.
        grdErrorReports.Rows = 0

        'Set the column width
        grdErrorReports.ColWidth(0) = 1
        grdErrorReports.ColWidth(1) = 1
        grdErrorReports.ColWidth(2) = 2000
        grdErrorReports.ColWidth(3) = 3500
        grdErrorReports.ColWidth(4) = 3500

        'Format the grid to show the error information
        If LCase(Objfrm.name) = "frmvirtualserversummaryreport" Then
            lblDescription.Text = "Unable to retrieve some virtual server informations"
            ' The header order must match the TextMatrix columns filled from the recordset:
            ' category, name, item name, URL, resolution.
            grdErrorReports.AddItem("Report Category" & vbTab & "Report Name" & vbTab & "Virtual Server Name" & vbTab & "Web URL" & vbTab & "Resolution")
        ElseIf LCase(Objfrm.name) = "frmsitesareasummary" Then
            grdErrorReports.AddItem("Report Category" & vbTab & "Report Name" & vbTab & "Web Title" & vbTab & "Web URL" & vbTab & "Resolution")
            lblDescription.Text = "Unable to retrieve some informations for the specified URL"
        ElseIf LCase(Objfrm.name) = "frmlistdetails" Then
            lblDescription.Text = "Unable to retrieve some informations for the specified URL"
            grdErrorReports.AddItem("Report Category" & vbTab & "Report Name" & vbTab & "List Name" & vbTab & "Web URL" & vbTab & "Resolution")
        ElseIf LCase(Objfrm.name) = "frmportalsummaryreport" Then
            lblDescription.Text = "Unable to retrieve some Portal informations"
            grdErrorReports.AddItem("Report Category" & vbTab & "Report Name" & vbTab & "Portal Name" & vbTab & "Web URL" & vbTab & "Resolution")
        End If

        'Adjust the grid column width and each row height
        grdErrorReports.FixedRows = 1
        ' Top-left alignment keeps wrapped text readable once row heights grow.
        For VlngIndex = 0 To grdErrorReports.Cols - 1
            grdErrorReports.ColAlignment(VlngIndex) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
        Next

        'Set the report category and report name in the form
        lblRepCategory.Text = Objfrm.PortalTab.SelectedTab.Text & " (" & Objfrm.MStrRepName & ")"

        ' If no connection opens, the dialog shows only the header row.
        VConErrorReport = GObjGlobal.OpenConnection(GStrFilterDBName)
        If VConErrorReport IsNot Nothing Then
            If LCase(Objfrm.name) = "frmvirtualserversummaryreport" Or LCase(Objfrm.name) = "frmportalsummaryreport" Then
                ' The two summary reports filter by report and tab only. The other two forms also
                ' filter by RefURL.
                VstrSQL = "Select * from tblErrorReport where ReportCategory =" & GObjGlobal.Quotes(Objfrm.MStrRepName) & " and ReportName =" & _
                        GObjGlobal.Quotes(Objfrm.PortalTab.SelectedTab.Text)
                VRstErrorReport = GObjGlobal.OpenQuery(VstrSQL, VConErrorReport)
            Else
                If LCase(Objfrm.name) = "frmsitesareasummary" Then
                    VRstErrorReport = GObjGlobal.OpenQuery("Select * from tblErrorReport where ReportCategory =" & _
                    GObjGlobal.Quotes(Objfrm.MStrRepName) & " And ReportName =" & GObjGlobal.Quotes(Objfrm.PortalTab.SelectedTab.Text) & " And RefURL =" & _
                    GObjGlobal.Quotes(Objfrm.Path) & " And Type =" & GObjGlobal.Quotes(Objfrm.MIType), VConErrorReport)
                ElseIf LCase(Objfrm.name) = "frmlistdetails" Then
                    VRstErrorReport = GObjGlobal.OpenQuery("Select * from tblErrorReport where ReportCategory =" & _
                    GObjGlobal.Quotes(Objfrm.MStrRepName) & " And ReportName =" & GObjGlobal.Quotes(Objfrm.PortalTab.SelectedTab.Text) & " And RefURL =" & _
                    GObjGlobal.Quotes(Objfrm.Path), VConErrorReport)
                End If
            End If

            ' Rows are read only when the recordset reports State 1 (open). In any other state the
            ' grid keeps just its header row.
            If VRstErrorReport.State = 1 Then
                Do While Not VRstErrorReport.Eof
                    grdErrorReports.AddItem("")
                    ' Rows - 1 is the row AddItem just appended. For example, with the header and
                    ' two records, Rows is 3 and the new row is index 2.
                    grdErrorReports.TextMatrix(grdErrorReports.Rows - 1, 0) = VRstErrorReport.Fields("ReportCategory").value.ToString
                    grdErrorReports.TextMatrix(grdErrorReports.Rows - 1, 1) = VRstErrorReport.Fields("ReportName").value.ToString
                    grdErrorReports.TextMatrix(grdErrorReports.Rows - 1, 2) = VRstErrorReport.Fields("Name").value.ToString
                    grdErrorReports.TextMatrix(grdErrorReports.Rows - 1, 3) = VRstErrorReport.Fields("URL").value.ToString
                    grdErrorReports.TextMatrix(grdErrorReports.Rows - 1, 4) = VRstErrorReport.Fields("Solution").value.ToString
                    VRstErrorReport.MoveNext()                  'Move to next record
                Loop
                VRstErrorReport.Close()
            End If
            VConErrorReport.Close()
        End If

        grdErrorReports.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        ' This sizes row heights over columns 0 to Cols - 1 (0 to 4) so long URLs and resolutions
        ' show in full.
        grdErrorReports.AutoSize(0, grdErrorReports.Cols - 1)
        ' This marks the Resolution column for merging, so equal resolutions on adjacent rows can
        ' show as one cell.
        grdErrorReports.MergeCol(4) = True
    End Sub
#End Region

#Region " Error Report Grid After User Resize "
    'Purpose                : Adjust column width.
    'Arguments              : ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent
    'Return Type            : None
    'Date of Creation       : 01 April 2005
    'Date of Modification   : -
    Private Sub grdErrorReports_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles grdErrorReports.AfterUserResize
        ' Row heights are recomputed after a column resize so wrapped text still fits the new
        ' widths.
        grdErrorReports.AutoSize(0, grdErrorReports.Cols - 1)
    End Sub
#End Region

End Class
