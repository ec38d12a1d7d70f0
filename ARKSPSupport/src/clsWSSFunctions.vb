' Builds SQL WHERE text that narrows usage-report rows to one SharePoint site URL. It either adds
' portal area matches or, when the URL is a virtual server root, excludes the site collections
' under managed paths. Both builders strip a trailing slash from the path and compare it, ignoring
' case, with the virtual server URL minus its last character. They then splice in text from
' clsInfo. The four one-line functions at the end forward to clsInfo and supply the area checks
' and enumeration the builders use.
Imports JalreNo
Imports Microsoft.SharePoint.Administration
Public Class clsWSSFunctions
    

    ''' <summary>
    ''' Returns text to be appended to an existing WHERE clause, so it starts with " OR (" or " and
    ''' " rather than "Where". The column is A.[Item URL] for joined List Visits, [List URL] for
    ''' joined List Hits Summary, and [Item URL] for the unjoined list reports. Any other report
    ''' name, or a path that is neither an area nor the server root, leaves strWhere unassigned, and
    ''' the function returns Nothing.
    ''' </summary>
    Public Shared Function GetSubQueryForLists(ByVal GObjGlobal As clsGlobal, ByVal Path As String, ByVal strGroupBy As String, ByVal strReportName As String, Optional ByVal blnJoinQuery As Boolean = True) As String
        Dim objSPAdmin As New SPGlobalAdmin

        Dim strWhere As String, strDefault As String
        Dim objFarm As SPVirtualServer
        Dim objArea As Object, strArea As String
        ' The virtual server is opened before the trailing slash is trimmed, so New Uri receives
        ' the caller's original string.
        objFarm = objSPAdmin.OpenVirtualServer(New Uri(Path))
        If Path.EndsWith("/") Then Path = Mid(Path, 1, Len(Path) - 1)


        If blnJoinQuery Then
            If strReportName = "List Visits" Then

                If strGroupBy = "Item URL" Then

                    ' Area matching is tried only when clsInfo.GB_IsWss is False; otherwise only
                    ' the server-root exclusion can apply.
                    If clsInfo.GB_IsWss = False Then

                        If IsArea(GObjGlobal, Path) = True Then

                            objArea = Area(GObjGlobal, Path)
                            ' For a portal area, one OR group matches the area URL itself,
                            ' everything below it, and whatever AreaEnumForLists adds for the
                            ' area.
                            strWhere = " OR (A.[Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or A.[Item URL] =" & GObjGlobal.Quotes(Path) & AreaEnumForLists(GObjGlobal, objArea, strArea) & ")"


                        ElseIf LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    Else
                        If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    End If

                Else
                    'not GroupBy "Item URL"
                    If clsInfo.GB_IsWss = False Then

                        If IsArea(GObjGlobal, Path) = True Then

                            objArea = Area(GObjGlobal, Path)
                            ' Same area grouping as the Item URL branch; only the ByRef string
                            ' passed to AreaEnumForLists differs.
                            strWhere = " OR (A.[Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or A.[Item URL] =" & GObjGlobal.Quotes(Path) & AreaEnumForLists(GObjGlobal, objArea, strDefault) & ")"


                        ElseIf LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    Else

                        If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    End If
                End If

            ElseIf strReportName = "List Hits Summary" Then

                    If clsInfo.GB_IsWss = False Then

                        If IsArea(GObjGlobal, Path) = True Then

                            objArea = Area(GObjGlobal, Path)
                            ' List Hits Summary filters on [List URL] with the same area and root
                            ' rules, and does not look at strGroupBy.
                            strWhere = " OR ([List URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or [List URL] =" & GObjGlobal.Quotes(Path) & AreaEnumForLists(GObjGlobal, objArea, strDefault) & ")"

                        ElseIf LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and [List URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    Else

                        If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                            For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                                strWhere = strWhere & " and [List URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                            Next

                        End If
                    End If

                End If

        Else
            'REPORT NOT JOINED

            If strReportName = "List Visits" Or strReportName = "Last Deleted Items" Or _
                   strReportName = "Last Deleted Items (Library only)" Then

                ' The unjoined reports use [Item URL] without the A. prefix of the joined form,
                ' but otherwise follow the same area and root rules.
                If clsInfo.GB_IsWss = False Then

                    If IsArea(GObjGlobal, Path) = True Then

                        objArea = Area(GObjGlobal, Path)
                        strWhere = " OR ([Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or [Item URL] =" & GObjGlobal.Quotes(Path) & AreaEnumForLists(GObjGlobal, objArea, strDefault) & ")"

                    ElseIf LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                        For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                            strWhere = strWhere & " and [Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                        Next


                    End If
                Else

                    If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

                        For Each str As String In clsInfo.GetManagedPaths(GObjGlobal, objFarm)
                            strWhere = strWhere & " and [Item URL] Not Like " & GObjGlobal.Quotes(Path & str & "%")
                        Next

                    End If
                End If

            End If
        End If
        ' Cleanup runs once, after all branches, releasing the SPGlobalAdmin that opened the
        ' virtual server; GC.Collect then forces a collection.
        objSPAdmin.Close()
        objSPAdmin.Dispose()
        objSPAdmin = Nothing
        GC.Collect()

        GetSubQueryForLists = strWhere

    End Function

    ''' <summary>
    ''' Returns a complete clause starting with "Where" on [Site]. Scope 1 matches the site and
    ''' everything below it. Scope 2 does the same and adds either area children or managed-path
    ''' exclusions. Any other scope matches only the exact URL. The numeric line labels are what
    ''' Err.Erl reports to the error log.
    ''' </summary>
    Public Shared Function SubQuery(ByVal AObj_Global As clsGlobal, ByVal Path As String, ByVal iScope As Integer) As String
        On Error GoTo ErrHandler
        Dim lsql As String
        Const ConThisMethodName As String = "SubQuery"

1:      If Path.EndsWith("/") Then Path = Mid(Path, 1, Len(Path) - 1)
2:      If iScope = 1 Then
3:          lsql = "Where ([Site] like" & AObj_Global.Quotes(Path & "/%") & " Or [Site] =" & AObj_Global.Quotes(Path) & ")"
4:          Return lsql
        ElseIf iScope = 2 Then
5:          lsql = "Where ([Site] like" & AObj_Global.Quotes(Path & "/%") & " Or [Site] =" & AObj_Global.Quotes(Path) & ")"
6:          If clsInfo.GB_IsWss = False Then
                Dim objArea As Object, strArea As String
7:              If IsArea(AObj_Global, Path) = True Then

                    objArea = Area(AObj_Global, Path)
                    ' For an area, the scope-2 clause is rebuilt with AreaEnum's output inside the
                    ' parentheses.
                    lsql = "Where ([Site] like" & AObj_Global.Quotes(Path & "/%") & " Or [Site] =" & AObj_Global.Quotes(Path) & AreaEnum(AObj_Global, objArea, strArea) & ")"

16:
                Else
17:
                    Dim strSubSite As String
18:
                    ' This branch opens and closes its own SPGlobalAdmin only to read the virtual
                    ' server URL for the root comparison.
                    Dim objSPAdmin As New SPGlobalAdmin
                    Dim objFarm As SPVirtualServer
19:                 objFarm = objSPAdmin.OpenVirtualServer(New Uri(Path))
20:                 If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

21:                     For Each strSubSite In clsInfo.GetManagedPaths(AObj_Global, objFarm)
22:                         lsql = lsql & " and [Site] Not Like " & AObj_Global.Quotes(Path & strSubSite & "%")
23:
                        Next
24:
                    End If
                    objSPAdmin.Close()
                    objSPAdmin.Dispose()
25:
                End If
26:
            Else
27:
                Dim strSubSite As String
28:
                Dim objSPAdmin As New SPGlobalAdmin
                Dim objFarm As SPVirtualServer
29:             objFarm = objSPAdmin.OpenVirtualServer(New Uri(Path))
30:             If LCase(Mid(objFarm.Url.ToString, 1, objFarm.Url.ToString.Length - 1)) = LCase(Path) Then

31:                 For Each strSubSite In clsInfo.GetManagedPaths(AObj_Global, objFarm)
32:                     lsql = lsql & " and [Site] Not Like " & AObj_Global.Quotes(Path & strSubSite & "%")
33:
                    Next
34:
                End If
                objSPAdmin.Close()
                objSPAdmin.Dispose()
35:
            End If
36:         Return lsql
        Else
37:         lsql = "Where [Site]=" & AObj_Global.Quotes(Path)
38:         Return lsql
        End If
        Exit Function
ErrHandler:
        ' Logs the method name, the last line label reached and the error details, then continues
        ' to the return below.
        AObj_Global.Log_Error(ConThisMethodName, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, _
        Err.Description, "")
        ' SubQuery is the function's implicit return variable, which the body never assigns, so
        ' after an error the caller receives Nothing.
        Return SubQuery
    End Function

    Public Shared Function Area(ByVal AObj_Global As clsGlobal, ByVal Path As String) As Object
        Return clsInfo.GetArea(AObj_Global, Path)
    End Function

    ''' <summary>
    ''' AStrQuery is ByRef and passed straight to clsInfo.EnumerateAreas, so anything that method
    ''' writes reaches the caller's variable. SubQuery concatenates the returned object into its
    ''' SQL.
    ''' </summary>
    Public Shared Function AreaEnum(ByVal AObj_Global As clsGlobal, ByVal Area As Object, ByRef AStrQuery As String) As Object
        Return clsInfo.EnumerateAreas(AObj_Global, Area, AStrQuery)
    End Function
    Public Shared Function IsArea(ByVal AObj_Global As clsGlobal, ByVal AStrPath As String) As Boolean
        Return clsInfo.IsArea(AObj_Global, AStrPath)
    End Function

    ''' <summary>
    ''' The list-report counterpart of AreaEnum, forwarding to clsInfo.EnumerateAreasForQuery;
    ''' GetSubQueryForLists concatenates its result inside the OR group.
    ''' </summary>
    Public Shared Function AreaEnumForLists(ByVal AObj_Global As clsGlobal, ByVal Area As Object, ByRef AStrQuery As String) As Object
        Return clsInfo.EnumerateAreasForQuery(AObj_Global, Area, AStrQuery)
    End Function

End Class
