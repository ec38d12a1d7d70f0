Imports System.IO
Namespace Global.Pelvera.Application.Logging
    ''' <summary>
    ''' Appends error lines to the product's log file, ErrorLogPath\ProductName & "ErrorLog.txt".
    ''' </summary>
    Public Interface IErrorLogWriter
        Property ProductName() As String
        Property ProductLongName() As String
        Property Version() As String
        ''' <summary>
        ''' The folder of the log file; "\" separators are accepted on every platform.
        ''' </summary>
        Property ErrorLogPath() As String
        Sub WriteToLog(ByVal source As String, ByVal method As String, ByVal procedure As String, ByVal message As String)
    End Interface
    ''' <summary>
    ''' Keeps the writer made last by CreateErrorLogWriter as the active one, used by code that has
    ''' no writer of its own (e.g. SPProcessStatusDialog); closing it leaves none active.
    ''' </summary>
    Public NotInheritable Class ErrorLogger
        Private Shared _activeErrorLogWriter As IErrorLogWriter
        Private Sub New()
        End Sub
        Public Shared Function CreateErrorLogWriter() As IErrorLogWriter
            Dim writer As New ErrorLogWriter()
            _activeErrorLogWriter = writer
            Return writer
        End Function
        Public Shared Sub CloseErrorLogWriter(ByVal errorLogWriter As IErrorLogWriter)
            If _activeErrorLogWriter Is errorLogWriter Then
                _activeErrorLogWriter = Nothing
            End If
        End Sub
        Public Shared ReadOnly Property ActiveErrorLogWriter() As IErrorLogWriter
            Get
                Return _activeErrorLogWriter
            End Get
        End Property
    End Class
    ''' <summary>
    ''' One line per call: time, source.method(procedure) and message, tab separated. A new file
    ''' starts with the product's long name and version. Logging never raises to the caller.
    ''' </summary>
    Friend Class ErrorLogWriter
        Implements IErrorLogWriter
        Private Shared ReadOnly SyncRoot As New Object
        Private _productName As String = ""
        Private _productLongName As String = ""
        Private _version As String = ""
        Private _errorLogPath As String = Environment.CurrentDirectory & "\Log"
        Public Property ProductName() As String Implements IErrorLogWriter.ProductName
            Get
                Return _productName
            End Get
            Set(ByVal value As String)
                _productName = value
            End Set
        End Property
        Public Property ProductLongName() As String Implements IErrorLogWriter.ProductLongName
            Get
                Return _productLongName
            End Get
            Set(ByVal value As String)
                _productLongName = value
            End Set
        End Property
        Public Property Version() As String Implements IErrorLogWriter.Version
            Get
                Return _version
            End Get
            Set(ByVal value As String)
                _version = value
            End Set
        End Property
        Public Property ErrorLogPath() As String Implements IErrorLogWriter.ErrorLogPath
            Get
                Return _errorLogPath
            End Get
            Set(ByVal value As String)
                _errorLogPath = value
            End Set
        End Property
        Public Sub WriteToLog(ByVal source As String, ByVal method As String, ByVal procedure As String, ByVal message As String) Implements IErrorLogWriter.WriteToLog
            Try
                Dim folder As String = _errorLogPath.Replace("\"c, Path.DirectorySeparatorChar)
                Dim logFile As String = Path.Combine(folder, _productName & "ErrorLog.txt")
                SyncLock SyncRoot
                    Directory.CreateDirectory(folder)
                    Using writer As New StreamWriter(logFile, True)
                        If writer.BaseStream.Length = 0 Then
                            writer.WriteLine(vbTab & vbTab & vbTab & _productLongName & " v" & _version)
                            writer.WriteLine(New String("-"c, 80))
                        End If
                        writer.WriteLine(Now & vbTab & source & "." & method & "(" & procedure & ")" & vbTab & message)
                    End Using
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
