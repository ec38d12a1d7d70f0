' Creates, opens and queries Jet/Access databases through late-bound ADOX and ADO COM objects, and
' writes a tab-separated error log. OpenConnection and OpenQuery supply HasData, while Zap and
' ExecuteQuery each open their own connection, run one statement and close it. The On Error
' handlers send failures to Log_Error and return False or Nothing to the caller instead of
' raising. Log_Error needs the log path and product flag given to the constructor or to
' SetLogPath.
Imports System.IO

Public Class clsGlobal

#Region "Variable and Constants Declarations"
    Const GCStr_Name As String = "clsGlobal"
    Private Name As String
    Private GStr_LogPath, GStr_AppFullName As String
    ''' <summary>
    ''' Only chooses the product label written into a new log's header.
    ''' </summary>
    Private GBln_IsWSS As Boolean
#End Region

#Region "Initialize"

    ''' <summary>
    ''' The log path must contain a backslash, because Log_Error takes the folder from the text
    ''' before the last one.
    ''' </summary>
    Sub New(ByVal AStr_LogPath As String, ByVal AStr_AppFullName As String, ByVal ABln_IsWSS As Boolean)
        GStr_LogPath = AStr_LogPath
        GStr_AppFullName = AStr_AppFullName
        GBln_IsWSS = ABln_IsWSS
    End Sub

#End Region

#Region "Create Access file"
    Function CreateMDB(ByVal AStr_Path As String) As Boolean
        On Error GoTo L0

        ' Starts as True; only the error handler sets it to False.
        CreateMDB = True

        'very old but reliable method to create an Access files
        Dim ObjCatalog As Object

1:      ObjCatalog = CreateObject("ADOX.Catalog")
2:      ObjCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AStr_Path)
3:      ObjCatalog.ActiveConnection.Close()
        ObjCatalog = Nothing

        Exit Function

L0:
        ' Err.Erl gives the numeric label of the last step reached (1, 2 or 3), so the log shows
        ' whether object creation, file creation or closing failed.
        Log_Error(GCStr_Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        CreateMDB = False
    End Function

#End Region

#Region "Open Connection"

    Function OpenConnection(ByVal AStr_DbName As String) As Object
        On Error GoTo l0

        ' CursorLocation 3 is ADO's client-side cursor setting.
        Dim ObjTempConnection As Object
1:      ObjTempConnection = CreateObject("ADODB.Connection")
2:      ObjTempConnection.CursorLocation = 3
3:      ObjTempConnection.Open("Provider=Microsoft.Jet.OleDB.4.0;Data Source=" & AStr_DbName)

        ' The caller owns the open connection and must close it.
        OpenConnection = ObjTempConnection
        Exit Function
l0:
        ' On failure the database name is logged and Nothing is returned, so a caller's next call
        ' on the connection fails into its own handler.
        Log_Error(GCStr_Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_DbName)
        ObjTempConnection = Nothing

        OpenConnection = Nothing
    End Function

#End Region

#Region "Open Query"

    ''' <summary>
    ''' Cursor type 2 and lock type 3 are ADO's dynamic cursor and optimistic locking.
    ''' </summary>
    Function OpenQuery(ByVal AStr_Query As String, ByVal AObj_Cn As Object) As Object
        On Error GoTo l0

        Dim lObj_Query As Object

1:      lObj_Query = CreateObject("ADODB.Recordset")
2:      lObj_Query.Open(AStr_Query, AObj_Cn, 2, 3)
3:      lObj_Query.Requery()
        ' Returning here skips the handler, so it runs only after an error.
        Return lObj_Query

l0:
        ' The Nothing check keeps the handler from raising a second error when no connection was
        ' supplied.
        Log_Error(GCStr_Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_Query & ", " & If(AObj_Cn Is Nothing, "", AObj_Cn.ConnectionString))
        lObj_Query = Nothing

        OpenQuery = Nothing
    End Function

#End Region

#Region "has data"
    Function HasData(ByVal AStr_Query As String, ByVal AStr_DBPath As String)
        Dim ObjDbCon, ObjRs As Object
        Dim Lbln_HasRows As Boolean
        ObjDbCon = OpenConnection(AStr_DBPath)
        ObjRs = OpenQuery(AStr_Query, ObjDbCon)
        ' A failed connection makes OpenQuery fail as well, so this one branch covers both
        ' failures.
        If ObjRs Is Nothing Then
            If ObjDbCon IsNot Nothing Then ObjDbCon.close()
            ObjDbCon = Nothing
            Return False
        End If
        ' This is True when the query yields at least one row.
        Lbln_HasRows = Not ObjRs.Eof
        ObjRs.close()
        ObjRs = Nothing
        ObjDbCon.close()
        ObjDbCon = Nothing
        Return Lbln_HasRows
    End Function
#End Region

#Region "Execute Query to delete data from CFG database"

    Function Zap(ByVal AStr_DBPath As String, ByVal AStr_Query As String, Optional ByVal AStr_Where As String = "") As Boolean
        On Error GoTo L0

        Zap = True
        Dim ObjDBCon As Object

        ObjDBCon = OpenConnection(AStr_DBPath)
        ' For example, Zap(path, "Items", "Id=5") runs "Delete from Items where Id=5". An empty
        ' where clause deletes every row in the table.
        ObjDBCon.Execute("Delete from " & AStr_Query & IIf(AStr_Where <> "", " where ", "") & AStr_Where)
        ObjDBCon.close()
        ObjDBCon = Nothing
        Exit Function


L0:
        Log_Error(GCStr_Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_DBPath & "," & AStr_Query & ", " & AStr_Where)
        ' State 0 means closed, so only a connection that is still open gets closed here.
        If ObjDBCon IsNot Nothing AndAlso ObjDBCon.State <> 0 Then ObjDBCon.close()
        ObjDBCon = Nothing
        Zap = False
    End Function

#End Region

#Region "Execute Query to update data in CFG database"

    Function ExecuteQuery(ByVal AStr_Query As String, ByVal AStr_DBPath As String) As Boolean
        On Error GoTo L0

        ExecuteQuery = True
        Dim ObjCn As Object

        ObjCn = OpenConnection(AStr_DBPath)
        ObjCn.Execute(AStr_Query)
        ObjCn.Close()
        ObjCn = Nothing

        Exit Function
L0:
        ' These entries are labelled "modFunctions.ExecuteQuery", not with this class's name.
        Log_Error("modFunctions", "ExecuteQuery", Err.Erl, Err.Number, Err.Description, AStr_Query & "," & AStr_DBPath)
        If ObjCn IsNot Nothing AndAlso ObjCn.State <> 0 Then ObjCn.Close()
        ObjCn = Nothing
        ExecuteQuery = False
    End Function

#End Region

#Region "Set log path"
    Sub SetLogPath(ByVal AStr_LogPath As String)
        GStr_LogPath = AStr_LogPath
    End Sub
#End Region

#Region "Logging Errors"
    Public Sub Log_Error(ByVal AStr_ModuleName As String, ByVal AStr_MethodName As String, ByVal AStr_LineNo As String, ByVal AStr_ErrNo As String, ByVal AStr_ErrDesc As String, Optional ByVal AStr_Args As String = "")

        ' Builds one entry, such as "clsGlobal.OpenQuery(sql, conn)", then a tab, the label, a
        ' tab, the error number, a tab and the description.
        Log_Error(AStr_ModuleName & "." & AStr_MethodName & "(" & AStr_Args & ")" & vbTab & AStr_LineNo & vbTab & AStr_ErrNo & vbTab & AStr_ErrDesc)

    End Sub

    Public Sub Log_Error(ByVal AStr_info As String)
        ' Resume Next means logging never raises, and any step that fails is skipped.
        On Error Resume Next
        Dim IsExistingLog As Boolean
        Dim i As Short
        Dim LStr_Dir As String

        Dim lstr_ProductName As String
        lstr_ProductName = IIf(GBln_IsWSS, "Windows SharePoint Services", "SharePoint Portal Server")

        ' For example, "D:\Logs\run.log" gives the folder "D:\Logs".
        LStr_Dir = Mid(GStr_LogPath, 1, InStrRev(GStr_LogPath, "\") - 1)

        If Not CheckAndCreateDir(LStr_Dir) Then Exit Sub

        IsExistingLog = File.Exists(GStr_LogPath)

        If IsExistingLog = True Then
            ' An empty file is treated as new, so the header gets written to it.
            If FileLen(GStr_LogPath) = 0 Then IsExistingLog = False

        End If

        If IsExistingLog = False Then
            i = FreeFile()
            ' Output mode truncates the file. It then gets a header with the app name, OS details
            ' from WMI and SharePoint server details, framed by 80-dash lines.
            FileOpen(i, GStr_LogPath, OpenMode.Output)
            PrintLine(i, vbTab & vbTab & vbTab & GStr_AppFullName)
            PrintLine(i, Replace(Space(80), " ", "-"))

            Dim lObj_OS As OperatingSystem = System.Environment.OSVersion
            Dim lObj_Ver As Version = lObj_OS.Version
            Dim oquery As New Management.SelectQuery("Win32_OperatingSystem")
            Dim osearch As New Management.ManagementObjectSearcher(oquery)
            Dim moItem As New Management.ManagementObject

            PrintLine(i, "Operating System Details")
            PrintLine(i, "OS Version = " & lObj_Ver.Major.ToString & "." & lObj_Ver.Minor.ToString & "." & lObj_Ver.Revision)
            PrintLine(i, "OS Build No. = " & lObj_Ver.Build.ToString)
            PrintLine(i, "Platform = " & lObj_OS.Platform.ToString)
            ' Writes one pair of lines for each Win32_OperatingSystem instance that WMI returns.
            For Each moItem In osearch.Get()
                PrintLine(i, "Windows Service Pack = " & moItem("ServicePackMajorVersion").ToString)
                PrintLine(i, "Language of the OS = " & moItem("oslanguage").ToString)
            Next

            Dim lObj_Admin As New Microsoft.SharePoint.Administration.SPGlobalAdmin
            Dim lObj_Lang As Microsoft.SharePoint.SPLanguage = lObj_Admin.ServerLanguage
            PrintLine(i, "Language of SharePoint = " & lObj_Lang.DisplayName.ToString)
            PrintLine(i, "SharePoint Type = " & lstr_ProductName)
            PrintLine(i, "Version of SharePoint service  = " & lObj_Admin.Version.ToString)

            lObj_Admin.Close()
            lObj_Admin.Dispose()
            lObj_Admin = Nothing

            PrintLine(i, Replace(Space(80), " ", "-"))
            PrintLine(i, vbCrLf)
        Else
            i = FreeFile()
            FileOpen(i, GStr_LogPath, OpenMode.Append)
        End If

        ' With empty info nothing is appended, so Log_Error("") only creates the file and its
        ' header.
        If Len(AStr_info) > 0 Then PrintLine(i, Now() & vbTab & AStr_info)

        FileClose(i)

    End Sub

#End Region

#Region "Check whether folder is existing or not, if not then create full folder hierarchy"
    Function CheckAndCreateDir(ByVal AStr_Dir As String) As Boolean
        Try
            ' CreateDirectory builds every missing parent folder. Any exception gives False, and
            ' Log_Error then quietly skips writing.
            If Not Directory.Exists(AStr_Dir) Then Directory.CreateDirectory(AStr_Dir)
        Catch
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "Quotes"
    Function Quotes(ByVal Data) As String
        ' Doubles embedded quotes, so O'Brien becomes 'O''Brien', ready to use as an SQL literal.
        Quotes = "'" & Replace(Data, "'", "''") & "'"
    End Function

#End Region

End Class ' END CLASS DEFINITION Global
