' Stand-in for the IIS logging utility (MSWC.IISLog, IISLog.LogScriptingClass): reads IIS log
' files in the W3C extended log file format.
Imports System.Globalization
Imports System.IO

Namespace IISLog

    Public Enum IOMode
        ForReading = 1
    End Enum

    Public Class LogScriptingClass

        Private MReader As StreamReader
        Private MFields As String() = New String() {}
        Private MValues As String() = New String() {}
        Private MAtEnd As Boolean = True

        ' FileName is one log file. Only the W3C extended format is read; the other formats
        ' raise an error, as a missing logging module does.
        Public Sub OpenLogFile(ByVal FileName As String, Optional ByVal IOMode As IOMode = IOMode.ForReading, Optional ByVal ServiceName As String = "", Optional ByVal ServiceInstance As Integer = 0, Optional ByVal OutputLogFileFormat As String = "")
            If OutputLogFileFormat <> "" AndAlso Not OutputLogFileFormat.StartsWith("W3C", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("The log file format '" & OutputLogFileFormat & "' cannot be read.")
            End If
            CloseLogFiles(IOMode.ForReading)
            MReader = New StreamReader(FileName)
            MAtEnd = False
            MFields = New String() {}
            MValues = New String() {}
        End Sub

        ' Moves to the next record; past the last one AtEndOfLog turns True.
        Public Sub ReadLogRecord()
            If MReader Is Nothing Then MAtEnd = True : Exit Sub
            Do
                Dim line As String = MReader.ReadLine()
                If line Is Nothing Then
                    MAtEnd = True
                    MValues = New String() {}
                    Exit Sub
                End If
                If line.StartsWith("#Fields:", StringComparison.OrdinalIgnoreCase) Then
                    MFields = line.Substring(8).Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Continue Do
                End If
                If line.StartsWith("#") OrElse line.Trim() = "" Then Continue Do
                MValues = line.Split(" "c)
                Exit Sub
            Loop
        End Sub

        Public ReadOnly Property AtEndOfLog As Boolean
            Get
                Return MAtEnd
            End Get
        End Property

        Public Sub CloseLogFiles(Optional ByVal IOMode As IOMode = IOMode.ForReading)
            If MReader IsNot Nothing Then MReader.Dispose()
            MReader = Nothing
            MAtEnd = True
        End Sub

        ' The value of a W3C field of the current record; "-" (no value) gives Nothing.
        Private Function Field(ByVal name As String) As String
            Dim i As Integer = Array.FindIndex(MFields, Function(f) String.Equals(f, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 OrElse i >= MValues.Length Then Return Nothing
            If MValues(i) = "-" Then Return Nothing
            Return MValues(i)
        End Function

        Public ReadOnly Property URIStem As Object
            Get
                Return Field("cs-uri-stem")
            End Get
        End Property

        Public ReadOnly Property UserName As Object
            Get
                Return Field("cs-username")
            End Get
        End Property

        Public ReadOnly Property ClientIP As Object
            Get
                Return Field("c-ip")
            End Get
        End Property

        ' W3C log times are UTC.
        Public ReadOnly Property DateTime As DateTime
            Get
                Dim d As String = Field("date")
                Dim t As String = Field("time")
                If d Is Nothing Then Return System.DateTime.MinValue
                Dim v As DateTime = System.DateTime.ParseExact(d & " " & If(t, "00:00:00"), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal)
                Return System.DateTime.SpecifyKind(v, DateTimeKind.Utc)
            End Get
        End Property
    End Class

End Namespace

' The same classes as imported through the COM interop assembly's name (Interop.IISLog).
Namespace Interop.IISLog
    Public Class LogScriptingClass
        Inherits Global.IISLog.LogScriptingClass
    End Class
End Namespace
