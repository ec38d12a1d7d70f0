' Lets the user edit a task's details: its export and delivery settings, its report and URL
' selections, and its report criteria. The export grid's selected row is parsed into GTaskInfo
' before the delivery options dialog opens, and that dialog gets this form as a back-reference.
' Removing report or URL rows from a grid sets image 16 on the matching report selection tree
' nodes. NonURLReportDetails and URLReportDetails later read those images: 16 or -1 removes a
' tab's criteria rows, 17 adds them. LoadCriteriaDetails rebuilds the criteria grid by walking the
' tree. Non-URL mode adds SSO/Portal rows and fills the virtual server, site and list boxes, while
' URL mode adds per-URL rows for one report category.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports ARKSPSupport
Imports Microsoft.Win32
Imports System.Management
Imports System.Data.SqlClient
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"

#End Region

#Region "Windows Form Designer generated code"

#End Region

#Region "Export and Delivery Options"
    ''' <summary>
    ''' Copies the selected export grid row into GTaskInfo, then opens the delivery options dialog
    ''' modally so it can start from those values. Column 1 holds format and path, column 2 the
    ''' delivery text, and columns 3, 4, 7, 8 and 9 are copied as they stand.
    ''' </summary>
    Private Sub EditExport()
        On Error GoTo ErrHandle
        ' Row 0 is the fixed header row, so an unset selection is moved to the first data row
        ' before any cell is read.
        If GrdExport.Row = 0 Then
            GrdExport.Row = 1
        End If

        Dim ObjfrmDeliveryCriteria As frmDeliveryOptions   'Delivery Option Criteria form
        Cursor.Current = Cursors.WaitCursor

        Dim ExportString As String
        Dim ExportNo As Integer
        Dim LenExpString As String
        Dim ExportLocation As String        'exportfile location
        Dim ExportFileLocation As String       'exportfile format
        Dim StrFilteredFilePath As String


        'Get the export path and format separately by retrieving the string from grid
        ExportLocation = ""
        ExportString = GrdExport.get_TextMatrix(GrdExport.Row, 1)

        ' An empty export cell falls back to HTML in an Export folder under the application's
        ' startup path.
        If ExportString = "" Then
            GTaskInfo.GStrExportPath = Application.StartupPath() & "\Export"
            GTaskInfo.GStrExportFormat = "HTML"

        Else

            ' The cell is expected to hold two lines. The path starts 10 characters after the CR
            ' found here, so it skips the CR, the LF and the next 8 characters. With no CRLF,
            ' ExportNo is 0 and Mid(…, -1) raises an error, so the handler logs it and the dialog
            ' is not shown.
            ExportNo = InStr(ExportString, Chr(13) & Chr(10), CompareMethod.Binary)
            LenExpString = Trim(Mid(ExportString, ExportNo + 10))

            ExportLocation = Mid(ExportString, 1, ExportNo - 1)

            ' The format is the first line without its label, so "Export as: PDF" gives "PDF".
            ExportFileLocation = Trim(Replace(ExportLocation, "Export as: ", ""))
            StrFilteredFilePath = LenExpString

            GTaskInfo.GStrExportPath = StrFilteredFilePath
            GTaskInfo.GStrExportFormat = ExportFileLocation

        End If

        If GrdExport.get_TextMatrix(GrdExport.Row, 2) <> "" Then
            Dim LStrDeliverysplit As String()
            ' Delivery blocks are separated by a blank line. The loop only ever reads element 1,
            ' the second block, and leaves on its first pass. With a single block that index
            ' raises an error and the method exits through the handler.
            LStrDeliverysplit = Split(GrdExport.get_TextMatrix(GrdExport.Row, 2), vbCrLf & vbCrLf)
            Dim LIntCount As Integer
            Dim DeliverOptionPath As String
            For LIntCount = 0 To UBound(LStrDeliverysplit)
                DeliverOptionPath = LStrDeliverysplit(1)
                Exit For
            Next
            ' The first five characters of the second block are dropped and the rest, trimmed,
            ' becomes the publish URL.
            GTaskInfo.GStrPublishURL = Trim(Mid(DeliverOptionPath, 6))
        Else
            GTaskInfo.GStrPublishURL = ""
        End If

        GTaskInfo.GStrPublishOption = GrdExport.get_TextMatrix(GrdExport.Row, 3)
        GTaskInfo.GStrPrintSettings = GrdExport.get_TextMatrix(GrdExport.Row, 4)

        GTaskInfo.GStrFileOption = GrdExport.get_TextMatrix(GrdExport.Row, 7)
        GTaskInfo.GStrFileName = GrdExport.get_TextMatrix(GrdExport.Row, 8)
        GTaskInfo.GStrPublishFormat = GrdExport.get_TextMatrix(GrdExport.Row, 9)

        ' MObjFrmTask lets the dialog reach back into this form while it is open. The dialog is
        ' disposed as soon as ShowDialog returns.
        ObjfrmDeliveryCriteria = New frmDeliveryOptions
        ObjfrmDeliveryCriteria.MObjFrmTask = Me
        ObjfrmDeliveryCriteria.ShowDialog()
        ObjfrmDeliveryCriteria.Dispose()

        Exit Sub
' There is no Resume here, so any failure ends the method after logging and the dialog is not
' shown.
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub
#End Region

#Region "Remove Report and Url"
    ''' <summary>
    ''' After a Yes confirmation, deletes each selected row of the given grid, along with every
    ''' other row whose text is identical. It then marks the matching tree nodes unselected and
    ''' updates the scope, remove report and remove URL buttons.
    ''' </summary>
    Private Sub RemoveReports(ByRef AObjGrd As AxVSFlex7U.AxVSFlexGrid)
        On Error GoTo ErrHandle
        Dim i As Integer
        Dim j As Integer
        Dim result As Integer
        Dim StrValue As String
        Dim StrReportName As String
        Dim StrTempUrl As String
        Dim ParentNode As TreeNode
        Dim ChildNode As TreeNode
        Dim ReportNode As TreeNode
        Dim blnstatus As Boolean
        result = MessageBox.Show("This will remove the report(s) and all its corresponding URLs. Are you sure you want to remove the selected report(s)?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' MessageBox.Show returns a DialogResult, and the Integer comparison works on its
        ' underlying value.
        If result = DialogResult.No Then
            Exit Sub
        End If

        If AObjGrd.Row <= 0 Then
            AObjGrd.Row = 1
        End If

        ' i starts at 0, so the header row is tested too. i only advances when a row is kept,
        ' because RemoveItem shifts the next row into position i.
        While (i < AObjGrd.Rows)
            If AObjGrd.get_IsSelected(i) = True Then
                'Get seperator
                StrValue = AObjGrd.get_TextMatrix(i, 0)
                StrTempUrl = Trim(Mid(StrValue, StrValue.LastIndexOf("(")))
                StrReportName = Trim(Replace(AObjGrd.get_TextMatrix(i, 0), StrTempUrl, ""))
                AObjGrd.RemoveItem(i)
                'for removing the corresponding Report
                j = 0
                ' Every remaining row with exactly the same "Name (URL)" text is deleted. j only
                ' advances when nothing is removed.
                While (j < AObjGrd.Rows)
                    If AObjGrd.get_TextMatrix(j, 0) = StrReportName & " " & StrTempUrl Then
                        AObjGrd.RemoveItem(j)
                    Else
                        j = j + 1
                    End If
                End While
                blnstatus = False
                ' Searches second-level nodes whose text is the URL without parentheses for a
                ' third-level node named after the report. It stops at the first match, setting
                ' image 16 on both nodes so the next criteria load treats them as unselected.
                ParentNode = Tv_ReportSelection.Nodes(0)
                While Not ParentNode Is Nothing
                    ChildNode = ParentNode.Nodes(0)
                    While Not ChildNode Is Nothing
                        ReportNode = ChildNode.Nodes(0)
                        While Not ReportNode Is Nothing
                            If ReportNode.Text = StrReportName And ChildNode.Text = Trim(Replace(Replace(StrTempUrl, ")", ""), "(", "")) Then
                                ReportNode.ImageIndex = 16
                                ReportNode.SelectedImageIndex = 16
                                ChildNode.ImageIndex = 16
                                ChildNode.SelectedImageIndex = 16
                                blnstatus = True
                                Exit While
                            End If
                            ReportNode = ReportNode.NextNode
                        End While
                        If blnstatus = True Then
                            Exit While
                        End If
                        ChildNode = ChildNode.NextNode
                    End While
                    If blnstatus = True Then
                        Exit While
                    End If
                    ParentNode = ParentNode.NextNode
                End While
            Else
                i = i + 1
            End If
        End While
        ' Only the header row left means nothing remains to scope or remove, so the three buttons
        ' are disabled.
        If AObjGrd.Rows > 1 Then
            cmdSpecifyScopeAndURL.Enabled = True
            cmdRemoveReport.Enabled = True
            cmdRemoveURL.Enabled = True
        Else
            cmdSpecifyScopeAndURL.Enabled = False
            cmdRemoveReport.Enabled = False
            cmdRemoveURL.Enabled = False
        End If
        Exit Sub
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next logs the failure and carries on with the statement after the one that
        ' failed, so the scan continues.
        Resume Next
    End Sub

    ''' <summary>
    ''' Like RemoveReports, but duplicate rows are kept. The tree nodes are set to image 16 only
    ''' when no row with the same "Name (URL)" text is left after the removal.
    ''' </summary>
    Private Sub RemoveSelectedURL(ByRef AObjGrd As AxVSFlex7U.AxVSFlexGrid)
        On Error GoTo ErrHandle
        Dim result As Integer
        Dim i As Integer
        Dim blnstatus As Boolean
        Dim StrGridValue As String
        Dim StrGridReportName As String
        Dim strGridURL As String
        Dim StrTempURL As String
        Dim ParentNode As TreeNode
        Dim ChildNode As TreeNode
        Dim ReportNode As TreeNode

        result = MessageBox.Show("This will remove the selected item(s). Are you sure you want to remove?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.No Then
            Exit Sub
        End If

        If AObjGrd.Row <= 0 Then
            AObjGrd.Row = 1
        End If

        While (i < AObjGrd.Rows)
            StrGridValue = ""
            StrTempURL = ""
            strGridURL = ""

            If AObjGrd.get_IsSelected(i) = True Then
                'Get seperator
                StrGridValue = AObjGrd.get_TextMatrix(i, 0)
                strGridURL = Trim(Mid(StrGridValue, StrGridValue.LastIndexOf("(")))
                StrGridReportName = Trim(Replace(AObjGrd.get_TextMatrix(i, 0), strGridURL, ""))
                AObjGrd.RemoveItem(i)
                'Check any other URL is available for that report
                Dim intRow As Integer
                intRow = 0
                blnstatus = False
                ' blnstatus first records whether another copy of the removed row still exists. If
                ' one does, the report and URL stay marked as selected in the tree.
                While intRow < AObjGrd.Rows
                    If AObjGrd.get_TextMatrix(intRow, 0) = StrGridReportName & " " & strGridURL Then
                        blnstatus = True
                        Exit While
                    End If
                    intRow = intRow + 1
                End While
                ' When no copy remains, the flag is reused for the tree search so that the three
                ' nested loops stop at the first matching report node.
                If blnstatus = False Then
                    blnstatus = False
                    ParentNode = Tv_ReportSelection.Nodes(0)
                    While Not ParentNode Is Nothing
                        ChildNode = ParentNode.Nodes(0)
                        While Not ChildNode Is Nothing
                            ReportNode = ChildNode.Nodes(0)
                            While Not ReportNode Is Nothing
                                If ReportNode.Text = StrGridReportName And ChildNode.Text = Trim(Replace(Replace(strGridURL, ")", ""), "(", "")) Then
                                    ReportNode.ImageIndex = 16
                                    ReportNode.SelectedImageIndex = 16
                                    ChildNode.ImageIndex = 16
                                    ChildNode.SelectedImageIndex = 16
                                    blnstatus = True
                                    Exit While
                                End If
                                ReportNode = ReportNode.NextNode
                            End While
                            If blnstatus = True Then
                                Exit While
                            End If
                            ChildNode = ChildNode.NextNode
                        End While
                        If blnstatus = True Then
                            Exit While
                        End If
                        ParentNode = ParentNode.NextNode
                    End While
                End If
            Else
                i = i + 1
            End If
        End While
        If AObjGrd.Rows > 1 Then
            cmdSpecifyScopeAndURL.Enabled = True
            cmdRemoveReport.Enabled = True
            cmdRemoveURL.Enabled = True
        Else
            cmdSpecifyScopeAndURL.Enabled = False
            cmdRemoveReport.Enabled = False
            cmdRemoveURL.Enabled = False
        End If
        Exit Sub
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

#End Region

#Region "Criteria related"

    ''' <summary>
    ''' Opens the criteria dialog on the current criteria grid row, then resizes every column to fit
    ''' whatever the dialog changed.
    ''' </summary>
    Private Sub EditCriteria()
        On Error GoTo ErrHandle
        Dim ObjfrmEditCriteria As frmCriteria

        Cursor.Current = Cursors.WaitCursor
        ' Redraw of this window is frozen while the dialog loads. Both exit paths release it with
        ' LockWindowUpdate(0) so the form does not stay frozen.
        LockWindowUpdate(Me.Handle.ToInt32)

        If grdCriteria.Row = 0 Then grdCriteria.Row = 1
        ObjfrmEditCriteria = New frmCriteria
        ObjfrmEditCriteria.MObjSrcFrm = Me
        ' PrepareForLoad runs after MObjSrcFrm is set, so the dialog can read from this form
        ' before it is shown.
        ObjfrmEditCriteria.PrepareForLoad()
        ObjfrmEditCriteria.ShowDialog()
        ObjfrmEditCriteria.Dispose()

        grdCriteria.AutoSize(0, grdCriteria.Cols - 1)
        LockWindowUpdate(0)
        Cursor.Current = Cursors.Default
        Exit Sub
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Releases the redraw lock, because an error ends the method before the normal unlock
        ' runs.
        LockWindowUpdate(0)
    End Sub

#End Region

#Region "Load Criteria"
    ''' <summary>
    ''' Walks the tab nodes under one report node. Criteria rows for unselected tabs are removed.
    ''' For selected tabs, SSO/Portal reports get a grid row directly, while virtual server, site
    ''' and list tab names are collected into their list boxes.
    ''' </summary>
    Private Sub NonURLReportDetails(ByVal AReportNode As TreeNode)
        On Error GoTo ErrHandle
        Dim cntrow As Integer

        Dim StrTempReportType As String
        Dim StrReportName As String
        Dim ReportNode As TreeNode

        Dim StrTabName As String      'variable to retrieve the tab name
        Dim strSep As String = ""
        Dim StrCriteria As String

        StrReportName = AReportNode.Text

        ReportNode = AReportNode.Nodes(0)
        ' The report type decides whether a tab is written straight to the criteria grid or
        ' queued for URL selection.
        StrTempReportType = clsInfo.GetReportType(GObjGlobal, StrReportName, GStrFilterDBName)

        StrTabName = ""
        strSep = ""
        StrCriteria = ""

        While Not ReportNode Is Nothing

            'Tab name
            Select Case StrTempReportType

                ' For a type matching none of these cases, the tab name stays empty and the node adds
                ' nothing.
                Case "SSO", "Single Sign-On", "PORTAL", "Portal"
                    StrTabName = ReportNode.Text

                Case "VIRTUALSERVER", "Virtual Server"
                    StrTabName = ReportNode.Text

                Case "SITE", "Site", "Site/Area"
                    StrTabName = ReportNode.Text

                Case "LIST", "List"
                    StrTabName = ReportNode.Text

            End Select
            ' An empty grid has no header yet, so SetGridProperties builds it before rows are
            ' searched or added.
            If grdCriteria.Rows = 0 Then
                SetGridProperties()
            End If

            ' Image 16 or no image means the report is not selected, so every grid row keyed
            ' "Tab (ReportName)" is removed. After a removal cntrow is set to 0 and then becomes
            ' 1, so the scan restarts at the first data row.
            If ReportNode.ImageIndex = 16 Or ReportNode.ImageIndex = -1 Then
                cntrow = 1
                While cntrow <= grdCriteria.Rows - 1
                    If grdCriteria.get_TextMatrix(cntrow, 0) = StrTabName & " (" & StrReportName & ")" Then
                        grdCriteria.RemoveItem(cntrow)
                        cntrow = 0
                    End If
                    cntrow = cntrow + 1
                End While

            ElseIf ReportNode.ImageIndex = 17 Then
                'In case the report do not have URLs, indicate it in the grid with report name and tab
                If Len(StrTabName) > 0 Then
                    Select Case StrTempReportType
                        Case "SSO", "Single Sign-On", "PORTAL", "Portal"
                            ' A row is added only when GetCriteriaFromGrid returns False for the
                            ' "Tab (Report)" key, so reloading does not duplicate an existing row.
                            ' Columns 3 to 5 start blank and column 1 holds "NA".
                            If GetCriteriaFromGrid(StrTabName & " (" & StrReportName & ")", True, StrCriteria, "") = False Then
                                grdCriteria.AddItem("")
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 0, StrTabName & " (" & StrReportName & ")")
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 1, "NA")
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 2, StrCriteria)
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 3, "")
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 4, "")
                                grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 5, "")
                                ' Only the "Portal Users" tab gets a default grouping.
                                If StrTabName = "Portal Users" Then
                                    grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 6, "Group By: Portal URL")
                                Else
                                    grdCriteria.set_TextMatrix(grdCriteria.Rows - 1, 6, "")
                                End If
                            End If
                        Case "VIRTUALSERVER", "Virtual Server"
                            ' Virtual server, site and list tabs are only collected, without
                            ' duplicates, into their list boxes. Their grid rows are added per URL
                            ' later, through URLReportDetails.
                            If lstVirtualServer.Items.Contains(StrTabName) = False Then
                                lstVirtualServer.Items.Add(StrTabName)
                            End If
                        Case "SITE", "Site", "Site/Area"
                            If LstSite.Items.Contains(StrTabName) = False Then
                                LstSite.Items.Add(StrTabName)
                            End If
                        Case "LIST", "List"
                            If LstList.Items.Contains(StrTabName) = False Then
                                LstList.Items.Add(StrTabName)
                            End If
                    End Select
                End If
            End If

            ReportNode = ReportNode.NextNode
        End While
        ' Row heights are fitted to content after all tabs are processed, so multi-line criteria
        ' text stays readable.
        grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdCriteria.AutoSize(0, grdCriteria.Cols - 1)
        Exit Sub
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Same walk as NonURLReportDetails, but for selected virtual server, site and list tabs it
    ''' adds rows from the URLs chosen in the matching URL grid. The unselected-tab removal is the
    ''' same.
    ''' </summary>
    Private Sub URLReportDetails(ByVal AReportNode As TreeNode)
        On Error GoTo ErrHandle
        Dim cntrow As Integer

        Dim StrTempReportType As String
        Dim StrReportName As String
        Dim ReportNode As TreeNode

        Dim StrTabName As String      'variable to retrieve the tab name
        Dim strSep As String = ""
        Dim StrCriteria As String

        StrReportName = AReportNode.Text

        ReportNode = AReportNode.Nodes(0)
        StrTempReportType = clsInfo.GetReportType(GObjGlobal, StrReportName, GStrFilterDBName)

        StrTabName = ""
        strSep = ""
        StrCriteria = ""

        While Not ReportNode Is Nothing

            'Tab name
            Select Case StrTempReportType

                ' SSO and Portal tabs are read here, but the second Select adds nothing for
                ' them; their rows come from NonURLReportDetails.
                Case "VIRTUALSERVER", "Virtual Server", "SSO", "Single Sign-On", "PORTAL", "Portal"
                    StrTabName = ReportNode.Text

                Case "SITE", "Site", "Site/Area"
                    StrTabName = ReportNode.Text

                Case "LIST", "List"
                    StrTabName = ReportNode.Text

            End Select
            If grdCriteria.Rows = 0 Then
                SetGridProperties()
            End If

            ' Any image index other than 16, -1 or 17 leaves the grid unchanged for that tab.
            If ReportNode.ImageIndex = 16 Or ReportNode.ImageIndex = -1 Then
                cntrow = 1
                While cntrow <= grdCriteria.Rows - 1
                    If grdCriteria.get_TextMatrix(cntrow, 0) = StrTabName & " (" & StrReportName & ")" Then
                        grdCriteria.RemoveItem(cntrow)
                        cntrow = 0
                    End If
                    cntrow = cntrow + 1
                End While

            ElseIf ReportNode.ImageIndex = 17 Then
                If Len(StrTabName) > 0 Then

                    Select Case StrTempReportType
                        Case "VIRTUALSERVER", "Virtual Server"
                            ' Adds one criteria row per URL chosen for this tab in the matching
                            ' URL grid.
                            AddUrlsToCriteriaGrid(grdVirtualServer, StrTabName, StrReportName)
                        Case "SITE", "Site", "Site/Area"
                            AddUrlsToCriteriaGrid(grdSiteUrl, StrTabName, StrReportName)
                        Case "LIST", "List"
                            AddUrlsToCriteriaGrid(GrdListUrl, StrTabName, StrReportName)
                    End Select
                End If
            End If

            ReportNode = ReportNode.NextNode
        End While
        grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
        grdCriteria.AutoSize(0, grdCriteria.Cols - 1)
        Exit Sub
ErrHandle:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

#End Region

#Region "Wizard Description"
    ''' <summary>
    ''' Fills the description box with five tab-indented items, each starting with a ChrW(9679)
    ''' character and separated by blank lines.
    ''' </summary>
    Private Sub WizardDescription()
        rtWizardDescription.Text = vbCrLf & "This wizard will help you:" & vbCrLf & vbCrLf & Chr(9) & ChrW(9679) & " " & "Select reports" & vbCrLf & vbCrLf & Chr(9) & ChrW(9679) & " " & "Select URLs to generate reports" & vbCrLf & vbCrLf & Chr(9) & ChrW(9679) & " " & "Specify report criteria to filter data" & vbCrLf & vbCrLf & Chr(9) & ChrW(9679) & " " & "Specify delivery options - Export report to a file, Publish to a sharepoint library and Print" & vbCrLf & vbCrLf & Chr(9) & ChrW(9679) & " " & "Specify a schedule to run the reports"
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds criteria grid content from the report selection tree. The second level holds report
    ''' nodes and each is passed to a detail method. Non-URL mode passes every report, while URL
    ''' mode passes only reports whose ReportKey matches ReportCategory.
    ''' </summary>
    Public Sub LoadCriteriaDetails(ByVal IsURLReports As Boolean, Optional ByVal ReportCategory As String = "")
        Dim ChldNode As TreeNode
        Dim ParentNode As TreeNode

        ParentNode = Tv_ReportSelection.Nodes(0)
        If IsURLReports = False Then
            While Not ParentNode Is Nothing
                ' GetNodeCount(False) counts direct children only, so a top-level node with no
                ' reports is skipped before Nodes(0) is read.
                If ParentNode.GetNodeCount(False) > 0 Then
                    ChldNode = ParentNode.Nodes(0)
                    While Not ChldNode Is Nothing
                        NonURLReportDetails(ChldNode)
                        ChldNode = ChldNode.NextNode()
                    End While
                End If
                ParentNode = ParentNode.NextNode()
            End While
        Else
            While Not ParentNode Is Nothing
                If ParentNode.GetNodeCount(False) > 0 Then
                    ChldNode = ParentNode.Nodes(0)
                    While Not ChldNode Is Nothing
                        ' The single-case Select acts as an equality test: URLReportDetails runs
                        ' only when ReportKey(text, False) equals ReportCategory. An empty
                        ' category only matches a report whose key is also empty.
                        Select Case ReportCategory
                            Case ReportKey(ChldNode.Text, False)
                                URLReportDetails(ChldNode)
                        End Select

                        ChldNode = ChldNode.NextNode()
                    End While
                End If
                ParentNode = ParentNode.NextNode()
            End While
        End If
        Dim GetContent As String
        ' Selects the first data row and takes the text inside its trailing parentheses. For
        ' "Portal Users (Usage)", LastIndexOf(" (") is 12, Mid from 15 gives "Usage)", and
        ' dropping the last character gives "Usage".
        If grdCriteria.Rows > 1 Then
            grdCriteria.Row = 1
            GetContent = Mid(grdCriteria.get_TextMatrix(grdCriteria.Row, 0), 1, grdCriteria.get_TextMatrix(grdCriteria.Row, 0).LastIndexOf(" ("))
            GetContent = Mid(grdCriteria.get_TextMatrix(grdCriteria.Row, 0), grdCriteria.get_TextMatrix(grdCriteria.Row, 0).LastIndexOf(" (") + 3)
            GetContent = Mid(GetContent, 1, Len(GetContent) - 1)
        End If
        ' MBlnIsCriteriaSet is cleared after every reload, whichever mode ran.
        MBlnIsCriteriaSet = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The global flag is set before Close, so it is already true when the closing events run.
        GBlnIsTaskCancelClick = True
        Me.Close()
    End Sub
End Class
