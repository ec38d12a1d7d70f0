Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Keys = System.Windows.Forms.Keys
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Portal.Library
Imports Microsoft.SharePoint
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Module modFunctions

    ''' <summary>
    ''' ColData holds each column's sort state: 0 string ascending, 1 string descending, 2 numeric
    ''' ascending, 3 numeric descending. Columns left of CurrCol keep their own direction; columns
    ''' right of it take CurrCol's direction but keep their own string or numeric type.
    ''' </summary>
    Public Sub ScheduleSort(ByVal Grd As AxVSFlex7U.AxVSFlexGrid, ByVal CurrCol As Integer)
        On Error GoTo CatchErr
1:
        Dim I As Integer


        With Grd

2:          For I = 0 To .Cols - 1
3:              .set_Cell(VSFlex7U.CellPropertySettings.flexcpPicture, 0, I, , , Nothing)
                .set_Cell(VSFlex7U.CellPropertySettings.flexcpPictureAlignment, 0, I, , , VSFlex7U.PictureAlignmentSettings.flexPicAlignRightTop)
4:              If I < CurrCol Then
5:                  Select Case .get_ColData(I)
                        Case 0
9:                          .set_ColSort(I, VSFlex7U.SortSettings.flexSortStringNoCaseAscending)
10:
                        Case 1
11:                         .set_ColSort(I, VSFlex7U.SortSettings.flexSortStringNoCaseDescending)
12:
                        Case 2
13:                         .set_ColSort(I, VSFlex7U.SortSettings.flexSortNumericAscending)
14:
                        Case 3
15:                         .set_ColSort(I, VSFlex7U.SortSettings.flexSortNumericDescending)
16:
                    End Select
17:
18:
                ElseIf I > CurrCol Then
19:                 .set_ColSort(I, VSFlex7U.SortSettings.flexSortNone)
20:                 Select Case .get_ColData(CurrCol)
                        Case 0, 2
21:                         .set_ColSort(I, IIf(.get_ColData(I) = 0 Or .get_ColData(I) = 1, VSFlex7U.SortSettings.flexSortStringNoCaseAscending, VSFlex7U.SortSettings.flexSortNumericAscending))
22:
                        Case 1, 3
23:                         .set_ColSort(I, IIf(.get_ColData(I) = 0 Or .get_ColData(I) = 1, VSFlex7U.SortSettings.flexSortStringNoCaseDescending, VSFlex7U.SortSettings.flexSortNumericDescending))
24:
                    End Select
25:                 Select Case .get_ColData(I)
                        Case 0, 1
26:                         .set_ColData(I, IIf(.get_ColData(CurrCol) = 0 Or .get_ColData(CurrCol) = 2, 0, 1))
27:
                        Case 2, 3
28:                         .set_ColData(I, IIf(.get_ColData(CurrCol) = 0 Or .get_ColData(CurrCol) = 2, 2, 3))
                    End Select
                End If
            Next

29:         I = .get_ColData(CurrCol)
30:         If I = 2 Then
                I = 0
            End If
31:         If I = 3 Then
                I = 1
            End If
32:         .set_Cell(VSFlex7U.CellPropertySettings.flexcpPicture, 0, CurrCol, , , ImageToIPicture(IIf(I = 1, MDIform.ImgAsc.Image, MDIform.ImgDesc.Image)))

33:         .Col = .Cols - 1

34:         If .get_MergeCol(0) Then
35:             .ColSel = 0
36:
            Else
37:             .ColSel = CurrCol
            End If

38:         .Sort = VSFlex7U.SortSettings.flexSortUseColSort
        End With
        Exit Sub
CatchErr:
        GObjGlobal.Log_Error(Name, "DoSort", Err.Erl, Err.Number, Err.Description, "")
        ' Resume Next logs the failing step and carries on, so the sort still runs after a failed
        ' step.
        Resume Next
    End Sub
    ''' <summary>
    ''' Flips a column between the paired codes 0/1 and 2/3 used by ScheduleSort. Any other code
    ''' returns False and changes nothing.
    ''' </summary>
    Public Function ChangeScheduleSortOrder(ByVal Grd As AxVSFlex7U.AxVSFlexGrid, ByVal AICol As Integer) As Boolean
        On Error GoTo CatchErr
1:
3:      With Grd
            Select Case .get_ColData(AICol)
                Case 0
5:                  .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortStringNoCaseDescending)
6:                  .set_ColData(AICol, 1)
7:
                Case 1
8:                  .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortStringNoCaseAscending)
9:                  .set_ColData(AICol, 0)
10:
                Case 2
11:                 .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortNumericDescending)
12:                 .set_ColData(AICol, 3)
13:
                Case 3
14:                 .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortNumericAscending)
15:                 .set_ColData(AICol, 2)
16:
                Case Else
17:                 Return False
            End Select
        End With
        Return True

        Exit Function
CatchErr:
        GObjGlobal.Log_Error(Name, "ChangeSortOrder", Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function

    ''' <summary>
    ''' This uses its own codes, not ScheduleSort's: pairs 1/2 string, 3/4 numeric, 5/6 generic,
    ''' each toggled to its partner. Code 0 returns False and leaves the column unchanged.
    ''' </summary>
    Public Function ChangeSortOrder(ByVal Grd As AxVSFlex7U.AxVSFlexGrid, ByVal AICol As Integer) As Boolean
        On Error GoTo CatchErr
1:
2:      Dim STRASC() As String = {"asc", "desc"}
        Dim I As Integer
3:      With Grd
4:          Select Case .get_ColData(AICol)
                Case 1
5:                  .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortStringNoCaseDescending)
6:                  .set_ColData(AICol, 2)
7:
                Case 2
8:                  .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortStringNoCaseAscending)
9:                  .set_ColData(AICol, 1)
10:
                Case 3
11:                 .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortNumericDescending)
12:                 .set_ColData(AICol, 4)
13:
                Case 4
14:                 .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortNumericAscending)
15:                 .set_ColData(AICol, 3)
                Case 5
                    .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortGenericAscending)
                    .set_ColData(AICol, 6)
                Case 6
                    .set_ColSort(AICol, VSFlex7U.SortSettings.flexSortGenericDescending)
                    .set_ColData(AICol, 5)
16:

                Case Else
17:                 Return False

            End Select
        End With
        Return True

        Exit Function
CatchErr:
        GObjGlobal.Log_Error(Name, "ChangeSortOrder", Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function
    ''' <summary>
    ''' Rows = 1 keeps only the header row, and Cols = 0 empties the grid. Grd is late bound, which
    ''' relies on Option Strict Off.
    ''' </summary>
    Public Sub InitGrid(ByVal Grd As Object, Optional ByVal AObjParent As Object = Nothing)
        On Error GoTo CatchErr
        Dim I As Integer, J As Integer
        If Not AObjParent Is Nothing Then
            Grd.Parent = AObjParent
        End If

        Grd.set_RowHeight(0, 50)
        Grd.Rows = 1
        Grd.Cols = 0

        Grd.Refresh()
        Grd.Clear()
        Grd.BringToFront()

        Exit Sub
CatchErr:
        GObjGlobal.Log_Error(Name, "InitGrid", Err.Erl, Err.Number, Err.Description, Grd.Name & ", " & AObjParent.Text)
    End Sub
#Region "Filling the Grid with Data"
    Public Sub FillGrid(ByVal AGrd As AxVSFlex7U.AxVSFlexGrid, ByVal AStrQuery As String)
        On Error GoTo CatchErr

        Dim rsColumns As Object
        Dim I As Integer, J As Integer
        Dim MyConnection As Object

        ' An empty query leaves the grid and the window lock untouched.
        If AStrQuery = "" Then
            Exit Sub
        End If

1:      LockWindowUpdate(Objfrm.Handle.ToInt64)

2:      MyConnection = GObjGlobal.OpenConnection(GStrDBName)

3:      rsColumns = GObjGlobal.OpenQuery(AStrQuery, MyConnection)
        With AGrd
4:          .Cols = rsColumns.Fields.Count
5:          .Rows = 1
        End With

        ' rsColumns only supplies the column count; the rows come from a second Execute of the same
        ' query on this connection.
9:      AGrd.DataSource = MyConnection.Execute(AStrQuery)


        ' Only the header row remains when the query returned nothing. A single "No record found"
        ' row is then merged across all columns, and BuildQuery checks for that exact text.
        If AGrd.Rows = 1 Then
            AGrd.AddItem("")

            For J = 0 To AGrd.Cols - 1
                AGrd.set_TextMatrix(1, J, "No record found")
            Next
            AGrd.MergeCells = VSFlex7U.MergeSettings.flexMergeRestrictAll

            AGrd.set_MergeRow(1, True)

        Else

            AGrd.set_MergeRow(1, False)
            AGrd.MergeCells = VSFlex7U.MergeSettings.flexMergeRestrictRows

            AGrd.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
            AGrd.AutoSize(0, AGrd.Cols - 1)
            If AGrd Is Objfrm.vsFlexgrd Then

                ' The resize handler is called directly so the main grid's layout is reapplied
                ' after autosizing. Other grids skip it.
                Objfrm.vsFlexgrd_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
            End If

10:         InitSort(AGrd, Objfrm.PortalTab.SelectedTab.Text)

11:         ShowPanel(Objfrm.BlnCanFilter, Objfrm.blnFiltered)
        End If

12:     rsColumns.Close()
13:     MyConnection.Close()
14:     rsColumns = Nothing
15:     MyConnection = Nothing

16:     Application.DoEvents()
17:     LockWindowUpdate(0)
18:     ClearStatus()
        GC.Collect()
        Exit Sub
CatchErr:
        GObjGlobal.Log_Error(Name, "FillGrid", Err.Erl, Err.Number, Err.Description, AStrQuery)
        Resume Next
    End Sub

#End Region


    ''' <summary>
    ''' Each "&lt;" up to the next "&gt;" is removed everywhere it occurs, e.g.
    ''' "a&lt;b&gt;c&lt;/b&gt;" gives "ac". Entities are decoded after stripping, so
    ''' "&amp;lt;b&amp;gt;" survives as the text "&lt;b&gt;". "&amp;amp;" is decoded last, so
    ''' "&amp;amp;lt;" ends as "&amp;lt;", not "&lt;".
    ''' </summary>
    Public Function TrimHtml(ByVal AStrString As String) As String
        Dim first As Integer, last As Integer

        On Error GoTo CatchErr
        Dim StrVal As String

        ' Paragraph and break tags become line breaks before every other tag is stripped. Replace
        ' is case-sensitive, so "<BR>" is stripped rather than turned into a break.
        StrVal = AStrString
1:      StrVal = StrVal.Replace("<P>", vbCrLf)
2:      StrVal = StrVal.Replace("</P>", vbCrLf)
3:      StrVal = StrVal.Replace("<p>", vbCrLf)
4:      StrVal = StrVal.Replace("</p>", vbCrLf)
5:      StrVal = StrVal.Replace("<Br>", vbCrLf)
6:      StrVal = StrVal.Replace("<Br/>", vbCrLf)
7:      StrVal = StrVal.Replace("<br>", vbCrLf)

8:      first = InStr(StrVal, "<")
9:      While first > 0
10:         last = InStr(first, StrVal, ">")
            If last = 0 Then Exit While

11:         StrVal = Replace(StrVal, Mid(StrVal, first, last - first + 1), "")
12:         first = InStr(StrVal, "<")
        End While

13:     Return StrVal.Replace("&nbsp;", " ").Replace("&gt;", ">").Replace("&lt;", "<").Replace("&amp;", "&").Replace("&quot;", """")


CatchErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    ''' <summary>
    ''' dbRows includes the header row, so "&gt; 1" means at least one data row. With NoForms the
    ''' count leaves out one child window. With no windows left, every row-dependent item is
    ''' switched off.
    ''' </summary>
    Public Sub EnableToolbars(ByVal blnEnable As Boolean, ByVal dbRows As Double, ByVal EnableFilter As Boolean, ByVal ABlnFiltered As Boolean, Optional ByVal NoForms As Boolean = False)
        On Error GoTo CatchErr
        Dim intForms As Integer = 0
        If Not NoForms Then

            intForms = MDIform.MdiChildren.Length
        Else
            intForms = MDIform.MdiChildren.Length - 1
        End If
2:      If intForms = 0 Then
            dbRows = 0
        End If
3:      MDIform.MnuRefresh.Enabled = intForms > 0
4:      MDIform.ToolRefresh.Enabled = intForms > 0
        MDIform.Refresh()

5:      MDIform.toolExport.Enabled = (dbRows > 1 And blnEnable)
        MDIform.toolPublish.Enabled = (dbRows > 1 And blnEnable)

6:      MDIform.MnuExport.Enabled = (dbRows > 1 And blnEnable)
        MDIform.MnuPublish.Enabled = (dbRows > 1 And blnEnable)


        ' The filter stays enabled while a filter is applied even if it left no rows.
        If Not EnableFilter Then
            MDIform.toolCustomize.Enabled = False
            MDIform.mnuFilter.Enabled = False
        ElseIf ABlnFiltered Or (dbRows > 1 And blnEnable) Then

            MDIform.toolCustomize.Enabled = True
            MDIform.mnuFilter.Enabled = True
        Else
            MDIform.toolCustomize.Enabled = False
            MDIform.mnuFilter.Enabled = False
        End If


9:      MDIform.toolPP.Enabled = (dbRows > 1 And blnEnable)
10:     MDIform.MnuPreview.Enabled = (dbRows > 1 And blnEnable)
11:     MDIform.toolPrint.Enabled = (dbRows > 1 And blnEnable)
12:     MDIform.MnuPrint.Enabled = (dbRows > 1 And blnEnable)
13:     MDIform.mnuWindows.Enabled = intForms > 0
14:     ShowMenuStates()
        GC.Collect()
        Exit Sub
CatchErr:
        GObjGlobal.Log_Error(Name, "EnableToolbars", Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Under Mono, while a report window is maximized the menu bar shows a copy of the main menu
    ''' taken when that window first showed (Form.ActiveMenu, not public); the items' current
    ''' Enabled and Checked states are copied onto it. Where the menu in view is the main menu
    ''' itself, nothing is done.
    ''' </summary>
    Public Sub ShowMenuStates()
        Dim LObjProp As System.Reflection.PropertyInfo = GetType(Form).GetProperty("ActiveMenu", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        If LObjProp Is Nothing Then Exit Sub
        Dim LObjShown As Menu = LObjProp.GetValue(MDIform, Nothing)
        If LObjShown IsNot Nothing AndAlso LObjShown IsNot MDIform.Menu Then CopyMenuStates(MDIform.Menu, LObjShown)
    End Sub

    ''' <summary>
    ''' For a dialog its caller never disposes, on closing. Under Mono the finalizer of an
    ''' undisposed form runs Form.Dispose on the finalizer thread, where leaving its owner lays the
    ''' owner out with fonts perhaps already finalized, and GDI+ fails, which ends the program. So
    ''' the message boxes the dialog owned let go of it, and the dialog is left out of finalization.
    ''' </summary>
    Public Sub ReleaseOwnedForms(ByVal AObjForm As Form)
        For Each f As Form In AObjForm.OwnedForms
            f.Owner = Nothing
        Next
        GC.SuppressFinalize(AObjForm)
    End Sub

    Private Sub CopyMenuStates(ByVal AObjFrom As Menu, ByVal AObjTo As Menu)
        For Each LObjTo As MenuItem In AObjTo.MenuItems
            For Each LObjFrom As MenuItem In AObjFrom.MenuItems
                If LObjFrom.Text = LObjTo.Text Then
                    LObjTo.Enabled = LObjFrom.Enabled
                    If LObjTo.MenuItems.Count = 0 Then LObjTo.Checked = LObjFrom.Checked
                    CopyMenuStates(LObjFrom, LObjTo)
                    Exit For
                End If
            Next
        Next
    End Sub

    Public Sub ShowPanel(ByVal ABlnCanFilter As Boolean, ByVal AblnFiltered As Boolean)
        ' The filter panel is 65 wide only when filtering is possible and a filter is applied;
        ' otherwise it is hidden with width 0.
        MDIform.Status.Panels.Item(1).Width = CInt(IIf(ABlnCanFilter And AblnFiltered, 65, 0))
    End Sub

    Public Sub SetStatus(ByVal AStrMsg As String)
        MDIform.Status.Panels.Item(2).Text = AStrMsg & "..."
        MDIform.Status.Refresh()
    End Sub

    Public Sub ClearStatus()
        MDIform.Status.Panels.Item(2).Text = ""
        MDIform.Status.Refresh()
        ' This also resets the progress bar to 100.
        MDIform.InitiateProgressBar(100)
    End Sub

    Public Sub BuildQuery()
        Dim blnEnable As Boolean

        ClearStatus()
        Objfrm.blnFiltered = False
        Objfrm.StrQuery = GetQuery(Objfrm)

        FillGrid(Objfrm.VSFlexGrd, Objfrm.StrQuery)
        If Objfrm.vsFlexgrd.Rows > 1 Then
            ' Rows counts the placeholder row too, so the placeholder text is the only way to tell
            ' an empty result. It must match the text written in FillGrid.
            blnEnable = (Objfrm.vsFlexgrd.get_Textmatrix(1, 0) <> "No record found")

        End If
        ' Rows is passed as dbRows, so the placeholder row alone gives 2. blnEnable is what keeps
        ' export and print off in that case.
        Call EnableToolbars(blnEnable, Objfrm.vsFlexgrd.Rows, Objfrm.blnCanFilter, Objfrm.blnFiltered)
    End Sub

    ''' <summary>
    ''' Hides the filter panel for the duration of the activity. EndActivity shows it again from the
    ''' form's flags.
    ''' </summary>
    Public Sub BeginActivity()
        Objfrm.Cursor.Current = Cursors.WaitCursor
        ShowPanel(False, False)

        MDIform.toolCustomize.Enabled = Objfrm.blnCanFilter
        MDIform.mnuFilter.Enabled = Objfrm.blnCanFilter
        MDIform.Status.Panels.Item(1).Width = 0
    End Sub

    Public Sub EndActivity()
        Call ShowPanel(Objfrm.BlnCanFilter, Objfrm.blnFiltered)
        Objfrm.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' "[A], [B], [a]" gives "[A], [B]": each column once, first place kept, case ignored.
    ''' </summary>
    Public Function DistinctColumns(ByVal AStrCols As String) As String
        Dim StrResult As String = ""
        For Each StrCol As String In Split(AStrCols, ",")
            StrCol = Trim(StrCol)
            If StrCol <> "" AndAlso InStr(LCase(", " & StrResult & ","), LCase(", " & StrCol & ",")) = 0 Then
                StrResult = IIf(StrResult = "", StrCol, StrResult & ", " & StrCol)
            End If
        Next
        Return StrResult
    End Function

    ''' <summary>
    ''' Adds one row to tblErrorReport for the report window AObjForm (its report, selected tab,
    ''' Path as RefURL and MIType as Type) unless a row for the same report, tab and URL is there
    ''' already; with ABlnByRefURL only a row with the same RefURL counts.
    ''' </summary>
    Public Sub StoreReportError(ByVal AObjForm As Object, ByVal AStrName As String, ByVal AStrUrl As String, ByVal AStrSolution As String, ByVal ABlnByRefURL As Boolean)
        On Error GoTo Err_
        Dim StrTab As String = AObjForm.PortalTab.SelectedTab.Text
        Dim ObjConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        If ObjConn Is Nothing Then Exit Sub
        Dim ObjRec = GObjGlobal.OpenQuery("Select * from tblErrorReport", ObjConn)
        If ObjRec IsNot Nothing AndAlso ObjRec.State = 1 Then
            Dim BlnExists As Boolean = False
            While Not ObjRec.Eof And Not BlnExists
                BlnExists = ObjRec.Fields("ReportCategory").value = AObjForm.MStrRepName And ObjRec.Fields("ReportName").value = StrTab And ObjRec.Fields("URL").value = AStrUrl _
                    And (Not ABlnByRefURL OrElse ObjRec.Fields("RefURL").value = AObjForm.Path)
                ObjRec.MoveNext()
            End While
            If Not BlnExists Then
                ObjRec.AddNew()
                ObjRec.Fields("ReportCategory").value = AObjForm.MStrRepName
                ObjRec.Fields("ReportName").value = StrTab
                ObjRec.Fields("Name").value = AStrName
                ObjRec.Fields("URL").value = AStrUrl
                ObjRec.Fields("Solution").value = AStrSolution
                ObjRec.Fields("RefURL").value = AObjForm.Path
                ObjRec.Fields("Type").value = AObjForm.MIType
                ObjRec.Update()
            End If
            ObjRec.Close()
        End If
        ObjConn.Close()
        Exit Sub
Err_:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrUrl)
    End Sub
End Module
