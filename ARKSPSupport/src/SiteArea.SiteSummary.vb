' Builds one summary row per SharePoint web in a report recordset by walking the web tree depth
' first. GetSiteSummary and GetSiteSummary_SPS each check a web, report progress, fill a row in
' the shared MObj_Rs and then recurse into the child webs. The _SPS form also skips webs with the
' "SPSBWEB" template and hands child webs that clsInfo marks as areas to GetAreaSummary. Both get
' sizes from GetWebSize, which adds up a web and its descendants, so each row's size covers its
' whole subtree. processIndex is passed by reference through every call so progress keeps counting
' across the recursion, and processCancelRequest ends each loop over child webs.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.SharePoint

Partial Public Class SiteArea
    ''' <summary>
    ''' Status target handed to SetStatus when a scheduled report runs, used in place of the
    ''' percentage updates sent otherwise.
    ''' </summary>
    Public PObj_Status As Object


    ''' <summary>
    ''' Late-bound recordset that both summary methods append to with AddNew, field assignments and
    ''' Update; it must already be open on the report table before either method runs.
    ''' </summary>
    Dim MObj_Rs As Object

#Region "From File : SiteArea\SiteArea_SplitFile_1.vb"

    ''' <summary>
    ''' Writes the row for A_Web, then recurses into its child webs. A web that fails the config DB
    ''' or validity check gets no row, but control still falls through to nextsite, so its children
    ''' are visited.
    ''' </summary>
    Private Sub GetSiteSummary(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        ' Any failing statement is logged with the web's URL and execution resumes at the next
        ' statement, so one bad property leaves a field unset rather than ending the walk.
        On Error GoTo Err_Renamed
        Dim oRole As SPRole
        If Not A_Web Is Nothing Then
            If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = True AndAlso clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) = True Then
                ' In scheduled mode a web that already has a row in MStr_TableName is skipped, so
                ' a rerun continues where an earlier run stopped; its children are still walked.
                If MBlnScheduleReportType = True Then
                    If CType(MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath), Boolean) = True Then
                        GoTo nextsite
                    End If
                End If

                If MBlnScheduleReportType = False Then
                    ' Percentage is processIndex over processCount: 3 of 12 gives CInt(25.0) = 25.
                    ' CInt rounds halves to even, so 1 of 8 (12.5) shows 12.
                    processIndex = processIndex + 1
                    processStatusUpdater.OnProcessStatusUpdate("Retrieving Summary information for '" & A_Web.Url & "'", CInt(processIndex / processCount * 100))
                Else
                    Call SetStatus(PObj_Status, "Retrieving Summary information for '" & A_Web.Url & "'")
                End If

                Dim nsize As Double

                ' The total includes every descendant web, so a parent's size also counts the
                ' sizes that appear again on its child rows.
                nsize = GetWebSize(A_Web, processCount, processIndex)
                Dim iCount As Integer
                iCount = 0
                ' The site group count covers every role of the web except the Guest role.
                For Each oRole In A_Web.Roles
                    If oRole.Type <> SPRoleType.Guest Then
                        iCount = iCount + 1
                    End If
                Next

                MObj_Rs.AddNew()
                MObj_Rs.Fields("Site").Value = A_Web.Url
                MObj_Rs.Fields("Web Url").Value = A_Web.Url
                MObj_Rs.Fields("Web Title").value = A_Web.Title
                If IsNothing(A_Web.Author) = False Then
                    MObj_Rs.Fields("Author").value = A_Web.Author.ToString()
                    MObj_Rs.Fields("Display Name").value = A_Web.Author.Name
                    MObj_Rs.Fields("E-mail").value = A_Web.Author.Email
                Else
                    MObj_Rs.Fields("Author").value = ""
                    MObj_Rs.Fields("Display Name").value = ""
                    MObj_Rs.Fields("E-mail").value = ""
                End If
                ' Creation and last-modified dates are read from the parent web's subwebs visible
                ' to the current user, matched by Name, and converted from UTC to this web's
                ' regional time zone. When no entry matches, both fields stay empty.
                If Not A_Web.IsRootWeb Then
                    Dim mParentWeb As SPWeb
                    Dim mParentSite As SPSite
                    mParentWeb = A_Web.ParentWeb
                    mParentSite = New SPSite(mParentWeb.Url)
                    Dim mSPSite As SPSite
                    Dim mCollWebs As SPWebCollection
                    Dim mWeb As SPWeb
                    Dim i As Integer
                    mSPSite = mParentSite
                    mWeb = mSPSite.OpenWeb()
                    mCollWebs = mWeb.GetSubwebsForCurrentUser
                    For i = 0 To mCollWebs.Count - 1
                        If mCollWebs(i).Name = A_Web.Name Then
                            MObj_Rs.Fields("Created On").value = A_Web.RegionalSettings.TimeZone.UTCToLocalTime(mCollWebs(i).Created)
                            MObj_Rs.Fields("Last Modified").value = A_Web.RegionalSettings.TimeZone.UTCToLocalTime(mCollWebs(i).LastItemModifiedDate)
                            ' Leaves the loop at the first match, and the parent web and site are
                            ' still disposed below.
                            GoTo next1
                        End If
                    Next
next1:
                    mWeb.Dispose()
                    mParentSite.Dispose()
                    mParentSite = Nothing
                End If
                ' A total of exactly -1 leaves the size empty. Any other total is divided by 1024
                ' and shown with two decimals, so 2560 becomes "2.50".
                If nsize <> -1 Then MObj_Rs.Fields("Web Size (in MB)").Value = Format(nsize / 1024, "0.00")
                MObj_Rs.Fields("Sub Webs").Value = GetSubWebsCount(A_Web).ToString
                MObj_Rs.Fields("Number of Lists").Value = A_Web.Lists.Count.ToString
                MObj_Rs.Fields("Number of Alerts").Value = A_Web.Alerts.Count.ToString
                MObj_Rs.Fields("Number of Users").Value = A_Web.Users.Count.ToString
                MObj_Rs.Fields("Number of Site Groups").Value = iCount.ToString
                ' The row is committed before the recursion starts, so rows appear in depth-first
                ' order with each parent ahead of its children.
                MObj_Rs.Update()
            End If
        End If
nextsite:
        ' Child webs are walked only when neither MB_IsVS nor MB_IsConnected is set.
        If MB_IsVS = False And MB_IsConnected = False Then
            Dim A_SubWeb As SPWeb
            For Each A_SubWeb In A_Web.Webs
                ' On cancel the current child is released and the loop ends, so later siblings and
                ' their subtrees get no rows.
                If processCancelRequest Then
                    A_SubWeb.Close()
                    A_SubWeb.Dispose()
                    Exit For
                End If
                ' processIndex is ByRef, so the child's progress increments carry back to this
                ' level and on to its later siblings.
                Call GetSiteSummary(A_SubWeb, processCount, processIndex)
                A_SubWeb.Close()
                A_SubWeb.Dispose()
                A_SubWeb = Nothing
                System.GC.Collect()
            Next
        End If
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Erl), CStr(Err.Number), Err.Description, A_Web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the same row layout as GetSiteSummary, with extra filters. Webs using the "SPSBWEB"
    ''' template and webs failing clsInfo.IsValidSite get no row, though their children are still
    ''' visited.
    ''' </summary>
    Private Sub GetSiteSummary_SPS(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo Err_Renamed
        Dim oRole As SPRole
        If Not A_Web Is Nothing Then
            If A_Web.WebTemplate <> "SPSBWEB" Then
                If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = True AndAlso clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) = True Then
                    If clsInfo.IsValidSite(MObj_Global, A_Web, GStr_ConfigDBError) = True Then
                        If MBlnScheduleReportType = True Then
                            If CType(MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath), Boolean) = True Then
                                GoTo nextsite
                            End If
                        End If

                        If MBlnScheduleReportType = False Then
                            processIndex = processIndex + 1
                            processStatusUpdater.OnProcessStatusUpdate("Retrieving Summary information for '" & A_Web.Url & "'", CInt(processIndex / processCount * 100))
                        Else
                            Call SetStatus(PObj_Status, "Retrieving Summary information for '" & A_Web.Url & "'")
                        End If

                        Dim iCount As Integer
                        iCount = 0
                        For Each oRole In A_Web.Roles
                            If oRole.Type <> SPRoleType.Guest Then
                                iCount = iCount + 1
                            End If
                        Next

                        MObj_Rs.AddNew()
                        MObj_Rs.Fields("Site").Value = A_Web.Url
                        MObj_Rs.Fields("Web Url").Value = A_Web.Url
                        MObj_Rs.Fields("Web Title").value = A_Web.Title
                        If IsNothing(A_Web.Author) = False Then
                            MObj_Rs.Fields("Author").value = A_Web.Author.ToString()
                            MObj_Rs.Fields("Display Name").value = A_Web.Author.Name
                            MObj_Rs.Fields("E-mail").value = A_Web.Author.Email
                        Else
                            MObj_Rs.Fields("Author").value = ""
                            MObj_Rs.Fields("Display Name").value = ""
                            MObj_Rs.Fields("E-mail").value = ""
                        End If
                        If Not A_Web.IsRootWeb Then
                            Dim mParentWeb As SPWeb
                            Dim mParentSite As SPSite
                            mParentWeb = A_Web.ParentWeb
                            mParentSite = New SPSite(mParentWeb.Url)
                            Dim mSPSite As SPSite
                            Dim mCollWebs As SPWebCollection
                            Dim mWeb As SPWeb
                            Dim i As Integer
                            mSPSite = mParentSite
                            mWeb = mSPSite.OpenWeb()
                            mCollWebs = mWeb.GetSubwebsForCurrentUser
                            For i = 0 To mCollWebs.Count - 1
                                If mCollWebs(i).Name = A_Web.Name Then
                                    MObj_Rs.Fields("Created On").value = A_Web.RegionalSettings.TimeZone.UTCToLocalTime(mCollWebs(i).Created)
                                    MObj_Rs.Fields("Last Modified").value = A_Web.RegionalSettings.TimeZone.UTCToLocalTime(mCollWebs(i).LastItemModifiedDate)
                                    GoTo next1
                                End If
                                ' Each entry from the collection that does not match is closed and
                                ' disposed before the next one is read.
                                mCollWebs(i).Close()
                                mCollWebs(i).Dispose()
                                System.GC.Collect()
                            Next
next1:
                            mParentWeb.Close()
                            mParentWeb.Dispose()
                            mParentWeb = Nothing
                            mCollWebs = Nothing
                            mWeb.Dispose()
                            mParentSite.Dispose()
                            mParentSite = Nothing
                            System.GC.Collect()
                        End If
                        ' The size total is computed only here, after the date lookup, and it is
                        ' written without the -1 test that GetSiteSummary applies.
                        MObj_Rs.Fields("Web Size (in MB)").Value = Format(GetWebSize(A_Web, processCount, processIndex) / 1024, "0.00")
                        MObj_Rs.Fields("Sub Webs").Value = GetSubWebsCount(A_Web).ToString
                        MObj_Rs.Fields("Number of Lists").Value = A_Web.Lists.Count.ToString
                        MObj_Rs.Fields("Number of Alerts").Value = A_Web.Alerts.Count.ToString
                        MObj_Rs.Fields("Number of Users").Value = A_Web.Users.Count.ToString
                        MObj_Rs.Fields("Number of Site Groups").Value = iCount.ToString
                        MObj_Rs.Update()
                    End If
                End If
            End If
        End If
nextsite:
        If MB_IsVS = False And MB_IsConnected = False Then
            Dim A_SubWeb As SPWeb
            For Each A_SubWeb In A_Web.Webs
                If processCancelRequest Then
                    A_SubWeb.Close()
                    A_SubWeb.Dispose()
                    Exit For
                End If
                ' Child webs that clsInfo marks as areas are summarised through GetAreaSummary on
                ' the matching area. All other child webs recurse into this method.
                If clsInfo.IsArea(MObj_Global, A_SubWeb.Url) Then
                    GetAreaSummary(GetArea(A_SubWeb.Url), True, processCount, processIndex)
                Else
                    GetSiteSummary_SPS(A_SubWeb, processCount, processIndex)
                End If
                A_SubWeb.Close()
                A_SubWeb.Dispose()
                A_SubWeb = Nothing
                System.GC.Collect()
            Next
        End If
        System.GC.Collect()
        Exit Sub
Err_Renamed:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Erl), CStr(Err.Number), Err.Description, A_Web.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns the size of A_Web from CalculateWebSize plus, recursively, the sizes of all
    ''' descendant webs whose template is not "SPSBWEB". The whole subtree under such a web is left
    ''' out.
    ''' </summary>
    Private Function GetWebSize(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer) As Double
        Dim A_SubWeb As SPWeb
        GetWebSize = 0
        Try
            GetWebSize = CalculateWebSize(A_Web, processCount, processIndex)
            For Each A_SubWeb In A_Web.Webs
                ' On cancel, the partial total gathered so far is returned.
                If processCancelRequest Then
                    A_SubWeb.Close()
                    A_SubWeb.Dispose()
                    Return GetWebSize
                End If
                ' A failure in one child is logged and that child adds nothing, while its siblings
                ' are still summed.
                Try
                    If A_SubWeb.WebTemplate <> "SPSBWEB" Then
                        ' With arguments, GetWebSize is a recursive call; without them, it is the
                        ' running return value.
                        GetWebSize = GetWebSize + GetWebSize(A_SubWeb, processCount, processIndex)
                    End If
                Catch exp1 As Exception
                    MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name & "(Inner)", CStr(Erl), CStr(Err.Number), exp1.Message, A_SubWeb.Url)
                End Try
                A_SubWeb.Close()
                A_SubWeb.Dispose()
                A_SubWeb = Nothing
                System.GC.Collect()
            Next
        Catch exp As Exception
            MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Erl), CStr(Err.Number), exp.Message, A_Web.Url)
        End Try
    End Function

#End Region

End Class
