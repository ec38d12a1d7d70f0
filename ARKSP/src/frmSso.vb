' Shows single sign-on report data in a grid, with one portal tab per category. Choosing a tab
' runs GetInfo. GetInfo checks that single sign-on is configured, has clsInfo collect the details
' for that tab, resolves the tab's table into MStrTable and then calls BuildQuery. MakeQuery,
' QueryForCols and QueryForRows build SQL text against MStrTable, so they depend on GetInfo having
' set it for the current tab. MBDataCollection stops a tab load from starting again while one is
' already running, and a click on the grid's header row re-sorts that column.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Resources
Imports AxVSFlex7U
Imports VSFlex7U
Imports ARKSPSupport

Partial Public Class frmSso

    ''' <summary>
    ''' Stays True while a tab is loading, so that tab-change events raised during the load exit at
    ''' once.
    ''' </summary>
    Public MBDataCollection As Boolean = False
    Public MIType As Integer = 0
    Public MStrGrpText As String = ""
    Public MStrStdRepName As String
    Public StrQuery As String
    Public Path As String = ""
    Public MStrRepName As String
    Public MBIsCustom As Boolean
    Public MStrTable As String
    Public blnError As Boolean = False
    ''' <summary>
    ''' Becomes True after the first tab load, so the form is repainted only once, before the first
    ''' GetInfo.
    ''' </summary>
    Dim blnrefresh As Boolean = False
    Public blnFiltered As Boolean
    Public blnCanFilter As Boolean

    Private Sub frmSso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = MStrRepName & " - [" & Environment.MachineName & "]"

        Me.WindowState = FormWindowState.Maximized
        Panel_Input.Dock = DockStyle.Top
        VSFlexGrd.Dock = DockStyle.Fill
        VSFlexGrd.BringToFront()
    End Sub

    ''' <summary>
    ''' On close, the input panel is hidden and the toolbars are disabled, passing the current
    ''' filter flags.
    ''' </summary>
    Private Sub frmSso_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ShowPanel(False, False)
        EnableToolbars(False, 0, blnCanFilter, blnFiltered)
    End Sub

    Private Sub PortalTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortalTab.SelectedIndexChanged
        If PortalTab.SelectedTab Is Nothing Then Exit Sub
        If PortalTab.SelectedTab.Text = "" Then Exit Sub
        ' Re-entry guard: the flag is set below and cleared only after GetInfo returns.
        If MBDataCollection = True Then Exit Sub

        MDIform.Status.Panels(0).Width = 0
        MDIform.Status.Panels(1).Width = 0
        MBDataCollection = True

        txtReportName.Text = PortalTab.SelectedTab.Text

        If blnrefresh = False Then
            Me.Refresh()
        End If
        blnrefresh = True
        GetInfo()

        MBDataCollection = False
    End Sub

    ''' <summary>
    ''' After the user resizes, word wrap is turned on and row heights are re-fitted over every
    ''' column, from 0 to Cols - 1.
    ''' </summary>
    Public Sub VSFlexGrd_AfterUserResize(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_AfterUserResizeEvent) Handles VSFlexGrd.AfterUserResize
        VSFlexGrd.WordWrap = True
        VSFlexGrd.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
        VSFlexGrd.AutoSize(0, VSFlexGrd.Cols - 1)
    End Sub

    Private Sub VSFlexGrd_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles VSFlexGrd.ClickEvent
        ' Only clicks on row 0, the header, sort. If ChangeSortOrder returns False, the click is
        ' ignored.
        If VSFlexGrd.MouseRow <> 0 Then Exit Sub
        If ChangeSortOrder(VSFlexGrd, VSFlexGrd.MouseCol) = False Then Exit Sub
        DoSort(VSFlexGrd, VSFlexGrd.MouseCol)
    End Sub

    ''' <summary>
    ''' Custom reports read their column list from tblReportTabs. Standard reports use "Where 1=2",
    ''' which returns the table's columns with no rows.
    ''' </summary>
    Public Function QueryForCols(ByVal AStrReportName As String)
        If MBIsCustom Then
            Return "Select TabFields from tblReportTabs Where ReportName =" & GObjGlobal.Quotes(AStrReportName)
        Else
            Return "Select * from " & MStrTable & " Where 1=2"
        End If
    End Function

    ''' <summary>
    ''' Grouping by [Application Name] yields each application name once.
    ''' </summary>
    Public Function QueryForRows()
        Return "Select [Application Name] from " & MStrTable & " Group By [Application Name]"
    End Function

    ''' <summary>
    ''' Builds the SELECT for the selected tab. AStrCol and AStrRows are inserted as they are.
    ''' Returns Nothing if an error is raised or the custom-field lookup fails.
    ''' </summary>
    Public Function MakeQuery(ByVal AStrCol As String, ByVal AStrRows As String)
        Dim StrQuery As String
        Dim objConn As Object = Nothing
        Dim objRs As Object = Nothing
        On Error GoTo ErrHnd

        Dim StrDefault As String = clsInfo.GetDefaultFields("SSO", PortalTab.SelectedTab.Text)

        Select Case PortalTab.SelectedTab.Text
            Case "Single Sign-on Server Settings"
                StrQuery = "SELECT Properties, Values From " & MStrTable
                If (MBIsCustom = False And AStrCol <> "") Then
                    ' Single quotes are doubled before brackets become quotes, so the added quotes
                    ' are not doubled. For example, "[Port],[Host's]" becomes "'Port','Host''s'".
                    StrQuery = StrQuery & " where Properties In (" & Replace(Replace(Replace(AStrCol, "'", "''"), "[", "'"), "]", "'") & ")"
                End If
                If MBIsCustom Then
                    objConn = GObjGlobal.OpenConnection(GStrFilterDBName)
                    If objConn Is Nothing Then Return Nothing
                    objRs = GObjGlobal.OpenQuery("Select TabFields from tblReportTabs where ReportName =" & GObjGlobal.Quotes(MStrRepName) & "and TabTitle =" & GObjGlobal.Quotes(PortalTab.SelectedTab.Text), objConn)
                    If objRs Is Nothing Then objConn.close() : objConn = Nothing : Return Nothing

                    ' State 1 is an open recordset in ADO. Any other state closes the connection
                    ' and returns Nothing.
                    If objRs.State <> 1 Then objRs = Nothing : objConn.close() : objConn = Nothing : Return Nothing

                    Dim StrSplit() As String
                    Dim StrSplit1() As String
                    Dim StrNewsplit As String
                    Dim IntCountA As Integer
                    Dim IntCountB As Integer

                    ' TabFields holds groups split by "|" and items split by ";". Each item loses
                    ' any " (Except Areas)" suffix and is quoted and comma-joined, so "A;B|C
                    ' (Except Areas)" gives "'A','B','C'".
                    StrSplit = Split(objRs("TabFields").value.ToString, "|")
                    For IntCountA = 0 To UBound(StrSplit)
                        StrSplit1 = Split(StrSplit(IntCountA), ";")
                        For IntCountB = 0 To UBound(StrSplit1)
                            StrSplit1(IntCountB) = Replace(StrSplit1(IntCountB), " (Except Areas)", "")
                            StrNewsplit = StrNewsplit & IIf(StrNewsplit <> "", ",'" & StrSplit1(IntCountB) & "'", "'" & StrSplit1(IntCountB) & "'")

                        Next
                    Next
                    StrQuery = StrQuery & " where Properties In (" & StrNewsplit & ")"
                    objRs.close()
                    objRs = Nothing
                    objConn.close()
                    objConn = Nothing
                End If
            Case Else
                If MBIsCustom Then
                    ' Custom reports always select the tab's default fields first, followed by
                    ' AStrCol.
                    StrQuery = "Select " & StrDefault & ", " & AStrCol & " From " & MStrTable
                Else
                    ' For standard reports, the column list narrows the SELECT only when the view
                    ' is filtered and AStrCol is not empty. Otherwise every column is read.
                    If blnFiltered Then
                        If AStrCol <> "" Then
                            StrQuery = "Select " & AStrCol & " From " & MStrTable
                        Else
                            StrQuery = "Select  * From " & MStrTable
                        End If
                    Else
                        StrQuery = "Select  * From " & MStrTable
                    End If
                End If

                ' AStrRows must already be a list that is ready to use inside IN (...).
                If AStrRows.Trim <> "" Then
                    StrQuery = StrQuery & " Where [Application Name] in (" & AStrRows & ")"
                End If
        End Select
        Return StrQuery
' Logs the error, then closes the recordset and the connection only if they are open (State 1),
' and returns Nothing.
ErrHnd:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        If objRs IsNot Nothing AndAlso objRs.State = 1 Then objRs.close()
        objRs = Nothing
        If objConn IsNot Nothing AndAlso objConn.State = 1 Then objConn.close()
        objConn = Nothing
        Return Nothing

    End Function

    Public Sub GetInfo()
        On Error GoTo ErrHnd
        Dim objInfo As ARKSPSupport.SSO
        Dim strTab As String
        Dim blnBegun As Boolean = False

        strTab = PortalTab.SelectedTab.Text


        ' Without single sign-on, the user is warned and the status is cleared before any activity
        ' begins, so EndActivity is not needed.
        If clsInfo.IsSingleSignOnConfigured() = False Then
            MessageBox.Show("Single Sign-On is not configured.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            ClearStatus()
            Exit Sub
        End If


        Objfrm = Me
        BeginActivity()
        ' Records that BeginActivity ran, so the error handler calls EndActivity only in that
        ' case.
        blnBegun = True

        objInfo = clsInfo.GetInstance(False, MStrStdRepName, GObjGlobal, GStrDBName)
        objInfo.SetTabName(strTab)
        objInfo.GetDetails()
        objInfo = Nothing


        ' Filtering is offered only on the Application Definitions tab.
        blnCanFilter = (strTab = "Single Sign-on Application Definitions")
        ' The table name is resolved after the details are collected and before BuildQuery, since
        ' the query helpers read MStrTable.
        MStrTable = clsInfo.GetTableName(MStrStdRepName, strTab, False)
        BuildQuery()

        VSFlexGrd.Select()
        EndActivity()
        System.GC.Collect()

        Exit Sub
ErrHnd:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        ' Pairs the BeginActivity call when an error skips the normal EndActivity.
        If blnBegun Then EndActivity()
    End Sub

End Class
