' A Windows Forms report window shows portal summary data in a flex grid, with one tab per report
' section. Changing tabs collects fresh data for that tab through the support library, looks up
' the tab's table and rebuilds the grid query. QueryForCols, QueryForRows and MakeQuery build SQL
' text from the current table, group-by choice and selected tab, so MStrTable must already be set.
' Permission and invalid-site errors returned by the collection are stored once each in
' tblErrorReport and can lead to an error report dialog.
Imports System.management
Imports ARKSPSupport
Public Class frmPortalSummaryReport
    Inherits System.Windows.Forms.Form
    'Variables used for filtering the query.
    Public blnFiltered As Boolean
    ''' <summary>
    ''' Passed to EnableToolbars when the form closes, and set back to True at the start of each
    ''' data collection in GetInfo.
    ''' </summary>
    Public blnCanFilter As Boolean = True
    Public StrQuery As String
    Public Path As String = ""
    Public MStrRepName As String 'Used to hold the current report's name.
    Public MBIsCustom As Boolean 'Flag to determine whether it is custom report.
    Public MStrTable As String 'Holds the table for the current report type.
    Public MStrStdRepName As String 'Holds the report name of the Std report.
    ''' <summary>
    ''' Holds the Group By combo text; QueryForRows groups by [Portal URL] when this is empty.
    ''' </summary>
    Public MStrGrpText As String = ""
    ''' <summary>
    ''' Set to True while a tab change is being handled, so tab events raised during that work exit
    ''' early.
    ''' </summary>
    Public MBDataCollection As Boolean = False
    Public MIType As Integer = 0
    Public blnError As Boolean = False
    ''' <summary>
    ''' Makes sure Me.Refresh runs only on the first tab change.
    ''' </summary>
    Dim blnRefresh As Boolean = False

    Private Sub frmPortalSummaryReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = MStrRepName & " - [" & Environment.MachineName & "]"
        ' The panel docks first and the grid fills the rest; BringToFront puts the grid last in
        ' the docking order, so it takes the remaining space instead of sitting under the panel.
        Panel_Input.Dock = DockStyle.Top
        vsFlexgrd.Dock = DockStyle.Fill
        vsFlexgrd.BringToFront()

    End Sub

    Private Sub frmPortalSummaryReport_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Sets the first status panel back to zero width, which hides the error indicator that
        ' GetInfo widens to 55.
        MDIform.Status.Panels.Item(0).Width = 0
        ShowPanel(False, False)
        EnableToolbars(False, 0, blnCanFilter, blnFiltered, False)

    End Sub

    Private Sub PortalTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortalTab.SelectedIndexChanged

        If PortalTab.SelectedTab Is Nothing Then Exit Sub
        If PortalTab.SelectedTab.Text = "" Then Exit Sub
        If MBDataCollection = True Then Exit Sub

        MDIform.Status.Panels.Item(0).Width = 0
        MDIform.Status.Panels.Item(1).Width = 0
        MBDataCollection = True
        txtReportName.Text = PortalTab.SelectedTab.Text
        If blnRefresh = False Then Me.Refresh()
        blnRefresh = True
        ' Stops repaints while controls are shown or hidden; LockWindowUpdate(0) below releases
        ' the lock.
        LockWindowUpdate(Me.Handle.ToInt32)
        ' The panel is undocked during the visibility changes and docked to the top again
        ' afterwards, so the layout is recalculated once.
        Panel_Input.Dock = DockStyle.None
        If PortalTab.SelectedTab.Text = "Portal Users" Then
            lblGroupBy.Visible = True
            CmbGrpBy.Visible = True
            ' Selecting the first item raises CmbGrpBy_SelectedIndexChanged, which rebuilds the
            ' query only when the combo is the active control.
            If CmbGrpBy.SelectedIndex = -1 Then
                CmbGrpBy.SelectedIndex = 0
            End If

            lblGroupBy.Refresh()
            CmbGrpBy.Refresh()
        Else
            lblGroupBy.Visible = False
            CmbGrpBy.Visible = False
        End If

        Panel_Input.Dock = DockStyle.Top
        LockWindowUpdate(0)
        ' Runs while MBDataCollection is still True, so tab events raised during collection are
        ' ignored.
        GetInfo()
        MBDataCollection = False

    End Sub

    Public Sub vsFlexgrd_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles vsFlexgrd.AfterUserResize

        vsFlexgrd.WordWrap = True
        vsFlexgrd.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        ' After a column resize, row heights are refit across every column so wrapped text shows
        ' in full.
        vsFlexgrd.AutoSize(0, vsFlexgrd.Cols - 1)

    End Sub

    Private Sub vsFlexgrd_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsFlexgrd.ClickEvent
        ' Row 0 is the header, and the grid sorts only when ChangeSortOrder reports that the order
        ' was toggled.
        If vsFlexgrd.MouseRow = 0 Then
            If ChangeSortOrder(vsFlexgrd, vsFlexgrd.MouseCol) = True Then
                DoSort(vsFlexgrd, vsFlexgrd.MouseCol)
            End If
        End If
    End Sub

    Private Sub CmbGrpBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbGrpBy.SelectedIndexChanged

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        MStrGrpText = CmbGrpBy.Text
        ' A group-by change made in code only records the text; only a change made through the
        ' combo itself rebuilds the query.
        If Me.ActiveControl Is CmbGrpBy Then BuildQuery()
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Custom reports read their column list from tblReportTabs; standard reports use "Where 1=2",
    ''' which returns no rows but still exposes the table's columns.
    ''' </summary>
    Public Function QueryForCols(ByVal AStrReportName As String)

        If MBIsCustom = True Then
            Return "Select TabFields from tblReportTabs Where ReportName =" & GObjGlobal.Quotes(AStrReportName)
        Else
            Return "Select * from " & MStrTable & " Where 1=2"
        End If

    End Function

    ''' <summary>
    ''' Example: with MStrGrpText "Login Name" and table T this gives "Select [Login Name] from T
    ''' Group By [Login Name]".
    ''' </summary>
    Public Function QueryForRows()

        If MStrGrpText <> "" Then
            Return "Select [" & MStrGrpText & "] from " & MStrTable & " Group By [" & MStrGrpText & "]"
        Else
            Return "Select [Portal URL] from " & MStrTable & " Group By [Portal URL]"
        End If

    End Function

    Public Function MakeQuery(ByVal AStrCol As String, ByVal AStrRows As String)

        On Error GoTo Err_

        ' For Portal Users the list becomes DISTINCT, with the group-by column first and Portal
        ' Name and Type kept only if requested. Example: "[Type], [Login Name]" grouped by Portal
        ' URL gives "distinct [Portal URL] ,[Login Name], [Type]".
        If (PortalTab.SelectedTab.Text = "Portal Users") Then
            If AStrCol <> "" Then
                If CmbGrpBy.Text = "Portal URL" Then
                    AStrCol = "distinct [Portal URL]" & IIf(InStr(AStrCol, "[Portal Name]") > 0, ", [Portal Name]", "") & " ,[Login Name]" & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "")
                Else
                    AStrCol = "distinct [Login Name]" & IIf(InStr(AStrCol, "[Portal Name]") > 0, ", [Portal Name]", "") & ", [Portal URL]" & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "")
                End If
            Else
                If CmbGrpBy.Text = "Portal URL" Then
                    AStrCol = "distinct [Portal URL], [Portal Name] ,[Login Name], [Type]"
                Else
                    AStrCol = "distinct [Login Name], [Portal Name], [Portal URL], [Type]"
                End If
            End If
        ElseIf MBIsCustom Then
            ' The tab's default fields go first; when AStrCol is empty this leaves a trailing ",
            ' ", which is trimmed below.
            AStrCol = clsInfo.GetDefaultFields("PORTAL", PortalTab.SelectedTab.Text) & ", " & AStrCol
        ElseIf blnFiltered And AStrCol = "" Then
            AStrCol = "*"
        ElseIf blnFiltered = False Then
            AStrCol = "*"
        End If

        If (AStrCol = "*") And (PortalTab.SelectedTab.Text = "Portal Audience") Then
            ' Lists the columns explicitly so the date rewrites below can find them.
            AStrCol = "[Portal URL],[Portal Name],[Audience Name],[Audience Site],[Audience Description],[Membership],[Last Compilation],[Last Compilation Status],[Last Rule Update]"
        End If

        If AStrCol.EndsWith(", ") Then
            AStrCol = Mid(AStrCol, 1, Len(AStrCol) - 2)
        End If

        If InStr(AStrCol, "[Last Compilation]") > 0 Then
            ' Dates are compared as yyyyMMddHHmmss strings. The minimum date plus one second
            ' ("00010101000001") shows as 'Not applicable', the minimum date ("00010101000000") as
            ' 'Not compiled', and any other value as stored, aliased back to its own name.
            AStrCol = Replace(AStrCol, "[Last Compilation]", "iif(Format([Last Compilation], 'yyyyMMddHHmmss')= " & GObjGlobal.Quotes(Format(DateTime.MinValue.AddSeconds(1), "yyyyMMddHHmmss")) & ",'Not applicable',iif(Format([Last Compilation], 'yyyyMMddHHmmss')= " & GObjGlobal.Quotes(Format(DateTime.MinValue, "yyyyMMddHHmmss")) & ",'Not compiled', [Last Compilation])) as [Last Compilation]")
        End If
        If InStr(AStrCol, "[Last Rule Update]") > 0 Then
            AStrCol = Replace(AStrCol, "[Last Rule Update]", "iif(Format([Last Rule Update], 'yyyyMMddHHmmss')= " & GObjGlobal.Quotes(Format(DateTime.MinValue.AddSeconds(1), "yyyyMMddHHmmss")) & ",'Not applicable',iif(Format([Last Rule Update], 'yyyyMMddHHmmss')= " & GObjGlobal.Quotes(Format(DateTime.MinValue, "yyyyMMddHHmmss")) & ",'Not compiled', [Last Rule Update])) as [Last Rule Update]")
        End If
        Dim StrFieldName As String
        ' When GroupByField leaves StrFieldName empty, the row filter uses [Portal URL].
        GroupByField(StrFieldName)
        If StrFieldName = "" Then
            ' The IN filter is added only when AStrRows is not blank, e.g. "SELECT * From T Where
            ' [Portal URL] in ('a','b')".
            Return "SELECT " & AStrCol & " From " & MStrTable & IIf(AStrRows.Trim <> "", " Where [Portal URL] in" & " (" & AStrRows & ")", "")
        Else
            Return "SELECT " & AStrCol & " From " & MStrTable & IIf(AStrRows.Trim <> "", " Where [" & StrFieldName & "] in" & " (" & AStrRows & ")", "")
        End If

        Exit Function
Err_:
        ' After logging, the function returns Nothing because no Return runs.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")

    End Function

    Sub GetInfo()

        On Error GoTo Err_

        Objfrm = Me

        BeginActivity()
        ' Creates the portal collector for the standard report name and the main database.
        Dim ObjPortal As ARKSPSupport.Portal = clsInfo.GetInstance(False, MStrStdRepName, GObjGlobal, GStrDBName, 0, False, "", "", 15)


        ObjPortal.SetTabName(PortalTab.SelectedTab.Text)
        ObjPortal.GetDetails()

        ' The error lists are read before the collector is released.
        Dim StrPermErrors As String = ObjPortal.PermErrors
        Dim StrInvalidWebs As String = ObjPortal.InvalidWebs
        ObjPortal = Nothing

        blnCanFilter = True
        ' MStrTable must be set for this tab before BuildQuery so the query helpers target the
        ' right table.
        MStrTable = clsInfo.GetTableName(MStrStdRepName, PortalTab.SelectedTab.Text, False)
        BuildQuery()
        vsFlexgrd.Select()

        ' The dialog is created even when it is not shown; its DialogResult then stays None, so
        ' the error report below does not open.
        Dim ObjError As New frmErrorMessage

        If StrPermErrors <> "" Or StrInvalidWebs <> "" Then
            ' A width of 55 shows the error indicator panel.
            MDIform.Status.Panels(0).Width = 55
            If CanShowDialog Then ObjError.ShowDialog()
        End If

        Dim RecsExist As Boolean = False
        Dim objConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        ' Returns without recording errors when the filter database or its error table cannot be
        ' opened.
        If (objConn Is Nothing) Then Exit Sub
        Dim ObjRec = GObjGlobal.OpenQuery("Select * from tblErrorReport", objConn)
        If (ObjRec Is Nothing) Then Exit Sub
        If ObjRec.State <> 1 Then Exit Sub

        While Not ObjRec.Eof
            ' Also shows the indicator when errors were stored earlier for this report category
            ' and tab.
            If ObjRec.Fields("ReportCategory").value = MStrRepName And ObjRec.Fields("ReportName").value = PortalTab.SelectedTab.Text Then
                MDIform.Status.Panels(0).Width = 55
                Exit While
            End If
            ObjRec.MoveNext()
        End While

        ObjRec.Close()
        ObjRec = Nothing

        Dim AErrTable As Object
        ' The loop stops at UBound - 1, so the last piece is skipped: "A,B," splits into A, B and
        ' "", and an empty string gives no passes at all.
        AErrTable = Split(StrPermErrors, ",")

        For Cnt As Int16 = 0 To UBound(AErrTable) - 1

            ' The table is reopened on each pass, so the duplicate scan sees rows added on earlier
            ' passes.
            ObjRec = GObjGlobal.OpenQuery("Select * from tblErrorReport", objConn)
            If (ObjRec Is Nothing) Then Exit Sub
            If ObjRec.State <> 1 Then Exit Sub

            ' Permission errors are de-duplicated per virtual server within this report and tab.
            RecsExist = False
            While Not ObjRec.Eof
                ' Permission errors are matched on Name, which holds the list entry.
                If ObjRec.Fields("ReportCategory").value = MStrRepName And ObjRec.Fields("ReportName").value = PortalTab.SelectedTab.Text And ObjRec.Fields("Name").value = CType(AErrTable(Cnt), String) Then
                    RecsExist = True
                    Exit While
                End If
                ObjRec.MoveNext()
            End While
            If RecsExist = False Then
                ObjRec.AddNew()
                ObjRec.Fields("ReportCategory").value = MStrRepName
                ObjRec.Fields("ReportName").value = PortalTab.SelectedTab.Text
                ObjRec.Fields("Name").value = CType(AErrTable(Cnt), String)
                ObjRec.Fields("URL").value = clsInfo.GetURLFromDescription(GObjGlobal, CType(AErrTable(Cnt), String))
                ' The solution names the current Windows account and the rights PortalPermCheck
                ' returns for this tab.
                ObjRec.Fields("Solution").value = "Ensure " & GObjGlobal.Quotes(Environment.UserDomainName & "\" & Environment.UserName) & " has the following rights at virtual server level:" & vbNewLine & "    " & PortalPermCheck(PortalTab.SelectedTab.Text)
                ObjRec.Fields("Type").value = 0
                ObjRec.Update()
            End If
            ObjRec.Close()
            ObjRec = Nothing
        Next Cnt

        AErrTable = Split(StrInvalidWebs, ",")

        For Cnt As Int16 = 0 To UBound(AErrTable) - 1

            ObjRec = GObjGlobal.OpenQuery("Select * from tblErrorReport", objConn)

            If (ObjRec Is Nothing) Then Exit Sub
            If ObjRec.State <> 1 Then Exit Sub

            RecsExist = False
            While Not ObjRec.Eof
                ' Invalid sites are de-duplicated on URL, and Name is looked up from the URL.
                If ObjRec.Fields("ReportCategory").value = MStrRepName And ObjRec.Fields("ReportName").value = PortalTab.SelectedTab.Text And ObjRec.Fields("URL").value = CType(AErrTable(Cnt), String) Then
                    RecsExist = True
                    Exit While
                End If
                ObjRec.MoveNext()
            End While
            If RecsExist = False Then
                ObjRec.AddNew()
                ObjRec.Fields("ReportCategory").value = MStrRepName
                ObjRec.Fields("ReportName").value = PortalTab.SelectedTab.Text
                ObjRec.Fields("Name").value = clsInfo.GetDescriptionFromURL(GObjGlobal, CType(AErrTable(Cnt), String))
                ObjRec.Fields("URL").value = CType(AErrTable(Cnt), String)
                ObjRec.Fields("Solution").value = "Ensure site template is applied properly."
                ObjRec.Fields("RefURL").value = ""
                ObjRec.Fields("Type").value = 0
                ObjRec.Update()
            End If
            ObjRec.Close()
            ObjRec = Nothing
        Next Cnt

        objConn.Close()
        objConn = Nothing


        ' Opens the full error report only if the user confirmed the error message dialog.
        If ObjError.DialogResult = DialogResult.OK Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim ObjErrorReport As New frmErrorReport

            ObjErrorReport.ShowDialog()
            Windows.Forms.Cursor.Current = Cursors.Default
            ObjErrorReport = Nothing
        End If
        ObjError = Nothing
        StrPermErrors = ""
        StrInvalidWebs = ""
        EndActivity()
        GC.Collect()

        Exit Sub
Err_:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next continues with the statement after the one that failed, so later steps still
        ' run after an error is logged.
        Resume Next

    End Sub

End Class
