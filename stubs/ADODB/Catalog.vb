' Stand-in for the ADOX.Catalog, Tables and Table COM classes (ADO Extensions for DDL and Security)
' over the Jet 4.0 provider: Create makes the .mdb path a new SQLite database, Tables lists its tables.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite
Imports ADODB

Namespace ADOX

    <ProgId("ADOX.Catalog")>
    Public Class Catalog

        Private MCn As Connection

        ''' <summary>Creates the database file named by the connection string's Data Source and opens it.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim LPath As String = JetSql.DataSourcePath(ConnectString)
            If File.Exists(LPath) Then Throw New IOException("Database already exists: " & LPath)
            MCn = New Connection()
            MCn.OpenNew(ConnectString)
            ' SQLite writes nothing until the first change; this makes the file a valid empty database.
            MCn.ExecuteNonQuery("PRAGMA user_version = 1", Nothing)
            Return MCn
        End Function

        ''' <summary>The open Connection the callers set (or the one Create opened).</summary>
        Public Property ActiveConnection As Object
            Get
                Return MCn
            End Get
            Set(ByVal value As Object)
                MCn = DirectCast(value, Connection)
            End Set
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                If MCn Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Dim LTables As New Tables()
                Using LCmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name", MCn.Sqlite)
                    Using LReader As SqliteDataReader = LCmd.ExecuteReader()
                        While LReader.Read()
                            Dim LName As String = LReader.GetString(0)
                            LTables.List.Add(New Table() With {.Name = LName, .Type = If(LName.StartsWith("sqlite_"), "SYSTEM TABLE", "TABLE")})
                        End While
                    End Using
                End Using
                Return LTables
            End Get
        End Property

    End Class

    ''' <summary>The tables of a Catalog, for For Each.</summary>
    Public Class Tables
        Implements IEnumerable

        Friend ReadOnly List As New List(Of Table)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function

    End Class

    ''' <summary>A table: Name and Type ("TABLE" for user tables).</summary>
    <ProgId("ADOX.Table")>
    Public Class Table
        Public Property Name As String
        Public Property Type As String = "TABLE"
    End Class

End Namespace
