' Checks SharePoint URLs, folders and lists, and builds SQL WHERE fragments that limit report rows
' to a site tree. URLCheck opens the site and web to validate a URL, then records it in
' GObjInputInfo.Input with a one-letter kind prefix. SubQuery and GetSubQueryForLists read the
' same module-level flags (GBlnIsWSS and the area test) to choose between an area clause and
' managed-path exclusions. Option Strict Off lets the late-bound Object values (areas,
' connections, recordsets) be used without casts. Every SPSite and SPWeb opened here is disposed
' before the method returns.
Option Strict Off
Option Explicit On

Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal

Partial Module modFunctions

    ''' <summary>
    ''' Select Case takes the first Case that matches, so "Newly Added Items" and "Last Modified
    ''' Items" get the first text and "Top List Items" gets " - View Items". A tab name matched by
    ''' no Case returns Nothing. The later lines start with Space(5) so they line up under the first
    ''' line when the text is shown.
    ''' </summary>
    Function ListPermCheck(ByVal AStrTabName As String) As String
        Select Case AStrTabName
            Case "List General Settings", "File Types", "Newly Added Items", "Last Modified Items"
                ListPermCheck = " - Manage List Permissions"
            Case "List Users", "List Users (Site only)"
                ListPermCheck = " - Manage Browse Directories" & vbCrLf & Space(5) & "- View Pages" & vbCrLf & Space(5) & "- Manage List Permissions"
            Case "Views", "Columns", "Version History", "Version History (Library only)", "Top List Items", "Newly Added Items", "Last Modified Items"
                ListPermCheck = " - View Items"
            Case "List Summary", "Top List Size", "Unused Lists", "Stale Lists", "Top List Items"
                ListPermCheck = " - Manage Lists" & vbCrLf & Space(5) & "- View Items" & vbCrLf & Space(5) & "- Manage Browse Directories" & vbCrLf & Space(5) & "- View Pages"
        End Select
    End Function

    Public Function IsPortal(ByVal AStrURL As String) As Boolean
        Return ARKSPSupport.clsInfo.IsPortal(AStrURL)
    End Function

    ''' <summary>
    ''' The module's GObjGlobal is passed through, so the area test uses the shared global settings
    ''' object.
    ''' </summary>
    Public Function IsArea(ByVal AStrURL As String) As Boolean
        Return ARKSPSupport.clsInfo.IsArea(GObjGlobal, AStrURL)
    End Function

    ''' <summary>
    ''' Returns True only after the site opens, the web passes the template checks and
    ''' GObjInputInfo.Input is set. Any runtime error jumps to L0, which disposes whatever was
    ''' opened and shows the connection message.
    ''' </summary>
    Public Function URLCheck(ByVal AStrURL As String) As Boolean
        On Error GoTo L0

        ' SetStatus text moves from "Validating" to "Connecting to the site" once the SharePoint
        ' objects are released.
        SetStatus("Validating")
        Dim LObjSPSite As New Microsoft.SharePoint.SPSite(AStrURL)
        Dim LObjSPWeb As SPWeb
        LObjSPWeb = LObjSPSite.OpenWeb
        ' The Configuration = -1 check is skipped when GBlnIsVS is set. Otherwise a web whose
        ' configuration reads -1 is rejected with the template message.
        If Not GBlnIsVS Then
            If LObjSPWeb Is Nothing = True Or LObjSPWeb.Configuration = -1 Then
                MessageBox.Show("Unable to retrieve '" & AStrURL & "' information. Please ensure the site template is assigned properly.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                LObjSPWeb.Dispose()
                LObjSPSite.Dispose()
                Return False
            End If
        End If

        ' A web built from the "SPSBWEB" template is rejected the same way as an unreachable URL.
        If LObjSPWeb Is Nothing OrElse LObjSPWeb.WebTemplate = "SPSBWEB" Then
            MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(AStrURL) & ". Please ensure the URL is valid.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If Not LObjSPWeb Is Nothing Then LObjSPWeb.Dispose()
            LObjSPSite.Dispose()
            Return False
        End If

        LObjSPWeb.Close()
        LObjSPWeb.Dispose()
        LObjSPWeb = Nothing
        LObjSPSite.Dispose()
        LObjSPSite = Nothing
        ' Forces a collection right after disposal so the released SharePoint objects are
        ' reclaimed before the next step.
        GC.Collect()
        SetStatus("Connecting to the site")
        If Not GBlnIsWSS Then
            If ARKSPSupport.clsInfo.IsArea(GObjGlobal, AStrURL) Or ARKSPSupport.clsInfo.IsPortal(AStrURL) Then
                GObjInputInfo.Input = "A" & AStrURL
            Else
                GObjInputInfo.Input = "S" & AStrURL
            End If
        Else
            GObjInputInfo.Input = "S" & AStrURL
        End If
        Return True
L0:
        If Not LObjSPWeb Is Nothing Then LObjSPWeb.Dispose()
        If Not LObjSPSite Is Nothing Then LObjSPSite.Dispose()
        MessageBox.Show("Unable to connect to " & GObjGlobal.Quotes(AStrURL) & ". Please ensure the URL is valid.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' SPSite and OpenWeb resolve the web that contains the URL, and GetFolder is then given the
    ''' same full URL. A missing folder and a runtime error both show the same message and return
    ''' False; only the error path is logged.
    ''' </summary>
    Public Function DoesFolderExists(ByVal AStrURL As String) As Boolean
        On Error GoTo L0
        Dim LObjSPSite As New Microsoft.SharePoint.SPSite(AStrURL)
        Dim LObjSPWeb As SPWeb = LObjSPSite.OpenWeb
        Dim LObjFolder As SPFolder = LObjSPWeb.GetFolder(AStrURL)
        If Not LObjFolder.Exists Then
            MessageBox.Show("Unable to find the destination folder. Ensure the folder exists.", AStrURL, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LObjSPWeb.Close()
            LObjSPWeb.Dispose()
            LObjSPWeb = Nothing
            LObjSPSite.Dispose()
            GC.Collect()
            Return False
        End If
        LObjSPWeb.Close()
        LObjSPWeb.Dispose()
        LObjSPWeb = Nothing
        LObjSPSite.Dispose()
        GC.Collect()
        Return True

L0:
        If Not LObjSPWeb Is Nothing Then LObjSPWeb.Dispose()
        If Not LObjSPSite Is Nothing Then LObjSPSite.Dispose()
        GObjGlobal.Log_Error(Name, Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        MessageBox.Show("Unable to find the destination folder. Ensure the folder exists.", AStrURL, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Builds a WHERE clause over the [Site] column, using Quotes for each literal. Scope 1 matches
    ''' Path and everything below it (like Path/% or equal to Path). Scope 2 starts from the same
    ''' clause and then narrows or widens it. Any other scope matches only [Site] = Path.
    ''' </summary>
    Public Function SubQuery(ByVal Path As String, ByVal iScope As Integer) As String
        ' On an error the function logs and returns whatever SubQuery held at that moment, which
        ' may be Nothing.
        On Error GoTo L0
1:
2:          If iScope = 1 Then
3:              SubQuery = "Where ([Site] like" & (GObjGlobal.Quotes(Path & "/%")) & " Or [Site] =" & GObjGlobal.Quotes(Path) & ")"
4:
        ElseIf iScope = 2 Then
5:              SubQuery = "Where ([Site] like" & (GObjGlobal.Quotes(Path & "/%")) & " Or [Site] =" & GObjGlobal.Quotes(Path) & ")"
            ' Scope 2 on a portal server (GBlnIsWSS False) either rebuilds the clause with the
            ' nested areas of Path or excludes managed paths. On WSS only the exclusion is
            ' applied.
            Dim Area As Object
6:              If GBlnIsWSS = False Then
7:                  If IsArea(Path) Then
                    Area = CollectArea(Path)
                    Dim StrQuery As String
                    ' For an area, the text from GetSubQueryForArea is put inside the closing
                    ' parenthesis, so it joins the same OR group as the two Path tests.
                    SubQuery = "Where ([Site] like" & GObjGlobal.Quotes(Path & "/%") & " Or [Site] =" & GObjGlobal.Quotes(Path) & GetSubQueryForArea(Area, StrQuery) & ")"
16:
                Else
17:                     'Checks and excludes the Managed Paths
18:                     Dim GOBJSPS As New SPGlobalAdmin
19:                     Dim GOBJFARM As SPVirtualServer = GOBJSPS.OpenVirtualServer(New Uri(Path))
20:                     If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                        Dim strPath As String
21:                         For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
22:                             SubQuery = SubQuery & " and" & " [Site] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
23:
                        Next
24:
                    End If
                    ' Closes and disposes the SPGlobalAdmin used only to look up the virtual
                    ' server and its managed paths.
                    GOBJSPS.Close()
                    GOBJSPS.Dispose()
25:
                End If
26:
            Else
27:
28:                 Dim GOBJSPS As New SPGlobalAdmin
29:                 Dim GOBJFARM As SPVirtualServer = GOBJSPS.OpenVirtualServer(New Uri(Path))
30:                 If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                    ' Same managed-path exclusion as the portal non-area branch, because on WSS no
                    ' area test is made.
                    Dim strPath As String
31:                     For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
32:                         SubQuery = SubQuery & " and" & " [Site] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
33:
                    Next
34:
                End If
                GOBJSPS.Close()
                GOBJSPS.Dispose()
35:
            End If
36:
        Else
37:             SubQuery = "Where [Site]=" & GObjGlobal.Quotes(Path)
38:
        End If

        Exit Function
' Logs under the fixed name "ModSPS" rather than the module's Name.
L0:
        GObjGlobal.Log_Error("ModSPS", Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    ''' <summary>
    ''' Returns a fragment meant to be appended to a larger query, or Nothing when no case applies.
    ''' The strQuery variable starts as Nothing, and VB concatenation treats Nothing as "", so the
    ''' first " and" term still builds correctly. The GObjGlobal parameter shadows the module-level
    ''' global inside this function. The virtual server is opened first, whatever the report name.
    ''' </summary>
    Public Function GetSubQueryForLists(ByVal GObjGlobal As JalreNo.clsGlobal, ByVal Path As String, ByVal strGroupBy As String, ByVal strReportName As String, Optional ByVal blnJoinQuery As Boolean = True) As String
        Dim GOBJSPS As New SPGlobalAdmin
        Dim GOBJFARM As SPVirtualServer = GOBJSPS.OpenVirtualServer(New Uri(Path))
        Dim strQuery As String
        If blnJoinQuery = True Then
            ' With a join, "List Visits" filters on A.[Item URL] and "List Hits Summary" on [List
            ' URL]. The two strGroupBy branches build the same text.
            If strReportName = "List Visits" Then
                If strGroupBy = "Item URL" Then
                    If GBlnIsWSS = False Then
                        If IsArea(Path) Then
                            'Temporary patch for showing lists in nested Area Web sites
                            Dim Area As Object
                            Dim StrTemp As String
                            Area = CollectArea(Path)
                            ' For an area, the fragment starts with " OR (" so it adds the area
                            ' and its nested areas to the caller's existing condition.
                            ' EnumerateAreasForQuery supplies the extra terms before the closing
                            ' parenthesis.
                            strQuery = " OR (A.[Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or A.[Item URL] =" & GObjGlobal.Quotes(Path) & EnumerateAreasForQuery(Area, StrTemp) & ")"
                        Else
                            'excludes the Managed Paths
                            If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                                Dim strPath As String
                                For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                    strQuery = strQuery & " and" & " A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                                Next
                            End If
                        End If
                    Else
                        If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                            Dim strPath As String
                            For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                strQuery = strQuery & " and" & " A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                            Next
                        End If
                    End If
                Else
                    If GBlnIsWSS = False Then
                        If IsArea(Path) Then
                            'Temporary patch for showing lists in nested Area Web sites
                            Dim Area As Object
                            Dim StrTemp As String
                            Area = CollectArea(Path)
                            strQuery = " OR (A.[Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or A.[Item URL] =" & GObjGlobal.Quotes(Path) & EnumerateAreasForQuery(Area, StrTemp) & ")"
                        Else
                            'excludes the Managed Paths
                            If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                                Dim strPath As String
                                For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                    strQuery = strQuery & " and" & " A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                                Next
                            End If
                        End If
                    Else
                        If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                            Dim strPath As String
                            For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                strQuery = strQuery & " and" & " A.[Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                            Next
                        End If
                    End If
                End If
            ElseIf strReportName = "List Hits Summary" Then
                If GBlnIsWSS = False Then
                    If IsArea(Path) Then
                        'Temporary patch for showing lists in nested Area Web sites
                        Dim Area As Object
                        Dim StrTemp As String
                        Area = CollectArea(Path)
                        strQuery = " OR ([List URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or [List URL] =" & GObjGlobal.Quotes(Path) & EnumerateAreasForQuery(Area, StrTemp) & ")"
                    Else
                        'excludes the Managed Paths
                        If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                            Dim strPath As String
                            For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                strQuery = strQuery & " and" & " [List URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                            Next
                        End If
                    End If
                Else
                    If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                        Dim strPath As String
                        For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                            strQuery = strQuery & " and" & " [List URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                        Next
                    End If
                End If
            End If
        Else
            ' Without a join, the three report names listed here filter on the unqualified [Item
            ' URL] column. Any other report name leaves strQuery as Nothing.
            If strReportName = "List Visits" Or strReportName = "Last Deleted Items" Or strReportName = "Last Deleted Items (Library only)" Then
                If GBlnIsWSS = False Then
                    If IsArea(Path) Then
                        'Temporary patch for showing lists in nested Area Web sites
                        Dim Area As Object
                        Dim StrTemp As String
                        Area = CollectArea(Path)
                        strQuery = " OR ([Item URL] like" & GObjGlobal.Quotes(Path & "/%") & " Or [Item URL] =" & GObjGlobal.Quotes(Path) & EnumerateAreasForQuery(Area, StrTemp) & ")"
                    Else
                        'excludes the Managed Paths
                        If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                            Dim strPath As String
                            For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                                strQuery = strQuery & " and" & " [Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                            Next
                        End If
                    End If
                Else
                    If LCase(Mid(GOBJFARM.Url.ToString, 1, GOBJFARM.Url.ToString.Length - 1)) = LCase(Path) Then
                        Dim strPath As String
                        For Each strPath In ARKSPSupport.clsInfo.GetManagedPaths(GObjGlobal, GOBJFARM)
                            strQuery = strQuery & " and" & " [Item URL] Not Like " & GObjGlobal.Quotes(Path & strPath & "%")
                        Next
                    End If
                End If
            End If
        End If
        ' The admin object is released on every path before the fragment is returned. GC.Collect
        ' then reclaims it at once.
        GOBJSPS.Close()
        GOBJSPS.Dispose()
        GOBJSPS = Nothing
        GC.Collect()

        Return strQuery
    End Function

    ''' <summary>
    ''' No return type is declared, so the GetArea result comes back as Object and is used
    ''' late-bound by the query builders.
    ''' </summary>
    Public Function CollectArea(ByVal AStrPath As String)
        Return GetArea(AStrPath)
    End Function

    ''' <summary>
    ''' StrQuery is passed ByRef so EnumerateAreas can build on it. The function result is what
    ''' SubQuery inserts into its clause.
    ''' </summary>
    Public Function GetSubQueryForArea(ByVal Area As Object, ByRef StrQuery As String) As String
        GetSubQueryForArea = EnumerateAreas(Area, StrQuery)
    End Function

    ''' <summary>
    ''' Same delegation pattern as GetSubQueryForArea, but for the list reports, through
    ''' GetSubQueryForList.
    ''' </summary>
    Public Function EnumerateAreasForQuery(ByVal Area As Object, ByRef StrQuery As String) As String
        EnumerateAreasForQuery = GetSubQueryForList(Area, StrQuery)
    End Function

    ''' <summary>
    ''' Numbering starts at 1 = Sunday, which matches VB's Weekday with its default first day.
    ''' Values outside 1–7 return Nothing.
    ''' </summary>
    Public Function GetWeekDayName(ByVal iWeekDay As Integer) As String
        Select Case iWeekDay
            Case 1
                Return "Sunday"
            Case 2
                Return "Monday"
            Case 3
                Return "Tuesday"
            Case 4
                Return "Wednesday"
            Case 5
                Return "Thursday"
            Case 6
                Return "Friday"
            Case 7
                Return "Saturday"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Values outside 1–12 return Nothing.
    ''' </summary>
    Public Function GetMonthName(ByVal iMonth As Integer) As String
        Select Case iMonth
            Case 1
                Return "January"
            Case 2
                Return "February"
            Case 3
                Return "March"
            Case 4
                Return "April"
            Case 5
                Return "May"
            Case 6
                Return "June"
            Case 7
                Return "July"
            Case 8
                Return "August"
            Case 9
                Return "September"
            Case 10
                Return "October"
            Case 11
                Return "November"
            Case 12
                Return "December"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up tblFilter in the filter database for the current report. The report key is the
    ''' report name plus the selected tab text, joined by "." (e.g. "Report.Views"). When a row with
    ''' the current group text exists, strFilter is set to its GroupBy value, which equals that
    ''' group text. When no row exists or the connection fails, strFilter keeps the caller's value.
    ''' </summary>
    Public Sub GroupByField(ByRef strFilter As String)
        Dim strFilterDBName As Object
        strFilterDBName = GObjGlobal.OpenConnection(GStrFilterDBName)
        If Not strFilterDBName Is Nothing Then
            Dim rsQuery As Object
            rsQuery = GObjGlobal.OpenQuery("Select * from tblFilter Where [ReportName]=" & GObjGlobal.Quotes(Objfrm.MStrRepName & "." & Objfrm.PortalTab.SelectedTab.Text) & "And [GroupBy]=" & GObjGlobal.Quotes(Objfrm.MStrGrpText), strFilterDBName)
            If Not rsQuery.Eof Then
                strFilter = rsQuery("GroupBy").value.ToString
                rsQuery.close()
                rsQuery = Nothing
            End If
            strFilterDBName.close()
            strFilterDBName = Nothing
        End If
    End Sub

    ''' <summary>
    ''' IncludeRootFolder is set so each list's RootFolder comes with the collection. The loop
    ''' returns the first list whose root folder name matches without regard to case. It returns
    ''' Nothing when no list matches or an error is logged.
    ''' </summary>
    Public Function GetListByInternalName(ByVal AStrLibInternalName As String, ByVal AWeb As SPWeb) As SPList
        On Error GoTo L0
1:          Dim LObjSPListCollection As SPListCollection = AWeb.Lists
2:          LObjSPListCollection.IncludeRootFolder = True
        Dim LObjSPList As SPList
3:          For Each LObjSPList In LObjSPListCollection
            If String.Compare(LObjSPList.RootFolder.Name, AStrLibInternalName, True) = 0 Then
                LObjSPListCollection = Nothing
                Return LObjSPList
            End If
        Next
        LObjSPListCollection = Nothing
        Return Nothing
L0:
        ' The logged context is the web URL joined to the requested name, so the failing lookup
        ' can be identified.
        GObjGlobal.Log_Error(Name, Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AWeb.Url & "/" & AStrLibInternalName)
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches on the list title without regard to case. It returns the root folder's Url rather
    ''' than its bare name, so the caller gets the folder path of the first matching list. It
    ''' returns "" when no title matches or on error.
    ''' </summary>
    Public Function GetListInternalName(ByVal AStrLibDisplayName As String, ByVal ASPWeb As SPWeb) As String
        On Error GoTo L0
        Dim LStrLibInternalName As String = ""
1:          Dim LObjSPListCollection As SPListCollection = ASPWeb.Lists
2:          LObjSPListCollection.IncludeRootFolder = True
        Dim LObjSPList As SPList
3:          For Each LObjSPList In LObjSPListCollection
            If String.Compare(LObjSPList.Title.ToString, AStrLibDisplayName, True) = 0 Then
                LObjSPListCollection = Nothing
                Return LObjSPList.RootFolder.Url
            End If
        Next
        'Display name not found among the lists
        LObjSPListCollection = Nothing
        GC.Collect()
        Return ""

L0:
        GObjGlobal.Log_Error(Name, Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, ASPWeb.Url)
        Return ""
    End Function

    ''' <summary>
    ''' Returns True when the site and web open and the Lists collection loads without error. No
    ''' particular list is checked.
    ''' </summary>
    Public Function IsValidList(ByVal AStrURL As String) As Boolean
        On Error GoTo L0
3:          Dim LObjSPSite As Microsoft.SharePoint.SPSite = New Microsoft.SharePoint.SPSite(AStrURL)
        Dim LObjSPWeb As SPWeb
        LObjSPWeb = LObjSPSite.OpenWeb
4:          Dim LObjSPListCollection As SPListCollection = LObjSPWeb.Lists
5:          LObjSPListCollection.IncludeRootFolder = True
6:          LObjSPWeb.Close()
        LObjSPWeb.Dispose()
7:          LObjSPWeb = Nothing
        LObjSPSite.Dispose()
        GC.Collect()
8:          Return True
L0:
        If Not LObjSPWeb Is Nothing Then LObjSPWeb.Dispose()
        If Not LObjSPSite Is Nothing Then LObjSPSite.Dispose()
        GObjGlobal.Log_Error(Name, Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrURL)
        Return False
    End Function

    ''' <summary>
    ''' There is no error handler here, so a failure inside GetListFromUrl or a Nothing result
    ''' raises its exception in the caller.
    ''' </summary>
    Public Function GetDisplayName(ByVal AStrUrl As String) As String
        Dim LObjSPList As SPList = GetListFromUrl(AStrUrl, True)
        Return LObjSPList.Title
    End Function

    ''' <summary>
    ''' BaseTemplate is an enum, and ToString gives its member name, e.g. "Tasks (Tasks)" for a list
    ''' titled Tasks built on the Tasks template.
    ''' </summary>
    Public Function GetDisplayNameAndType(ByVal AStrUrl As String) As String
        Dim LObjSPList As SPList = GetListFromUrl(AStrUrl, True)
        Return LObjSPList.Title & " (" & LObjSPList.BaseTemplate.ToString & ")"
    End Function

    ''' <summary>
    ''' Returns the same template name that GetDisplayNameAndType shows in parentheses.
    ''' </summary>
    Public Function GetListTemplate(ByVal AStrUrl As String) As String
        Dim LObjSPList As SPList = GetListFromUrl(AStrUrl, True)
        Return LObjSPList.BaseTemplate.ToString
    End Function
End Module
