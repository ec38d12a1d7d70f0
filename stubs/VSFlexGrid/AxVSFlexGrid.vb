' Stands in for the VSFlexGrid 7 ActiveX grid as wrapped for Windows Forms (AxVSFlex7U.AxVSFlexGrid).
' ActiveX is not available here, so this is a plain Windows Forms control that keeps the cells and
' draws them itself, with the members the report kit calls: the cell matrix, row and column
' settings, merging, sorting, binding to an ADO recordset, row selection and the grid's events.
' Sizes follow the ActiveX control: ColWidth and RowHeight are in twips.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports VSFlex7U

Namespace AxVSFlex7U

    ' The handlers read neither event's arguments: the row and column of a resize, which the
    ' callers also pass when they call their handlers, are not kept.
    Public Class _IVSFlexGridEvents_AfterUserResizeEvent
        Inherits EventArgs
        ''' <summary>
        ''' The row and column passed here are dropped, so handlers cannot read them. In the wrapper
        ''' the ActiveX import generates, this class stores them as the public fields row and col.
        ''' </summary>
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
        End Sub
    End Class

    ''' <summary>
    ''' This stub class carries no data. The wrapper's mouse-move event object carries button,
    ''' shift, x and y, taken from the ActiveX event.
    ''' </summary>
    Public Class _IVSFlexGridEvents_MouseMoveEvent
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' The grid's data and behaviour, and the get_/set_ method forms of its indexed properties
    ''' (the wrapper offers both; VB cannot declare a property and a method of the accessor's name
    ''' in one class, so the methods live here and the properties in AxVSFlexGrid).
    ''' </summary>
    Public Class AxVSFlexGridBase
        Inherits Control
        Implements ISupportInitialize

        Friend Const TwipsPerPixel As Integer = 15

        Friend Class FlexRow
            Public Cells As New List(Of String)
            Public Props As New Dictionary(Of Integer, Object)
            Public Height As Integer = -1
            Public Data As Object
            Public Selected As Boolean
            Public Merge As Boolean
        End Class

        Friend Class FlexCol
            Public Width As Integer = -1
            Public Hidden As Boolean
            Public Alignment As Integer = 10
            Public FixedAlignment As Integer = -1
            Public DataType As Integer
            Public Data As Object
            Public Sort As SortSettings
            Public Merge As Boolean
        End Class

        Friend MRows As New List(Of FlexRow)
        Friend MCols As New List(Of FlexCol)
        Private MFixedRows As Integer = 1
        Private MRow As Integer = -1
        Private MCol As Integer = -1
        Private MColSel As Integer = -1
        Private MMouseRow As Integer = -1
        Private MMouseCol As Integer = -1
        Private MMergeCells As MergeSettings
        Private MAutoSizeMode As AutoSizeSettings
        Private MWordWrap As Boolean
        Private MSort As SortSettings
        Private MDataSource As Object
        Private MInInit As Boolean
        Private MLayoutDirty As Boolean = True
        Private MTopRow As Integer
        Private MLeftPx As Integer
        Private MResizeCol As Integer = -1
        Private MResizeStartX As Integer
        Private MResizeStartW As Integer
        Private WithEvents VBar As New VScrollBar
        Private WithEvents HBar As New HScrollBar

        Public Event ClickEvent(ByVal sender As Object, ByVal e As EventArgs)
        Public Event DblClick(ByVal sender As Object, ByVal e As EventArgs)
        Public Event RowColChange(ByVal sender As Object, ByVal e As EventArgs)
        Public Event AfterUserResize(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_AfterUserResizeEvent)
        Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_MouseMoveEvent)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer _
                Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.StandardClick Or ControlStyles.StandardDoubleClick, True)
            BackColor = SystemColors.Window
            VBar.Visible = False
            HBar.Visible = False
            VBar.Dock = DockStyle.Right
            HBar.Dock = DockStyle.Bottom
            Controls.Add(VBar)
            Controls.Add(HBar)
            ' A new grid here starts with one row, no columns and no fixed columns. The ActiveX
            ' grid starts with 50 rows and 10 columns, one of each fixed.
            MRows.Add(New FlexRow)
        End Sub

#Region "Designer"
        ' The saved ActiveX state of the designers; nothing in it is read.
        Private MOcxState As AxHost.State
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property OcxState() As AxHost.State
            Get
                Return MOcxState
            End Get
            Set(ByVal value As AxHost.State)
                MOcxState = value
            End Set
        End Property

        Private MContainingControl As ContainerControl
        Public Property ContainingControl() As ContainerControl
            Get
                Return MContainingControl
            End Get
            Set(ByVal value As ContainerControl)
                MContainingControl = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            MInInit = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            MInInit = False
            LayoutChanged()
        End Sub
#End Region

#Region "Shape"
        Public Property Rows() As Integer
            Get
                Return MRows.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                While MRows.Count > value
                    MRows.RemoveAt(MRows.Count - 1)
                End While
                While MRows.Count < value
                    MRows.Add(NewRow())
                End While
                If MFixedRows > value Then MFixedRows = value
                ' The cursor is kept on a row (0 when every row goes), as callers read Row right after refilling.
                MRow = Math.Max(0, Math.Min(MRow, value - 1))
                LayoutChanged()
            End Set
        End Property

        Public Property Cols() As Integer
            Get
                Return MCols.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                While MCols.Count > value
                    MCols.RemoveAt(MCols.Count - 1)
                End While
                While MCols.Count < value
                    MCols.Add(New FlexCol)
                End While
                For Each r As FlexRow In MRows
                    FitCells(r)
                Next
                If MCol >= value Then MCol = value - 1
                If MCol < 0 AndAlso value > 0 Then MCol = 0
                If MColSel >= value Then MColSel = value - 1
                LayoutChanged()
            End Set
        End Property

        Public Property FixedRows() As Integer
            Get
                Return MFixedRows
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value > MRows.Count Then Throw New IndexOutOfRangeException("Invalid FixedRows value")
                MFixedRows = value
                LayoutChanged()
            End Set
        End Property

        Private Function NewRow() As FlexRow
            Dim r As New FlexRow
            FitCells(r)
            Return r
        End Function

        Private Sub FitCells(ByVal r As FlexRow)
            While r.Cells.Count > MCols.Count
                r.Cells.RemoveAt(r.Cells.Count - 1)
            End While
            While r.Cells.Count < MCols.Count
                r.Cells.Add("")
            End While
        End Sub

        Friend Function RowAt(ByVal row As Integer) As FlexRow
            If row < 0 OrElse row >= MRows.Count Then Throw New IndexOutOfRangeException("Invalid Row value")
            Return MRows(row)
        End Function

        Friend Function ColAt(ByVal col As Integer) As FlexCol
            If col < 0 OrElse col >= MCols.Count Then Throw New IndexOutOfRangeException("Invalid Col value")
            Return MCols(col)
        End Function

        ''' <summary>Adds a row; the tab-separated parts of Item fill its cells from the left.</summary>
        Public Sub AddItem(ByVal Item As String, Optional ByVal Index As Object = Nothing)
            Dim r As FlexRow = NewRow()
            Dim parts() As String = Split(CStr(IIf(Item Is Nothing, "", Item)), vbTab)
            For i As Integer = 0 To Math.Min(parts.Length, MCols.Count) - 1
                r.Cells(i) = parts(i)
            Next
            If Index Is Nothing OrElse TypeOf Index Is System.Reflection.Missing Then
                MRows.Add(r)
            Else
                Dim at As Integer = CInt(Index)
                If at < 0 OrElse at > MRows.Count Then Throw New IndexOutOfRangeException("Invalid Row value")
                MRows.Insert(at, r)
            End If
            LayoutChanged()
        End Sub

        Public Sub RemoveItem(ByVal Index As Integer)
            RowAt(Index)
            MRows.RemoveAt(Index)
            If MFixedRows > MRows.Count Then MFixedRows = MRows.Count
            If MRow >= MRows.Count Then MRow = MRows.Count - 1
            LayoutChanged()
        End Sub

        ''' <summary>Empties every cell (text and cell settings); rows and columns stay.</summary>
        Public Sub Clear()
            ' The ActiveX Clear takes optional Where and What arguments that choose the range and
            ' what is cleared. This stub takes no arguments and always clears the text and
            ' settings of every cell.
            For Each r As FlexRow In MRows
                For i As Integer = 0 To r.Cells.Count - 1
                    r.Cells(i) = ""
                Next
                r.Props.Clear()
            Next
            Invalidate()
        End Sub
#End Region

#Region "Current cell and selection"
        Public Property Row() As Integer
            Get
                Return MRow
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= MRows.Count Then Throw New IndexOutOfRangeException("Invalid Row value")
                If value = MRow Then Return
                MRow = value
                SelectOnly(value)
                EnsureVisible(value)
                RaiseEvent RowColChange(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return MCol
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= MCols.Count Then Throw New IndexOutOfRangeException("Invalid Col value")
                MColSel = value
                If value = MCol Then Return
                MCol = value
                Invalidate()
                RaiseEvent RowColChange(Me, EventArgs.Empty)
            End Set
        End Property

        ' Col and ColSel bound the columns Sort uses as keys.
        Public Property ColSel() As Integer
            Get
                Return MColSel
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= MCols.Count Then Throw New IndexOutOfRangeException("Invalid Col value")
                MColSel = value
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property MouseRow() As Integer
            Get
                Return MMouseRow
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property MouseCol() As Integer
            Get
                Return MMouseCol
            End Get
        End Property

        Public Function get_IsSelected(ByVal Row As Integer) As Boolean
            Return RowAt(Row).Selected
        End Function

        Public Sub set_IsSelected(ByVal Row As Integer, ByVal Value As Boolean)
            RowAt(Row).Selected = Value
            Invalidate()
        End Sub

        Private Sub SelectOnly(ByVal row As Integer)
            For i As Integer = 0 To MRows.Count - 1
                MRows(i).Selected = (i = row AndAlso i >= MFixedRows)
            Next
            Invalidate()
        End Sub
#End Region

#Region "Cells"
        Public Function get_TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Dim r As FlexRow = RowAt(Row)
            ColAt(Col)
            Return r.Cells(Col)
        End Function

        Public Sub set_TextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)
            Dim r As FlexRow = RowAt(Row)
            ColAt(Col)
            r.Cells(Col) = If(Value, "")
            Invalidate()
        End Sub

        Public Sub set_Cell(ByVal Setting As CellPropertySettings, ByVal Row1 As Integer, ByVal Col1 As Integer, _
                <System.Runtime.InteropServices.Optional()> ByVal Row2 As Object, <System.Runtime.InteropServices.Optional()> ByVal Col2 As Object, ByVal Value As Object)
            Dim r2 As Integer = Row1, c2 As Integer = Col1
            If Not (Row2 Is Nothing OrElse TypeOf Row2 Is System.Reflection.Missing) Then r2 = CInt(Row2)
            If Not (Col2 Is Nothing OrElse TypeOf Col2 Is System.Reflection.Missing) Then c2 = CInt(Col2)
            For r As Integer = Math.Min(Row1, r2) To Math.Max(Row1, r2)
                Dim fr As FlexRow = RowAt(r)
                For c As Integer = Math.Min(Col1, c2) To Math.Max(Col1, c2)
                    ColAt(c)
                    ' Every setting is only stored per cell here and read back through CellProp.
                    ' Only underline, picture, picture alignment and fore colour change the
                    ' drawing. flexcpText, for one, leaves the cell text untouched and is read
                    ' back only as the stored value. In the ActiveX grid it reads and writes the
                    ' cell text.
                    Dim key As Integer = c * 64 + CInt(Setting)
                    If Value Is Nothing Then
                        fr.Props.Remove(key)
                    Else
                        fr.Props(key) = Value
                    End If
                Next
            Next
            Invalidate()
        End Sub

        Friend Function CellProp(ByVal Setting As CellPropertySettings, ByVal Row As Integer, ByVal Col As Integer) As Object
            Dim v As Object = Nothing
            RowAt(Row).Props.TryGetValue(Col * 64 + CInt(Setting), v)
            ColAt(Col)
            Return v
        End Function

        Public Property RowData(ByVal Row As Integer) As Object
            Get
                Return RowAt(Row).Data
            End Get
            Set(ByVal value As Object)
                RowAt(Row).Data = value
            End Set
        End Property

        Public Sub set_RowHeight(ByVal Row As Integer, ByVal Value As Integer)
            ' A value of -1 becomes height 0 here, because -1 \ 15 truncates to 0. The row then
            ' takes no space and is not drawn. The ActiveX grid takes -1 to mean the default row
            ' height.
            RowAt(Row).Height = Math.Max(0, Value \ TwipsPerPixel)
            LayoutChanged()
        End Sub

        Public Sub set_MergeRow(ByVal Row As Integer, ByVal Value As Boolean)
            RowAt(Row).Merge = Value
            Invalidate()
        End Sub

        Public Property MergeCells() As MergeSettings
            Get
                Return MMergeCells
            End Get
            Set(ByVal value As MergeSettings)
                MMergeCells = value
                Invalidate()
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                Return MWordWrap
            End Get
            Set(ByVal value As Boolean)
                MWordWrap = value
                Invalidate()
            End Set
        End Property
#End Region

#Region "Columns"
        Public Sub set_ColWidth(ByVal Col As Integer, ByVal Value As Integer)
            ' A value of -1 becomes width 0 here, because -1 \ 15 truncates to 0, which hides the
            ' column. The ActiveX grid takes -1 to mean the default column width.
            ColAt(Col).Width = Math.Max(0, Value \ TwipsPerPixel)
            LayoutChanged()
        End Sub

        Friend Function ColWidthTwips(ByVal Col As Integer) As Integer
            Return PixelWidth(ColAt(Col)) * TwipsPerPixel
        End Function

        Public Function get_ColData(ByVal Col As Integer) As Object
            Return ColAt(Col).Data
        End Function

        Public Sub set_ColData(ByVal Col As Integer, ByVal Value As Object)
            ColAt(Col).Data = Value
        End Sub

        Public Sub set_ColSort(ByVal Col As Integer, ByVal Value As SortSettings)
            ColAt(Col).Sort = Value
        End Sub

        Public Sub set_ColDataType(ByVal Col As Integer, ByVal Value As DataTypeSettings)
            ColAt(Col).DataType = Value
        End Sub

        Public Function get_MergeCol(ByVal Col As Integer) As Boolean
            Return ColAt(Col).Merge
        End Function

        Public Property ColHidden(ByVal Col As Integer) As Boolean
            Get
                Return ColAt(Col).Hidden
            End Get
            Set(ByVal value As Boolean)
                ColAt(Col).Hidden = value
                LayoutChanged()
            End Set
        End Property

        Public Property ColAlignment(ByVal Col As Integer) As AlignmentSettings
            Get
                Return CType(ColAt(Col).Alignment, AlignmentSettings)
            End Get
            Set(ByVal value As AlignmentSettings)
                ColAt(Col).Alignment = value
                Invalidate()
            End Set
        End Property

        Public Property FixedAlignment(ByVal Col As Integer) As AlignmentSettings
            Get
                Dim c As FlexCol = ColAt(Col)
                Return CType(If(c.FixedAlignment < 0, c.Alignment, c.FixedAlignment), AlignmentSettings)
            End Get
            Set(ByVal value As AlignmentSettings)
                ColAt(Col).FixedAlignment = value
                Invalidate()
            End Set
        End Property

        Public Property AutoSizeMode() As AutoSizeSettings
            Get
                Return MAutoSizeMode
            End Get
            Set(ByVal value As AutoSizeSettings)
                MAutoSizeMode = value
            End Set
        End Property

        ''' <summary>
        ''' Fits the widths of columns Col1 to Col2 to their text, or with AutoSizeMode
        ''' flexAutoSizeRowHeight the row heights to the text of those columns (wrapped to the
        ''' column width when WordWrap is on).
        ''' </summary>
        Public Shadows Sub AutoSize(ByVal Col1 As Integer, Optional ByVal Col2 As Object = Nothing, Optional ByVal Equal As Object = Nothing, Optional ByVal ExtraSpace As Object = Nothing)
            ' Equal is ignored, so each column in the range is fitted on its own. In the ActiveX
            ' grid, Equal set to true gives every column in the range the same width.
            Dim last As Integer = Col1
            If Not (Col2 Is Nothing OrElse TypeOf Col2 Is System.Reflection.Missing) Then last = CInt(Col2)
            Dim extra As Integer = 0
            If Not (ExtraSpace Is Nothing OrElse TypeOf ExtraSpace Is System.Reflection.Missing) Then extra = CInt(ExtraSpace) \ TwipsPerPixel
            If last < Col1 Then
                Dim t As Integer = last
                last = Col1
                Col1 = t
            End If
            If MCols.Count = 0 OrElse Col1 >= MCols.Count Then Return
            If Col1 < 0 Then Col1 = 0
            If last >= MCols.Count Then last = MCols.Count - 1
            Using g As Graphics = CreateGraphics()
                If MAutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight Then
                    For r As Integer = 0 To MRows.Count - 1
                        Dim h As Integer = DefaultRowHeight()
                        For c As Integer = Col1 To last
                            If MCols(c).Hidden Then Continue For
                            Dim s As String = MRows(r).Cells(c)
                            If s = "" Then Continue For
                            Dim sz As Size
                            If MWordWrap Then
                                sz = TextRenderer.MeasureText(g, s, CellFont(r, c), New Size(Math.Max(1, PixelWidth(MCols(c)) - 6), Integer.MaxValue), TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding)
                            Else
                                sz = TextRenderer.MeasureText(g, s, CellFont(r, c), New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
                            End If
                            h = Math.Max(h, sz.Height + 4 + extra)
                        Next
                        MRows(r).Height = h
                    Next
                Else
                    For c As Integer = Col1 To last
                        Dim w As Integer = 0
                        For r As Integer = 0 To MRows.Count - 1
                            Dim s As String = MRows(r).Cells(c)
                            Dim pw As Integer = 0
                            ' Header cells keep room for a picture such as a sort arrow.
                            If r < MFixedRows Then pw = 16
                            If s = "" AndAlso pw = 0 Then Continue For
                            Dim sz As Size = TextRenderer.MeasureText(g, s, CellFont(r, c), New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
                            w = Math.Max(w, sz.Width + pw)
                        Next
                        MCols(c).Width = Math.Max(w + 8 + extra, 8)
                    Next
                End If
            End Using
            LayoutChanged()
        End Sub
#End Region

#Region "Sorting"
        ' The Sort setting last applied.
        Public Property Sort() As SortSettings
            Get
                Return MSort
            End Get
            Set(ByVal value As SortSettings)
                MSort = value
                SortRows(value)
            End Set
        End Property

        ''' <summary>
        ''' Sorts the non-fixed rows by the columns from Col to ColSel, always from left to right;
        ''' with flexSortUseColSort each key column sorts by its own ColSort (flexSortNone skips
        ''' it). The sort is stable.
        ''' </summary>
        Private Sub SortRows(ByVal how As SortSettings)
            If how = SortSettings.flexSortNone OrElse MCols.Count = 0 Then Return
            Dim a As Integer = MCol, b As Integer = MColSel
            If a < 0 Then a = b
            If b < 0 Then b = a
            If a < 0 Then Return
            Dim keys As New List(Of Integer)
            For c As Integer = Math.Min(a, b) To Math.Max(a, b)
                keys.Add(c)
            Next
            Dim body As List(Of FlexRow) = MRows.GetRange(MFixedRows, MRows.Count - MFixedRows)
            Dim order As New List(Of Integer)
            For i As Integer = 0 To body.Count - 1
                order.Add(i)
            Next
            order.Sort(Function(x As Integer, y As Integer)
                           For Each c As Integer In keys
                               Dim s As SortSettings = how
                               If how = SortSettings.flexSortUseColSort Then s = MCols(c).Sort
                               If s = SortSettings.flexSortNone Then Continue For
                               Dim d As Integer = CompareCells(body(x).Cells(c), body(y).Cells(c), s, MCols(c).DataType)
                               If d <> 0 Then Return d
                           Next
                           Return x.CompareTo(y)
                       End Function)
            For i As Integer = 0 To order.Count - 1
                MRows(MFixedRows + i) = body(order(i))
            Next
            Invalidate()
        End Sub

        Private Shared Function CompareCells(ByVal x As String, ByVal y As String, ByVal how As SortSettings, ByVal dataType As Integer) As Integer
            Dim d As Integer
            Select Case how
                Case SortSettings.flexSortNumericAscending, SortSettings.flexSortNumericDescending
                    d = Val(x).CompareTo(Val(y))
                Case SortSettings.flexSortStringNoCaseAscending, SortSettings.flexSortStringNoCaseDescending
                    d = String.Compare(x, y, StringComparison.CurrentCultureIgnoreCase)
                Case Else
                    ' Generic: numbers as numbers, dates as dates, anything else as text.
                    Dim nx As Double, ny As Double
                    Dim dx As Date, dy As Date
                    If dataType <> DataTypeSettings.flexDTDate AndAlso Double.TryParse(x, nx) AndAlso Double.TryParse(y, ny) Then
                        d = nx.CompareTo(ny)
                    ElseIf IsDate(x) AndAlso IsDate(y) Then
                        dx = CDate(x)
                        dy = CDate(y)
                        d = dx.CompareTo(dy)
                    ElseIf dataType = DataTypeSettings.flexDTDate AndAlso (x = "" Xor y = "") Then
                        d = If(x = "", -1, 1)
                    Else
                        d = String.Compare(x, y, StringComparison.CurrentCulture)
                    End If
            End Select
            Select Case how
                Case SortSettings.flexSortGenericDescending, SortSettings.flexSortNumericDescending, SortSettings.flexSortStringNoCaseDescending
                    d = -d
            End Select
            Return d
        End Function
#End Region

#Region "Binding"
        ''' <summary>
        ''' An ADO recordset fills the grid: row 0 holds the field names, one row per record below.
        ''' Nothing only unbinds; the rows already in the grid stay.
        ''' </summary>
        <Browsable(False)> Public Property DataSource() As Object
            Get
                Return MDataSource
            End Get
            Set(ByVal value As Object)
                ' The records are copied into cells once, and the recordset is left at EOF. The
                ' grid keeps no link to them afterwards, so later changes to the recordset or to
                ' the cells do not reach the other side. The ActiveX grid stays bound to its data
                ' source.
                MDataSource = value
                If value Is Nothing Then Return
                Dim rs As Object = value
                Dim n As Integer = rs.Fields.Count
                Dim fixedCount As Integer = Math.Max(MFixedRows, 1)
                MRows.Clear()
                MCols.Clear()
                For i As Integer = 0 To n - 1
                    MCols.Add(New FlexCol)
                Next
                MCol = Math.Min(Math.Max(MCol, 0), n - 1)
                MColSel = Math.Min(MColSel, n - 1)
                Dim head As FlexRow = NewRow()
                ' A Field object follows the current record, so each is fetched once.
                Dim flds(n - 1) As Object
                For i As Integer = 0 To n - 1
                    flds(i) = rs.Fields(i)
                    head.Cells(i) = CStr(flds(i).Name)
                Next
                MRows.Add(head)
                While MRows.Count < fixedCount
                    MRows.Add(NewRow())
                End While
                Do While Not rs.EOF
                    Dim r As FlexRow = NewRow()
                    For i As Integer = 0 To n - 1
                        If TypeOf flds(i) Is ADODB.Field Then
                            r.Cells(i) = CellText(DirectCast(flds(i), ADODB.Field).Value)
                        Else
                            r.Cells(i) = CellText(flds(i).Value)
                        End If
                    Next
                    MRows.Add(r)
                    rs.MoveNext()
                Loop
                MFixedRows = fixedCount
                If MRow >= MRows.Count Then MRow = MRows.Count - 1
                LayoutChanged()
            End Set
        End Property

        Private Shared Function CellText(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Return CStr(v)
        End Function
#End Region

#Region "Drawing"
        Private Function DefaultRowHeight() As Integer
            Return Font.Height + 4
        End Function

        Private Function PixelWidth(ByVal c As FlexCol) As Integer
            If c.Width < 0 Then Return 64
            Return c.Width
        End Function

        Private Function ShownWidth(ByVal c As Integer) As Integer
            If MCols(c).Hidden Then Return 0
            Return PixelWidth(MCols(c))
        End Function

        Private Function RowPx(ByVal r As Integer) As Integer
            If MRows(r).Height < 0 Then Return DefaultRowHeight()
            Return MRows(r).Height
        End Function

        Private MUnderlineFont As Font

        Private Function CellFont(ByVal r As Integer, ByVal c As Integer) As Font
            Dim u As Object = Nothing
            If MRows(r).Props.TryGetValue(c * 64 + CInt(CellPropertySettings.flexcpFontUnderline), u) AndAlso CBool(u) Then
                If MUnderlineFont Is Nothing OrElse Not MUnderlineFont.FontFamily.Equals(Font.FontFamily) OrElse MUnderlineFont.Size <> Font.Size Then
                    MUnderlineFont = New Font(Font, FontStyle.Underline)
                End If
                Return MUnderlineFont
            End If
            Return Font
        End Function

        ' Scroll bars follow every change of shape at once, so painting never changes controls.
        Private Sub LayoutChanged()
            MLayoutDirty = True
            If MInInit Then Return
            UpdateScrollBars()
            Invalidate()
        End Sub

        Private Function CellArea() As Rectangle
            Dim r As Rectangle = ClientRectangle
            If VBar.Visible Then r.Width -= VBar.Width
            If HBar.Visible Then r.Height -= HBar.Height
            Return r
        End Function

        Private Sub UpdateScrollBars()
            MLayoutDirty = False
            Dim totalW As Integer = 0
            For c As Integer = 0 To MCols.Count - 1
                totalW += ShownWidth(c)
            Next
            Dim fixedH As Integer = 0
            For r As Integer = 0 To Math.Min(MFixedRows, MRows.Count) - 1
                fixedH += RowPx(r)
            Next
            Dim bodyH As Integer = 0
            For r As Integer = MFixedRows To MRows.Count - 1
                bodyH += RowPx(r)
            Next
            Dim cw As Integer = ClientSize.Width, ch As Integer = ClientSize.Height
            Dim needV As Boolean = fixedH + bodyH > ch
            Dim needH As Boolean = totalW > cw - If(needV, VBar.Width, 0)
            If needH AndAlso Not needV Then needV = fixedH + bodyH > ch - HBar.Height
            If needV <> VBar.Visible Then VBar.Visible = needV
            If needH <> HBar.Visible Then HBar.Visible = needH
            Dim area As Rectangle = CellArea()
            Dim bodyRows As Integer = MRows.Count - MFixedRows
            ' Rows that fit when the view ends at the last row.
            Dim fit As Integer = 0, h As Integer = fixedH
            For r As Integer = MRows.Count - 1 To MFixedRows Step -1
                h += RowPx(r)
                If h > area.Height Then Exit For
                fit += 1
            Next
            Dim maxTop As Integer = Math.Max(0, bodyRows - Math.Max(fit, 1))
            If MTopRow > maxTop Then MTopRow = maxTop
            If needV Then
                VBar.Minimum = 0
                VBar.LargeChange = Math.Max(1, fit)
                VBar.SmallChange = 1
                VBar.Maximum = maxTop + VBar.LargeChange - 1
                VBar.Value = MTopRow
            Else
                MTopRow = 0
            End If
            Dim maxLeft As Integer = Math.Max(0, totalW - area.Width)
            If MLeftPx > maxLeft Then MLeftPx = maxLeft
            If needH Then
                HBar.Minimum = 0
                HBar.LargeChange = Math.Max(1, area.Width)
                HBar.SmallChange = 16
                HBar.Maximum = maxLeft + HBar.LargeChange - 1
                HBar.Value = MLeftPx
            Else
                MLeftPx = 0
            End If
        End Sub

        Private Sub VBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VBar.ValueChanged
            MTopRow = VBar.Value
            Invalidate()
        End Sub

        Private Sub HBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HBar.ValueChanged
            MLeftPx = HBar.Value
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutChanged()
        End Sub

        ' Rows on screen, top to bottom: fixed rows, then body rows from the scroll position.
        Private Function VisibleRows(ByVal area As Rectangle) As List(Of KeyValuePair(Of Integer, Integer))
            Dim list As New List(Of KeyValuePair(Of Integer, Integer))
            Dim y As Integer = area.Top
            For r As Integer = 0 To Math.Min(MFixedRows, MRows.Count) - 1
                list.Add(New KeyValuePair(Of Integer, Integer)(r, y))
                y += RowPx(r)
            Next
            For r As Integer = MFixedRows + MTopRow To MRows.Count - 1
                If y >= area.Bottom Then Exit For
                list.Add(New KeyValuePair(Of Integer, Integer)(r, y))
                y += RowPx(r)
            Next
            Return list
        End Function

        Private Function ColLeft(ByVal c As Integer) As Integer
            Dim x As Integer = -MLeftPx
            For i As Integer = 0 To c - 1
                x += ShownWidth(i)
            Next
            Return x
        End Function

        ' Whether cell (r, c) merges with the cell above it.
        Private Function MergedAbove(ByVal r As Integer, ByVal c As Integer) As Boolean
            If CInt(MMergeCells) = 0 OrElse r <= MFixedRows OrElse Not MCols(c).Merge Then Return False
            If MRows(r).Cells(c) <> MRows(r - 1).Cells(c) Then Return False
            If MMergeCells = MergeSettings.flexMergeRestrictAll OrElse CInt(MMergeCells) = 3 Then
                For p As Integer = c - 1 To 0 Step -1
                    If Not MCols(p).Hidden Then Return MergedAbove(r, p)
                Next
            End If
            Return True
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = CellArea()
            g.Clear(BackColor)
            g.SetClip(area)
            Dim lineColor As Color = SystemColors.ControlDark
            Using linePen As New Pen(lineColor), lightPen As New Pen(SystemColors.ControlLight)
                Dim rows As List(Of KeyValuePair(Of Integer, Integer)) = VisibleRows(area)
                For Each kv As KeyValuePair(Of Integer, Integer) In rows
                    Dim r As Integer = kv.Key
                    Dim y As Integer = kv.Value
                    Dim h As Integer = RowPx(r)
                    If h <= 0 Then Continue For
                    Dim isFixed As Boolean = r < MFixedRows
                    Dim c As Integer = 0
                    While c < MCols.Count
                        Dim w As Integer = ShownWidth(c)
                        Dim spanEnd As Integer = c
                        If MRows(r).Merge AndAlso CInt(MMergeCells) <> 0 Then
                            While spanEnd + 1 < MCols.Count AndAlso MRows(r).Cells(spanEnd + 1) = MRows(r).Cells(c)
                                spanEnd += 1
                                w += ShownWidth(spanEnd)
                            End While
                        End If
                        If w > 0 Then
                            Dim rc As New Rectangle(area.Left + ColLeft(c), y, w, h)
                            If rc.Right >= area.Left AndAlso rc.Left <= area.Right Then
                                DrawCell(g, r, c, rc, isFixed, linePen, lightPen, rows(0).Key = r OrElse r = MFixedRows + MTopRow)
                            End If
                        End If
                        c = spanEnd + 1
                    End While
                Next
            End Using
            g.ResetClip()
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle, ByVal isFixed As Boolean, ByVal linePen As Pen, ByVal lightPen As Pen, ByVal firstShown As Boolean)
            Dim row As FlexRow = MRows(r)
            Dim selected As Boolean = Not isFixed AndAlso row.Selected
            Dim back As Color = If(isFixed, SystemColors.Control, If(selected, SystemColors.Highlight, BackColor))
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            Dim merged As Boolean = Not isFixed AndAlso MergedAbove(r, c)
            Dim mergedBelow As Boolean = Not isFixed AndAlso r + 1 < MRows.Count AndAlso MergedAbove(r + 1, c)
            If isFixed Then
                g.DrawLine(Pens.White, rc.Left, rc.Top, rc.Right - 1, rc.Top)
                g.DrawLine(Pens.White, rc.Left, rc.Top, rc.Left, rc.Bottom - 1)
                g.DrawLine(linePen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(linePen, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            Else
                g.DrawLine(lightPen, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                If Not mergedBelow Then g.DrawLine(lightPen, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End If
            Dim text As String = row.Cells(c)
            Dim textRc As New Rectangle(rc.Left + 3, rc.Top + 1, rc.Width - 6, rc.Height - 2)
            Dim pic As Object = Nothing
            If row.Props.TryGetValue(c * 64 + CInt(CellPropertySettings.flexcpPicture), pic) AndAlso TypeOf pic Is Image Then
                Dim img As Image = DirectCast(pic, Image)
                Dim pa As Object = Nothing
                Dim align As Integer = 0
                If row.Props.TryGetValue(c * 64 + CInt(CellPropertySettings.flexcpPictureAlignment), pa) Then align = CInt(pa)
                Dim iw As Integer = Math.Min(img.Width, rc.Width), ih As Integer = Math.Min(img.Height, rc.Height)
                Dim px As Integer = rc.Left + 1, py As Integer = rc.Top + 1
                Select Case align \ 3
                    Case 1 : px = rc.Left + (rc.Width - iw) \ 2
                    Case 2 : px = rc.Right - iw - 2
                End Select
                Select Case align Mod 3
                    Case 1 : py = rc.Top + (rc.Height - ih) \ 2
                    Case 2 : py = rc.Bottom - ih - 1
                End Select
                g.DrawImage(img, px, py, iw, ih)
                If align \ 3 = 2 Then
                    textRc.Width -= iw + 2
                ElseIf align \ 3 = 0 Then
                    textRc.X += iw + 2
                    textRc.Width -= iw + 2
                End If
            End If
            If text = "" OrElse (merged AndAlso Not firstShown) Then Return
            Dim fore As Color = If(selected, SystemColors.HighlightText, ForeColor)
            Dim fc As Object = Nothing
            If row.Props.TryGetValue(c * 64 + CInt(CellPropertySettings.flexcpForeColor), fc) AndAlso Not selected Then
                Try
                    fore = ColorTranslator.FromOle(CInt(fc))
                Catch
                End Try
            End If
            Dim align2 As Integer = MCols(c).Alignment
            If isFixed AndAlso MCols(c).FixedAlignment >= 0 Then align2 = MCols(c).FixedAlignment
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding
            If MWordWrap Then flags = flags Or TextFormatFlags.WordBreak Else flags = flags Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
            Dim hz As Integer = align2 \ 3
            If align2 >= 9 Then
                ' General: numbers to the right, anything else to the left.
                Dim n As Double
                hz = If(Double.TryParse(text, n), 2, 0)
            End If
            Select Case hz
                Case 1 : flags = flags Or TextFormatFlags.HorizontalCenter
                Case 2 : flags = flags Or TextFormatFlags.Right
            End Select
            Select Case align2 Mod 3
                Case 1 : flags = flags Or TextFormatFlags.VerticalCenter
                Case 2 : flags = flags Or TextFormatFlags.Bottom
            End Select
            Dim f As Font = CellFont(r, c)
            TextRenderer.DrawText(g, text, f, textRc, fore, flags)
            If f.Underline Then
                ' Drawn by hand: text drawing here does not underline by itself.
                Dim sz As Size = TextRenderer.MeasureText(g, text, f, textRc.Size, flags)
                Dim lx As Integer = textRc.Left
                If hz = 1 Then lx = textRc.Left + (textRc.Width - sz.Width) \ 2
                If hz = 2 Then lx = textRc.Right - sz.Width
                Dim ly As Integer = textRc.Top + Math.Min(sz.Height, textRc.Height) - 2
                If align2 Mod 3 = 1 Then ly = textRc.Top + (textRc.Height + sz.Height) \ 2 - 2
                If align2 Mod 3 = 2 Then ly = textRc.Bottom - 2
                Using p As New Pen(fore)
                    g.DrawLine(p, lx, ly, lx + Math.Min(sz.Width, textRc.Width), ly)
                End Using
            End If
            If Focused AndAlso r = MRow AndAlso c = MCol AndAlso Not isFixed Then
                ControlPaint.DrawFocusRectangle(g, New Rectangle(rc.Left, rc.Top, rc.Width - 1, rc.Height - 1))
            End If
        End Sub
#End Region

#Region "Mouse and keyboard"
        Private Sub HitTest(ByVal x As Integer, ByVal y As Integer, ByRef row As Integer, ByRef col As Integer)
            row = -1
            col = -1
            Dim area As Rectangle = CellArea()
            If Not area.Contains(x, y) Then Return
            For Each kv As KeyValuePair(Of Integer, Integer) In VisibleRows(area)
                If y >= kv.Value AndAlso y < kv.Value + RowPx(kv.Key) Then row = kv.Key : Exit For
            Next
            Dim left As Integer = area.Left - MLeftPx
            For c As Integer = 0 To MCols.Count - 1
                Dim w As Integer = ShownWidth(c)
                If w > 0 AndAlso x >= left AndAlso x < left + w Then col = c : Exit For
                left += w
            Next
            If row = -1 OrElse col = -1 Then
                row = -1
                col = -1
            End If
        End Sub

        ' The column whose right border is under x in the fixed rows, for resizing; -1 if none.
        Private Function BorderAt(ByVal x As Integer, ByVal y As Integer) As Integer
            Dim area As Rectangle = CellArea()
            Dim fixedH As Integer = 0
            For r As Integer = 0 To Math.Min(MFixedRows, MRows.Count) - 1
                fixedH += RowPx(r)
            Next
            If y < area.Top OrElse y >= area.Top + fixedH Then Return -1
            Dim right As Integer = area.Left - MLeftPx
            For c As Integer = 0 To MCols.Count - 1
                Dim w As Integer = ShownWidth(c)
                right += w
                If w > 0 AndAlso Math.Abs(x - right) <= 3 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button <> MouseButtons.Left Then Return
            MResizeCol = BorderAt(e.X, e.Y)
            If MResizeCol >= 0 Then
                MResizeStartX = e.X
                MResizeStartW = PixelWidth(MCols(MResizeCol))
                Return
            End If
            Dim r As Integer, c As Integer
            HitTest(e.X, e.Y, r, c)
            MMouseRow = r
            MMouseCol = c
            If r < MFixedRows OrElse c < 0 Then Return
            If (ModifierKeys And Keys.Control) = Keys.Control Then
                MRows(r).Selected = Not MRows(r).Selected
            ElseIf (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso MRow >= MFixedRows Then
                For i As Integer = MFixedRows To MRows.Count - 1
                    MRows(i).Selected = (i >= Math.Min(MRow, r) AndAlso i <= Math.Max(MRow, r))
                Next
            Else
                SelectOnly(r)
            End If
            Dim changed As Boolean = (r <> MRow OrElse c <> MCol)
            MRow = r
            MCol = c
            MColSel = c
            Invalidate()
            If changed Then RaiseEvent RowColChange(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If MResizeCol >= 0 AndAlso e.Button = MouseButtons.Left Then
                MCols(MResizeCol).Width = Math.Max(0, MResizeStartW + e.X - MResizeStartX)
                LayoutChanged()
            Else
                Cursor = If(BorderAt(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            Dim r As Integer, c As Integer
            HitTest(e.X, e.Y, r, c)
            MMouseRow = r
            MMouseCol = c
            MyBase.OnMouseMove(e)
            RaiseEvent MouseMoveEvent(Me, New _IVSFlexGridEvents_MouseMoveEvent)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If MResizeCol >= 0 Then
                Dim c As Integer = MResizeCol
                MResizeCol = -1
                RaiseEvent AfterUserResize(Me, New _IVSFlexGridEvents_AfterUserResizeEvent(-1, c))
            End If
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent ClickEvent(Me, e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not VBar.Visible Then Return
            Dim v As Integer = VBar.Value - Math.Sign(e.Delta) * 3
            VBar.Value = Math.Max(VBar.Minimum, Math.Min(VBar.Maximum - VBar.LargeChange + 1, v))
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If MRows.Count <= MFixedRows Then Return
            Dim r As Integer = Math.Max(MRow, MFixedRows), c As Integer = Math.Max(MCol, 0)
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.PageUp : r -= Math.Max(1, VBar.LargeChange)
                Case Keys.PageDown : r += Math.Max(1, VBar.LargeChange)
                Case Keys.Home : r = MFixedRows
                Case Keys.End : r = MRows.Count - 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Else : Return
            End Select
            r = Math.Max(MFixedRows, Math.Min(MRows.Count - 1, r))
            c = Math.Max(0, Math.Min(MCols.Count - 1, c))
            If MCols.Count = 0 Then c = -1
            Dim changed As Boolean = (r <> MRow OrElse c <> MCol)
            MRow = r
            MCol = c
            MColSel = c
            SelectOnly(r)
            EnsureVisible(r)
            e.Handled = True
            If changed Then RaiseEvent RowColChange(Me, EventArgs.Empty)
        End Sub

        Private Sub EnsureVisible(ByVal r As Integer)
            If r < MFixedRows Then Return
            If MLayoutDirty Then UpdateScrollBars()
            Dim body As Integer = r - MFixedRows
            If body < MTopRow Then
                MTopRow = body
            Else
                Dim area As Rectangle = CellArea()
                Dim y As Integer = area.Top
                For i As Integer = 0 To MFixedRows - 1
                    y += RowPx(i)
                Next
                For i As Integer = MFixedRows + MTopRow To r
                    y += RowPx(i)
                Next
                While y > area.Bottom AndAlso MTopRow < body
                    y -= RowPx(MFixedRows + MTopRow)
                    MTopRow += 1
                End While
            End If
            If VBar.Visible Then VBar.Value = Math.Max(VBar.Minimum, Math.Min(VBar.Maximum, MTopRow))
            Invalidate()
        End Sub
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso MUnderlineFont IsNot Nothing Then MUnderlineFont.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The grid control the forms hold, with its indexed properties.</summary>
    Public Class AxVSFlexGrid
        Inherits AxVSFlexGridBase

        Public Shadows Property TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Get
                Return MyBase.get_TextMatrix(Row, Col)
            End Get
            Set(ByVal value As String)
                MyBase.set_TextMatrix(Row, Col, value)
            End Set
        End Property

        Public Shadows Property IsSelected(ByVal Row As Integer) As Boolean
            Get
                Return MyBase.get_IsSelected(Row)
            End Get
            Set(ByVal value As Boolean)
                MyBase.set_IsSelected(Row, value)
            End Set
        End Property

        Public Shadows Property ColData(ByVal Col As Integer) As Object
            Get
                Return MyBase.get_ColData(Col)
            End Get
            Set(ByVal value As Object)
                MyBase.set_ColData(Col, value)
            End Set
        End Property

        Public Shadows Property ColSort(ByVal Col As Integer) As SortSettings
            Get
                Return ColAt(Col).Sort
            End Get
            Set(ByVal value As SortSettings)
                MyBase.set_ColSort(Col, value)
            End Set
        End Property

        Public Shadows Property ColDataType(ByVal Col As Integer) As DataTypeSettings
            Get
                Return CType(ColAt(Col).DataType, DataTypeSettings)
            End Get
            Set(ByVal value As DataTypeSettings)
                MyBase.set_ColDataType(Col, value)
            End Set
        End Property

        Public Shadows Property MergeCol(ByVal Col As Integer) As Boolean
            Get
                Return MyBase.get_MergeCol(Col)
            End Get
            Set(ByVal value As Boolean)
                ColAt(Col).Merge = value
                Invalidate()
            End Set
        End Property

        ' Twips, as in the ActiveX grid.
        Public Shadows Property ColWidth(ByVal Col As Integer) As Integer
            Get
                Return ColWidthTwips(Col)
            End Get
            Set(ByVal value As Integer)
                MyBase.set_ColWidth(Col, value)
            End Set
        End Property

        Public Shadows Property Cell(ByVal Setting As CellPropertySettings, ByVal Row1 As Integer, ByVal Col1 As Integer, Optional ByVal Row2 As Object = Nothing, Optional ByVal Col2 As Object = Nothing) As Object
            Get
                Return CellProp(Setting, Row1, Col1)
            End Get
            Set(ByVal value As Object)
                MyBase.set_Cell(Setting, Row1, Col1, Row2, Col2, value)
            End Set
        End Property
    End Class

End Namespace
