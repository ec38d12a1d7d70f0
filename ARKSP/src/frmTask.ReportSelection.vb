' Builds and checks the report selection for a scheduled task on this form. SetReportSelected
' walks a two-level report tree and calls CheckForSelectedReports on nodes with ImageIndex 17,
' which turns a node's text into a key (VIRTUALSERVER, SITE or LIST) and sets the matching
' form-level flag. It then hands each second-level node to LoadReportsToGrid, which adds or
' removes rows in that key's grid and list box, using IsReportAlreadyAdded and
' RemoveReportIfNotSelected to keep the two in step. The grid setup routines make row 0 a fixed
' header, which is why every search and removal here starts at row 1. CheckForValidInput tests the
' task fields against tblSchedule and the Windows scheduled tasks, and GetCriteriaFromGrid reads a
' report's filter text from the criteria grid.
#Region "Imports"

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
Imports System.Security

Imports Pelvera.SharePoint.Browsing
Imports Pelvera.SharePoint.Administration
#End Region

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Declarations(Form Level)"
    ' ************************************************************************************************
    ' Scope       :   Friend
    ' Type        :   Variable Declaration 
    ' Name        :   GStrMode 
    ' Created     :   01st Aug 2007
    ' Modified    :   26th Aug 2007
    '**************************************************************************************************
    ' ************************************************************************************************
    ' Scope       :   Private
    ' Type        :   Variable Declaration
    ' Name        :   MBlnVirtualServerSelected 
    ' Created     :   12th Jan 2009
    '**************************************************************************************************

    ' ************************************************************************************************
    ' Scope       :   Private
    ' Type        :   Variable Declaration
    ' Name        :   MBlnSiteSelected
    ' Created     :   12th Jan 2009
    '**************************************************************************************************

    ' ************************************************************************************************
    ' Scope       :   Private
    ' Type        :   Variable Declaration
    ' Name        :   MBlnListSelected 
    ' Created     :   12th Jan 2009
    '**************************************************************************************************

#End Region

#Region "Form Specific Function"

    ' ************************************************************************************************
    ' Routine name  : GetCriteriaFromGrid
    ' Created date  : 24th Jan 2008
    ' Parameters    : astrReportName - String Variable
    ' Description   : This function gets the report criteria from the grid for the selected report.
    ' ************************************************************************************************

    Private Function GetCriteriaFromGrid(ByVal AStrReportName As String, ByVal ABIsReport As Boolean, ByRef AStrCriteria As String, Optional ByVal URL As String = "") As Boolean
        ' Returns True and puts the Filter column (2) of the matching criteria row in
        ' AStrCriteria. For a report (ABIsReport True) only column 0 must match and the first
        ' match wins; otherwise the URL in column 1 must match too, and since that branch does not
        ' exit the loop, the last matching row wins.
        On Error GoTo L0

1:
        ' Stays False when no row matches, including when the grid holds only its header row, and
        ' AStrCriteria is then left empty.
        Dim LBlnReturn As Boolean = False
2:      Dim LIntI As Integer
3:      AStrCriteria = ""
4:      For LIntI = 1 To grdCriteria.Rows - 1
5:          If ABIsReport = True Then
6:              If grdCriteria.TextMatrix(LIntI, 0) = AStrReportName Then
7:                  LBlnReturn = True
8:                  AStrCriteria = grdCriteria.TextMatrix(LIntI, 2)
9:                  Exit For
10:             End If
11:         Else
12:             If grdCriteria.TextMatrix(LIntI, 0) = AStrReportName AndAlso grdCriteria.TextMatrix(LIntI, 1) = URL Then
13:                 LBlnReturn = True
14:                 AStrCriteria = grdCriteria.TextMatrix(LIntI, 2)
16:             End If
17:         End If
18:     Next
19:     Return LBlnReturn

' Any runtime error jumps here and is logged with the failing label number from Err.Erl; the
' function then ends without setting a result, so it returns False.
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function
    ' ************************************************************************************************
    ' Routine name  : CheckForValidInput
    ' Created date  : 6th Jun 2008
    ' Parameters    : 
    ' Description   : This function checks for valid input
    ' ************************************************************************************************
    Public Function CheckForValidInput() As Boolean
        ' Runs the checks in order and stops at the first failure, showing a warning and returning
        ' False: non-blank name, name not already in tblSchedule (outside Edit mode), ValidName,
        ' non-empty account, no clash with a Windows scheduled task (outside Edit mode), then the
        ' day choice for Weekly or Monthly schedules.
        Dim LObjDb As Object
        Dim LObjRs As Object
        ' Defaults to False, so if the database cannot be opened or the query returns Nothing, the
        ' duplicate-name check passes.
        Dim LBlnExists As Boolean

        Dim IntCountChk As Integer
        Dim IntUBound As Integer

        Dim LBlnAtleastOneDay As Boolean
        ' Trim makes a name of only spaces count as empty.
        If Trim(TxtTaskName.Text) = "" Then
            MessageBox.Show("Enter the task name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TxtTaskName.Focus()
            Return False

        End If

        ' When the connection is Nothing, the tblSchedule lookup is skipped and validation
        ' continues with the later checks.
        LObjDb = GObjGlobal.OpenConnection(GStrFilterDBName)
        If Not LObjDb Is Nothing Then


            '***Select query command to know, whether the record will exist or not.
            LObjRs = GObjGlobal.OpenQuery("Select distinct TaskName from tblSchedule", LObjDb)
            If Not LObjRs Is Nothing Then
                LBlnExists = False
                Do While LObjRs.Eof = False

                    ' Case-insensitive comparison of the untrimmed text against each stored name;
                    ' for example 'Backup' matches a stored 'BACKUP', but ' Backup' with a leading
                    ' space does not.
                    If LCase(Me.TxtTaskName.Text) = LObjRs("TaskName").value.ToString.ToLower Then
                        LBlnExists = True
                        Exit Do
                    End If

                    ' Advancing is skipped only on a match, where Exit Do has already left the
                    ' loop.
                    LObjRs.MoveNext()
                Loop

                ' The recordset and connection are closed here whether or not a match was found.
                LObjRs.Close()
                LObjRs = Nothing
            End If
            LObjDb.Close()
            LObjDb = Nothing
        End If


        ' A name already in tblSchedule is rejected only when GStrMode is not "Edit".
        If GStrMode <> "Edit" And LBlnExists Then
            MessageBox.Show("Task name " & GObjGlobal.Quotes(Me.TxtTaskName.Text) & " already exists.", "ARKSP", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TxtTaskName.Focus()
            Return False
        End If

        '*** Check valid task name
        If Not ValidName(Me.TxtTaskName.Text) Then
            ' The message lists the characters, but the actual test is in ValidName, so the text
            ' and that routine must be kept in agreement.
            MessageBox.Show("Task Name cannot contain the following characters: " & ControlChars.NewLine & "/\|<>&*?:.""", "ARKSP", _
              MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Unlike the task name, the account is not trimmed, so a value of only spaces passes this
        ' check.
        If txtRunas.Text = "" Then
            MessageBox.Show("No Account Name specified. Specify an Account Name", "ARKSP", _
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' And does not short-circuit, so IsTaskExists is called even in Edit mode, although its
        ' result is then ignored. When the task exists, a False from IsTaskNameValid ends
        ' validation with no further message here.
        If GStrMode <> "Edit" And IsTaskExists(Trim(Me.TxtTaskName.Text)) Then
            If Not IsTaskNameValid() Then
                Return False
            End If
        End If
        ' Queries the Windows scheduled tasks again after IsTaskNameValid returned True, so this
        ' message appears only if the task still exists at this point.
        If GStrMode <> "Edit" And IsTaskExists(Trim(Me.TxtTaskName.Text)) Then

            MessageBox.Show("The task " & GObjGlobal.Quotes(Trim(Me.TxtTaskName.Text)) & " already exists in the Windows Scheduled Tasks.", "ARKSP", _
                 MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' Matches the combo text exactly; schedule types other than Weekly and Monthly get no day
        ' check.
        If Me.cboScheduleTask.Text = "Weekly" Then
            LBlnAtleastOneDay = False
            ' chkday is a control array whose UBound is its highest index, so the loop covers 0 to
            ' UBound inclusive and stops at the first checked day.
            IntUBound = chkday.UBound
            For IntCountChk = 0 To IntUBound
                If chkday(IntCountChk).Checked = True Then
                    LBlnAtleastOneDay = True
                    Exit For
                End If
            Next
            If LBlnAtleastOneDay = False Then
                MessageBox.Show("Invalid weekly task. Ensure one or more days are checked.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If cboScheduleTask.Text = "Monthly" Then
            ' The day-of-month rule is left entirely to ValidDayofMonth; this routine only stops
            ' when it returns False.
            If Not ValidDayofMonth() Then
                Return False
            End If

        End If
        ' Reached only when every check that applies to the chosen schedule has passed.
        Return True

    End Function
#End Region

#Region "Form Controls"

#Region "User Defined Functions(Form Specific)"
    ' ************************************************************************************************
    ' Routine name  : SetReportSelected
    ' Created date  : 30th Nov 2006
    ' Parameters    : ATreeView - TreeView
    ' Description   : This function checks for selected report
    ' ************************************************************************************************
    Private Sub SetReportSelected(ByVal ATreeView As TreeView)
        ' The key is declared once and never reset inside the loops, so a second-level node for
        ' which CheckForSelectedReports is not called is loaded with the key left by the previous
        ' node, and before any call it is Nothing, which matches no grid.
        Dim LStrReportKey As String
        Dim ParentNode As TreeNode
        Dim ChildNode As TreeNode
        ' Errors are logged at L0 and Resume Next continues with the following statement, so one
        ' failing node does not end the walk.
        On Error GoTo L0

        ' The flags are cleared first because CheckForSelectedReports only ever sets them to True.
        ' For each second-level node, CheckForSelectedReports runs when the node has ImageIndex
        ' 17, or once per grandchild with ImageIndex 17, always with the second-level node itself;
        ' LoadReportsToGrid then runs for every second-level node.
        MBlnVirtualServerSelected = False
        MBlnSiteSelected = False
        MBlnListSelected = False
1:      For Each ParentNode In ATreeView.Nodes
2:          For Each ChildNode In ParentNode.Nodes
3:              If ChildNode.ImageIndex = 17 Then
4:                  CheckForSelectedReports(ChildNode, LStrReportKey)
5:              Else
6:                  For Each GrandChildNode As TreeNode In ChildNode.Nodes
7:                      If GrandChildNode.ImageIndex = 17 Then
8:                          CheckForSelectedReports(ChildNode, LStrReportKey)
10:                     End If
11:                 Next
12:             End If
13:             LoadReportsToGrid(ChildNode, LStrReportKey)
14:         Next
15:     Next
        ' Normal exit, so the handler at L0 runs only after an error.
        Return
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : CheckForSelectedReports
    ' Created date  : 24th Jan 2008
    ' Parameters    : ANode - TreeNode, strReportKey As string
    ' Description   : This function checks the selected report
    ' ************************************************************************************************
    Private Sub CheckForSelectedReports(ByVal ANode As TreeNode, ByRef strReportKey As String)
        ' Turns a node's text into a report key, returned through strReportKey, and sets the
        ' matching flag. Virtual Server, Site or Site/Area, and List map directly; Single Sign-On
        ' and Portal get an empty key; any other text is looked up as ReportName in tblReportHdr
        ' and its SrcReportKey is used.
        Dim LObjDb As Object
        Dim LObjRs As Object
        Dim LStrReportName As String
        On Error GoTo L0

1:      LStrReportName = ANode.Text
        ' Cleared first so the caller sees an empty key when no case and no database row supplies
        ' one.
        strReportKey = ""
        Select Case LStrReportName
            Case "Single Sign-On", "Portal"

            Case "Virtual Server"
                strReportKey = "VIRTUALSERVER"
            Case "Site", "Site/Area"
                strReportKey = "SITE"
            Case "List"
                strReportKey = "LIST"
            Case Else
2:                  LObjDb = GObjGlobal.OpenConnection(GStrFilterDBName)
3:                  If Not LObjDb Is Nothing Then
4:                      LObjRs = GObjGlobal.OpenQuery("Select SrcReportKey from tblReportHdr where ReportName=" & _
                  GObjGlobal.Quotes(LStrReportName), LObjDb)
5:                      If LObjRs.Eof = False Then
6:                          strReportKey = LObjRs("SrcReportKey").Value.ToString
7:                          LObjRs.close()
8:                          LObjRs = Nothing
9:                      End If
10:                     LObjDb.close()
11:                     LObjDb = Nothing
12:                 End If

        End Select
        ' Only the three known keys set a flag; an empty or other key leaves all flags unchanged.
        ' For example, a node named 'Site/Area' gives 'SITE' and sets MBlnSiteSelected.
        Select Case strReportKey
            Case "VIRTUALSERVER"
                MBlnVirtualServerSelected = True
            Case "SITE"
                MBlnSiteSelected = True
            Case "LIST"
                MBlnListSelected = True
        End Select
        Return
L0:
        ' Errors are logged and execution resumes at the next statement, leaving strReportKey with
        ' whatever value it held so far.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : LoadReportsToGrid
    ' Created date  : 24th Jan 2008
    ' Parameters    : RefNode As TreeNode, strReportKey As string
    ' Description   : This function loads the reports
    ' ************************************************************************************************
    Private Sub LoadReportsToGrid(ByVal RefNode As TreeNode, ByVal strReportKey As String)
        ' Keeps the grid and list box for strReportKey in step with RefNode's children. Each
        ' report is stored under the composite name 'child (parent)', so the same report under two
        ' parents gives two distinct rows. When RefNode has ImageIndex 17 every child is added;
        ' otherwise only children with ImageIndex 17 are added and the rest are removed.
        On Error GoTo L0
3:      If RefNode.ImageIndex = 17 Then
            For Each RNode As TreeNode In RefNode.Nodes
                ' IsReportAlreadyAdded prevents duplicate rows when this runs again for the same
                ' node; nothing in this branch removes rows.
                If IsReportAlreadyAdded(RNode.Text & " (" & RefNode.Text & ")", strReportKey) = False Then
                    If strReportKey = "VIRTUALSERVER" Then
                        ' These three names get blank Scope and URL columns, while any other
                        ' virtual-server report is preset to 'All virtual servers' and 'NA'. For
                        ' example, child 'Page Visits' under 'Virtual Server' becomes the row
                        ' 'Page Visits (Virtual Server)' with columns 1 and 2 empty.
                        If RNode.Text = "Site Collection Summary" Or RNode.Text = "Disk Quota Limits and Usage" Or RNode.Text = "Page Visits" Then
1:                          grdVirtualServer.AddItem("")
2:                          grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"

13:                         grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 1) = ""
14:                         grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 2) = ""
                            ' Each grid row is mirrored by a list box entry with the same text,
                            ' which RemoveReportIfNotSelected later removes by that text.
                            lstVirtualServer.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                        Else
                            grdVirtualServer.AddItem("")
                            grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
                            grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 1) = "All virtual servers"
                            grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 2) = "NA"
                            lstVirtualServer.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                        End If
22:                 ElseIf strReportKey = "SITE" Then
23:                     grdSiteUrl.AddItem("")
24:                     grdSiteUrl.TextMatrix(grdSiteUrl.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
25:                     LstSite.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
26:                 ElseIf strReportKey = "LIST" Then
27:                     GrdListUrl.AddItem("")
28:                     GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
29:                     LstList.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
30:                 End If
31:             End If
32:         Next
        Else
            ' Same adding rules as above, applied per child according to the child's own
            ' ImageIndex.
            For Each RNode As TreeNode In RefNode.Nodes
                If RNode.ImageIndex = 17 Then

                    If IsReportAlreadyAdded(RNode.Text & " (" & RefNode.Text & ")", strReportKey) = False Then
                        If strReportKey = "VIRTUALSERVER" Then
                            If RNode.Text = "Site Collection Summary" Or RNode.Text = "Disk Quota Limits and Usage" Or RNode.Text = "Page Visits" Then
                                grdVirtualServer.AddItem("")
                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"

                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 1) = ""
                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 2) = ""
                                lstVirtualServer.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                            Else
                                grdVirtualServer.AddItem("")
                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 1) = "All virtual servers"
                                grdVirtualServer.TextMatrix(grdVirtualServer.Rows - 1, 2) = "NA"
                                lstVirtualServer.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                            End If
                        ElseIf strReportKey = "SITE" Then
                            ' Site and list rows get only the name in column 0; their Scope and
                            ' URL columns are left empty.
                            grdSiteUrl.AddItem("")
                            grdSiteUrl.TextMatrix(grdSiteUrl.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
                            LstSite.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                        ElseIf strReportKey = "LIST" Then
                            GrdListUrl.AddItem("")
                            GrdListUrl.TextMatrix(GrdListUrl.Rows - 1, 0) = RNode.Text & " (" & RefNode.Text & ")"
                            LstList.Items.Add(RNode.Text & " (" & RefNode.Text & ")")
                        End If
                    End If
                Else
                    ' A child without ImageIndex 17 is treated as deselected, and every row
                    ' carrying its composite name is taken out of the grid and list box.
                    RemoveReportIfNotSelected(RNode.Text & " (" & RefNode.Text & ")", strReportKey)
                End If
            Next
        End If


        ' Normal exit; without it, control would fall through into the error handler below.
        Return
L0:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : IsReportAlreadyAdded
    ' Created date  : 24th Jan 2008
    ' Modified date : 29 Sep 2009
    ' Parameters    : strReportName, strReportKey As string
    ' Description   : This function checks if the report is already added
    ' ************************************************************************************************
    Private Function IsReportAlreadyAdded(ByVal strReportName As String, ByVal strReportKey As String) As Boolean
        ' Looks for an exact match in column 0 of the grid chosen by strReportKey, starting at row
        ' 1 to skip the header. Returns True at the first match, and False for a missing name or
        ' for any key other than the three known ones.
        Dim intRow As Integer
        If strReportKey = "VIRTUALSERVER" Then
            For intRow = 1 To grdVirtualServer.Rows - 1
                If grdVirtualServer.TextMatrix(intRow, 0) = strReportName Then
                    Return True
                End If
            Next
        ElseIf strReportKey = "SITE" Then
            For intRow = 1 To grdSiteUrl.Rows - 1
                If grdSiteUrl.TextMatrix(intRow, 0) = strReportName Then
                    Return True
                End If
            Next
        ElseIf strReportKey = "LIST" Then
            For intRow = 1 To GrdListUrl.Rows - 1
                If GrdListUrl.TextMatrix(intRow, 0) = strReportName Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ' ************************************************************************************************
    ' Routine name  : RemoveReportIfNotSelected
    ' Created date  : 24th Jan 2008
    ' Parameters    : strReportName,strReportKey As string
    ' Description   : This function takes one node and removes if not selected
    ' ************************************************************************************************
    Private Sub RemoveReportIfNotSelected(ByVal strReportName As String, ByVal strReportKey As String)
        ' Removes every row whose column 0 equals strReportName from the grid chosen by
        ' strReportKey, plus one list box entry per removed row. Other keys do nothing.
        Dim intRow As Integer
        If strReportKey = "VIRTUALSERVER" Then
            intRow = 1
            ' The index advances only when nothing is removed, because RemoveItem shifts later
            ' rows up; with matches in rows 1 and 2, row 1 is removed, the old row 2 becomes row 1
            ' and is tested again. Rows is re-read on each pass as the grid shrinks.
            While intRow < grdVirtualServer.Rows
                If grdVirtualServer.TextMatrix(intRow, 0) = strReportName Then
                    grdVirtualServer.RemoveItem(intRow)
                    lstVirtualServer.Items.Remove(strReportName)
                Else
                    intRow += 1
                End If
            End While
        ElseIf strReportKey = "SITE" Then
            intRow = 1
            While intRow < grdSiteUrl.Rows
                If grdSiteUrl.TextMatrix(intRow, 0) = strReportName Then
                    grdSiteUrl.RemoveItem(intRow)
                    LstSite.Items.Remove(strReportName)
                Else
                    intRow += 1
                End If
            End While
        ElseIf strReportKey = "LIST" Then
            intRow = 1
            While intRow < GrdListUrl.Rows
                If GrdListUrl.TextMatrix(intRow, 0) = strReportName Then
                    GrdListUrl.RemoveItem(intRow)
                    LstList.Items.Remove(strReportName)
                Else
                    intRow += 1
                End If
            End While
        End If
    End Sub
    ' ************************************************************************************************
    ' Routine name  : SetGridProperties
    ' Created date  : 26 Aug 2007
    ' Parameters    : 
    ' Description   : This routine sets the grid properties of VSFIEXGRID 
    ' ************************************************************************************************
    Private Sub SetGridProperties()

        ' Setting Rows to 0 clears old content, the tab-separated AddItem creates the header, and
        ' FixedRows = 1 pins it so data starts at row 1. Columns 3 to 5 (Criteria, Scope, List
        ' Template) are hidden from view; GetCriteriaFromGrid matches on columns 0 and 1 and reads
        ' column 2.
        Dim LIntCount As Integer

1:      grdCriteria.Cols = 7
2:      grdCriteria.Rows = 0
4:      grdCriteria.ColWidth(0) = 2300
5:      grdCriteria.ColWidth(1) = 3000
6:      grdCriteria.ColWidth(2) = 2400
7:      grdCriteria.ColHidden(3) = True
8:      grdCriteria.ColHidden(4) = True
9:      grdCriteria.ColHidden(5) = True
10:     grdCriteria.ColWidth(6) = 2400

11:     grdCriteria.AddItem("Report Name" & vbTab & "URL" & vbTab & "Filter" & vbTab & "Criteria" & vbTab & "Scope" & vbTab & "List Template" & vbTab & "Options")

14:     grdCriteria.FixedRows = 1

15:     For LIntCount = 0 To grdCriteria.Cols - 1
16:         grdCriteria.ColAlignment(LIntCount) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
17:     Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : SetVirtualServerGridProp
    ' Created date  : 3rd Aug 2007
    ' Parameters    : 
    ' Description   : This routine sets the properties for virtual servers url grid
    ' ************************************************************************************************
    Private Sub SetVirtualServerGridProp()
        ' Three columns that LoadReportsToGrid fills as name, scope and URL; for example 'All
        ' virtual servers' goes to column 1 and 'NA' to column 2. Clearing and the fixed header
        ' follow the same pattern as SetGridProperties.
        Dim LIntI As Integer
1:      grdVirtualServer.Cols = 3
2:      grdVirtualServer.Rows = 0

4:      grdVirtualServer.ColWidth(0) = 3400
5:      grdVirtualServer.ColWidth(1) = 2200
6:      grdVirtualServer.ColWidth(2) = 2100
8:      grdVirtualServer.AddItem("Report Name" & vbTab & "Scope" & vbTab & "URL")

10:     grdVirtualServer.FixedRows = 1

11:     For LIntI = 0 To grdVirtualServer.Cols - 1
12:         grdVirtualServer.ColAlignment(LIntI) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
13:     Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : SetSiteGridProp
    ' Created date  : 6th Aug 2007
    ' Parameters    : 
    ' Description   : This routine sets the properties for site url grid
    ' ************************************************************************************************
    Private Sub SetSiteGridProp()
        ' Same three-column layout as the virtual server grid; LoadReportsToGrid writes only
        ' column 0 here, leaving Scope and URL empty.
        Dim LIntI As Integer

1:      grdSiteUrl.Cols = 3
2:      grdSiteUrl.Rows = 0

4:      grdSiteUrl.ColWidth(0) = 2975
5:      grdSiteUrl.ColWidth(1) = 1950
6:      grdSiteUrl.ColWidth(2) = 2900
7:      grdSiteUrl.AddItem("Report Name" & vbTab & "Scope" & vbTab & "URL")

10:     grdSiteUrl.FixedRows = 1

11:     For LIntI = 0 To grdSiteUrl.Cols - 1
12:         grdSiteUrl.ColAlignment(LIntI) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
13:     Next
    End Sub
    ' ************************************************************************************************
    ' Routine name  : SetListGridProp
    ' Created date  : 7th Aug 2007
    ' Parameters    : 
    ' Description   : This routine sets the properties for list url grid
    ' ************************************************************************************************
    Private Sub SetListGridProp()
        ' Adds a fourth List Template column; LoadReportsToGrid writes only the name in column 0.
        ' The header added here fills row 0, which is why IsReportAlreadyAdded and
        ' RemoveReportIfNotSelected begin at row 1.
        Dim LIntI As Integer

1:      GrdListUrl.Cols = 4
2:      GrdListUrl.Rows = 0

4:      GrdListUrl.ColWidth(0) = 2500
5:      GrdListUrl.ColWidth(1) = 1625
6:      GrdListUrl.ColWidth(2) = 2000
7:      GrdListUrl.ColWidth(3) = 1500
8:      GrdListUrl.AddItem("Report Name" & vbTab & "Scope" & vbTab & "URL" & vbTab & "List Template")

11:     GrdListUrl.FixedRows = 1

12:     For LIntI = 0 To GrdListUrl.Cols - 1
13:         GrdListUrl.ColAlignment(LIntI) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
14:     Next
    End Sub

#End Region

   
#End Region
End Class
