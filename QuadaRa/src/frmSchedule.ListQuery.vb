' Builds the SQL text for one list report tab: it picks the SELECT column list for the current tab
' and grouping, appends a filter chosen by the connection type, and then adds a tab-specific limit
' such as a top-N cut or a day-count comparison. GetListQuery reads form state set elsewhere
' (MStrTabName, MStrTableName, MStrUrl, MStrListName and MI_ConnectionType). It trims a trailing
' slash from MStrUrl in place, so the field stays changed for later code. The group-by argument
' can carry extra lines, such as a count or an operator and a count, which are split off before
' any column list is chosen. GetComparisonOperator is used here to reduce the Stale Lists operator
' line to a fixed set. Runtime errors are logged and skipped, so the caller gets back whatever
' text had been built so far.
Partial Public Class frmSchedule
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The function has no As clause, so it is typed Object, but the value it returns is the built
    ''' query string. AStrCols is only searched as text for bracketed names, so a column is included
    ''' whenever its "[Name]" appears anywhere in it. Its order and separators don't matter, because
    ''' this code fixes the output column order. strListType is read only by the connection type 2
    ''' and 3 fallback filters.
    ''' </summary>
    Private Function GetListQuery(ByVal AStrCols As String, ByVal AStrGroupBy As String, ByVal strListType As String)

        ' strNumber and strOperator stay Nothing unless the group-by argument has extra lines. In
        ' that case the Stale Lists limit gets "=" from GetComparisonOperator.
        Dim strQuery, strNumber, strOperator As String
        Dim strArr() As String
        Dim iLoop As Integer
        ' Together with Resume Next at the end, any runtime error is logged and execution
        ' continues at the statement after the failing one, so a query is still returned.
        On Error GoTo ErrHandler
        ' Removing one trailing slash lets every filter below match both forms by adding "/"
        ' itself. For example, "site/a/" becomes "site/a", and the type 1 filters then test
        ' SiteName against "site/a" and "site/a/". Only one slash is removed, so "site/a//"
        ' becomes "site/a/".
        If MStrUrl.EndsWith("/") Then
            MStrUrl = Mid(MStrUrl, 1, Len(MStrUrl) - 1)
        End If

        ' This starts as the whole argument. For the multi-line forms it is replaced by the first
        ' line below, and every later comparison uses this variable rather than AStrGroupBy.
        Dim strAGroupBy As String = AStrGroupBy
        ' This opens a parenthesis that is closed only at the end of the type 2 and type 3
        ' fallback filters. The two URL tests are therefore ORed inside it and stay ANDed with the
        ' ListName condition as a whole.
        Dim strWhere As String = "[ListName]= '' AND ("

        ' These tabs pass the group-by column and a count on separate lines, for example "Web URL"
        ' & vbCrLf & "10". Only Top List Items, Top List Size and the Version History tabs use the
        ' count below. For the other tabs the split still matters, because strAGroupBy must hold
        ' just the first line to match a branch in the column Select.
        If MStrTabName = "Newly Added Items" Or MStrTabName = "Last Modified Items" Or MStrTabName = "List Visits" Or MStrTabName = "Version History (Library only)" Or MStrTabName = "Version History" Or MStrTabName = "Top List Items" Or MStrTabName = "Top List Size" Or MStrTabName = "Last Deleted Items" Or MStrTabName = "Last Deleted Items (Library only)" Then
            ' With no line break, the whole argument remains the group-by value and strNumber
            ' stays unset, so the top-N limit gets Val of an unset value.
            If InStr(AStrGroupBy, vbCrLf) > 0 Then
                strArr = Split(AStrGroupBy, vbCrLf)
                ' Exit For means the loop body runs once and reads only indexes 0 and 1. A split
                ' that found a vbCrLf has at least two elements, so index 1 always exists, and any
                ' further lines are ignored.
                For iLoop = 0 To UBound(strArr)
                    strAGroupBy = strArr(iLoop)
                    strNumber = strArr(iLoop + 1)
                    Exit For
                Next iLoop
            End If
        ElseIf MStrTabName = "List Hits Summary" Then
            strNumber = strAGroupBy
        ElseIf MStrTabName = "Stale Lists" Then
            ' Stale Lists expects three lines: the group-by column, a comparison operator and a
            ' day count. "Web URL" & vbCrLf & ">=" & vbCrLf & "90" gives strAGroupBy "Web URL",
            ' strOperator ">=" and strNumber "90", and the final filter becomes "[Not Used (in days)]
            ' >= 90". With only two lines, reading index 2 raises an error that ErrHandler logs,
            ' and building continues with strNumber left unset.
            If InStr(AStrGroupBy, vbCrLf) > 0 Then
                strArr = Split(AStrGroupBy, vbCrLf)
                For iLoop = 0 To UBound(strArr)
                    strAGroupBy = strArr(iLoop)
                    strOperator = strArr(iLoop + 1)
                    strNumber = strArr(iLoop + 2)
                    Exit For
                Next iLoop
            End If
        End If

        ' In each case the group-by column comes first, then the columns that are always present,
        ' then the optional ones in a fixed order. If the tab or group-by value matches no branch,
        ' strQuery stays Nothing; string concatenation treats it as empty, so the returned text
        ' begins with the filter.
        Select Case MStrTabName
            Case "List Summary"
                If strAGroupBy = "Web URL" Then
                    ' AStrCols "[Web Title],[Number of Items]" gives "SELECT [Web URL], [Web
                    ' Title], [Base Template], [List Name], [Number of Items] from " followed by
                    ' the table name. Web Title follows the Web URL column only when it was asked
                    ' for.
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCols, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCols, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCols, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    ' For Base Template and List Name grouping, the three identity columns lead in
                    ' grouping order, and the optional Web Title comes after Web URL instead.
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCols, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCols, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCols, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCols, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCols, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCols, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "") & " from " & MStrTableName
                End If
            ' This tab uses the same three grouping shapes; only the optional settings columns
            ' differ, and they always appear in this order.
            Case "List General Settings"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCols, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCols, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCols, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCols, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCols, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCols, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCols, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCols, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCols, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCols, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCols, "[Edit Access]") > 0, ", [Edit Access]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCols, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCols, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCols, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCols, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCols, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCols, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCols, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCols, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCols, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCols, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCols, "[Edit Access]") > 0, ", [Edit Access]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCols, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCols, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCols, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCols, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCols, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCols, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCols, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCols, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCols, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCols, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCols, "[Edit Access]") > 0, ", [Edit Access]", "") & " from " & MStrTableName
                End If

            ' Column, Type, Description, Required and Optional Values are all optional here; only
            ' the identity columns are always selected.
            Case "Columns"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCols, "[Optional Values]") > 0, ", [Optional Values]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCols, "[Optional Values]") > 0, ", [Optional Values]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCols, "[Optional Values]") > 0, ", [Optional Values]", "") & " from " & MStrTableName
                End If
            ' Views follows the same pattern, with View Name, View Type and Default as the
            ' optional columns.
            Case "Views"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCols, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCols, "[Default]") > 0, ", [Default]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCols, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCols, "[Default]") > 0, ", [Default]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCols, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCols, "[Default]") > 0, ", [Default]", "") & " from " & MStrTableName
                End If
            ' Both user tabs share one column list, so the filter further down is what tells them
            ' apart.
            Case "List Users", "List Users (Site only)"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & " from " & MStrTableName
                End If
            ' List Templates groups by Web URL or List Template Title rather than the list
            ' columns. List Template Title is always selected, and no Base Template or List Name
            ' column appears.
            Case "List Templates"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [List Template Title]" & IIf(InStr(AStrCols, "[List Template Name]") > 0, ", [List Template Name]", "") & IIf(InStr(AStrCols, "[List Template Type]") > 0, ", [List Template Type]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Is Custom Template]") > 0, ", [Is Custom Template]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Template Title" Then
                    strQuery = "SELECT [List Template Title], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[List Template Name]") > 0, ", [List Template Name]", "") & IIf(InStr(AStrCols, "[List Template Type]") > 0, ", [List Template Type]", "") & IIf(InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCols, "[Is Custom Template]") > 0, ", [Is Custom Template]", "") & " from " & MStrTableName
                End If
            ' Only Number of Items is optional here; the rows themselves are cut to the largest
            ' counts by the limit added at the end.
            Case "Top List Items"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ",  [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                End If
            ' This mirrors Top List Items, with Size (in MB) as the optional measure that the
            ' final limit filters on.
            Case "Top List Size"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ",  [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                End If
            ' Last Modified Date is selected in every branch regardless of AStrCols. The "Last
            ' Modified Date" grouping moves it to the front, and only Web Title is optional.
            Case "Date Last Modified"
                If strAGroupBy = "Web URL" Then

                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name], [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "Last Modified Date" Then
                    strQuery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & " from " & MStrTableName
                End If
            ' Created Date, Created By and Item URL are always selected, in grouping order; only
            ' Size is optional.
            Case "Newly Added Items"
                If strAGroupBy = "Created Date" Then
                    strQuery = "SELECT [Created Date], [Created By], [Item URL]" & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Created By" Then
                    strQuery = "SELECT [Created By], [Created Date], [Item URL]" & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                End If
            ' Modified Date, Modified By and Item URL are fixed, while Version ID and Size are
            ' added only when requested.
            Case "Last Modified Items"
                If strAGroupBy = "Modified Date" Then
                    strQuery = "SELECT [Modified Date], [Modified By], [Item URL]" & IIf(InStr(AStrCols, "[Version ID]") > 0, ", [Version ID]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Modified By" Then
                    strQuery = "SELECT [Modified By], [Modified Date], [Item URL]" & IIf(InStr(AStrCols, "[Version ID]") > 0, ", [Version ID]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                End If
            ' Deleted Date and Deleted By are always present and Item URL is optional; the
            ' grouping column leads.
            Case "Last Deleted Items", "Last Deleted Items (Library only)"
                If strAGroupBy = "Deleted Date" Then
                    strQuery = "SELECT [Deleted Date]" & IIf(InStr(AStrCols, "[Item URL]") > 0, ", [Item URL]", "") & ", [Deleted By] from " & MStrTableName
                ElseIf strAGroupBy = "Deleted By" Then
                    strQuery = "SELECT [Deleted By]" & IIf(InStr(AStrCols, "[Item URL]") > 0, ", [Item URL]", "") & ", [Deleted Date] from " & MStrTableName
                End If
            Case "List Hits Summary"

                ' The IIf leaves a trailing comma so that the Max column follows correctly either
                ' way. With List Hits the text reads "SELECT [List URL], [List Hits],  Max(...)";
                ' without it, it reads "SELECT [List URL],  Max(...)". The alias keeps the result
                ' column named [Last Accessed Date].
                If InStr(AStrCols, "[Last Accessed Date]") > 0 Then
                    strQuery = "SELECT [List URL]" & IIf(InStr(AStrCols, "[List Hits]") > 0, ", [List Hits], ", ", ") & " Max([Last Accessed Date]) as [Last Accessed Date] from " & MStrTableName
                Else
                    ' Without the date column, distinct collapses repeated rows for the same list
                    ' URL and hit count.
                    strQuery = "SELECT distinct [List URL]" & IIf(InStr(AStrCols, "[List Hits]") > 0, ", [List Hits]", "") & " from " & MStrTableName
                End If
            Case "List Visits"

                ' Derived table B counts rows per (Accessed By, Item URL) pair, and joining it
                ' back to A gives each visit row its pair's count as [Visit Count]. Item Hits is
                ' renamed [Total Visit Count]. The query already ends with a Where(...) clause,
                ' which is why the filters added below for this tab start with AND.
                If strAGroupBy = "Item URL" Then
                    strQuery = "SELECT A.[Item URL], A.[Item Hits] as [Total Visit Count], A.[Accessed By]" & IIf(InStr(AStrCols, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCols, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTableName & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTableName & " Group by [Accessed By], [Item URL]) B " & " Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & MObjGlobal.Quotes("") & ")"
                ElseIf strAGroupBy = "Accessed Date" Then
                    ' Here B counts per (Accessed Date, Item URL), and the join matches on the
                    ' date instead of the user; Date Hits supplies the total.
                    strQuery = "SELECT A.[Accessed Date], A.[Date Hits] as [Total Visit Count], A.[Item URL]" & IIf(InStr(AStrCols, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed By]" & IIf(InStr(AStrCols, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTableName & " A,(select [Accessed Date], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTableName & " Group by [Accessed Date], [Item URL]) B " & " Where(A.[Item URL] = B.[Item URL] and A.[Accessed Date] = B.[Accessed Date] and A.[Item URL]<>" & MObjGlobal.Quotes("") & ")"
                ElseIf strAGroupBy = "Accessed By" Then
                    ' This uses the same per-user-and-item count as the Item URL grouping, but
                    ' takes the total from User Hits and puts Accessed By first.
                    strQuery = "SELECT A.[Accessed By], A.[User Hits] as [Total Visit Count], A.[Item URL]" & IIf(InStr(AStrCols, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCols, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTableName & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTableName & " Group by [Accessed By], [Item URL]) B " & " Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & MObjGlobal.Quotes("") & ")"
                End If
            ' File Type and Count are optional here; the Library-only variant shares the same
            ' column list.
            Case "File Types", "File Types (Library only)"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCols, "[Count]") > 0, ", [Count]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCols, "[Count]") > 0, ", [Count]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCols, "[Count]") > 0, ", [Count]", "") & " from " & MStrTableName
                End If
            ' Folder and Number of Items are the optional columns; otherwise the three grouping
            ' shapes are the same as above.
            Case "All Folder Items", "All Folder Items (Library only)"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCols, "[Number of Items]") > 0, ", [Number of Items]", "") & " from " & MStrTableName
                End If
            ' Created By and Modified By are always selected, while their dates are optional. For
            ' a person grouping, that person column leads and its own date follows it when
            ' requested.
            Case "Version History", "Version History (Library only)"
                If strAGroupBy = "Document URL" Then
                    strQuery = "SELECT [Document URL]" & IIf(InStr(AStrCols, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCols, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCols, "[Version ID]") > 0, ", [Version ID]", "") & ", [Created By]" & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & ", [Modified By]" & IIf(InStr(AStrCols, "[Modified Date]") > 0, ", [Modified Date]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Created By" Then
                    strQuery = "SELECT [Created By]" & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & ", [Document URL]" & IIf(InStr(AStrCols, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCols, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCols, "[Version ID]") > 0, ", [Version ID]", "") & ", [Modified By]" & IIf(InStr(AStrCols, "[Modified Date]") > 0, ", [Modified Date]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Modified By" Then
                    strQuery = "SELECT [Modified By]" & IIf(InStr(AStrCols, "[Modified Date]") > 0, ", [Modified Date]", "") & ", [Document URL]" & IIf(InStr(AStrCols, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCols, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCols, "[Version ID]") > 0, ", [Version ID]", "") & ", [Created By]" & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCols, "[Size (in MB)]") > 0, ", [Size (in MB)]", "") & " from " & MStrTableName
                End If
            ' Not used (in days) is optional in the selection, even though the limit added at the
            ' end always filters on it.
            Case "Stale Lists"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Not used (in days)]") > 0, ", [Not used (in days)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Not used (in days)]") > 0, ", [Not used (in days)]", "") & " from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCols, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCols, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCols, "[Not used (in days)]") > 0, ", [Not used (in days)]", "") & " from " & MStrTableName
                End If
            ' Unused Lists has the same four column shapes as Date Last Modified, with Last
            ' Modified Date always selected.
            Case "Unused Lists"
                If strAGroupBy = "Web URL" Then
                    strQuery = "SELECT [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name], [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "Base Template" Then
                    strQuery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "List Name" Then
                    strQuery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date] from " & MStrTableName
                ElseIf strAGroupBy = "Last Modified Date" Then
                    strQuery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & " from " & MStrTableName
                End If
        End Select



        ' Connection type 1 needs an exact match on ListName and on SiteName in either URL form.
        If MI_ConnectionType = 1 Then

            ' This joins the existing Where(...) clause of the List Visits query with AND and
            ' keeps its own conditions inside parentheses.
            If MStrTabName = "List Visits" Then
                strQuery = strQuery & " AND ([ListName]=" & MObjGlobal.Quotes(MStrListName) & " AND ([SiteName] =" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [SiteName] =" & MObjGlobal.Quotes(MStrUrl & "/") & "))"
            ElseIf MStrTabName = "List Hits Summary" Then
                strQuery = strQuery & " WHERE ([ListName]=" & MObjGlobal.Quotes(MStrListName) & " AND ([SiteName] =" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [SiteName] =" & MObjGlobal.Quotes(MStrUrl & "/") & "))"
            ElseIf MStrTabName = "Last Deleted Items" Or MStrTabName = "Last Deleted Items (Library only)" Then
                ' Deleted items are matched on an Item URL that starts with the site path followed
                ' by "/", instead of on SiteName.
                strQuery = strQuery & " WHERE ([ListName]=" & MObjGlobal.Quotes(MStrListName) & " AND ([Item URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & " OR" & " [Item URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & "))"
            Else
                strQuery = strQuery & " WHERE [ListName]=" & MObjGlobal.Quotes(MStrListName) & " AND ([SiteName] =" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [SiteName] =" & MObjGlobal.Quotes(MStrUrl & "/") & ")"
            End If

        ElseIf MI_ConnectionType = 2 Then

            ' For connection type 2, visits and hits are filtered only by site, with no ListName
            ' condition.
            If MStrTabName = "List Visits" Then
                strQuery = strQuery & " AND ([SiteName]=" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [SiteName]=" & MObjGlobal.Quotes(MStrUrl & "/") & ")"
            ElseIf MStrTabName = "List Hits Summary" Then
                strQuery = strQuery & " WHERE ([SiteName]=" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [SiteName]=" & MObjGlobal.Quotes(MStrUrl & "/") & ")"
            ElseIf MStrTabName = "Last Deleted Items" Or MStrTabName = "Last Deleted Items (Library only)" Then
                ' Deleted items return to SiteName matching here, combined with the ListName
                ' condition.
                strQuery = strQuery & " WHERE (ListName = " & MObjGlobal.Quotes(MStrListName) & " AND ([SiteName]=" & MObjGlobal.Quotes(MStrUrl) & " OR " & " [SiteName] = " & MObjGlobal.Quotes(MStrUrl & "/") & "))"
            Else
                ' For a specific list type, only the URL without the trailing slash is matched,
                ' and the template must also match.
                If Not strListType = "All" Then
                    ' strListType is overwritten with GetListTemplate's result for this URL, and
                    ' that result is the value Base Template is compared with.
                    strListType = ARKSPSupport.clsInfo.GetListTemplate(MStrUrl, strListType)
                    strQuery = strQuery & " WHERE " & strWhere & " [Web URL]=" & MObjGlobal.Quotes(MStrUrl) & " and [Base Template]=" & MObjGlobal.Quotes(strListType) & ")"
                Else
                    ' With "All", either URL form matches and no template condition is added; the
                    ' final ")" closes strWhere.
                    strQuery = strQuery & " WHERE " & strWhere & " [Web URL]=" & MObjGlobal.Quotes(MStrUrl) & " OR" & " [Web URL]=" & MObjGlobal.Quotes(MStrUrl & "/") & ")"
                End If
            End If

        ElseIf MI_ConnectionType = 3 Then
            'To replace the filter url using '=' sign with LIKE '%' on any level of URL
            If MStrTabName = "List Visits" Then
                ' For connection type 3, prefix matching also takes in item URLs under subsites.
                ' SubQueryForList's text is placed inside the closing parenthesis here.
                strQuery = strQuery & " AND (A.[Item URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "%") & " OR " & " A.[Item URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & SubQueryForList(strAGroupBy, MStrTabName, True) & ")"
            ElseIf MStrTabName = "List Hits Summary" Then
                ' Here SubQueryForList's text is appended after the closing parenthesis of the URL
                ' test, not inside it.
                strQuery = strQuery & " WHERE ([List URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "%") & " OR " & " [List URL] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & ")" & SubQueryForList(strAGroupBy, MStrTabName, True)
            ElseIf MStrTabName = "Last Deleted Items" Or MStrTabName = "Last Deleted Items (Library only)" Then
                ' This passes False as the third argument, and the returned text lands inside the
                ' outer parenthesis that groups ListName with the site tests.
                strQuery = strQuery & " WHERE (ListName = " & MObjGlobal.Quotes(MStrListName) & " AND ([SiteName] LIKE " & MObjGlobal.Quotes(MStrUrl & "%") & " OR " & " [SiteName] LIKE " & MObjGlobal.Quotes(MStrUrl & "/%") & ")" & SubQueryForList(strAGroupBy, MStrTabName, False) & ")"

            Else
                If Not strListType = "All" Then
                    strListType = ARKSPSupport.clsInfo.GetListTemplate(MStrUrl, strListType)
                    ' A Web URL equal to the site, or LIKE "site/a/%", matches the site and every
                    ' web below it, such as "site/a/b", but not "site/ab". The template condition
                    ' sits outside the inner URL parenthesis.
                    strQuery = strQuery & " WHERE " & strWhere & " ([Web URL] =" & MObjGlobal.Quotes(MStrUrl) & " OR [Web URL] " & " Like " & MObjGlobal.Quotes(MStrUrl & "/%") & ") and [Base Template]=" & MObjGlobal.Quotes(strListType) & ")"

                Else
                    ' This is the same site-and-subsite match without a template condition; the
                    ' final ")" closes strWhere.
                    strQuery = strQuery & " WHERE " & strWhere & " [Web URL] =" & MObjGlobal.Quotes(MStrUrl) & " OR [Web URL] " & " Like " & MObjGlobal.Quotes(MStrUrl & "/%") & ")"

                End If
            End If

        Else
            ' Any other connection type value gets only an exact SiteName match, with no
            ' trailing-slash variant.
            strQuery = strQuery & " WHERE [SiteName] =" & MObjGlobal.Quotes(MStrUrl)
        End If



        ' Val reads the leading number in strNumber: "10" gives 10, and text with no leading
        ' digits gives 0.
        Select Case MStrTabName
            Case "Top List Items"
                ' "top 10" is applied to the grouped distinct counts, so every list whose count
                ' equals one of the ten largest values is kept, and ties can return more than ten
                ' rows. Lists with zero items are always excluded.
                strQuery = strQuery & " And [Number of Items] in (select top " & Val(strNumber) & " [Number of Items] from " & MStrTableName & " group by [Number of Items] order by [Number of Items] Desc) And [Number of Items] <> 0"
            Case "Top List Size"
                ' The same distinct top-N rule applies to sizes, and lists of size 0 are excluded.
                strQuery = strQuery & " And [Size (in MB)] in (select top " & Val(strNumber) & " [Size (in MB)] from " & MStrTableName & " group by [Size (in MB)] order by [Size (in MB)] Desc) And [Size (in MB)] <> 0"
            Case "Version History", "Version History (Library only)"
                ' Unlike the two Top tabs, no zero exclusion is added for version counts.
                strQuery = strQuery & " And [Number of Versions] in (select top " & Val(strNumber) & " [Number of Versions] from " & MStrTableName & " group by [Number of Versions] order by [Number of Versions] Desc)"
            Case "Stale Lists"
                ' GetComparisonOperator limits strOperator to a fixed set of operators and Val turns
                ' strNumber into a number, so only those two forms reach the query text here.
                strQuery = strQuery & " And [Not Used (in days)] " & GetComparisonOperator(strOperator) & " " & Val(strNumber)
        End Select

        ' Return comes before the label, so the normal path never runs the logging code.
        Return (strQuery)
ErrHandler:
        ' The log entry records the form name, this method's name and the error details.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Execution resumes after the failing statement, so that step's variable keeps its earlier
        ' value while the rest of the query is still built and returned.
        Resume Next
    End Function

    ''' <summary>
    ''' Maps the user-supplied operator line to one of a fixed set of SQL comparison operators, so
    ''' only a known operator is placed in the Stale Lists filter.
    ''' </summary>
    Private Function GetComparisonOperator(ByVal strOperator As String) As String
        ' Appending "" turns Nothing into an empty string before Trim, and surrounding spaces are
        ' removed, so " >= " becomes ">=".
        Dim strOp As String = Trim(strOperator & "")
        Select Case strOp
            ' Each listed form, including the "!=", "!<" and "!>" spellings, is returned
            ' unchanged.
            Case "=", "<", ">", "<=", ">=", "<>", "!=", "!<", "!>"
                Return strOp
            Case Else
                ' Anything else, such as an empty value or "=>", falls back to "=". For example,
                ' "=>" with day count 90 yields "[Not Used (in days)] = 90".
                Return "="
        End Select
    End Function

End Class
