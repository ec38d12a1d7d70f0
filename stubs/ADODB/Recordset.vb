' Stand-in for the ADODB.Recordset, Fields and Field COM classes (ActiveX Data Objects 2.x) over the
' Jet 4.0 provider, kept in SQLite. A recordset reads all its rows when opened. One opened on
' "SELECT ... FROM <one table> [WHERE ...] [ORDER BY ...]" remembers the table and each row's rowid,
' so AddNew/Update and field writes go back to that table. Readers such as a bound grid walk it with
' Fields.Count, Fields(i).Name, EOF, Fields(i).Value and MoveNext.
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    ''' <summary>
    ''' Rows live in MRows, with MView holding the filtered subset and MPos indexing MView. Field
    ''' and Fields keep only the recordset and a column index, so every read and write goes through
    ''' CurrentRow. Each write marks its column in the row's Dirty set and makes that row MPending.
    ''' MoveNext, Move, AddNew, a Filter change, Requery and Close each call Update first, which
    ''' writes the pending row.
    ''' </summary>
    <ProgId("ADODB.Recordset")>
    Public Class Recordset

        Friend Class RowData
            Public Values() As Object
            Public RowId As Long = -1
            Public IsNew As Boolean
            Public Dirty As New HashSet(Of Integer)
        End Class

        Private Class FilterClause
            Public Column As Integer
            Public Op As String
            Public Value As Object
        End Class

        Private MCn As Connection
        Private MOwnConnection As Boolean
        Private MSource As String
        Private MTable As String
        Friend MNames As New List(Of String)
        Friend MTypes As New List(Of Integer)
        Private MRows As New List(Of RowData)
        Private MView As New List(Of RowData)
        Private MPos As Integer
        Private MFilter As Object = ""
        Private MClauses As List(Of FilterClause)
        Private MPending As RowData
        Private MOpen As Boolean
        Private ReadOnly MFields As Fields

        Public Sub New()
            MFields = New Fields(Me)
        End Sub

        ''' <summary>Source is the Jet SQL; ActiveConnection a Connection or a Jet connection string.</summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As Integer = -1, Optional ByVal LockType As Integer = -1, Optional ByVal Options As Integer = -1)
            ' CursorType, LockType and Options are never read. In ADO the default read-only lock
            ' type makes AddNew and field writes fail, but this stub allows them whenever the
            ' source is a single-table select.
            If MOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            If TypeOf ActiveConnection Is Connection Then
                MCn = DirectCast(ActiveConnection, Connection)
                MOwnConnection = False
            ElseIf TypeOf ActiveConnection Is String Then
                MCn = New Connection()
                MCn.Open(CStr(ActiveConnection))
                MOwnConnection = True
            Else
                Throw New ArgumentException("The connection cannot be used to perform this operation.")
            End If
            MSource = CStr(Source)
            MFilter = ""
            MClauses = Nothing
            Try
                Load()
            Catch
                If MOwnConnection Then MCn.Close()
                MCn = Nothing
                Throw
            End Try
            MOpen = True
        End Sub

        Private Sub Load()
            Dim LSql As String = JetSql.UpdatableSource(JetSql.Translate(MSource), MTable)
            MNames.Clear()
            MTypes.Clear()
            MRows.Clear()
            MPending = Nothing
            Dim LRowIdAt As Integer = -1
            ' After ALTER TABLE on another connection, Mono.Data.Sqlite's first run of a statement
            ' still gives the old column list; stepping any statement first reloads the schema.
            MCn.ExecuteNonQuery("SELECT 1 FROM sqlite_master LIMIT 0", Nothing)
            Using LCmd As New SqliteCommand(LSql, MCn.Sqlite)
                Using LReader As SqliteDataReader = LCmd.ExecuteReader()
                    Dim LDeclared As New List(Of Integer)
                    For i As Integer = 0 To LReader.FieldCount - 1
                        If LReader.GetName(i) = JetSql.RowIdColumn Then
                            LRowIdAt = i
                        Else
                            MNames.Add(LReader.GetName(i))
                            Dim LType As Integer = 0
                            Try
                                LType = JetSql.AdoType(LReader.GetDataTypeName(i))
                            Catch
                            End Try
                            LDeclared.Add(LType)
                        End If
                    Next
                    While LReader.Read()
                        Dim LRow As New RowData()
                        ReDim LRow.Values(MNames.Count - 1)
                        Dim k As Integer = 0
                        For i As Integer = 0 To LReader.FieldCount - 1
                            If i = LRowIdAt Then
                                LRow.RowId = Convert.ToInt64(LReader.GetValue(i))
                            Else
                                LRow.Values(k) = JetSql.FromDb(LReader.GetValue(i), LDeclared(k))
                                k += 1
                            End If
                        Next
                        MRows.Add(LRow)
                    End While
                    ' Columns with no declared type (expressions) take the type of their first value.
                    For k As Integer = 0 To LDeclared.Count - 1
                        Dim LType As Integer = LDeclared(k)
                        If LType = 0 Then
                            LType = JetSql.adVarWChar
                            For Each LRow As RowData In MRows
                                If Not TypeOf LRow.Values(k) Is DBNull Then
                                    LType = JetSql.AdoTypeOfValue(LRow.Values(k))
                                    Exit For
                                End If
                            Next
                        End If
                        MTypes.Add(LType)
                    Next
                End Using
            End Using
            If LRowIdAt < 0 Then MTable = Nothing
            ApplyFilter()
        End Sub

        ''' <summary>Runs the query again; columns added to the table since are seen.</summary>
        Public Sub Requery(Optional ByVal Options As Integer = -1)
            CheckOpen()
            Update()
            Load()
        End Sub

        ''' <summary>1 (adStateOpen) or 0 (adStateClosed).</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(MOpen, 1, 0)
            End Get
        End Property

        Public Sub Close()
            CheckOpen()
            Update()
            MOpen = False
            MRows.Clear()
            MView.Clear()
            If MOwnConnection Then MCn.Close()
            MCn = Nothing
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return MPos >= MView.Count
            End Get
        End Property

        ''' <summary>
        ''' This stub always gives the number of visible rows. ADO gives -1 for its default
        ''' forward-only server-side cursor.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                Return MView.Count
            End Get
        End Property

        Public Sub MoveNext()
            CheckOpen()
            Update()
            ' At EOF this stub stays at EOF without error, whereas ADO raises an error when
            ' MoveNext is called with EOF already True.
            If MPos < MView.Count Then MPos += 1
        End Sub

        ''' <summary>Moves NumRecords from the current row; past either end stops at EOF or BOF.</summary>
        Public Sub Move(ByVal NumRecords As Integer, Optional ByVal Start As Object = Nothing)
            CheckOpen()
            Update()
            MPos = Math.Max(-1, Math.Min(MView.Count, MPos + NumRecords))
        End Sub

        ''' <summary>Starts a new row at the end; Update (or moving away) inserts it into the table.</summary>
        Public Sub AddNew(Optional ByVal FieldList As Object = Nothing, Optional ByVal Values As Object = Nothing)
            CheckOpen()
            Update()
            If MTable Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
            Dim LRow As New RowData() With {.IsNew = True}
            ReDim LRow.Values(MNames.Count - 1)
            For i As Integer = 0 To MNames.Count - 1
                LRow.Values(i) = DBNull.Value
            Next
            MRows.Add(LRow)
            MView.Add(LRow)
            MPos = MView.Count - 1
            MPending = LRow
        End Sub

        ''' <summary>Writes the new or changed row to the table.</summary>
        Public Sub Update(Optional ByVal Fields As Object = Nothing, Optional ByVal Values As Object = Nothing)
            If MPending Is Nothing Then Return
            Dim LRow As RowData = MPending
            MPending = Nothing
            If MTable Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
            Dim LCols As New List(Of Integer)(LRow.Dirty)
            LCols.Sort()
            Dim LParameters As New List(Of Object)
            For Each i As Integer In LCols
                LParameters.Add(JetSql.ToDb(LRow.Values(i), MTypes(i)))
            Next
            If LRow.IsNew Then
                If LCols.Count = 0 Then
                    MCn.ExecuteNonQuery("INSERT INTO [" & MTable & "] DEFAULT VALUES", Nothing)
                Else
                    MCn.ExecuteNonQuery("INSERT INTO [" & MTable & "] (" & String.Join(", ", LCols.Select(Function(i) "[" & MNames(i) & "]")) &
                        ") VALUES (" & String.Join(", ", Enumerable.Range(0, LCols.Count).Select(Function(i) "@p" & i)) & ")", LParameters)
                End If
                LRow.RowId = MCn.LastInsertRowId()
                LRow.IsNew = False
            ElseIf LCols.Count > 0 Then
                LParameters.Add(LRow.RowId)
                MCn.ExecuteNonQuery("UPDATE [" & MTable & "] SET " & String.Join(", ", Enumerable.Range(0, LCols.Count).Select(Function(i) "[" & MNames(LCols(i)) & "] = @p" & i)) &
                    " WHERE _rowid_ = @p" & LCols.Count, LParameters)
            End If
            LRow.Dirty.Clear()
        End Sub

        ''' <summary>"" or 0 shows every row; a string such as "[A]='x' And [B]= 'y'" shows the matching rows.</summary>
        Public Property Filter As Object
            Get
                Return MFilter
            End Get
            Set(ByVal value As Object)
                CheckOpen()
                Update()
                ' ADO also accepts FilterGroupEnum constants such as 1 (adFilterPendingRecords).
                ' Here any nonzero number goes to ParseFilter as text with no operator and raises
                ' ArgumentException.
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Trim() = "") OrElse (Not TypeOf value Is String AndAlso CInt(value) = 0) Then
                    MFilter = ""
                    MClauses = Nothing
                Else
                    MClauses = ParseFilter(CStr(value))
                    MFilter = value
                End If
                ApplyFilter()
            End Set
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return MFields
            End Get
        End Property

        ''' <summary>rs("name") is rs.Fields("name"); rs("name") = v sets its Value.</summary>
        Default Public Property Item(ByVal Index As Object) As Object
            Get
                Return MFields(Index)
            End Get
            Set(ByVal value As Object)
                MFields(Index) = value
            End Set
        End Property

#Region "Rows"

        Private Sub CheckOpen()
            If Not MOpen AndAlso MCn Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        End Sub

        Friend Function ColumnIndex(ByVal AIndex As Object) As Integer
            If TypeOf AIndex Is String Then
                For i As Integer = 0 To MNames.Count - 1
                    If String.Equals(MNames(i), CStr(AIndex), StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                Throw ItemNotFound(CStr(AIndex))
            End If
            Dim LIndex As Integer = CInt(AIndex)
            If LIndex < 0 OrElse LIndex >= MNames.Count Then Throw ItemNotFound(CStr(LIndex))
            Return LIndex
        End Function

        ' ADO's adErrItemNotFound: the caller's Err.Number reads 3265.
        Private Shared Function ItemNotFound(ByVal AName As String) As Exception
            Return New System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & AName, &H800A0CC1)
        End Function

        Private Function CurrentRow() As RowData
            CheckOpen()
            If MPos < 0 OrElse MPos >= MView.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return MView(MPos)
        End Function

        Friend Function GetValue(ByVal AColumn As Integer) As Object
            Return CurrentRow().Values(AColumn)
        End Function

        Friend Sub SetValue(ByVal AColumn As Integer, ByVal AValue As Object)
            Dim LRow As RowData = CurrentRow()
            If MTable Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
            If TypeOf AValue Is Field Then AValue = DirectCast(AValue, Field).Value
            LRow.Values(AColumn) = JetSql.FromDb(JetSql.ToDb(AValue, MTypes(AColumn)), MTypes(AColumn))
            LRow.Dirty.Add(AColumn)
            MPending = LRow
        End Sub

        Private Sub ApplyFilter()
            MView = If(MClauses Is Nothing, New List(Of RowData)(MRows), MRows.Where(AddressOf Matches).ToList())
            MPos = 0
        End Sub

        Private Function Matches(ByVal ARow As RowData) As Boolean
            For Each LClause As FilterClause In MClauses
                Dim LValue As Object = ARow.Values(LClause.Column)
                If TypeOf LValue Is DBNull Then Return False
                Dim LOk As Boolean
                Select Case LClause.Op
                    Case "like"
                        Dim LPattern As String = "^" & Regex.Escape(CStr(LClause.Value)).Replace("%", ".*").Replace("\*", ".*").Replace("_", ".").Replace("\?", ".") & "$"
                        LOk = Regex.IsMatch(CStr(LValue), LPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Case Else
                        Dim LCompare As Integer = JetSql.CompareValues(LValue, LClause.Value)
                        Select Case LClause.Op
                            Case "=" : LOk = LCompare = 0
                            Case "<>" : LOk = LCompare <> 0
                            Case "<" : LOk = LCompare < 0
                            Case ">" : LOk = LCompare > 0
                            Case "<=" : LOk = LCompare <= 0
                            Case ">=" : LOk = LCompare >= 0
                        End Select
                End Select
                If Not LOk Then Return False
            Next
            Return True
        End Function

        ' Clauses joined by AND: <field> <op> <'text' | #date# | number>.
        Private Function ParseFilter(ByVal AFilter As String) As List(Of FilterClause)
            ' Only " and " joins clauses in this stub. ADO's Filter also accepts Or and
            ' parentheses, which this parser never treats as joiners.
            Dim LClauses As New List(Of FilterClause)
            Dim LMask As String = JetSql.MaskLiterals(AFilter)
            Dim LStart As Integer = 0
            Dim LParts As New List(Of String)
            For Each LAnd As Match In Regex.Matches(LMask, "\s+and\s+", RegexOptions.IgnoreCase)
                LParts.Add(AFilter.Substring(LStart, LAnd.Index - LStart))
                LStart = LAnd.Index + LAnd.Length
            Next
            LParts.Add(AFilter.Substring(LStart))
            For Each LPart As String In LParts
                Dim LMatch As Match = Regex.Match(LPart, "^\s*(\[(?<n>[^\]]+)\]|(?<n>[^\s=<>]+))\s*(?<op><>|<=|>=|=|<|>|like\b)\s*(?<v>.*?)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If Not LMatch.Success Then Throw New ArgumentException("Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another: " & AFilter)
                Dim LClause As New FilterClause With {.Column = ColumnIndex(LMatch.Groups("n").Value), .Op = LMatch.Groups("op").Value.ToLowerInvariant()}
                Dim LText As String = LMatch.Groups("v").Value
                Dim LDate As Date
                If LText.StartsWith("'") AndAlso LText.EndsWith("'") AndAlso LText.Length >= 2 Then
                    LClause.Value = LText.Substring(1, LText.Length - 2).Replace("''", "'")
                ElseIf LText.StartsWith("#") AndAlso LText.EndsWith("#") AndAlso LText.Length >= 2 AndAlso JetSql.TryParseDate(LText.Substring(1, LText.Length - 2), LDate) Then
                    LClause.Value = LDate
                Else
                    Dim LNumber As Double
                    If Double.TryParse(LText, NumberStyles.Float, CultureInfo.InvariantCulture, LNumber) Then
                        LClause.Value = LNumber
                    Else
                        LClause.Value = LText
                    End If
                End If
                LClauses.Add(LClause)
            Next
            Return LClauses
        End Function

#End Region

    End Class

    ''' <summary>The columns of a Recordset: Count, Item(name or index) and For Each.</summary>
    Public Class Fields
        Implements IEnumerable

        Private ReadOnly MRs As Recordset

        Friend Sub New(ByVal ARs As Recordset)
            MRs = ARs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return MRs.MNames.Count
            End Get
        End Property

        ''' <summary>The Field; Fields(x) = v sets its Value.</summary>
        Default Public Property Item(ByVal Index As Object) As Object
            Get
                Return New Field(MRs, MRs.ColumnIndex(Index))
            End Get
            Set(ByVal value As Object)
                MRs.SetValue(MRs.ColumnIndex(Index), value)
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(MRs, i)).GetEnumerator()
        End Function

    End Class

    ''' <summary>One column of the current row: Name, Type (ADO DataTypeEnum) and Value.</summary>
    <DefaultMember("Value")>
    Public Class Field

        Private ReadOnly MRs As Recordset
        Private ReadOnly MIndex As Integer

        Friend Sub New(ByVal ARs As Recordset, ByVal AIndex As Integer)
            MRs = ARs
            MIndex = AIndex
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return MRs.MNames(MIndex)
            End Get
        End Property

        ''' <summary>7 adDate, 202 text, 203 memo, 3 integer, 5 double.</summary>
        Public ReadOnly Property Type As Integer
            Get
                Return MRs.MTypes(MIndex)
            End Get
        End Property

        ''' <summary>The value in the current row; NULL reads as DBNull.Value, Date columns as Date.</summary>
        Public Property Value As Object
            Get
                Return MRs.GetValue(MIndex)
            End Get
            Set(ByVal value As Object)
                MRs.SetValue(MIndex, value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function

    End Class

End Namespace
