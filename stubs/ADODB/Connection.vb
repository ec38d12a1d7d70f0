' Stand-in for the ADODB.Connection COM class (ActiveX Data Objects 2.x) over the Jet 4.0 provider,
' kept as a SQLite database at the .mdb path (see JetSql.vb for the SQL translation).
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    <ProgId("ADODB.Connection")>
    Public Class Connection

        Private MCn As SqliteConnection
        Private MConnectionString As String = ""

        ''' <summary>3 = adUseClient; kept only, every recordset is read whole into memory.</summary>
        Public Property CursorLocation As Integer = 2

        Public Property ConnectionString As String
            Get
                Return MConnectionString
            End Get
            Set(ByVal value As String)
                MConnectionString = value
            End Set
        End Property

        ''' <summary>1 (adStateOpen) or 0 (adStateClosed).</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(MCn Is Nothing, 0, 1)
            End Get
        End Property

        Public Sub Open(Optional ByVal AConnectionString As String = Nothing)
            If AConnectionString IsNot Nothing Then MConnectionString = AConnectionString
            MCn = OpenSqlite(DataSourcePath(MConnectionString), False)
        End Sub

        ' ADOX.Catalog.Create opens the new file through this.
        Friend Sub OpenNew(ByVal AConnectionString As String)
            MConnectionString = AConnectionString
            MCn = OpenSqlite(DataSourcePath(MConnectionString), True)
        End Sub

        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                If MCn Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return MCn
            End Get
        End Property

        ''' <summary>
        ''' Runs a statement. A SELECT gives an open Recordset; any other statement gives a closed one
        ''' and RecordsAffected holds the row count.
        ''' </summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Dim LRs As New Recordset()
            If Regex.IsMatch(CommandText, "^\s*\(*\s*select\b", RegexOptions.IgnoreCase) Then
                LRs.Open(CommandText, Me)
                RecordsAffected = LRs.RecordCount
            Else
                RecordsAffected = ExecuteNonQuery(JetSql.Translate(CommandText), Nothing)
            End If
            Return LRs
        End Function

        Friend Function ExecuteNonQuery(ByVal ASql As String, ByVal AParameters As List(Of Object)) As Integer
            Using LCmd As New SqliteCommand(ASql, Sqlite)
                If AParameters IsNot Nothing Then
                    For i As Integer = 0 To AParameters.Count - 1
                        LCmd.Parameters.Add(New SqliteParameter("@p" & i, AParameters(i)))
                    Next
                End If
                Return LCmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Function LastInsertRowId() As Long
            Using LCmd As New SqliteCommand("SELECT last_insert_rowid()", Sqlite)
                Return CLng(LCmd.ExecuteScalar())
            End Using
        End Function

        Public Sub Close()
            If MCn Is Nothing Then Return
            MCn.Close()
            MCn.Dispose()
            MCn = Nothing
        End Sub

    End Class

End Namespace
