' Creates the Jet filter database on first run, fills report trees, and builds column and row
' lists for report queries. CreateDefaultTables creates the database file through an ADOX catalog,
' then creates and seeds its tables through InsertScopeValues and CreateReportHdr on one open
' connection. LoadAllTabs builds a TreeView of standard and custom report roots from strings that
' LoadReports reads through clsInfo, then picks a node with SetNodeSelected using the globals
' GStrTreeViewNode and GStrReportType. LoadTabs resets a form's PortalTab to a single tab, and
' GetQuery takes columns from a saved tblFilter row or from clsInfo field lists and passes them to
' the form's MakeQuery. Each routine logs errors through GObjGlobal.Log_Error and resumes at the
' next statement, so one failed step does not stop the rest.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ARKSPSupport

Module modDefaultTbls
    ''' <summary>
    ''' Module name passed to Log_Error by most handlers here; the CreateReportHdr and LoadAllTabs
    ''' handlers pass a literal instead.
    ''' </summary>
    Dim Name As String = "modDefaultTbls"
    'create default tables & columns
    Public Sub CreateDefaultTables()
        ' A failed Execute is logged and the following statement still runs, so each later table
        ' and insert is attempted on its own.
        On Error GoTo LineError

        'create table only if not exists
        If System.IO.File.Exists(GStrFilterDBName) Then
            ' Only the file's existence is checked: if the file exists, nothing is created or
            ' seeded, whatever tables it holds.
            Exit Sub
        End If

        Dim objCN, catalog As Object
        ' The catalog is late bound, and Create makes an empty Jet 4.0 database at
        ' GStrFilterDBName. This must come before OpenConnection, because the file does not exist
        ' yet at this point.
        catalog = CreateObject("ADOX.catalog")
        catalog.Create("Provider = Microsoft.Jet.OLEDB.4.0;Data Source = " & GStrFilterDBName)

        objCN = GObjGlobal.OpenConnection(GStrFilterDBName)

        ' GetQuery looks up tblFilter rows by ReportName (report name, a dot, then tab text), Path
        ' and GroupBy; FieldColumns and FieldRows hold the saved lists.
        objCN.Execute("Create table tblFilter       ([ReportName] Text(255), [Path] Memo, [FieldColumns] Memo, [FieldRows] Memo, [GroupBy] Text(255))")
        objCN.Execute("Create table tblUrls         ([ReportName] Text(255), [Path] Memo, [ShowError] Text(10))")
        objCN.Execute("Create table tblOptions      ([Option] Text(255), [Value] Text(255))")
        ' Seeds default option rows. LastCleanupOn is stored as a 14-digit string of day, month,
        ' four-digit year, 24-hour hour, minutes and seconds, with no separators.
        objCN.Execute("Insert into tblOptions Values('ShowDialog','True')")
        objCN.Execute("Insert into tblOptions Values('LastCleanupOn','" & VB.Now.ToString("ddMMyyyyHHmmss") & "')")
        ' Column names containing spaces need brackets. InsertScopeValues fills this table with a
        ' scope key, a report name and a panel number for each report.
        objCN.Execute("Create table tblScopeLevel      ([Report Key] Text(255), [Report Name] Text(255), [Scope Panel] Text(50))")
        ' The scope table must exist before InsertScopeValues runs. Both calls share this open
        ' connection, so they must come before Close.
        InsertScopeValues(objCN)
        CreateReportHdr(objCN)
        objCN.Close()
        objCN = Nothing
        Exit Sub

LineError:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        ' Resume Next returns to the statement after the failing one, so if an early step fails,
        ' each later step still runs and logs its own error.
        Resume Next
    End Sub
    ''' <summary>
    ''' Creates the report, task and history tables on a connection the caller has already opened.
    ''' The caller owns that connection and closes it.
    ''' </summary>
    Public Sub CreateReportHdr(ByVal AObj_Cn As Object)
        On Error GoTo LineError

        AObj_Cn.Execute("Create Table TblReportHdr      ([ReportName] Text(100), [Description] Memo, [SrcReportKey] Text(15), [ReportImage] Integer)")
        AObj_Cn.Execute("Create Table TblReportTabs     ([ReportName] Text(100), [TabTitle] Text(100), [TabFields] Memo)")
        ' TblVirtualServer, TblSiteArea and TblList share the TaskName, ReportName, Scope and URL
        ' layout; TblList adds ListTemplate.
        AObj_Cn.Execute("Create Table TblVirtualServer ([TaskName] Text(255), [ReportName] Memo, [Scope] Text(255), [URL] Memo)")
        AObj_Cn.Execute("Create Table TblSiteArea      ([TaskName] Text(255), [ReportName] Memo, [Scope] Text(255), [URL] Memo)")
        AObj_Cn.Execute("Create Table TblList          ([TaskName] Text(255), [ReportName] Memo, [Scope] Text(255), [URL] Memo, [ListTemplate] Memo)")
        ' Bracketed names such as [Publish to] and [File Name] contain spaces, and queries must
        ' bracket them the same way.
        AObj_Cn.Execute("Create Table TblSchedule       ([TaskName] Text(255), [ReportName] Text(100), [URL] Memo, [ExportPath] Memo, [ExportType] Text(10), [FileOption] Text(100), [Publish to] Memo,[Publish Option] Text(100), [Publish Type] Text(10), [PrinterName] Text(255), [File Name] Text(255))")
        AObj_Cn.Execute("Create Table TblCriteria       ([TaskName] Text(255), [ReportName] Text(255), [TabName] Text(255), [URL] Memo, [Criteria] Memo, [Filter] Text(100), [Scope] Text(255), [List Template] Text(255))")
        AObj_Cn.Execute("Create Table TblTaskHistory    ([TaskName] Text(255), [TaskRunTime] Date,[TaskEndTime] Date,[TaskFolder] Text(255))")

        AObj_Cn.Execute("Create Table TblErrorReport    ([ReportCategory] Text(255), [ReportName] Text(255),[Name] Text(255), [URL] Memo, [Solution] Memo, [RefURL] Memo, [Type] Text(25))")
        AObj_Cn.Execute("Create Table TblReportDetails  ([TaskName] Text(255), [ReportName] Text(255),[URL] Memo,[Criteria] Memo, [ExportSettings] Memo, [FileOptions] Text(100), [Scope] Text(100), [Filter] Text(100), [ExportedPath] Memo, [PublishedTo] Memo, [StartTime] Date, [IsApplicable] Text(10))")
        Exit Sub
LineError:
        GObjGlobal.Log_Error("modDefaultTbls", System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub

    'This function will load all custom and standard reports
    Public Sub LoadAllTabs(ByVal ATree As TreeView, Optional ByVal ABlnCustomReportMenu As Boolean = False, Optional ByVal ABCheckBox As Boolean = False)
        ' With Resume Next in the handler, a failure part way through still reaches EndUpdate, so
        ' the tree is not left with painting suspended.
        On Error GoTo ErrLine
        ' BeginUpdate holds off repainting until EndUpdate, so the many node additions below are
        ' drawn once.
        ATree.BeginUpdate()
        ATree.Nodes.Clear()
        ' All image indexes used here and in LoadReports (16, 9, 11, 5, 19 and the per-report
        ' values) are positions in this shared image list.
        ATree.ImageList = modVariables.MDIform.ImageList1

        ' In checkbox mode, image 16 is used for every node, including report nodes in
        ' LoadReports; otherwise the default is image 9.
        ATree.ImageIndex = IIf(ABCheckBox, 16, 9)
        ATree.SelectedImageIndex = IIf(ABCheckBox, 16, 9)

        'If ABlnCustomReportMenu is false then only add standard reports
        Dim RootNode, CustomReportNode As TreeNode
        ' When only custom reports are wanted, RootNode stays Nothing, which is why the expand
        ' steps below test it before use.
        If Not ABlnCustomReportMenu Then
            RootNode = ATree.Nodes.Add(Environment.MachineName.ToString() & " - " & "Standard Reports")
            RootNode.ImageIndex = 11
            RootNode.SelectedImageIndex = 11
            ' The Tag holds multi-line descriptive text: machine name, a server type chosen by
            ' GBlnIsWSS, the user as domain\name, and the OS version.
            RootNode.Tag = "Server Name: " & Environment.MachineName.ToString() & vbCrLf & vbCrLf & "Type: " & IIf(GBlnIsWSS, "Windows SharePoint Services", "SharePoint Portal Server") & vbCrLf & vbCrLf & "Current user: " & Environment.UserDomainName() & "\" & Environment.UserName & vbCrLf & vbCrLf & "OS Version: " & Environment.OSVersion.ToString()
        End If

        'Add Custom Report entry to tree
        CustomReportNode = ATree.Nodes.Add(Environment.MachineName.ToString() & " - " & "Custom Reports")
        CustomReportNode.ImageIndex = 5
        CustomReportNode.SelectedImageIndex = 5
        CustomReportNode.Tag = "Contains customized reports."

        'Add reports under standard report menu if ABlnCustomReportMenu is false
        If Not ABlnCustomReportMenu Then
            ' Standard reports load first so that their root stays at Nodes(0), which
            ' SetNodeSelected falls back to and EnsureVisible shows.
            LoadReports(False, RootNode, ABCheckBox)
        End If

        'Now add custom reports to tree 
        LoadReports(True, CustomReportNode, ABCheckBox)

        ' GetNodeCount(False) counts only the direct report children. An empty custom root is
        ' removed in checkbox mode; otherwise it gets a placeholder child.
        If CustomReportNode.GetNodeCount(False) = 0 Then
            If ABCheckBox Then
                CustomReportNode.Remove()
            Else
                With CustomReportNode.Nodes.Add("No custom reports defined")
                    .ImageIndex = 19
                    .SelectedImageIndex = .ImageIndex
                    ' A regular font is built from the tree's own font, so the placeholder matches
                    ' the report nodes that LoadReports adds.
                    .NodeFont = New Font(CustomReportNode.TreeView.Font, FontStyle.Regular)
                End With
            End If
        End If

        'Expand the top level node
        If Not ABCheckBox Then
            ' A node is selected only when checkboxes are off; checkbox mode expands the first
            ' standard report instead.
            SetNodeSelected(ATree)
            If Not RootNode Is Nothing Then
                RootNode.Expand()
            End If
        Else
            If Not RootNode Is Nothing Then
                RootNode.Expand()
                ' Expands the first standard report so its tabs show; this assumes the standard
                ' root has at least one report.
                RootNode.Nodes(0).Expand()
            End If
        End If
        CustomReportNode.Expand()
        ATree.EndUpdate()
        ' Nodes(0) is the standard root when it was added, otherwise the custom root.
        ATree.Nodes(0).EnsureVisible()
        Exit Sub
ErrLine:
        GObjGlobal.Log_Error("ModDefaultTbls", System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    'Load reports depends on report type
    Private Sub LoadReports(ByVal ABIsCustom As Boolean, ByRef ARootNode As TreeNode, ByVal ABCheckBox As Boolean)
        ' Errors such as an entry with fewer than three tokens are logged, and execution continues
        ' at the next statement.
        On Error GoTo LErr
        'Call function to get reports from database. function will return strReports string
        'which will contain rest of of the report information with reportname which is separated by ;
        ' Eg: ReportName1|OrderForImg|ReportTooltip;ReportName2|OrderForImg|ReportTooltip
        Dim StrReports As String = ARKSPSupport.clsInfo.GetReports(ABIsCustom, GObjGlobal, GStrFilterDBName)
        ' An empty result adds nothing, so LoadAllTabs may then treat the custom root as empty.
        If Not StrReports = "" Then
            Dim arrReportName As String() = Split(StrReports, ";")

            Dim NodeRoot As TreeNode

            Dim tabIndex As Integer

            ' Trace for the entry "Site Summary|7|tip": a node "Site Summary" with image 7 (16 in
            ' checkbox mode) and Tag "tip" is added.
            For i As Integer = 0 To arrReportName.Length - 1
                Dim arrToken() As String = Split(arrReportName(i), "|")
                NodeRoot = ARootNode.Nodes.Add(arrToken(0))
                ' IIf returns Object, so the image token string is converted to the integer index
                ' when it is assigned.
                NodeRoot.ImageIndex = IIf(ABCheckBox = True, 16, arrToken(1))
                NodeRoot.SelectedImageIndex = NodeRoot.ImageIndex
                NodeRoot.Tag = arrToken(2)
                NodeRoot.NodeFont = New Font(ARootNode.TreeView.Font, FontStyle.Regular)
                'Get all the tabs information from config (mdb) file
                Dim arrTabs() As String = Split(ARKSPSupport.clsInfo.GetTabs(ABIsCustom, GObjGlobal, arrToken(0), GStrFilterDBName), ";")
                'For all tabs associated with current report, creating tree node
                For tabIndex = 0 To arrTabs.Length - 1
                    ' GetTabs returns the report's tab names separated by ";", and one child node
                    ' is added under the report for each name.
                    Dim tabNode As TreeNode
                    tabNode = NodeRoot.Nodes.Add(arrTabs(tabIndex))
                    ' Tab nodes reuse the report node's regular font, unlike the root nodes.
                    tabNode.NodeFont = NodeRoot.NodeFont
                Next
            Next
        End If
        Exit Sub
LErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    Private Sub SetNodeSelected(ByVal ATree As TreeView)
        On Error GoTo LErr
        ' A match needs three levels: a root whose text equals GStrReportType, any report under
        ' it, and a tab whose text equals GStrTreeViewNode.
        Dim blnisMatchFound As Boolean = False
        Dim rootNode As TreeNode
        Dim reportNode As TreeNode
        Dim tabNode As TreeNode
        'Traverse the tree to find the GStrtreeviewnode and its parent node
        For Each rootNode In ATree.Nodes
            For Each reportNode In rootNode.Nodes
                For Each tabNode In reportNode.Nodes
                    If tabNode.Text = GStrTreeViewNode And rootNode.Text = GStrReportType Then
                        ATree.SelectedNode = tabNode
                        blnisMatchFound = True
                        ' Exit For leaves only the innermost loop, so the outer loops go on and
                        ' any later match found becomes the selection.
                        Exit For
                    End If
                Next
            Next
        Next
        'Exception condition which wont find the above condition, in such case select the first node
        If blnisMatchFound = False Then
            ' When there is no match, the first tab of the first report under the first root is
            ' selected, which needs that root to have a report that has a tab.
            ATree.Nodes(0).Expand()
            ATree.SelectedNode = ATree.Nodes(0).FirstNode.FirstNode
        End If
        Exit Sub
LErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    'Insert values to scopelevel table
    Private Sub InsertScopeValues(ByVal AObjCn As Object)
        ' Each row holds a scope key, a report name and a panel number; the VIRTUALSERVER, SITE
        ' and LIST groups mostly use panels 1, 2 and 3.
        On Error GoTo LErr

        'define Virtual Server level
        AObjCn.Execute("Insert into tblScopeLevel Values('VIRTUALSERVER','Site Collection Summary',1)")
        AObjCn.Execute("Insert into tblScopeLevel Values('VIRTUALSERVER','Disk Quota Limits and Usage',1)")
        AObjCn.Execute("Insert into tblScopeLevel Values('VIRTUALSERVER','Page Visits',1)")

        'define Site level
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Summary',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Settings',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Hits Summary',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Page Hits',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Visitors',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Users',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Groups',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Cross-site Groups',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Alerts',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Site Templates',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Web Pages',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('SITE','Web Parts',2)")

        'define List level
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','List Summary',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','List General Settings',3)")

        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Columns',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Views',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','List Users',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','List Templates',2)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Top List Items',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Top List Size',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Date Last Modified',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Newly Added Items',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Last Modified Items',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','List Visits',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','File Types',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','All Folder Items',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Version History',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Stale Lists',3)")
        AObjCn.Execute("Insert into tblScopeLevel Values('LIST','Unused Lists',3)")
        Exit Sub
LErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    'clear the tabs of the specified object and add the given tab to it
    Public Function LoadTabs(ByVal AFrm As Object, ByVal AStrTabName As String) As TabPage
        ' AFrm is late bound and must expose PortalTab as a TabControl; the form's tab list is
        ' replaced, not appended to.
        Dim ANewTab As TabPage
        On Error GoTo LineError
        ' ClearStatus runs before the tab control is cleared.
        ClearStatus()

        AFrm.PortalTab.TabPages.Clear()
        ' Strips the display suffixes, so "List Users (Site only)" becomes the tab title "List
        ' Users". GetQuery adds these suffixes back when it looks up fields.
        ANewTab = New TabPage(VB.Replace(VB.Replace(AStrTabName, " (Site only)", ""), " (Library only)", ""))
        AFrm.PortalTab.TabPages.Add(ANewTab)
        ' The tab control is hidden, so showing the window gives it no window handle, and without
        ' one the selection of the report tab in frmMain.GetAndShowReport raises no
        ' SelectedIndexChanged; it gets one here.
        Dim LHandle As IntPtr = AFrm.PortalTab.Handle
        ' No tab is left selected once the handle exists, with the single new tab in place.
        AFrm.PortalTab.SelectedTab = Nothing
        AFrm.Refresh()
        GC.Collect()

        ' Returns the new tab, so the caller can fill the tab it just created.
        Return ANewTab

LineError:
        ' The form's name is logged as well, and Resume Next continues after the failing
        ' statement.
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AFrm.Name)
        Resume Next
        Return ANewTab
    End Function
    'this function will provide the query for filter or cleanup
    Public Function GetQuery(ByVal AFrm As Object) As String
        ' Two paths depend on AFrm.blncanfilter. Without filtering, only the listed custom-report
        ' forms and tabs get columns, and all other cases pass empty strings to MakeQuery.
        Dim StrCols As String
        Dim StrRows As String

        On Error GoTo LineError

        Dim IntCnt As Integer
        Dim strarrFields() As String
        StrCols = ""
        StrRows = ""

        If Not AFrm.blncanfilter Then

            If AFrm.MBIsCustom Then

                If AFrm.name = "frmlistdetails" Then
                    If AFrm.PortalTab.SelectedTab.Text = "Views" Or AFrm.PortalTab.SelectedTab.Text = "Columns" Then
                        Dim strFields As String
                        strFields = clsInfo.GetFields(GObjGlobal, AFrm.MStrRepName, AFrm.MBIsCustom, AFrm.PortalTab.SelectedTab.Text, GStrFilterDBName)
                        strarrFields = Split(strFields, "|")
                        ' GetFields returns field names separated by "|". "Title|Created" becomes
                        ' "[Title], [Created], ", and the Mid call drops the last two characters
                        ' to give "[Title], [Created]".
                        For IntCnt = 0 To strarrFields.Length - 1
                            StrCols = StrCols & "[" & strarrFields(IntCnt) & "], "
                        Next
                        StrCols = Mid(StrCols, 1, Len(StrCols) - 2) 'Remove last comma
                        ' GStrRows is used once: it is copied into StrRows, then cleared so that a
                        ' later call does not pick it up again.
                        If Not GStrRows = "" Then
                            StrRows = GStrRows
                        End If
                        GStrRows = ""
                    End If
                ElseIf AFrm.portaltab.selectedtab.text = "Virtual Server User Rights" And AFrm.name = "frmVirtualServerSummaryReport" Then
                    Dim strFields As String
                    strFields = clsInfo.GetFields(GObjGlobal, AFrm.MStrRepName, AFrm.MBIsCustom, AFrm.PortalTab.SelectedTab.Text, GStrFilterDBName)
                    strarrFields = Split(strFields, "|")
                    For IntCnt = 0 To strarrFields.Length - 1
                        StrCols = StrCols & "[" & strarrFields(IntCnt) & "], "
                    Next
                    StrCols = Mid(StrCols, 1, Len(StrCols) - 2) 'Remove last comma
                    If Not GStrRows = "" Then
                        StrRows = GStrRows
                    End If
                    GStrRows = ""
                End If
            End If
        Else
            Dim filterConnection As Object
            Dim objrs As Object
            ' Looks for a saved filter keyed on report name plus "." plus tab text, the form's
            ' Path and the group-by text; for example, report "Site Summary" with tab "Alerts"
            ' gives ReportName "Site Summary.Alerts".
            filterConnection = GObjGlobal.OpenConnection(GStrFilterDBName)

            If Not (filterConnection Is Nothing) Then
                objrs = GObjGlobal.OpenQuery("SELECT FieldColumns, FieldRows from tblFilter where ReportName=" & GObjGlobal.Quotes(AFrm.MStrRepName & "." & AFrm.PortalTab.SelectedTab.Text) & " And [Path]=" & GObjGlobal.Quotes(AFrm.Path) & " And [GroupBy]=" & GObjGlobal.Quotes(Objfrm.MStrGrpText), filterConnection)

                ' The form is marked as filtered exactly when a saved row exists; the rest of this
                ' branch depends on the same test.
                AFrm.blnFiltered = Not (objrs.Eof)

                ' With no saved row, custom reports fall back to their default fields, and
                ' standard reports leave StrCols empty.
                If objrs.Eof Then
                    If AFrm.MBIsCustom Then
                        Dim strSelectedTab As Object
                        Dim strTabNameint As String
                        strSelectedTab = AFrm.PortalTab.SelectedTab.Text
                        ' Maps the displayed tab text back to the stored tab name that LoadTabs
                        ' shortened; for example, "File Types" is looked up as "File Types
                        ' (Library only)".
                        If strSelectedTab = "List Users" Then
                            strTabNameint = "List Users (Site only)"
                        ElseIf strSelectedTab = "Version History" OrElse strSelectedTab = "File Types" OrElse strSelectedTab = "All Folder Items" Then
                            strTabNameint = AFrm.PortalTab.SelectedTab.Text & " (Library only)"
                        Else
                            strTabNameint = AFrm.PortalTab.SelectedTab.Text
                        End If
                        Dim strFields As String
                        strFields = clsInfo.GetFields(GObjGlobal, AFrm.MStrRepName, AFrm.MBIsCustom, strTabNameint, GStrFilterDBName)
                        strarrFields = Split(strFields, "|")
                        For IntCnt = 0 To strarrFields.Length - 1
                            StrCols = StrCols & "[" & strarrFields(IntCnt) & "], "
                        Next
                        StrCols = Mid(StrCols, 1, Len(StrCols) - 2) 'Remove last comma
                        ' For the User Profile tab, only columns that exist in
                        ' tblPortal_UsersProfile in the main database are kept, in field-list
                        ' order. Names are compared trimmed, in lower case and bracketed.
                        If AFrm.portaltab.selectedtab.text = "User Profile" Then
                            Dim STRPROFCOLS() As String 'Adding Brackets as in xml display brackets are not there
                            Dim l1 As Integer
                            Dim StrCols1 As String
                            ' Splitting on "," leaves a leading space on every item after the
                            ' first, so Trim is applied before StartsWith and before each
                            ' comparison.
                            STRPROFCOLS = Split(StrCols, ",")
                            For l1 = 0 To STRPROFCOLS.Length - 1
                                If Not (Trim(STRPROFCOLS(l1)).StartsWith("[")) Then
                                    STRPROFCOLS(l1) = "[" & STRPROFCOLS(l1) & "]"
                                End If
                            Next

                            Dim objcn1 As Object
                            Dim objrs1 As Object
                            Dim idx As Integer
                            Dim strColname As String
                            objcn1 = GObjGlobal.OpenConnection(GStrDBName)
                            If Not (objcn1 Is Nothing) Then
                                objrs1 = GObjGlobal.OpenQuery("Select * from tblPortal_UsersProfile", objcn1)
                                For l1 = 0 To STRPROFCOLS.Length - 1
                                    For idx = 0 To CInt(objrs1.Fields.Count - 1)
                                        strColname = "[" & objrs1.Fields(idx).Name & "]"
                                        If (VB.Trim(LCase(strColname)) = VB.Trim(LCase(STRPROFCOLS(l1)))) Then
                                            StrCols1 = StrCols1 & IIf(Not StrCols1 = "", ", " & STRPROFCOLS(l1), STRPROFCOLS(l1))
                                            Exit For
                                        End If
                                    Next
                                Next

                                objrs1.close()
                                objrs1 = Nothing
                                objcn1.close()
                                objcn1 = Nothing
                                ' StrCols is replaced by the filtered list only when the main
                                ' database connection opened.
                                StrCols = ""
                                StrCols = StrCols1
                            End If
                        End If

                        If Not GStrRows = "" Then
                            StrRows = GStrRows
                        End If
                        GStrRows = ""
                    End If
                Else
                    If Not AFrm.portaltab.selectedtab Is Nothing Then

                        If AFrm.portaltab.selectedtab.text = "User Profile" Then
                            'fetching columns other than inside scope settings
                            If Not objrs.Fields("FieldColumns").value = "" Then
                                strarrFields = Split(objrs.fields("FieldColumns").value, ",")
                            Else
                                strarrFields = Split(clsInfo.GetFields(GObjGlobal, AFrm.MStrRepName, AFrm.MBIsCustom, AFrm.PortalTab.SelectedTab.Text, GStrFilterDBName), "|")
                            End If

                            'Adding Brackets as in xml display brackets are not there
                            Dim l1 As Integer

                            For l1 = 0 To strarrFields.Length - 1
                                If Not (Trim(strarrFields(l1)).StartsWith("[")) Then
                                    strarrFields(l1) = "[" & strarrFields(l1) & "]"
                                End If
                            Next

                            Dim objcn1 As Object
                            Dim objrs1 As Object
                            Dim idx As Integer
                            Dim strColname As String
                            objcn1 = GObjGlobal.OpenConnection(GStrDBName)
                            If Not (objcn1 Is Nothing) Then
                                objrs1 = GObjGlobal.OpenQuery("Select * from tblPortal_UsersProfile", objcn1)
                                For l1 = 0 To strarrFields.Length - 1
                                    For idx = 0 To CInt(objrs1.Fields.Count - 1)
                                        strColname = "[" & objrs1.Fields(idx).Name & "]"
                                        If (VB.Trim(LCase(strColname)) = VB.Trim(LCase(strarrFields(l1)))) Then
                                            ' A column already in StrCols is skipped, so each
                                            ' column is added once.
                                            If (InStr(VB.Trim(LCase(StrCols)), VB.Trim(LCase(strarrFields(l1))))) Then
                                                Exit For
                                            End If
                                            StrCols = StrCols & IIf(Not StrCols = "", ", " & strarrFields(l1), strarrFields(l1))
                                            Exit For
                                        End If
                                    Next
                                Next

                                objrs1.close()
                                objrs1 = Nothing
                                objcn1.close()
                                objcn1 = Nothing
                            End If

                            ' With a saved row, the rows come from the saved filter rather than
                            ' from GStrRows.
                            StrRows = objrs.fields("FieldRows").Value

                        ElseIf Not AFrm.MBIsCustom And Not AFrm.portaltab.selectedtab.text = "User Profile" Then


                            ' Standard reports that are not on the User Profile tab use the saved
                            ' columns and rows unchanged.
                            StrCols = objrs.Fields("FieldColumns").Value
                            StrRows = objrs.Fields("FieldRows").Value


                        ElseIf Not AFrm.portaltab.selectedtab.text = "User Profile" Then

                            ' Custom reports put the saved columns before the defaults: saved
                            ' "[A]" with defaults "B|C" gives "[A], [B], [C]".
                            StrRows = objrs.Fields("FieldRows").Value

                            Dim strFields As String
                            strFields = clsInfo.GetFields(GObjGlobal, AFrm.MStrRepName, AFrm.MBIsCustom, AFrm.PortalTab.SelectedTab.Text, GStrFilterDBName)
                            strarrFields = Split(strFields, "|")
                            For IntCnt = 0 To strarrFields.Length - 1
                                StrCols = StrCols & "[" & strarrFields(IntCnt) & "], "
                            Next

                            ' When FieldColumns is empty, this produces a leading ", ", which the
                            ' check before MakeQuery removes.
                            StrCols = objrs.Fields("FieldColumns").value & ", " & Mid(StrCols, 1, Len(StrCols) - 2)
                        End If
                    End If

                    objrs.Close()
                    objrs = Nothing
                End If
                filterConnection.close()
                filterConnection = Nothing
            End If
        End If

        ' Removes one leading comma left by column lists whose saved part was empty.
        If Not StrCols = "" Then
            If StrCols.StartsWith(",") Then
                StrCols = Mid(StrCols, 2) 'Remove starting comma
            End If
        End If
        ' The form's MakeQuery builds the final query text from the columns and rows. Return exits
        ' before the handler, which logs the form name on error.
        Return AFrm.MakeQuery(StrCols, StrRows)
LineError:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AFrm.Name)
        Resume Next
    End Function
End Module
