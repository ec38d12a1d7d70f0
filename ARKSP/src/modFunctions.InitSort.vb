' InitSort prepares a flex grid for display, one column at a time, using the lowercased caption in
' row 0. First it sets each column's alignment, sort-picture position, ColData tag and sort order.
' Then it decides whether equal neighbouring cells in that column merge, based on the name of the
' form held in Objfrm, the tab name passed in, and often that form's group-by combo text. Finally
' it calls DoSort on column 0, except for one single sign-on settings tab. Row 0 must already hold
' the captions, and Objfrm must already refer to the calling form.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunctions
	
	Public Sub InitSort(ByVal Grd As AxVSFlex7U.AxVSFlexGrid, ByVal AStr_TabName As String)
		
		Dim K As Integer
        ' Unlike VB6, VB.NET gives both StrTemp and Sorttext the String type here.
        Dim StrTemp, Sorttext As String
		
		
        With Grd
            ' Fixed columns are included. If Cols is 0 the loop is skipped, but DoSort is still
            ' reached below.
            For K = 0 To Grd.Cols - 1

                .FixedAlignment(K) = 0
                .ColAlignment(K) = 0
                ' This sets the sort-indicator picture in the header cell to the right top of that
                ' cell.
                .Cell(VSFlex7U.CellPropertySettings.flexcpPictureAlignment, 0, K) = VSFlex7U.PictureAlignmentSettings.flexPicAlignRightTop
                ' The captions are lowercased so every Case list below must be written in
                ' lowercase to match. A caption such as "Disk Used (in MB)" becomes "disk used (in
                ' mb)".
                Sorttext = LCase(Grd.TextMatrix(0, K))
                Select Case Sorttext
                    ' These captions hold counts, sizes and hits, so they get a generic sort,
                    ' which orders numeric text by value. With this sort "100" follows "9"; a
                    ' string sort would put "100" first.
                    Case "number of users", "sub webs", "site groups", "alerts", _
                    "maximum alerts", "port number", "security validation time-out (mins)", _
                    "current number of sites", "site level warning", "maximum number of sites", _
                    "limit response size (kb)", "datasource time-out (secs)", "disk used (in mb)", _
                    "disk quota (in mb)", "disk warning (in mb)", "quota (in mb)", "web size (in mb)", _
                    "number of lists", "number of alerts", "number of users", "number of site groups", _
                    "number of folders", "number of items", "list size (in mb)", "list size (mb)", _
                    "% space used in site quota", "number of columns", "size (in mb)", "version", _
                    "not used (in days)", "count", "maximum number of Sites", "size (in kb)", _
                    "total hits", "recent day hits", "recent month hits", "page hits", "latest version", "number of versions", "version id", "item hits"
                        .ColData(K) = 3
                        .ColSort(K) = VSFlex7U.SortSettings.flexSortGenericAscending

                    ' Text columns get a case-insensitive ascending sort, so "alice" and "Alice"
                    ' order together.
                    Case "display name", "e-mail", "description", "members"
                        .ColData(K) = 1
                        .ColSort(K) = VSFlex7U.SortSettings.flexSortStringNoCaseAscending

                    ' Marking these columns as dates lets the generic sort order them
                    ' chronologically instead of by their displayed text.
                    Case "last modified date", "last deleted date", "last compilation", "last rule update", "recent day", "created on", "created date", "last modified", "modified on", "modified date", "deleted date", "visited date"
                        .ColDataType(K) = VSFlex7U.DataTypeSettings.flexDTDate
                        .ColData(K) = 5
                        .ColSort(K) = VSFlex7U.SortSettings.flexSortGenericAscending
                    ' Any caption not listed above falls back to the same ColData tag and
                    ' case-insensitive sort as the text columns.
                    Case Else
                        .ColData(K) = 1
                        .ColSort(K) = VSFlex7U.SortSettings.flexSortStringNoCaseAscending

                End Select
                ' Merge rules depend on the form. Names are compared exactly, so the lowercase
                ' form names below must match the form's Name character for character. Forms with
                ' no matching Case leave MergeCol as it was.
                Select Case Objfrm.name()
                    Case "frmSso"
                        ' On the single sign-on form, no column merges.
                        Grd.MergeCol(K) = False

                    Case "frmPortalSummaryReport"
                        Sorttext = LCase(Grd.TextMatrix(0, K))
                        Select Case Sorttext
                            Case "portal name", "portal url"
                                If AStr_TabName = "Portal Users" Then
                                    ' On the Portal Users tab the portal columns merge unless the
                                    ' grid is grouped by login name. On every other tab they
                                    ' always merge. IIf returns an Object, which Option Strict Off
                                    ' converts to Boolean.
                                    Grd.MergeCol(K) = IIf(Objfrm.cmbgrpby.Text = "Login Name", False, True)
                                Else
                                    Grd.MergeCol(K) = True
                                End If
                            Case "login name"
                                ' This mirrors the rule at 56. On Portal Users, grouping by login
                                ' name merges this column and unmerges the portal columns.
                                Grd.MergeCol(K) = Objfrm.cmbgrpby.Text = "Login Name"
                            Case Else
                                Grd.MergeCol(K) = False
                        End Select
                    ' In this branch, tabs that fall into an empty Case Else, and captions not
                    ' listed, keep their existing MergeCol value rather than being reset to False.
                    Case "frmVirtualServerSummaryReport"
                        Sorttext = LCase(Grd.TextMatrix(0, K))
                        Select Case Sorttext
                            Case "virtual server"
                                Select Case AStr_TabName
                                    Case "Site Collection Summary", "Disk Quota Limits and Usage", "Page Visits"
                                        Grd.MergeCol(K) = True
                                    Case Else
                                End Select
                            Case "state"
                                Select Case AStr_TabName
                                    Case "Site Collection Summary", "Disk Quota Limits and Usage", "Page Visits"
                                        Grd.MergeCol(K) = True
                                    Case Else
                                End Select
                            ' These columns merge only on the Page Visits tab.
                            Case "site url", "page url", "page hits", "user", "client ip address"
                                Select Case AStr_TabName
                                    Case "Page Visits"
                                        Grd.MergeCol(K) = True
                                    Case Else
                                End Select
                            Case "visited date"
                                Select Case AStr_TabName
                                    Case "Page Visits"
                                        ' On Page Visits grouped by "Visited Date" this column
                                        ' merges. Any other grouping sets it to False.
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Visited Date")
                                    Case Else

                                End Select
                        End Select
                    Case "frmsitesareasummary"
                        Sorttext = LCase(Grd.TextMatrix(0, K))
                        Select Case Sorttext
                            ' Alert URL columns merge on every tab of this form.
                            Case "alert url"
                                Grd.MergeCol(K) = True

                            Case "web page title", "web page url"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Web Pages"
                                        ' On the Web Pages tab, title and URL columns merge when
                                        ' grouping by either "Web URL" or "Web Page Title". Other
                                        ' tabs unmerge them.
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Web URL") Or (Objfrm.CmbGrpBy.Text = "Web Page Title")
                                    Case Else
                                        Grd.MergeCol(K) = False
                                End Select
                            Case "web title", "web url", "path"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Site Groups"
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Web URL")
                                    ' On these tabs the web columns always merge, whatever the
                                    ' group-by choice.
                                    Case "Site Users", "Site Templates", "Alerts", "Page Hits", "Web Pages", "Web Parts", "Cross-site Groups", "Site Hits Summary"
                                        Grd.MergeCol(K) = True
                                    Case "Site Visitors"
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Web URL")
                                    Case Else
                                        Grd.MergeCol(K) = False
                                End Select
                            ' Only the Site Users tab changes these columns. On other tabs they
                            ' keep their earlier MergeCol value.
                            Case "display name", "e-mail"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Site Users"
                                        Grd.MergeCol(K) = (Objfrm.cmbgrpby.Text = "User Name")
                                End Select
                            Case "user name"
                                Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "User Name")
                            Case "user"
                                Grd.MergeCol(K) = True

                            Case "site group", "site group description", "rights", "members"
                                Grd.MergeCol(K) = True

                            ' A web part title merges only on Web Pages grouped by "Web Part
                            ' Title". Other tabs leave it unchanged.
                            Case "web part title"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Web Pages"
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Web Part Title")
                                End Select
                            ' Unlisted captions on this form are explicitly unmerged.
                            Case Else
                                Grd.MergeCol(K) = False
                        End Select

                    Case "frmlistdetails"
                        Sorttext = LCase(Grd.TextMatrix(0, K))
                        Select Case Sorttext
                            Case "web url", "web title"
                                ' Web columns merge when the group-by is any one of the four
                                ' listed values, regardless of the tab.
                                Grd.MergeCol(K) = ((Objfrm.CmbGrpBy.Text = "Web URL") Or (Objfrm.CmbGrpBy.Text = "Item URL") Or (Objfrm.CmbGrpBy.Text = "Accessed Date") Or (Objfrm.CmbGrpBy.Text = "Accessed By"))
                            Case "base template"
                                Grd.MergeCol(K) = True

                            Case "list name"
                                Grd.MergeCol(K) = True

                            ' A "type" column merges only on the two List Users tabs when grouped
                            ' by "Type". Elsewhere it keeps its earlier setting.
                            Case "type"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "List Users", "List Users (Site only)"
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "Type")
                                End Select

                            Case "list template title"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "List Templates"
                                        Grd.MergeCol(K) = (Objfrm.CmbGrpBy.Text = "List Template Title")
                                End Select
                            Case "item url"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    ' Item URLs merge on visit and deleted-item tabs regardless of
                                    ' grouping.
                                    Case "List Visits", "Last Deleted Items", "Last Deleted Items (Library only)"
                                        Grd.MergeCol(K) = True
                                End Select
                            Case "accessed date"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "List Visits"
                                        Grd.MergeCol(K) = True
                                End Select
                            ' On the List Visits tab, each of these visit columns merges
                            ' unconditionally.
                            Case "accessed by", "item hits", "total visit count", "visit count"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "List Visits"
                                        Grd.MergeCol(K) = True
                                End Select
                            ' On the deleted-item tabs, the deleted date merges only when the grid
                            ' is grouped by that date.
                            Case "deleted date"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Last Deleted Items", "Last Deleted Items (Library only)"
                                        Grd.MergeCol(K) = (Objfrm.cmbGrpBy.Text = "Deleted Date")
                                End Select
                            Case "deleted by"
                                StrTemp = AStr_TabName
                                Select Case StrTemp
                                    Case "Last Deleted Items", "Last Deleted Items (Library only)"
                                        Grd.MergeCol(K) = (Objfrm.cmbGrpBy.Text = "Deleted By")
                                End Select
                        End Select
                End Select
            Next
        End With

        ' The form name and tab are joined with a dot and compared as one string, so only that
        ' exact tab of frmSso skips the call. Other frmSso tabs still call DoSort.
        If (Objfrm.Name & "." & AStr_TabName) <> "frmSso.Single Sign-on Server Settings" Then
            ' Column 0 is passed, so the first column's ColSort setting from the loop is the one
            ' in effect for this call.
            DoSort(Grd, 0)
        End If
    End Sub
End Module
