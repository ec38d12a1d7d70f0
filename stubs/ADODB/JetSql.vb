' Stand-in for the Microsoft Jet 4.0 OLE DB provider behind ADODB/ADOX: the .mdb file named in
' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=<path>" is kept as a SQLite database (Mono.Data.Sqlite),
' and the Jet SQL the callers send is translated on the way in. Translation rules:
'   #date#                  -> 'yyyy-MM-dd HH:mm:ss' (dates are stored as that text)
'   DELETE * FROM           -> DELETE FROM
'   bare Values / Option    -> [Values] / [Option] ("Values(" of INSERT stays)
'   SELECT [DISTINCT] TOP n -> the same select with LIMIT n at its end
'   CREATE/ALTER TABLE types: Text(n), String -> VARCHAR(n) COLLATE NOCASE; Memo -> TEXT COLLATE NOCASE;
'                           Number, Double, Float, Single -> DOUBLE; Integer, Long, Int -> INTEGER;
'                           Date, DateTime -> ISODATE TEXT
'   Jet functions LCase, UCase, Format(x, 'fmt'), IIf run as SQLite functions; Trim, Count, Sum, Max,
'   LIKE with % (case-insensitive), IN, GROUP BY, HAVING and derived tables run as they are.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Friend Module JetSql

        ' ADO DataTypeEnum codes reported by Field.Type.
        Friend Const adInteger As Integer = 3
        Friend Const adDouble As Integer = 5
        Friend Const adDate As Integer = 7
        Friend Const adBigInt As Integer = 20
        Friend Const adVarWChar As Integer = 202
        Friend Const adLongVarWChar As Integer = 203

        Friend Const IsoFormat As String = "yyyy-MM-dd HH:mm:ss"
        Friend Const RowIdColumn As String = "__adodb_rowid"

        Private ReadOnly IsoPattern As New Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}$")
        Private FunctionsRegistered As Boolean

        ''' <summary>Registers the Jet functions with SQLite once, before the first connection opens.</summary>
        Friend Sub RegisterFunctions()
            If FunctionsRegistered Then Return
            SqliteFunction.RegisterFunction(GetType(JetLCase))
            SqliteFunction.RegisterFunction(GetType(JetUCase))
            SqliteFunction.RegisterFunction(GetType(JetFormat))
            SqliteFunction.RegisterFunction(GetType(JetIIf))
            FunctionsRegistered = True
        End Sub

        ''' <summary>The Data Source of a Jet connection string, as a path the native SQLite library can open.</summary>
        Friend Function DataSourcePath(ByVal AConnectionString As String) As String
            Dim LMatch As Match = Regex.Match(AConnectionString, "Data\s+Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            If Not LMatch.Success Then Throw New ArgumentException("Connection string has no Data Source: " & AConnectionString)
            Dim LPath As String = LMatch.Groups(1).Value.Trim().Trim(""""c)
            If Path.DirectorySeparatorChar <> "\"c Then LPath = LPath.Replace("\"c, "/"c)
            Return MatchFileCase(LPath)
        End Function

        ' MONO_IOMAP lets managed code find "ARKSP_global.mdb" as "ARKSP_Global.mdb"; SQLite does not, so
        ' an existing file whose name differs only in case is used instead.
        Private Function MatchFileCase(ByVal APath As String) As String
            Try
                If File.Exists(APath) Then Return APath
                Dim LDir As String = Path.GetDirectoryName(APath)
                If LDir = "" Then LDir = "."
                If Not Directory.Exists(LDir) Then Return APath
                For Each LFile As String In Directory.GetFiles(LDir)
                    If String.Equals(Path.GetFileName(LFile), Path.GetFileName(APath), StringComparison.OrdinalIgnoreCase) Then Return LFile
                Next
            Catch
            End Try
            Return APath
        End Function

        Friend Function OpenSqlite(ByVal APath As String, ByVal ACreate As Boolean) As SqliteConnection
            RegisterFunctions()
            Dim LCn As New SqliteConnection("Data Source=" & APath & ";Version=3;FailIfMissing=" & If(ACreate, "False", "True") & ";Default Timeout=30")
            LCn.Open()
            Return LCn
        End Function

#Region "Translation"

        ''' <summary>Translates one Jet SQL statement to SQLite.</summary>
        Friend Function Translate(ByVal ASql As String) As String
            Dim LSql As String = ReplaceDateLiterals(ASql)
            Dim LMask As String = MaskLiterals(LSql)
            Dim LEdits As New List(Of Edit)

            Dim LDelete As Match = Regex.Match(LMask, "^\s*delete\s+\*\s*from\b", RegexOptions.IgnoreCase)
            If LDelete.Success Then LEdits.Add(New Edit(LDelete.Index, LDelete.Length, "DELETE FROM"))

            If Regex.IsMatch(LMask, "^\s*(create|alter)\s+table\b", RegexOptions.IgnoreCase) Then
                For Each LType As Match In Regex.Matches(LMask, "\b(text|string|memo|number|double|float|single|integer|long|int|datetime|date)\b(\s*\(\s*(\d+)\s*\))?", RegexOptions.IgnoreCase)
                    LEdits.Add(New Edit(LType.Index, LType.Length, SqliteType(LType.Groups(1).Value, LType.Groups(3).Value)))
                Next
            Else
                For Each LWord As Match In Regex.Matches(LMask, "\b(values|option)\b(?!\s*\()", RegexOptions.IgnoreCase)
                    LEdits.Add(New Edit(LWord.Index, LWord.Length, "[" & LWord.Value & "]"))
                Next
                For Each LTop As Match In Regex.Matches(LMask, "\bselect\s+(distinct\s+)?(top\s+(\d+)\s+)", RegexOptions.IgnoreCase)
                    LEdits.Add(New Edit(LTop.Groups(2).Index, LTop.Groups(2).Length, ""))
                    LEdits.Add(New Edit(EndOfSelect(LMask, LTop.Index), 0, " LIMIT " & LTop.Groups(3).Value))
                Next
            End If

            Return ApplyEdits(LSql, LEdits)
        End Function

        Private Function SqliteType(ByVal AJetType As String, ByVal ASize As String) As String
            Select Case AJetType.ToLowerInvariant()
                Case "text", "string"
                    Return "VARCHAR(" & If(ASize = "", "255", ASize) & ") COLLATE NOCASE"
                Case "memo"
                    Return "TEXT COLLATE NOCASE"
                Case "number", "double", "float", "single"
                    Return "DOUBLE"
                Case "integer", "long", "int"
                    Return "INTEGER"
                Case Else
                    Return "ISODATE TEXT"
            End Select
        End Function

        ''' <summary>The ADO type of a result column, from its SQLite declared type.</summary>
        Friend Function AdoType(ByVal ADeclaredType As String) As Integer
            Dim LType As String = If(ADeclaredType, "").ToUpperInvariant()
            If LType.StartsWith("VARCHAR") Then Return adVarWChar
            If LType.StartsWith("TEXT") Then Return adLongVarWChar
            If LType.StartsWith("DOUBLE") Then Return adDouble
            If LType.StartsWith("INTEGER") Then Return adInteger
            If LType.StartsWith("ISODATE") Then Return adDate
            Return 0
        End Function

        ' The end of the select that starts at AStart: the ")" closing its parentheses level, or the end.
        Private Function EndOfSelect(ByVal AMask As String, ByVal AStart As Integer) As Integer
            Dim LDepth As Integer = 0
            For i As Integer = AStart To AMask.Length - 1
                If AMask(i) = "("c Then
                    LDepth += 1
                ElseIf AMask(i) = ")"c Then
                    If LDepth = 0 Then Return i
                    LDepth -= 1
                End If
            Next
            Return AMask.TrimEnd().Length
        End Function

        ' #date# literals outside strings and brackets become ISO text literals.
        Private Function ReplaceDateLiterals(ByVal ASql As String) As String
            If ASql.IndexOf("#"c) < 0 Then Return ASql
            Dim LOut As New StringBuilder
            Dim i As Integer = 0
            While i < ASql.Length
                Dim c As Char = ASql(i)
                If c = "'"c OrElse c = "["c Then
                    Dim LEnd As Integer = LiteralEnd(ASql, i)
                    LOut.Append(ASql, i, LEnd - i)
                    i = LEnd
                ElseIf c = "#"c Then
                    Dim LClose As Integer = ASql.IndexOf("#"c, i + 1)
                    Dim LDate As Date
                    If LClose > i AndAlso TryParseDate(ASql.Substring(i + 1, LClose - i - 1).Trim(), LDate) Then
                        LOut.Append("'" & LDate.ToString(IsoFormat, CultureInfo.InvariantCulture) & "'")
                        i = LClose + 1
                    Else
                        LOut.Append(c)
                        i += 1
                    End If
                Else
                    LOut.Append(c)
                    i += 1
                End If
            End While
            Return LOut.ToString()
        End Function

        Friend Function TryParseDate(ByVal AText As String, ByRef ADate As Date) As Boolean
            If Date.TryParseExact(AText, IsoFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, ADate) Then Return True
            If Date.TryParse(AText, CultureInfo.CurrentCulture, DateTimeStyles.None, ADate) Then Return True
            If Date.TryParse(AText, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, ADate) Then Return True
            Return Date.TryParse(AText, CultureInfo.InvariantCulture, DateTimeStyles.None, ADate)
        End Function

        ' Position after the '...' string or [...] name that starts at AStart.
        Private Function LiteralEnd(ByVal ASql As String, ByVal AStart As Integer) As Integer
            If ASql(AStart) = "["c Then
                Dim LClose As Integer = ASql.IndexOf("]"c, AStart + 1)
                Return If(LClose < 0, ASql.Length, LClose + 1)
            End If
            Dim i As Integer = AStart + 1
            While i < ASql.Length
                If ASql(i) = "'"c Then
                    If i + 1 < ASql.Length AndAlso ASql(i + 1) = "'"c Then
                        i += 2
                        Continue While
                    End If
                    Return i + 1
                End If
                i += 1
            End While
            Return ASql.Length
        End Function

        ' The same text with the insides of strings and bracketed names blanked, for searching.
        Friend Function MaskLiterals(ByVal ASql As String) As String
            Dim LMask As Char() = ASql.ToCharArray()
            Dim i As Integer = 0
            While i < ASql.Length
                If ASql(i) = "'"c OrElse ASql(i) = "["c Then
                    Dim LEnd As Integer = LiteralEnd(ASql, i)
                    For j As Integer = i + 1 To LEnd - 2
                        LMask(j) = "x"c
                    Next
                    i = LEnd
                Else
                    i += 1
                End If
            End While
            Return New String(LMask)
        End Function

        Private Class Edit
            Public Position, Length As Integer
            Public Text As String
            Public Sub New(ByVal APosition As Integer, ByVal ALength As Integer, ByVal AText As String)
                Position = APosition : Length = ALength : Text = AText
            End Sub
        End Class

        Private Function ApplyEdits(ByVal ASql As String, ByVal AEdits As List(Of Edit)) As String
            Dim LOut As New StringBuilder(ASql)
            AEdits.Sort(Function(a, b) b.Position.CompareTo(a.Position))
            For Each LEdit As Edit In AEdits
                LOut.Remove(LEdit.Position, LEdit.Length)
                LOut.Insert(LEdit.Position, LEdit.Text)
            Next
            Return LOut.ToString()
        End Function

        ''' <summary>
        ''' For "SELECT cols FROM table [WHERE ...] [ORDER BY ...]" (one table, no DISTINCT, grouping or
        ''' expressions), the table name, and the query with the rowid appended so rows can be written back.
        ''' </summary>
        Friend Function UpdatableSource(ByVal ASql As String, ByRef ATable As String) As String
            ATable = Nothing
            Dim LMask As String = MaskLiterals(ASql)
            Dim LMatch As Match = Regex.Match(LMask, "^\s*select\s+(?<cols>.+?)\s+from\s+(?<tbl>\[[^\]]*\]|[A-Za-z_][A-Za-z0-9_]*)\s*(?<rest>(where\b.*|order\s+by\b.*)?)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not LMatch.Success Then Return ASql
            Dim LCols As String = LMatch.Groups("cols").Value
            If Regex.IsMatch(LCols, "^\s*(distinct|top)\b|\(", RegexOptions.IgnoreCase) Then Return ASql
            If Regex.IsMatch(LMatch.Groups("rest").Value, "\b(group\s+by|having|union|select)\b", RegexOptions.IgnoreCase) Then Return ASql
            ATable = ASql.Substring(LMatch.Groups("tbl").Index, LMatch.Groups("tbl").Length).Trim("["c, "]"c)
            Dim LAt As Integer = LMatch.Groups("cols").Index + LMatch.Groups("cols").Length
            Return ASql.Substring(0, LAt) & ", _rowid_ AS [" & RowIdColumn & "]" & ASql.Substring(LAt)
        End Function

#End Region

#Region "Values"

        ''' <summary>A value read from SQLite as ADO returns it for a column of the given ADO type.</summary>
        Friend Function FromDb(ByVal AValue As Object, ByVal AAdoType As Integer) As Object
            If AValue Is Nothing OrElse TypeOf AValue Is DBNull Then Return DBNull.Value
            If TypeOf AValue Is String AndAlso (AAdoType = adDate OrElse AAdoType = 0) Then
                Dim LDate As Date
                If IsoPattern.IsMatch(CStr(AValue)) AndAlso Date.TryParseExact(CStr(AValue), IsoFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, LDate) Then Return LDate
            End If
            If TypeOf AValue Is Long Then
                Dim LLong As Long = CLng(AValue)
                If AAdoType = adDouble Then Return CDbl(LLong)
                If LLong >= Integer.MinValue AndAlso LLong <= Integer.MaxValue Then Return CInt(LLong)
            End If
            Return AValue
        End Function

        ''' <summary>The ADO type guessed from a value, for result columns with no declared type.</summary>
        Friend Function AdoTypeOfValue(ByVal AValue As Object) As Integer
            If TypeOf AValue Is Date Then Return adDate
            If TypeOf AValue Is Integer Then Return adInteger
            If TypeOf AValue Is Long Then Return adBigInt
            If TypeOf AValue Is Double OrElse TypeOf AValue Is Single OrElse TypeOf AValue Is Decimal Then Return adDouble
            Return adVarWChar
        End Function

        ''' <summary>A value to store in a column of the given ADO type, converted as Jet would.</summary>
        Friend Function ToDb(ByVal AValue As Object, ByVal AAdoType As Integer) As Object
            ' Nothing arrives as Empty, which a text column takes as a zero-length string (queries match it with = '').
            If AValue Is Nothing AndAlso (AAdoType = adVarWChar OrElse AAdoType = adLongVarWChar) Then Return ""
            If AValue Is Nothing OrElse TypeOf AValue Is DBNull Then Return DBNull.Value
            Select Case AAdoType
                Case adDate
                    Dim LDate As Date
                    If TypeOf AValue Is Date Then
                        LDate = CDate(AValue)
                    ElseIf Not TryParseDate(CStr(AValue), LDate) Then
                        Throw New InvalidCastException("Data type mismatch: '" & CStr(AValue) & "' is not a date.")
                    End If
                    Return LDate.ToString(IsoFormat, CultureInfo.InvariantCulture)
                Case adVarWChar, adLongVarWChar
                    Return CStr(AValue)
                Case adInteger, adDouble
                    If TypeOf AValue Is Boolean Then Return If(CBool(AValue), -1, 0)
                    ' Jet rounds a fraction stored in a Long column (to even, as CInt does).
                    If AAdoType = adInteger AndAlso Not TypeOf AValue Is Date AndAlso IsNumeric(AValue) Then Return CInt(AValue)
                    If TypeOf AValue Is Decimal Then Return CDbl(AValue)
                    Return AValue
            End Select
            If TypeOf AValue Is Date Then Return CDate(AValue).ToString(IsoFormat, CultureInfo.InvariantCulture)
            Return AValue
        End Function

        Private Function AsDate(ByVal AValue As Object, ByRef ADate As Date) As Boolean
            If TypeOf AValue Is Date Then
                ADate = CDate(AValue)
                Return True
            End If
            Return TypeOf AValue Is String AndAlso IsoPattern.IsMatch(CStr(AValue)) AndAlso
                Date.TryParseExact(CStr(AValue), IsoFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, ADate)
        End Function

        ''' <summary>Compares a field value with a filter value the way Jet compares them (text without case).</summary>
        Friend Function CompareValues(ByVal ALeft As Object, ByVal ARight As Object) As Integer
            Dim LDateLeft, LDateRight As Date
            If AsDate(ALeft, LDateLeft) AndAlso AsDate(ARight, LDateRight) Then Return LDateLeft.CompareTo(LDateRight)
            If IsNumericValue(ALeft) AndAlso IsNumericValue(ARight) Then Return CDbl(ALeft).CompareTo(CDbl(ARight))
            Return String.Compare(CStr(ALeft), CStr(ARight), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function IsNumericValue(ByVal AValue As Object) As Boolean
            Return TypeOf AValue Is Integer OrElse TypeOf AValue Is Long OrElse TypeOf AValue Is Double OrElse
                TypeOf AValue Is Single OrElse TypeOf AValue Is Decimal OrElse TypeOf AValue Is Short
        End Function

#End Region

#Region "Jet functions"

        <SqliteFunction(Name:="LCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class JetLCase
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
                Return Convert.ToString(args(0), CultureInfo.InvariantCulture).ToLowerInvariant()
            End Function
        End Class

        <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class JetUCase
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
                Return Convert.ToString(args(0), CultureInfo.InvariantCulture).ToUpperInvariant()
            End Function
        End Class

        ' Format(value, 'pattern'): dates (stored as ISO text) and numbers through VB's Format.
        <SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class JetFormat
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
                Dim LPattern As String = If(TypeOf args(1) Is DBNull, "", CStr(args(1)))
                Dim LDate As Date
                If AsDate(args(0), LDate) Then Return Microsoft.VisualBasic.Format(LDate, LPattern)
                Return Microsoft.VisualBasic.Format(args(0), LPattern)
            End Function
        End Class

        ' IIf(condition, true part[, false part]); SQLite gives conditions as 1, 0 or NULL.
        <SqliteFunction(Name:="IIF", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class JetIIf
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Dim LCondition As Boolean = False
                If args.Length > 0 AndAlso Not (args(0) Is Nothing OrElse TypeOf args(0) Is DBNull) Then
                    LCondition = If(TypeOf args(0) Is String, Val(args(0)) <> 0, CDbl(args(0)) <> 0)
                End If
                If LCondition Then Return If(args.Length > 1, args(1), DBNull.Value)
                Return If(args.Length > 2, args(2), DBNull.Value)
            End Function
        End Class

#End Region

    End Module

End Namespace
