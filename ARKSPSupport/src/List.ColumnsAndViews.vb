' Builds report rows about the columns and views of SharePoint lists, and starts the same walk for
' file types, writing every row into the shared recordset MObj_Rs. Each Get* entry point either
' reports the one connected list (M_Web, M_List) or hands all lists of M_Web to an Enumerate*
' method. The Enumerate* method filters lists by MStrListType and may recurse into subsites, and a
' Collect* method writes one row per field or view. Progress goes to processStatusUpdater in
' interactive runs and to SetStatus in scheduled runs, and processCancelRequest is polled to stop
' the loops early. Errors are logged through MObj_Global.Log_Error, and most handlers then resume
' at the statement after the failing one.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities
Imports System.Web
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Parser.SharePoint
Imports System.Web.HttpUtility


Partial Public Class List

    ''' <summary>
    ''' Maps a display label to a text value for the list: booleans become "Yes"/"No", and any label
    ''' not matched falls through to a row of asterisks. The "Document Template" and issue-mail
    ''' cases cast the list to SPDocumentLibrary or SPIssueList, so they only suit lists of that
    ''' kind.
    ''' </summary>
    Private Function ListProperties(ByVal list As SPList, ByVal strProp As String) As String
        On Error GoTo ErrHandler
        Select Case strProp
            Case "Web Address"
10:
                Return New Uri(list.ParentWeb.Url).GetLeftPart(UriPartial.Authority) + list.DefaultViewUrl
            Case "Document Template"
                Dim doclibrary As SPDocumentLibrary
20:
                doclibrary = CType(list, SPDocumentLibrary)
21:
                Return New Uri(list.ParentWeb.Url).GetLeftPart(UriPartial.Authority) + doclibrary.DocumentTemplateUrl
            Case "Attachments Enabled"
30:
                Return IIf(list.EnableAttachments, "Yes", "No")
            Case "On Quick Launch Bar"
40:
                Return IIf(list.OnQuickLaunch, "Yes", "No")
            Case "Content Approval Required"
50:
                Return IIf(list.EnableModeration, "Yes", "No")
            Case "Generate Versions"
60:
                Return IIf(list.EnableVersioning, "Yes", "No")
            Case "Send e-mail to person assigned to issue"
                Dim issue As SPIssueList
70:
                issue = CType(list, SPIssueList)
71:
                Return IIf(issue.EnableAssignedToEmail, "Yes", "No")
            Case "Read access"
80:
                ' Only a ReadSecurity value of 1 reads as "All items"; every other value reads as
                ' "Only their own".
                Return IIf(list.ReadSecurity = 1, "All items", "Only their own")
            Case "Edit access"
90:
                ' WriteSecurity 1 gives "All items", 2 gives "Only their own", and any other value
                ' gives "None".
                Return IIf(list.WriteSecurity = 1, "All items", IIf(list.WriteSecurity = 2, "Only their own", "None"))
            Case "Allow multiple responses"
100:
                Return IIf(list.AllowMultiResponses, "Yes", "No")
            Case "Show user names in survey results"
110:
                Return IIf(list.ShowUser, "Yes", "No")
            Case "Permission Inheritance"
120:
                Return IIf(list.Permissions.Inherited, "Yes", "No")
        End Select
        ' Reached only when strProp matches none of the labels above.
        Return "*******************"
ErrHandler:
        ' Logs with the list's default view URL as context, then continues after the failing
        ' statement.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, list.DefaultViewUrl.ToString)
        Resume Next
    End Function

    ''' <summary>
    ''' Entry point for the column report. The counter starts at 0 and is passed ByRef so the
    ''' Collect step can advance it.
    ''' </summary>
    Private Sub GetListColumnsDetails()
        On Error GoTo ErrHandler
        Dim listCollection As SPListCollection
        Dim listCount As Integer
        Dim index As Integer = 0

        ' With only the connected list to report, the count is 1, so the single list shows as 100%
        ' done.
        If MB_IsConnectedListOnly Then
            listCount = 1
1:
            CollectListColumnReport(M_Web, M_List, listCount, index)
        Else
2:
            ' The number of lists in the connected web becomes the progress denominator for the
            ' top-level walk.
            listCollection = M_Web.Lists
            listCount = listCollection.Count
3:
            EnumerateListsForColumnReport(M_Web, listCollection, listCount, index)
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' processIndex is ByRef and restarts at zero for each subsite, so it counts against
    ''' processCount, the list count of the web being walked.
    ''' </summary>
    Private Sub EnumerateListsForColumnReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim list As SPList
        Dim listTemplate As SPListTemplate
        Dim listTemplates As SPListTemplateCollection
        Dim templateID As String
        Dim childWeb As SPWeb
        Dim collList As SPListCollection

        ' "All" takes every list except the web template, list template and Web Part catalogs.
        If MStrListType = "All" Then
            For Each list In listcollection
                If processCancelRequest = True Then
                    Exit For
                End If
                If list.BaseTemplate <> SPListTemplateType.WebTemplateCatalog And list.BaseTemplate <> SPListTemplateType.ListTemplateCatalog And list.BaseTemplate <> SPListTemplateType.WebPartCatalog Then
                    CollectListColumnReport(web, list, processCount, processIndex)
                End If
            Next
        Else
            ' Resolves the template name in MStrListType to its numeric type. The first template
            ' whose Name matches is used.
            listTemplates = web.ListTemplates
            For Each listTemplate In listTemplates
                If listTemplate.Name = MStrListType Then
                    templateID = CStr(listTemplate.Type)
                    Exit For
                End If
            Next

            For Each list In listcollection
                If processCancelRequest = True Then
                    Exit For
                End If
                ' Picks out the lists whose base template equals the resolved type number.
                If list.BaseTemplate = CDbl(templateID) Then
                    CollectListColumnReport(web, list, processCount, processIndex)
                End If
            Next
        End If
        ' Subsites are walked only when neither the connected-list-only flag nor the
        ' list-in-connected-site flag is set.
        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:
            ' Each child web is closed and disposed after its walk. On cancel, the current child
            ' is disposed before the loop exits, so no opened child stays open.
            For Each childWeb In web.Webs
                If processCancelRequest = True Then
                    childWeb.Close()
                    childWeb.Dispose()
                    Exit For
                End If
5:
                collList = childWeb.Lists
                ' Resets the denominator and the shared counter for the child web. For example, a
                ' subsite with 8 lists restarts progress at 0 of 8.
                processCount = collList.Count
                processIndex = 0
6:
                EnumerateListsForColumnReport(childWeb, collList, processCount, processIndex)
                childWeb.Close()
                childWeb.Dispose()
                childWeb = Nothing
                GC.Collect()
7:
            Next
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes one recordset row per field of the list that passes clsInfo.IsProperField, and
    ''' advances the progress counter once for the list.
    ''' </summary>
    Private Sub CollectListColumnReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim listname As String
        Dim field As SPField
        Dim collfield As SPFieldCollection
        Dim siteName As String
        Dim strOptionalValues As String

        ' In scheduled runs, the whole list is skipped when CheckDataAvailability returns True for
        ' this web URL and list.
        If MBlnScheduleReportType Then
            If CheckDataAvailability(web.Url, list) Then Exit Sub
        End If
        siteName = MStr_Url
        listname = list.Title

2:
        collfield = list.Fields
        ' Interactive runs report a percentage. For example, processIndex 1 of processCount 3
        ' gives 33.33, which CType rounds to 33; index 3 of 12 gives 25.
        If MBlnScheduleReportType = False Then
3:
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Columns information for '" & listname & "' in '" & web.Url & "'", CType(processIndex / processCount * 100, Integer))
        Else
            SetStatus(PObj_Status, "Retrieving Columns information for '" & listname & "' in '" & web.Url & "'")
        End If

        ' Fields rejected by IsProperField yield no row, so a list may contribute zero rows and
        ' still count toward progress.
        For Each field In collfield
            If clsInfo.IsProperField(MObj_Global, field) Then
4:
                ' The optional values are worked out before AddNew, so the recordset row is not
                ' yet open while they are computed.
                strOptionalValues = GetOptionalValues(list, field)

                ' Each AddNew is paired with an Update, which commits exactly one row. "Listname"
                ' takes MStr_ListName, while "List Name" takes this list's own title.
                MObj_Rs.AddNew()
                MObj_Rs("Sitename").Value = siteName
                MObj_Rs("Listname").Value = MStr_ListName
                MObj_Rs("Web URL").Value = web.Url
                MObj_Rs("Web Title").Value = web.Title
                ' Shows the base template as its SPListTemplateType member name. A number with no
                ' matching member prints as digits.
                MObj_Rs("Base Template").Value = CType(list.BaseTemplate, SPListTemplateType).ToString
                MObj_Rs("List Name").Value = listname
5:
                MObj_Rs("Column Name").Value = field.Title
6:
                MObj_Rs("Type").Value = field.TypeAsString
7:
                MObj_Rs("Description").Value = field.Description
8:
                MObj_Rs("Required").Value = field.Required.ToString()
10:
                MObj_Rs("Optional Values").Value = strOptionalValues
                MObj_Rs.Update()
            End If
        Next
        ' Drops the field collection and forces a collection after each list, keeping memory down
        ' across long recursive walks.
        collfield = Nothing
        GC.Collect()
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Entry point for the view report. It dispatches exactly as the column report does: the
    ''' connected list alone, or every list of M_Web through the recursive walk.
    ''' </summary>
    Private Sub GetListViewDetails()
        On Error GoTo ErrHandler
        Dim listCollection As SPListCollection
        Dim listCount As Integer
        Dim index As Integer = 0

        If MB_IsConnectedListOnly Then
            listCount = 1
1:
            CollectListViewReport(M_Web, M_List, listCount, index)
        Else
2:
            listCollection = M_Web.Lists
            listCount = listCollection.Count
3:
            EnumerateListsForViewReport(M_Web, listCollection, listCount, index)
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same filtering and recursion as the column walk. The subsite loop here does not poll
    ''' processCancelRequest, so after a cancel each remaining subsite is still opened, its list
    ''' loop exits at once, and the subsite is disposed.
    ''' </summary>
    Private Sub EnumerateListsForViewReport(ByVal web As SPWeb, ByVal listcollection As SPListCollection, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim list As SPList
        Dim listTemplate As SPListTemplate
        Dim listTemplates As SPListTemplateCollection
        Dim templateID As String
        Dim childWeb As SPWeb
        Dim collList As SPListCollection

        If MStrListType = "All" Then
            For Each list In listcollection
                If processCancelRequest = True Then
                    Exit For
                End If
                If list.BaseTemplate <> SPListTemplateType.WebTemplateCatalog And list.BaseTemplate <> SPListTemplateType.ListTemplateCatalog And list.BaseTemplate <> SPListTemplateType.WebPartCatalog Then
                    CollectListViewReport(web, list, processCount, processIndex)
                End If
            Next
        Else
            listTemplates = web.ListTemplates
            For Each listTemplate In listTemplates
                If listTemplate.Name = MStrListType Then
                    templateID = CStr(listTemplate.Type)
                    Exit For
                End If
            Next

            For Each list In listcollection
                If processCancelRequest = True Then
                    Exit For
                End If
                If list.BaseTemplate = CDbl(templateID) Then
                    CollectListViewReport(web, list, processCount, processIndex)
                End If
            Next
        End If
        ' The same two flags as in the column walk decide whether subsites are visited.
        If MB_IsConnectedListOnly = False And MB_IsListInConnectedSite = False Then
4:
            For Each childWeb In web.Webs
5:
                collList = childWeb.Lists
                ' Progress restarts for each child web, because the counter is ByRef and shared
                ' with the caller.
                processCount = collList.Count
                processIndex = 0
6:
                EnumerateListsForViewReport(childWeb, collList, processCount, processIndex)
                childWeb.Close()
                childWeb.Dispose()
                childWeb = Nothing
                GC.Collect()
7:
            Next
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes one row per titled view of the list, with the view's type and whether it is the
    ''' default view.
    ''' </summary>
    Private Sub CollectListViewReport(ByVal web As SPWeb, ByVal list As SPList, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler
        Dim _listname As String
        Dim view As SPView
        Dim viewcol As SPViewCollection
        Dim siteName As String
        ' In scheduled runs, a True from CheckDataAvailability skips the list before any status is
        ' reported.
        If MBlnScheduleReportType Then
            If CheckDataAvailability(web.Url, list) Then Exit Sub
        End If
        siteName = MStr_Url
        _listname = list.Title
1:
        viewcol = list.Views
        ' Advances the shared counter once per list, not per view, so the percentage tracks lists
        ' processed in the current web.
        If MBlnScheduleReportType = False Then
            processIndex += 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving Views information for '" & _listname & "' in '" & web.Url & "'", CType(processIndex / processCount * 100, Integer))
        Else
            SetStatus(PObj_Status, "Retrieving Views information for '" & _listname & "' in '" & web.Url & "'")
        End If

2:
        ' Cancel is checked before each view, so a cancel can leave a list with only part of its
        ' views written.
        For Each view In viewcol
            If processCancelRequest = True Then
                Exit For
            End If
3:
            ' Views whose title is empty or only spaces produce no row.
            If Len(Trim(view.Title)) > 0 Then
                MObj_Rs.AddNew()
                MObj_Rs("SiteName").Value = siteName
                MObj_Rs("ListName").Value = MStr_ListName
                MObj_Rs("Web URL").Value = web.Url
                MObj_Rs("Web Title").Value = web.Title
                MObj_Rs("Base Template").Value = CType(list.BaseTemplate, SPListTemplateType).ToString
                MObj_Rs("List Name").Value = _listname
                MObj_Rs("View Name").Value = view.Title
                MObj_Rs("View Type").Value = view.Type.ToString()
                MObj_Rs("Default").Value = view.DefaultView.ToString()
                MObj_Rs.Update()
            End If
        Next
13:
        GC.Collect()
        Exit Sub
ErrHandler:
        ' This handler has no Resume. The first error logs with siteName as context and ends the
        ' method, so the rest of this list's views are not written.
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, siteName)
    End Sub

    ''' <summary>
    ''' Entry point for the file-type report, using the same single-list or whole-web dispatch and
    ''' ByRef progress counter as the column and view reports.
    ''' </summary>
    Private Sub GetListFileTypesDetails()
        On Error GoTo ErrHandler
        Dim listCollection As SPListCollection
        Dim listCount As Integer
        Dim index As Integer = 0

        If MB_IsConnectedListOnly Then
            listCount = 1
1:
            CollectListFileTypesReport(M_Web, M_List, listCount, index)
        Else
2:
            listCollection = M_Web.Lists
            listCount = listCollection.Count
3:
            EnumerateListsForFileTypesReport(M_Web, listCollection, listCount, index)
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        Resume Next
    End Sub
End Class
