Option Strict Off
Option Explicit On
Imports Microsoft.SharePoint.Administration
Imports ARKSPSupport

''' <summary>
''' The Virtual Server report window (report key VIRTUALSERVER) that frmMain.GetAndShowReport opens.
''' Each tab is collected by ARKSPSupport.VirtualServer into its table and shown through BuildQuery
''' (GetQuery, MakeQuery, FillGrid), like the other report windows.
''' </summary>
Partial Public Class frmVirtualServerSummaryReport
    Inherits System.Windows.Forms.Form
    'Variables used for filtering the query.
    Public blnFiltered As Boolean
    Public blnCanFilter As Boolean = True
    Public StrQuery As String
    ' The connected virtual server URL, or "" for all virtual servers.
    Public Path As String = ""
    Public MStrRepName As String 'Used to hold the current report's name.
    Public MBIsCustom As Boolean 'Flag to determine whether it is custom report.
    Public MStrTable As String 'Holds the table for the current report type.
    Public MStrStdRepName As String 'Holds the report name of the Std report.
    Public MStrGrpText As String = ""
    Public MBDataCollection As Boolean = False
    ' 1 = all virtual servers, 2 = connected virtual server only (read by the export and publish
    ' dialogs).
    Public MIType As Integer = 1
    Public blnError As Boolean = False
    ' Set anew by frmMain.RefreshData before each refresh.
    Public globAdmin As SPGlobalAdmin
    Public vServers As SPVirtualServerCollection
    Dim blnRefresh As Boolean = False

    Private Sub frmVirtualServerSummaryReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Quick Reports leaves Input empty unless a tab is limited to one virtual server.
        Path = GObjInputInfo.Input
        MIType = IIf(Path = "", 1, 2)
        txtScope.Text = IIf(MIType = 1, "All virtual servers", Path)
        Me.Text = MStrRepName & " - [" & IIf(Path = "", Environment.MachineName, Path) & "]"
        Panel_Input.Dock = DockStyle.Top
        vsFlexgrd.Dock = DockStyle.Fill
        vsFlexgrd.BringToFront()
    End Sub

    Private Sub frmVirtualServerSummaryReport_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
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
        ' Only Page Visits can be grouped (the groupings the scheduled report offers).
        If PortalTab.SelectedTab.Text = "Page Visits" Then
            If CmbGrpBy.Items.Count = 0 Then CmbGrpBy.Items.AddRange(New Object() {"Virtual Server", "Page URL", "User", "Visited Date"})
            If CmbGrpBy.SelectedIndex = -1 Then CmbGrpBy.SelectedIndex = 0
        Else
            MStrGrpText = ""
        End If
        lblGroupBy.Visible = (MStrGrpText <> "")
        CmbGrpBy.Visible = (MStrGrpText <> "")
        GetInfo()
        MBDataCollection = False
    End Sub

    Public Sub vsFlexgrd_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles vsFlexgrd.AfterUserResize
        vsFlexgrd.WordWrap = True
        vsFlexgrd.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        vsFlexgrd.AutoSize(0, vsFlexgrd.Cols - 1)
    End Sub

    Private Sub vsFlexgrd_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles vsFlexgrd.ClickEvent
        ' Only a click on the header row sorts.
        If vsFlexgrd.MouseRow = 0 Then
            If ChangeSortOrder(vsFlexgrd, vsFlexgrd.MouseCol) = True Then
                DoSort(vsFlexgrd, vsFlexgrd.MouseCol)
            End If
        End If
    End Sub

    Private Sub CmbGrpBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbGrpBy.SelectedIndexChanged
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        MStrGrpText = CmbGrpBy.Text
        ' A change made in code (the default when a tab opens) is followed by GetInfo anyway.
        If Me.ActiveControl Is CmbGrpBy Then BuildQuery()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Public Function QueryForCols(ByVal AStrReportName As String)
        If MBIsCustom = True Then
            Return "Select TabFields from tblReportTabs Where ReportName =" & GObjGlobal.Quotes(AStrReportName) & " and TabTitle =" & GObjGlobal.Quotes(PortalTab.SelectedTab.Text)
        Else
            Return "Select * from " & MStrTable & " Where 1=2"
        End If
    End Function

    Public Function QueryForRows()
        ' Rows are picked by the Group by column, or by virtual server.
        Return "Select [" & IIf(MStrGrpText <> "", MStrGrpText, "Virtual Server") & "] from " & MStrTable & " Group By [" & IIf(MStrGrpText <> "", MStrGrpText, "Virtual Server") & "]"
    End Function

    Public Function MakeQuery(ByVal AStrCol As String, ByVal AStrRows As String)
        On Error GoTo Err_
        Dim StrTab As String = PortalTab.SelectedTab.Text
        Dim StrFieldName As String = ""

        ' Without chosen columns every field of the tab is shown, after the virtual server.
        If AStrCol.Trim = "" Then
            AStrCol = "[Virtual Server], [" & Replace(clsInfo.GetFields(GObjGlobal, MStrStdRepName, False, StrTab, GStrFilterDBName), "|", "], [") & "]"
        ElseIf MBIsCustom Then
            AStrCol = clsInfo.GetDefaultFields(MStrStdRepName, StrTab) & ", " & AStrCol
        End If
        ' The grouping column leads.
        If MStrGrpText <> "" Then AStrCol = "[" & MStrGrpText & "], " & AStrCol
        AStrCol = DistinctColumns(AStrCol)

        ' Values the virtual server stores for "no limit" are shown as Unlimited.
        If InStr(AStrCol, "[Maximum Alerts]") > 0 Then
            AStrCol = Replace(AStrCol, "[Maximum Alerts]", "iif([Maximum Alerts]=2000000001, 'Unlimited',[Maximum Alerts]) as [Maximum Alerts]")
        End If
        If InStr(AStrCol, "[Security Validation Time-out (mins)]") > 0 Then
            AStrCol = Replace(AStrCol, "[Security Validation Time-out (mins)]", "iif([Security Validation Time-out (mins)]=50001, 'Unlimited',[Security Validation Time-out (mins)]) as [Security Validation Time-out (mins)]")
        End If

        GroupByField(StrFieldName)
        If StrFieldName = "" Then StrFieldName = "Virtual Server"
        If AStrRows.Trim = "" Then
            Return "SELECT " & AStrCol & " From " & MStrTable
        ElseIf StrFieldName = "Visited Date" Then
            ' Filter rows hold dates as yyyyMMddHHmmss (frmCustomize).
            Return "SELECT " & AStrCol & " From " & MStrTable & " Where Format([Visited Date], 'yyyyMMddHHmmss') in (" & AStrRows & ")"
        Else
            Return "SELECT " & AStrCol & " From " & MStrTable & " Where [" & StrFieldName & "] in (" & AStrRows & ")"
        End If

        Exit Function
Err_:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    Public Sub GetInfo()
        On Error GoTo Err_

        Objfrm = Me
        BeginActivity()
        MStrTable = clsInfo.GetTableName(MStrStdRepName, PortalTab.SelectedTab.Text, False)
        Dim ObjVS As ARKSPSupport.VirtualServer = clsInfo.GetInstance(False, MStrStdRepName, GObjGlobal, GStrDBName, MIType, False, Path)
        ObjVS.SetTabName(PortalTab.SelectedTab.Text)
        ObjVS.GetDetails()
        Dim StrPermErrors As String = ObjVS.PermErrors
        Dim StrInvalidWebs As String = ObjVS.InvalidWebs
        ObjVS = Nothing

        blnCanFilter = True
        BuildQuery()
        vsFlexgrd.Select()

        ' Permission errors name virtual servers, invalid webs are URLs; both lists end with ",".
        Dim ObjError As New frmErrorMessage
        blnError = (StrPermErrors & StrInvalidWebs <> "")
        If blnError Then
            MDIform.Status.Panels(0).Width = 55
            If CanShowDialog Then ObjError.ShowDialog()
        End If
        For Each StrName As String In Split(StrPermErrors, ",")
            If StrName <> "" Then StoreReportError(Me, StrName, clsInfo.GetURLFromDescription(GObjGlobal, StrName), "Ensure " & GObjGlobal.Quotes(Environment.UserDomainName & "\" & Environment.UserName) & " has the following rights at virtual server level:" & vbNewLine & "    " & VirtualServerPermCheck(PortalTab.SelectedTab.Text), False)
        Next
        For Each StrUrl As String In Split(StrInvalidWebs, ",")
            If StrUrl <> "" Then StoreReportError(Me, clsInfo.GetDescriptionFromURL(GObjGlobal, StrUrl), StrUrl, "Ensure site template is applied properly.", False)
        Next

        If ObjError.DialogResult = DialogResult.OK Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim ObjErrorReport As New frmErrorReport
            ObjErrorReport.ShowDialog()
            Windows.Forms.Cursor.Current = Cursors.Default
            ObjErrorReport = Nothing
        End If
        ObjError = Nothing
        EndActivity()
        GC.Collect()
        Exit Sub
Err_:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

End Class
