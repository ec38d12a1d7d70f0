' Builds the SQL SELECT text for the schedule form's report tabs. GetQuery resolves the report key
' into the shared MStrReportKey field and collects the tab's columns as a bracketed,
' comma-separated list. It then adds any leading default columns and passes the list to MakeQuery,
' which picks one builder per report key. The builders read the form fields MStrTabName,
' MStrTableName, MBIsCustom and MStrUrl, so these must be set before GetQuery is called. Each
' function here logs runtime errors through MObjGlobal.Log_Error and resumes at the next statement
' instead of raising.
Imports ARKSPSupport

Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

#Region "Query Generator"
    '-----------------------------------------------------------------
    'To get the query based on the Tab selected
    Private Function GetQuery(ByVal AStrReportName As String, ByVal AStrTabName As String, ByVal ABIsCustom As Boolean, ByVal AStrReportKey As String, ByVal AStrTableName As String, ByVal AStrGroupBy As String, ByVal AStrURL As String, ByVal AStrConnectionType As Integer, ByVal ObjCn As Object, ByVal strListType As String) As String
        ' Because the handler uses Resume Next, a failed lookup does not stop the method; later
        ' steps carry on with whatever values the variables still hold.
        On Error GoTo ErrorHandler
        Dim iStart As Integer
        Dim LStrFields As String = ""
        Dim aryFields() As String
        Dim LStrCols As String = ""
        Dim LStrDefaultFields As String = ""
        Dim LStrQuery As String = ""
        Dim LStrReportKey As String
        Dim LObjTemp As Object
        Dim n As Integer
        Dim ObjCMD As Object
        Dim aryAlias() As String
        Dim LStrReportCols As String
        ' Built-in report names take their key from clsInfo.GetReportKey on MStrReportName and
        ' look up fields under that key. Any other name is a saved report: its source key is read
        ' from tblReportHdr, but its fields are looked up under the report's own name.
        Select Case AStrReportName
            Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"
                MStrReportKey = clsInfo.GetReportKey(MStrReportName)
                LStrReportKey = MStrReportKey
            Case Else
                LObjTemp = MObjGlobal.OpenQuery("Select * from tblReportHdr where ReportName=" & MObjGlobal.Quotes(MStrReportName), ObjCn)
                ' If tblReportHdr has no row for the report, MStrReportKey keeps whatever value it
                ' held before.
                If Not LObjTemp.Eof Then
                    MStrReportKey = LObjTemp("SrcReportKey").value
                End If
                LStrReportKey = AStrReportName
                LObjTemp.close()
                LObjTemp = Nothing
        End Select
        If MStrTabName = "User Profile" Then
            'To get only the Custom properties
            Call clsInfo.LoadUserProfileFields(MObjGlobal)
        End If
        LStrFields = clsInfo.GetFields(MObjGlobal, LStrReportKey, ABIsCustom, AStrTabName, LStrGlobalDb)
        '*************************************************************
        'UserProfile property is dependent on UserProfile Service 
        'even In Custom Page
        '*************************************************************

        aryFields = Split(LStrFields, "|")

        ' Wraps each pipe-separated field name in brackets and joins them with commas, so
        ' "State|Page Hits" becomes "[State],[Page Hits]".
        For iStart = 0 To UBound(aryFields)
            LStrCols = LStrCols & IIf(LStrCols = "", "[" & aryFields(iStart) & "]", ",[" & aryFields(iStart) & "]")
        Next

        If MStrTabName = "User Profile" Then
            ' On a custom User Profile page the field list from GetFields is discarded. The
            ' TabFields saved in tblReportTabs for this report and tab are used instead, with the
            ' default fields put in front and joined by ", ".
            If MBIsCustom = True Then 'Custom Page 
                LStrDefaultFields = clsInfo.GetDefaultFields(MStrReportKey, AStrTabName)
                LStrCols = ""
                ObjCMD = MObjGlobal.OpenQuery("Select TabFields from tblReportTabs where [ReportName]=" & MObjGlobal.Quotes(MStrReportName) & " And [TabTitle]=" & MObjGlobal.Quotes(MStrTabName), ObjCn)
                If Not ObjCMD.Eof Then
                    LStrReportCols = ObjCMD.fields("TabFields").value.ToString
                End If
                ObjCMD.close()
                ObjCMD = Nothing
                aryAlias = Split(LStrReportCols, "|")
                For n = 0 To UBound(aryAlias)
                    LStrCols = LStrCols & IIf(LStrCols = "", "[" & aryAlias(n) & "]", ",[" & aryAlias(n) & "]")
                Next
                LStrCols = LStrDefaultFields & ", " & LStrCols
            End If
        Else
            ' On default pages only the virtual server report gets a leading [Virtual Server]
            ' column. On custom pages the default fields are fetched here and prepended below, but
            ' only for the virtual server and portal reports.
            If MBIsCustom = False Then 'Default Page 
                Select Case MStrReportKey
                    Case "VIRTUALSERVER"
                        LStrDefaultFields = "[Virtual Server]"
                        LStrCols = LStrDefaultFields & "," & LStrCols
                End Select
            Else
                LStrDefaultFields = clsInfo.GetDefaultFields(MStrReportKey, AStrTabName)
            End If

            If LStrDefaultFields <> "" And MStrReportKey = "VIRTUALSERVER" And MBIsCustom = True Then
                LStrCols = LStrDefaultFields & "," & LStrCols
            End If
            If LStrDefaultFields <> "" And MStrReportKey = "PORTAL" And MBIsCustom = True Then 'Allow Portal name on custom
                If MStrTabName <> "User Profile" Then
                    LStrCols = LStrDefaultFields & "," & LStrCols
                End If
            End If
        End If
        LStrQuery = MakeQuery(LStrCols, AStrGroupBy, AStrURL, AStrConnectionType, strListType)
        Return (LStrQuery)
ErrorHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function

    Private Function MakeQuery(ByVal AStrCols As String, ByVal AStrGroupBy As String, ByVal AStrURL As String, ByVal AStrConnectionType As String, ByVal strListType As String) As String
        On Error GoTo ErrorHandler

        ' Dispatches on the key GetQuery stored in MStrReportKey. A key with no matching case
        ' leaves through Exit Function, so the caller receives Nothing.
        Select Case MStrReportKey
            Case "SSO"
                Return GetSSOQuery(AStrCols)
            Case "VIRTUALSERVER"
                Return (GetVSQuery(AStrCols, AStrGroupBy, AStrURL))
            Case "PORTAL"
                Return (GetPortalQuery(AStrCols, AStrGroupBy))
            Case "SITE"
                Return (GetSiteAreaQuery(AStrCols, AStrGroupBy, AStrURL, AStrConnectionType))
            Case "LIST"
                Return (GetListQuery(AStrCols, AStrGroupBy, strListType))
        End Select
        Exit Function
ErrorHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function


    Private Function GetSSOQuery(ByVal AStrCols As String) As String
        On Error GoTo ErrorHandler
        Dim LStrQuery As String
        Select Case MStrTabName
            ' This tab reads a property/value table, so the bracketed column list becomes a quoted
            ' IN list. Single quotes are doubled first, then brackets become quotes, e.g.
            ' "[Port],[Name]" turns into "'Port','Name'".
            Case "Single Sign-on Server Settings"
                LStrQuery = "SELECT Properties, Values From " & MStrTableName
                If AStrCols <> "" Then
                    LStrQuery = LStrQuery & " where Properties In (" & Replace(Replace(Replace(AStrCols, "'", "''"), "[", "'"), "]", "'") & ")"
                End If
            Case Else
                ' Other SSO tabs select the listed columns, with [Application Name] put first on
                ' custom pages, or every column through * when the list is blank.
                LStrQuery = "SELECT " & IIf(AStrCols.Trim <> "", IIf(MBIsCustom, "[Application Name], ", "") & AStrCols, "*") & " From " & MStrTableName
        End Select

        Return (LStrQuery)
ErrorHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function

    Private Function GetVSQuery(ByVal AStrCols As String, ByVal AStrGroupBy As String, ByVal AStrURL As String) As String
        On Error GoTo ErrorHandler
        Dim LStrQuery As String = ""
        ' For the Page Visits tab the column list is rebuilt in a fixed order with the group-by
        ' column first. Optional columns such as [State], [Page Hits] and [Client IP Address] are
        ' kept only if the incoming list contained them.
        If MStrTabName = "Page Visits" Then
            If AStrGroupBy = "Virtual Server" Then
                AStrCols = "[Virtual Server]" & _
                           IIf(InStr(AStrCols, "[State]") > 0, ", [State]", "") & _
                           ", [Site URL], [Page URL]" & _
                           IIf(InStr(AStrCols, "[Page Hits]") > 0, ", [Page Hits]", "") & _
                           ", [User]" & _
                           IIf(InStr(AStrCols, "[Client IP Address]") > 0, ", [Client IP Address]", "") & _
                           ", [Visited Date]"
            ElseIf AStrGroupBy = "Page URL" Then
                AStrCols = "[Page URL], [Virtual Server]" & _
                           IIf(InStr(AStrCols, "[State]") > 0, ", [State]", "") & _
                           ", [Site URL]" & _
                           IIf(InStr(AStrCols, "[Page Hits]") > 0, ", [Page Hits]", "") & _
                           ", [User]" & _
                           IIf(InStr(AStrCols, "[Client IP Address]") > 0, ", [Client IP Address]", "") & _
                           ", [Visited Date]"
            ElseIf AStrGroupBy = "Visited Date" Then
                ' Grouping by date joins each visit row (A) to a count per server, date, user and
                ' page (B), so [Page Hits] comes from that count. Dates are compared as text
                ' formatted down to the second. The string already ends in a WHERE clause, so a
                ' URL filter is added with AND.
                AStrCols = "A.[Visited Date], A.[Virtual Server]" & _
                           IIf(InStr(AStrCols, "[State]") > 0, ", A.[State]", "") & _
                           ", A.[Site URL], A.[Page URL], A.[User]" & _
                           IIf(InStr(AStrCols, "[Page Hits]") > 0, ", B.[Page Hits]", "") & _
                          IIf(InStr(AStrCols, "[Client IP Address]") > 0, ", A.[Client IP Address]", "") & _
                          " from " & MStrTableName & " A, (select [Virtual Server], [Visited Date], [User], [Page URL], count([Page URL]) as [Page Hits] from " & MStrTableName & " Group by [Virtual Server], [Visited Date], User, [Page URL]) B " & _
                          " Where (A.[Page URL] = B.[Page URL] and A.[User] = B.[User] and Format(A.[Visited Date], 'yyyyMMddHHmmss') = Format(B.[Visited Date], 'yyyyMMddHHmmss') " & _
                          " and A.[Virtual Server] = B.[Virtual Server])"
                ' Keeps rows whose site URL equals MStrUrl exactly or with one trailing slash. The
                ' form field is used here, not the AStrURL parameter.
                If MStrUrl <> "" Then
                    Return ("SELECT " + AStrCols + " AND ([Site URL] =" + MObjGlobal.Quotes(MStrUrl) + " OR [Site URL] =" + MObjGlobal.Quotes(MStrUrl & "/") + ")")
                Else
                    Return ("SELECT " + AStrCols)
                End If

            ElseIf AStrGroupBy = "User" Then
                ' Uses the same join as the date grouping, but the count leaves out the date, so
                ' hits add up across all days for each server, user and page. [Visited Date] is
                ' optional in this grouping.
                AStrCols = "A.[User], A.[Virtual Server]" & _
                           IIf(InStr(AStrCols, "[State]") > 0, ", A.[State]", "") & _
                           ", A.[Site URL], A.[Page URL]" & _
                           IIf(InStr(AStrCols, "[Page Hits]") > 0, ", B.[Page Hits]", "") & _
                           IIf(InStr(AStrCols, "[Client IP Address]") > 0, ", A.[Client IP Address]", "") & _
                           IIf(InStr(AStrCols, "[Visited Date]") > 0, ", A.[Visited Date]", "") & _
                          " from " & MStrTableName & " A, (select [Virtual Server], [User], [Page URL], count([Page URL]) as [Page Hits] from " & MStrTableName & " Group by [Virtual Server], User, [Page URL]) B " & _
                          " Where (A.[Page URL] = B.[Page URL] and A.[User] = B.[User] and A.[Virtual Server] = B.[Virtual Server])"
                If MStrUrl <> "" Then
                    Return ("SELECT " + AStrCols + " AND ([Site URL] =" + MObjGlobal.Quotes(MStrUrl) + " OR [Site URL] =" + MObjGlobal.Quotes(MStrUrl & "/") + ")")
                Else
                    Return ("SELECT " + AStrCols)
                End If
            End If
        End If
        ' These substitutions run only when there is no grouping or the grouping is Virtual Server
        ' or Page URL, because the other two groupings have already returned. Each one wraps the
        ' column in the query's iif so the stored value 2000000001 shows as 'Unlimited', and keeps
        ' the original name as the alias.
        If InStr(AStrCols, "[Maximum Alerts]") > 0 Then
            AStrCols = Replace(AStrCols, "[Maximum Alerts]", "iif([Maximum Alerts]=2000000001, 'Unlimited',[Maximum Alerts]) as [Maximum Alerts]")
        End If
        ' Works the same way, showing a stored value of 50001 as 'Unlimited'.
        If InStr(AStrCols, "[Security Validation Time-out (mins)]") > 0 Then
            AStrCols = Replace(AStrCols, "[Security Validation Time-out (mins)]", "iif([Security Validation Time-out (mins)]=50001, 'Unlimited',[Security Validation Time-out (mins)]) as [Security Validation Time-out (mins)]")
        End If
        If MStrUrl <> "" Then
            ' The trailing slash is removed from the field itself, so it stays removed for later
            ' calls. The server's own URL and every site URL below it are matched.
            If MStrUrl.EndsWith("/") Then
                MStrUrl = Mid(MStrUrl, 1, Len(MStrUrl) - 1)
            End If
            ' Unlike the grouped paths, this filter uses LIKE on MStrUrl plus "/%", so deeper site
            ' URLs match as well as the exact URL. A blank column list falls back to *.
            Return ("SELECT " & IIf(AStrCols.Trim <> "", AStrCols, "*") & " From " & MStrTableName & " WHERE  ([Site URL] =" & MObjGlobal.Quotes(MStrUrl) & " OR [Site URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & ")")
        Else
            ' With no URL set, every row of MStrTableName is returned.
            Return ("SELECT " & IIf(AStrCols.Trim <> "", AStrCols, "*") & " From " & MStrTableName)
        End If
ErrorHandler:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Resume Next
    End Function

#End Region

End Class
