Option Strict Off
Option Explicit On
Imports Microsoft.SharePoint
Imports ARKSPSupport

''' <summary>
''' The Site/Area report window (report key SITE) that frmMain.GetAndShowReport opens. Each tab is
''' collected by ARKSPSupport.SiteArea for the URL and scope chosen in Quick Reports and shown
''' through BuildQuery (GetQuery, MakeQuery, FillGrid), like the other report windows.
''' </summary>
Partial Public Class frmsitesareasummary
    Inherits System.Windows.Forms.Form
    'Variables used for filtering the query.
    Public blnFiltered As Boolean
    Public blnCanFilter As Boolean = True
    Public StrQuery As String
    Public Path As String = ""
    Public MStrRepName As String 'Used to hold the current report's name.
    Public MBIsCustom As Boolean 'Flag to determine whether it is custom report.
    Public MStrTable As String 'Holds the table for the current report type.
    Public MStrStdRepName As String 'Holds the report name of the Std report.
    Public MStrGrpText As String = ""
    Public MBDataCollection As Boolean = False
    ' Scope, as txtURL.Tag: 1 = all sites in virtual server, 2 = connected site and its sub-sites,
    ' 3 = connected site only.
    Public MIType As Integer = 0
    Public MBlnIsArea As Boolean
    Public blnError As Boolean = False
    ' frmMain.RefreshData puts these back to their defaults for tabs that have such options.
    Public intTopList As Integer = 10
    Public intTopVersion As Integer = 10
    Public intTopItems As Integer = 10
    Public intStaleList As Integer = 30
    Dim blnRefresh As Boolean = False

    Private Sub frmsitesareasummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Input is "A" (area or portal) or "S" (site) followed by the URL (URLCheck).
        MBlnIsArea = GObjInputInfo.Input.StartsWith("A")
        Path = GObjInputInfo.Input
        If Path.StartsWith("A") Or Path.StartsWith("S") Then Path = Mid$(Path, 2)
        Me.Text = MStrRepName & " - [" & Path & "]"
        txtURL.Text = Path
        If GBlnIsVS Then
            txtScope.Text = "All sites in virtual server"
            txtURL.Tag = 1
        ElseIf GBlnSubSites Then
            txtScope.Text = "Connected site and its sub-sites"
            txtURL.Tag = 2
        Else
            txtScope.Text = "Connected site only"
            txtURL.Tag = 3
        End If
        MIType = txtURL.Tag
        Panel_Input.Dock = DockStyle.Top
        vsFlexgrd.Dock = DockStyle.Fill
        vsFlexgrd.BringToFront()
    End Sub

    Private Sub frmsitesareasummary_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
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
        ' The groupings each tab offers (the same as the scheduled report's).
        Dim AGroups() As Object = Nothing
        Select Case PortalTab.SelectedTab.Text
            Case "Site Users"
                AGroups = New Object() {"Web URL", "User Name"}
            Case "Site Groups"
                AGroups = New Object() {"Web URL", "Site Group"}
            Case "Site Visitors"
                AGroups = New Object() {"User", "Web URL"}
            Case "Web Pages"
                AGroups = New Object() {"Web URL", "Web Page Title", "Web Part Title"}
        End Select
        If AGroups Is Nothing Then
            MStrGrpText = ""
        ElseIf CmbGrpBy.Tag <> PortalTab.SelectedTab.Text Then
            CmbGrpBy.Tag = PortalTab.SelectedTab.Text
            CmbGrpBy.Items.Clear()
            CmbGrpBy.Items.AddRange(AGroups)
            CmbGrpBy.SelectedIndex = 0
        End If
        lblGroupBy.Visible = AGroups IsNot Nothing
        CmbGrpBy.Visible = AGroups IsNot Nothing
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
        ' Rows are picked by the Group by column, or by web URL.
        Return "Select [" & IIf(MStrGrpText <> "", MStrGrpText, "Web URL") & "] from " & MStrTable & " Group By [" & IIf(MStrGrpText <> "", MStrGrpText, "Web URL") & "]"
    End Function

    Public Function MakeQuery(ByVal AStrCol As String, ByVal AStrRows As String)
        On Error GoTo Err_
        Dim StrTab As String = PortalTab.SelectedTab.Text
        Dim StrFieldName As String = ""

        ' Without chosen columns every field of the tab is shown; the [Site] column the collector
        ' keeps for the scope is not one of them.
        If AStrCol.Trim = "" Then
            AStrCol = "[" & Replace(clsInfo.GetFields(GObjGlobal, MStrStdRepName, False, StrTab, GStrFilterDBName), "|", "], [") & "]"
        ElseIf MBIsCustom Then
            AStrCol = clsInfo.GetDefaultFields(MStrStdRepName, StrTab) & ", " & AStrCol
        End If
        ' The grouping column leads.
        If MStrGrpText <> "" Then AStrCol = "[" & MStrGrpText & "], " & AStrCol
        AStrCol = DistinctColumns(AStrCol)

        GroupByField(StrFieldName)
        If StrFieldName = "" Then StrFieldName = "Web URL"
        Return "SELECT " & AStrCol & " From " & MStrTable & IIf(AStrRows.Trim <> "", " Where [" & StrFieldName & "] in (" & AStrRows & ")", "")

        Exit Function
Err_:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    Public Sub GetInfo()
        On Error GoTo Err_

        Objfrm = Me
        BeginActivity()
        MStrTable = clsInfo.GetTableName(MStrStdRepName, PortalTab.SelectedTab.Text, MBlnIsArea)
        Dim ObjSite As ARKSPSupport.SiteArea = clsInfo.GetInstance(False, MStrStdRepName, GObjGlobal, GStrDBName, MIType, MBlnIsArea, Path)
        ObjSite.SetTabName(PortalTab.SelectedTab.Text)
        ObjSite.GetDetails()
        Dim StrPermErrors As String = ObjSite.PermErrors
        Dim StrInvalidWebs As String = ObjSite.InvalidWebs
        ObjSite = Nothing

        blnCanFilter = True
        BuildQuery()
        vsFlexgrd.Select()

        ' Both lists hold web URLs, each followed by ",".
        Dim ObjError As New frmErrorMessage
        blnError = (StrPermErrors & StrInvalidWebs <> "")
        If blnError Then
            MDIform.Status.Panels(0).Width = 55
            If CanShowDialog Then ObjError.ShowDialog()
        End If
        For Each StrUrl As String In Split(StrPermErrors, ",")
            If StrUrl <> "" Then StoreReportError(Me, WebTitle(StrUrl), StrUrl, "Ensure " & GObjGlobal.Quotes(Environment.UserDomainName & "\" & Environment.UserName) & " has the following rights at virtual server level:" & vbNewLine & "    " & SitePermCheck(PortalTab.SelectedTab.Text), True)
        Next
        For Each StrUrl As String In Split(StrInvalidWebs, ",")
            If StrUrl <> "" Then StoreReportError(Me, WebTitle(StrUrl), StrUrl, "Ensure site template is applied properly.", True)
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

    ''' <summary>
    ''' The web's title, or "" when the web cannot be opened (the error report's Web Title column).
    ''' </summary>
    Private Function WebTitle(ByVal AStrUrl As String) As String
        On Error Resume Next
        WebTitle = ""
        Dim ObjWeb As SPWeb = New SPSite(AStrUrl).OpenWeb
        WebTitle = ObjWeb.Title
        ObjWeb.Close()
        ObjWeb.Dispose()
    End Function

End Class
