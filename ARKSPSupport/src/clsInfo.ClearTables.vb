' Empties the data tables of a database reached through clsGlobal's connection helpers, checks
' whether a named table exists in a Jet database, and reads report header and tab data back as
' delimited strings. ClearAllTables opens one connection, hands it in turn to five Clear subs that
' each run unconditional DELETE statements, then closes it. Every Clear sub runs under On Error
' Resume Next, so a missing table or a failed delete is skipped and the later deletes still run.
' TableExists opens its own ADO connection, and each report reader opens and closes its own
' connection per call, returning an empty string on failure.
Imports JalreNo

Partial Public Class clsInfo

    ''' <summary>
    ''' Every path ends with True: an unopened connection returns True at once, and an error is
    ''' logged and then resumed at the next statement, so execution still reaches the final
    ''' assignment.
    ''' </summary>
    Public Shared Function ClearAllTables(ByVal AObj_Global As clsGlobal, ByVal AStr_DbPath As String) As Object
        On Error GoTo PROC_ERR

        Dim AObj_Cn As Object = AObj_Global.OpenConnection(AStr_DbPath)
        If AObj_Cn Is Nothing Then Return True

        ' The groups share the one open connection; because each sub traps its own errors, a
        ' failure inside one group neither stops the next group nor reaches the handler below.
        Call ClearSSOTables(AObj_Cn)
        Call ClearPortalTables(AObj_Cn)
        Call ClearVirtualServerTables(AObj_Cn)
        Call ClearSiteTables(AObj_Cn)
        Call ClearListTables(AObj_Cn)

        ' The connection is closed here only after all five groups have run on it.
        AObj_Cn.Close()
        AObj_Cn = Nothing
        ClearAllTables = True
        Exit Function

PROC_ERR:
        Call AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function

    Public Shared Sub ClearSSOTables(ByVal AObjCn)
        ' Errors are neither logged nor returned, so the caller cannot tell which deletes
        ' succeeded.
        On Error Resume Next
        AObjCn.Execute("Delete From tblSSO_Application_Definitions")
        AObjCn.Execute("Delete From tblSSO_Server_Settings")
    End Sub
    ''' <summary>
    ''' Same pattern as the SSO group: each DELETE is attempted whatever happened to the one before.
    ''' </summary>
    Public Shared Sub ClearPortalTables(ByVal AObjCn As Object)
        On Error Resume Next
        AObjCn.Execute("Delete From tblPortal_Audience")
        AObjCn.Execute("Delete From tblPortal_Search_Scopes")
        AObjCn.Execute("Delete From tblPortal_Keywords")
        AObjCn.Execute("Delete From tblPortal_Portal_Users")
        AObjCn.Execute("Delete From tblPortal_UsersProfile")
        AObjCn.Execute("Delete From tblPortal_Personal_Sites")
    End Sub
    Public Shared Sub ClearVirtualServerTables(ByVal AObjCn As Object)
        On Error Resume Next
        AObjCn.Execute("Delete From tblVirtualServer_Summary")
        AObjCn.Execute("Delete From tblVirtualServer_Site_Summary")
        AObjCn.Execute("Delete From tblVirtualServer_General")
        AObjCn.Execute("Delete From tblVirtualServer_E_Mail_Settings")
        AObjCn.Execute("Delete From tblVirtualServer_Managed_Paths")
        AObjCn.Execute("Delete From tblVirtualServer_Content_Database")
        AObjCn.Execute("Delete From tblVirtualServer_Data_Retrieval")
        AObjCn.Execute("Delete From tblVirtualServer_Quota")
        AObjCn.Execute("Delete From tblVirtualServer_Page_Visits")
        AObjCn.Execute("Delete From tblVirtualServer_User_Rights")
    End Sub
    ''' <summary>
    ''' Takes the connection untyped, like ClearSSOTables, so Execute is late-bound.
    ''' </summary>
    Public Shared Sub ClearSiteTables(ByVal AObjCn)
        On Error Resume Next
        AObjCn.Execute("Delete From tblSiteStatus")
        AObjCn.Execute("Delete From tblSite_Summary")
        AObjCn.Execute("Delete From tblSite_Configuration")
        AObjCn.Execute("Delete From tblSite_Hits_Summary")
        AObjCn.Execute("Delete From tblSite_TempUsage")
        AObjCn.Execute("Delete From tblSite_Alerts")
        AObjCn.Execute("Delete From tblSite_Users")
        AObjCn.Execute("Delete From tblSite_Site_Groups")
        AObjCn.Execute("Delete From tblSite_CrossSite_Groups")
        AObjCn.Execute("Delete From tblSiteUsage_Files")
        AObjCn.Execute("Delete From tblSiteUsage_Users")
        AObjCn.Execute("Delete From tblSite_WebPages")
        AObjCn.Execute("Delete From tblSite_WebParts")
        AObjCn.Execute("Delete From tblSite_Template")
    End Sub
    ''' <summary>
    ''' The largest group; as in the others, the order of the deletes has no effect on whether each
    ''' one is attempted.
    ''' </summary>
    Public Shared Sub ClearListTables(ByVal AObjCn As Object)
        On Error Resume Next
        AObjCn.Execute("Delete From tblList_Summary")
        AObjCn.Execute("Delete From tblList_General")
        AObjCn.Execute("Delete From tblList_Columns")
        AObjCn.Execute("Delete From tblList_Views")
        AObjCn.Execute("Delete From tblList_Template")
        AObjCn.Execute("Delete From tblList_File_Types")
        AObjCn.Execute("Delete From tblList_All_Folder_Items")
        AObjCn.Execute("Delete From tblList_Modified_Dates")
        AObjCn.Execute("Delete From tblList_File_Versions")
        AObjCn.Execute("Delete From tblList_Users")
        AObjCn.Execute("Delete From tblList_New_Items")
        AObjCn.Execute("Delete From tblList_Modified_Items")
        AObjCn.Execute("Delete From tblList_Deleted_Items")
        AObjCn.Execute("Delete From tblList_Accessed_Items")
        AObjCn.Execute("Delete From tblList_Hits_Summary")
        AObjCn.Execute("Delete From tblList_Top_Items")
        AObjCn.Execute("Delete From tblList_Top_Size")
        AObjCn.Execute("Delete From tblList_Stale_Lists")
        AObjCn.Execute("Delete From tblList_Unused_Lists")
    End Sub
    ''' <summary>
    ''' Connects straight to the path through the Jet 4.0 OLE DB provider instead of
    ''' clsGlobal.OpenConnection, so strDBName must be a file path Jet can open; an empty name
    ''' returns False without connecting.
    ''' </summary>
    Public Shared Function TableExists(ByVal AObjGlobal As clsGlobal, ByVal strDBName As String, ByVal AStr_Table As String) As Boolean
        On Error GoTo PROC_ERR
        TableExists = False
        If Len(strDBName) = 0 Then Exit Function

        Dim ObjAdox 'ADOX.Catalog
        Dim ObjTable 'ADOX.Table
        Dim ObjCn 'adodb.connection

        ObjAdox = CreateObject("ADOX.Catalog")
        ObjTable = CreateObject("ADOX.Table")
        ObjCn = CreateObject("ADODB.Connection")
        ObjCn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDBName)
        ObjAdox.ActiveConnection = ObjCn

        TableExists = False
        For Each ObjTable In ObjAdox.Tables
            ' ADOX reports views, system tables and linked tables with other Type strings, so only
            ' plain user tables can match.
            If ObjTable.Type = "TABLE" Then
                ' The comparison ignores case, so asking for "TBLSITE_USERS" finds
                ' "tblSite_Users".
                If LCase(ObjTable.Name) = LCase(AStr_Table) Then
                    TableExists = True
                    Exit For
                End If
            End If
        Next

        ObjAdox = Nothing
        ObjTable = Nothing
        ObjCn.Close()
        ObjCn = Nothing

        Exit Function
' The result keeps the value last assigned, which is False unless a match was already found; the
' connection is closed only if its State is not zero, that is, it actually opened.
PROC_ERR:
        Call AObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ObjAdox = Nothing
        ObjTable = Nothing
        If Not ObjCn Is Nothing Then
            If ObjCn.State <> 0 Then ObjCn.Close()
        End If
        ObjCn = Nothing
    End Function

    ''' <summary>
    ''' Returns one entry per row of tblReportHdr as name|image|key, entries joined by semicolons;
    ''' for rows (A, a.png, 1) and (B, b.png, 2) the result is "A|a.png|1;B|b.png|2".
    ''' </summary>
    Private Shared Function GetCustomReports(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_GlobalDBPath As String) As String
        On Error GoTo PROC_ERR

        Dim AObj_Cn As Object
        Dim AObj_Rs As Object
        Dim strRetusrs As String = ""

        AObj_Cn = AObj_Global.OpenConnection(AStr_GlobalDBPath)
        If AObj_Cn Is Nothing Then Return ""

        AObj_Rs = AObj_Global.OpenQuery("Select ReportName, ReportImage, SrcReportKey from tblReportHdr", AObj_Cn)
        If AObj_Rs Is Nothing Then
            Call AObj_Cn.close()
            AObj_Cn = Nothing
            Return ""
        End If

        ' Trimming is done only when at least one row was appended; on an empty recordset the
        ' length would be zero and Mid would be asked for a negative length.
        If Not AObj_Rs.eof Then
            Do While Not AObj_Rs.eof
                strRetusrs = strRetusrs & AObj_Rs.fields("ReportName").value & "|" & AObj_Rs.fields("ReportImage").value & "|" & AObj_Rs.fields("SrcReportKey").value & ";"
                Call AObj_Rs.MoveNext()
            Loop
            ' Drops the final semicolon added by the last loop pass.
            strRetusrs = Mid(strRetusrs, 1, Len(strRetusrs) - 1)
        End If

        Call AObj_Rs.Close()
        AObj_Rs = Nothing

        Call AObj_Cn.close()
        AObj_Cn = Nothing

        GetCustomReports = strRetusrs
        Exit Function

PROC_ERR:
        Call AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Return ""
    End Function
    ''' <summary>
    ''' Looks up the Description of the named report in tblReportHdr; only the first returned row is
    ''' read, and a report with no row gives an empty string.
    ''' </summary>
    Private Shared Function GetCustomRepDesc(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_ReportName As String, ByVal AStr_GlobalDBPath As String) As String
        On Error GoTo PROC_ERR
        Dim Obj_Cn, Obj_Rs As Object
        GetCustomRepDesc = ""
        Dim strRetusrs As String = ""

        Obj_Cn = AObj_Global.OpenConnection(AStr_GlobalDBPath)
        If Obj_Cn Is Nothing Then Return ""

        ' The report name goes through the Quotes helper before being joined into the SQL text.
        Obj_Rs = AObj_Global.OpenQuery("select Description from tblReportHdr where ReportName=" & AObj_Global.Quotes(AStr_ReportName), Obj_Cn)
        If Obj_Rs Is Nothing Then
            Call Obj_Cn.close()
            Obj_Cn = Nothing
            Return ""
        End If
        If Not Obj_Rs.eof Then
            ' ToString turns the field value into the returned text.
            strRetusrs = (Obj_Rs.Fields("Description").value).ToString
        End If
        Call Obj_Rs.Close()
        Obj_Rs = Nothing
        Call Obj_Cn.close()
        Obj_Cn = Nothing
        Return strRetusrs

PROC_ERR:
        Call AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Return ""
    End Function
    ''' <summary>
    ''' Returns the TabTitle values for one report from TblReportTabs as a semicolon list, such as
    ''' "Summary;Details"; no ORDER BY is given, so the order is whatever the query returns.
    ''' </summary>
    Private Shared Function GetCustomTabs(ByVal AObj_Global As JalreNo.clsGlobal, ByVal AStr_ReportName As String, ByVal AStr_GlobalDbPath As String) As String
        On Error GoTo PROC_ERR

        Dim AObj_Cn As Object
        Dim AObj_Rs As Object
        Dim strTabs As String = ""
        GetCustomTabs = ""

        AObj_Cn = AObj_Global.OpenConnection(AStr_GlobalDbPath)
        If AObj_Cn Is Nothing Then Return ""

        AObj_Rs = AObj_Global.OpenQuery("Select TabTitle from TblReportTabs Where ReportName=" & AObj_Global.Quotes(AStr_ReportName), AObj_Cn)
        If AObj_Rs Is Nothing Then
            Call AObj_Cn.close()
            AObj_Cn = Nothing
            Return ""
        End If
        If Not AObj_Rs.eof Then
            Do While Not AObj_Rs.eof
                strTabs = strTabs & AObj_Rs.fields("TabTitle").value & ";"
                Call AObj_Rs.MoveNext()
            Loop
            ' Same trailing-semicolon trim as GetCustomReports, guarded by the eof check so an
            ' empty result stays an empty string.
            strTabs = Mid(strTabs, 1, Len(strTabs) - 1)
        End If

        Call AObj_Rs.Close()
        AObj_Rs = Nothing

        Call AObj_Cn.close()
        AObj_Cn = Nothing

        GetCustomTabs = strTabs
        Exit Function

' Any runtime error is logged with this method's name and yields an empty string, which callers
' cannot tell apart from a report with no tabs.
PROC_ERR:
        Call AObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Return ""
    End Function

End Class
