Imports Microsoft.SharePoint
Imports System.IO
Imports ARKSPSupport.clsSharepoint
Imports ARKSPSupport.clsInfo
Imports ARKSPSupport.clsGeneral

Partial Public Class frmlistdetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the Select statement for the selected tab of one list. AStrCol holds the bracketed
    ''' column names the user picked (empty means all), and AStrRows holds a ready-made value list
    ''' for an IN filter on the group column. The Select part is chosen by tab and by cmbGrpBy's
    ''' text, with the group column first. Most tabs then get the shared From/Where from LStrWebId,
    ''' while Last Deleted Items, List Visits and List Hits Summary carry their own. Each Where
    ''' opens one parenthesis that is closed only at the end, after any row filter.
    ''' </summary>
    Public Function MakeQuery(ByVal AStrCol As String, ByVal AStrRows As String)

        Dim LStrListQUery As String
        ' Receives the group field from GroupByField and picks the column the row filter tests.
        Dim LStrtemp As String
        Dim LStrDefaultFields As String
        ' Holds the row-filter tail, which always ends with the closing parenthesis of the Where.
        Dim LStrQuery As String
        ' LStrWebId is the shared Where clause for the list-level tabs, not an identifier; LStrVal
        ' is the lower-cased group field used for the date test.
        Dim LStrGrpByColumn, LStrVal, LStrWebId As String

        ' Keeps rows of this list, by internal name, stored under Path with or without a trailing
        ' slash; for Path "S", both "S" and "S/" match. The outer parenthesis is left open and is
        ' closed by the row-filter step near the end.
        LStrWebId = " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & _
                           "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"

        LStrDefaultFields = ARKSPSupport.clsInfo.GetDefaultFields("LIST", PortalTab.SelectedTab.Text)

        ' Stays a bare "SELECT " when no branch below matches the tab and group text.
        LStrListQUery = "SELECT "
        ' The combo text must equal one of the strings InitDisplay adds, because every branch
        ' compares it exactly.
        LStrGrpByColumn = cmbGrpBy.Text

        ' With chosen columns, each tab's key columns (the group column and the list's identity
        ' columns) are always selected, and every other column only when its bracketed name occurs
        ' in AStrCol. The match includes the brackets, so "[Type]" is not found inside "[View
        ' Type]" and "[Modified Date]" is not found inside "[Last Modified Date]". Output order is
        ' fixed by the code, not by the order of AStrCol.
        If AStrCol <> "" Then

            Select Case PortalTab.SelectedTab.Text
                ' Grouping by Web URL puts Web URL first, with Web Title (if chosen) right after
                ' it. The other two groupings lead with their own column, followed by the
                ' remaining identity columns.
                Case "List Summary"
                    ' For example, AStrCol "[Web Title], [Number of Items]" gives "SELECT [Web
                    ' URL], [Web Title], [Base Template], [List Name], [Number of Items]"; the
                    ' other six summary columns drop out.
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCol, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCol, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCol, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        ' Base Template leads, then List Name and Web URL; Web Title, when chosen,
                        ' comes after the three identity columns rather than beside Web URL.
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCol, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCol, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCol, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Number of Columns]") > 0, ", [Number of Columns]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Last Deleted Date]") > 0, ", [Last Deleted Date]", "") & IIf(InStr(AStrCol, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(InStr(AStrCol, "[Number of Folders]") > 0, ", [Number of Folders]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "") & IIf(InStr(AStrCol, "[Size of the List (in MB)]") > 0, ", [Size of the List (in MB)]", "")
                    End If
                ' The three identity columns always appear; the settings columns appear only when
                ' chosen.
                Case "List General Settings"
                    If LStrGrpByColumn = "Web URL" Then
                        ' Thirteen optional setting columns follow in this fixed order, each
                        ' tested on its own, so any subset can be shown.
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCol, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCol, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCol, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCol, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCol, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCol, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCol, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCol, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCol, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCol, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCol, "[Edit Access]") > 0, ", [Edit Access]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCol, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCol, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCol, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCol, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCol, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCol, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCol, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCol, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCol, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCol, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCol, "[Edit Access]") > 0, ", [Edit Access]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Web Address]") > 0, ", [Web Address]", "") & IIf(InStr(AStrCol, "[Document Template]") > 0, ", [Document Template]", "") & IIf(InStr(AStrCol, "[Permission Inheritance]") > 0, ", [Permission Inheritance]", "") & IIf(InStr(AStrCol, "[Generate Versions]") > 0, ", [Generate Versions]", "") & IIf(InStr(AStrCol, "[Attachments Enabled]") > 0, ", [Attachments Enabled]", "") & IIf(InStr(AStrCol, "[On Quick Launch Bar]") > 0, ", [On Quick Launch Bar]", "") & IIf(InStr(AStrCol, "[Content Approval Required]") > 0, ", [Content Approval Required]", "") & IIf(InStr(AStrCol, "[Show user names in survey results]") > 0, ", [Show user names in survey results]", "") & IIf(InStr(AStrCol, "[Allow Multiple Responses]") > 0, ", [Allow Multiple Responses]", "") & IIf(InStr(AStrCol, "[Send e-Mail to person assigned to issue]") > 0, ", [Send e-Mail to person assigned to issue]", "") & IIf(InStr(AStrCol, "[Read Access]") > 0, ", [Read Access]", "") & IIf(InStr(AStrCol, "[Edit Access]") > 0, ", [Edit Access]", "")
                    End If
                ' One row per list column; Type, Description, Required and Optional Values are
                ' optional.
                Case "Columns"
                    If LStrGrpByColumn = "Web URL" Then
                        ' For example, AStrCol "[Column Name], [Required]" gives "SELECT [Web
                        ' URL], [Base Template], [List Name], [Column Name], [Required]".
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCol, "[Optional Values]") > 0, ", [Optional Values]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCol, "[Optional Values]") > 0, ", [Optional Values]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Column Name]") > 0, ", [Column Name]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Required]") > 0, ", [Required]", "") & IIf(InStr(AStrCol, "[Optional Values]") > 0, ", [Optional Values]", "")
                    End If
                ' One row per view, with View Name, View Type and Default optional.
                Case "Views"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCol, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCol, "[Default]") > 0, ", [Default]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCol, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCol, "[Default]") > 0, ", [Default]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[View Name]") > 0, ", [View Name]", "") & IIf(InStr(AStrCol, "[View Type]") > 0, ", [View Type]", "") & IIf(InStr(AStrCol, "[Default]") > 0, ", [Default]", "")
                    End If
                ' Both user tabs share one column set and one set of groupings.
                Case "List Users", "List Users (Site only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCol, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCol, "[Rights]") > 0, ", [Rights]", "")

                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCol, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCol, "[Rights]") > 0, ", [Rights]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Permission(s)]") > 0, ", [Permission(s)]", "") & IIf(InStr(AStrCol, "[Type]") > 0, ", [Type]", "") & IIf(InStr(AStrCol, "[E-mail]") > 0, ", [E-mail]", "") & IIf(InStr(AStrCol, "[Display Name]") > 0, ", [Display Name]", "") & IIf(InStr(AStrCol, "[Rights]") > 0, ", [Rights]", "")
                    End If
                ' List Templates has its own groupings (Web URL or List Template Title, from
                ' InitDisplay), and List Template Title is always selected; Base Template and List
                ' Name are not part of this tab.
                Case "List Templates"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", " & " [List Template Title]" & IIf(InStr(AStrCol, "[List Template Name]") > 0, ", [List Template Name]", "") & IIf(InStr(AStrCol, "[List Template Type]") > 0, ", [List Template Type]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Is Custom Template]") > 0, ", [Is Custom Template]", "")
                    ElseIf LStrGrpByColumn = "List Template Title" Then
                        LStrListQUery = "SELECT [List Template Title], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[List Template Name]") > 0, ", [List Template Name]", "") & IIf(InStr(AStrCol, "[List Template Type]") > 0, ", [List Template Type]", "") & IIf(InStr(AStrCol, "[Description]") > 0, ", [Description]", "") & IIf(InStr(AStrCol, "[Is Custom Template]") > 0, ", [Is Custom Template]", "")
                    End If
                ' Number of Items is optional here, even though the top-N filter appended later
                ' compares on it.
                Case "Top List Items"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    End If
                ' Same pattern as Top List Items, with Size (in MB) as the measure.
                Case "Top List Size"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", " & " [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    End If
                ' Last Modified Date is always selected on this tab, whether chosen or not. It is
                ' also offered as a group column, and then it leads.
                Case "Date Last Modified"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", " & " [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Last Modified Date" Then
                        ' When grouping by date, Last Modified Date leads and appears only once,
                        ' followed by the list identity.
                        LStrListQUery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "")
                    End If
                ' Item tabs group by date or by person. Created Date, Created By and Item URL are
                ' always selected, and Size (in MB) only when chosen.
                Case "Newly Added Items"
                    If LStrGrpByColumn = "Created Date" Then
                        LStrListQUery = "SELECT [Created Date], [Created By], [Item URL]" & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Created By" Then
                        LStrListQUery = "SELECT [Created By], [Created Date], [Item URL]" & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    End If
                ' The modifier, date and Item URL are always selected; Version ID and Size (in MB)
                ' are the optional columns.
                Case "Last Modified Items"
                    If LStrGrpByColumn = "Modified Date" Then
                        LStrListQUery = "SELECT [Modified Date], [Modified By], [Item URL]" & IIf(InStr(AStrCol, "[Version ID]") > 0, ", [Version ID]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Modified By" Then
                        LStrListQUery = "SELECT [Modified By], [Modified Date], [Item URL]" & IIf(InStr(AStrCol, "[Version ID]") > 0, ", [Version ID]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    End If
                ' These tabs build their own From and Where and ignore AStrCol, so all three
                ' columns are always selected. The scope decides the site filter: 3 matches
                ' SiteName by prefix plus the clause from GetSubQueryForLists, 2 matches the site
                ' exactly with or without a trailing slash, and 1 matches Item URL under Path. The
                ' Where parenthesis stays open for the closing step.
                Case "Last Deleted Items", "Last Deleted Items (Library only)"
                    If MIType = 3 Then
                        If LStrGrpByColumn = "Deleted Date" Then
                            ' Scope 3 keeps every row whose SiteName starts with Path. These tabs
                            ' pass False to GetSubQueryForLists, while the visit and hits tabs
                            ' pass True.
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [SiteName] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, False)
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [SiteName] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, False)
                        End If
                    ElseIf MIType = 2 Then
                        ' Scope 2 uses the same exact-site test as LStrWebId.
                        If LStrGrpByColumn = "Deleted Date" Then
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        End If
                    ElseIf MIType = 1 Then
                        ' Scope 1 has no SiteName test; rows whose Item URL lies under Path
                        ' followed by a slash are kept.
                        If LStrGrpByColumn = "Deleted Date" Then
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%")
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%")
                        End If
                    End If
                ' Joins the table (A) with a per-pair count (B), so each visit row carries how
                ' often its pair occurs. For example, three rows for the same item and user give
                ' each of those rows a Visit Count of 3. B counts over the whole table, before the
                ' list and site filter applied to A. Rows with an empty Item URL are dropped.
                ' Unqualified ListName and SiteName resolve to A, since B exposes only its
                ' selected columns.
                Case "List Visits"
                    If MIType = 3 Then
                        ' Grouped by item, Total Visit Count is A's Item Hits and B counts per
                        ' item and user; Total Visit Count, Visit Count and Accessed Time are
                        ' optional.
                        If LStrGrpByColumn = "Item URL" Then
                            LStrListQUery = "SELECT A.[Item URL]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[Item Hits] as [Total Visit Count]", "") & ", A.[Accessed By]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " From " & MStrTable & " A,(select [Item URL], count([Item URL]) as [Visit Count], [Accessed By] from " & MStrTable & _
                                                " Group by [Item URL], [Accessed By]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        ElseIf LStrGrpByColumn = "Accessed By" Then
                            ' Grouped by user, Total Visit Count is A's User Hits, and B still
                            ' counts per user and item.
                            LStrListQUery = "SELECT A.[Accessed By]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[User Hits] as [Total Visit Count]", "") & ", A.[Item URL]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTable & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                    " Group by [Accessed By], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        ElseIf LStrGrpByColumn = "Accessed Date" Then
                            ' Grouped by date, Total Visit Count is A's Date Hits, and B counts
                            ' per date and item, so Visit Count here is visits to the item on that
                            ' date by anyone.
                            LStrListQUery = "SELECT A.[Accessed Date]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[Date Hits] as [Total Visit Count]", "") & ", A.[Item URL]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed By]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTable & " A,(select [Accessed Date], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                         " Group by [Accessed Date], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed Date] = B.[Accessed Date] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        End If
                    Else
                        ' Outside scope 3, the site is matched exactly on SiteName instead of by
                        ' an Item URL prefix, and GetSubQueryForLists is not used.
                        If LStrGrpByColumn = "Item URL" Then

                            LStrListQUery = "SELECT A.[Item URL]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[Item Hits] as [Total Visit Count]", "") & ", A.[Accessed By]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTable & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                      " Group by [Accessed By], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Accessed By" Then

                            LStrListQUery = "SELECT A.[Accessed By]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[User Hits] as [Total Visit Count]", "") & ", A.[Item URL]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed Date]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTable & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                          " Group by [Accessed By], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Accessed Date" Then
                            LStrListQUery = "SELECT A.[Accessed Date]" & IIf(InStr(AStrCol, "[Total Visit Count]") > 0, ", A.[Date Hits] as [Total Visit Count]", "") & ", A.[Item URL]" & IIf(InStr(AStrCol, "[Visit Count]") > 0, ", B.[Visit Count]", "") & ", A.[Accessed By]" & IIf(InStr(AStrCol, "[Accessed Time]") > 0, ", A.[Accessed Time]", "") & " from " & MStrTable & " A,(select [Accessed Date], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                " Group by [Accessed Date], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed Date] = B.[Accessed Date] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"

                        End If
                    End If
                ' When Last Accessed Date is chosen, it is taken as Max per group; the GROUP BY on
                ' List URL and List Hits is added at the end. Otherwise distinct List URL rows are
                ' selected.
                Case "List Hits Summary"
                    If InStr(AStrCol, "[Last Accessed Date]") > 0 Then
                        If Not (MIType = 3) Then
                            ' When List Hits is not chosen, the IIf still supplies the comma
                            ' before Max, giving "SELECT [List URL],  Max([Last Accessed Date]) as
                            ' ...".
                            LStrListQUery = "SELECT [List URL]" & IIf(InStr(AStrCol, "[List Hits]") > 0, ", [List Hits], ", ", ") & " Max([Last Accessed Date]) as [Last Accessed Date] From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        Else
                            ' Scope 3 matches List URL by prefix and adds GetSubQueryForLists; the
                            ' distinct variant below uses Item URL for the same prefix test.
                            LStrListQUery = "SELECT [List URL]" & IIf(InStr(AStrCol, "[List Hits]") > 0, ", [List Hits], ", ", ") & " Max([Last Accessed Date]) as [Last Accessed Date] From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([List URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [List URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        End If

                    Else

                        If Not (MIType = 3) Then
                            LStrListQUery = "SELECT distinct [List URL]" & IIf(InStr(AStrCol, "[List Hits]") > 0, ", [List Hits]", "") & " From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        Else
                            LStrListQUery = "SELECT distinct [List URL]" & IIf(InStr(AStrCol, "[List Hits]") > 0, ", [List Hits]", "") & " From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        End If
                    End If
                ' File type counts per list; File Type and Count are optional.
                Case "File Types", "File Types (Library only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCol, "[Count]") > 0, ", [Count]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCol, "[Count]") > 0, ", [Count]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[File Type]") > 0, ", [File Type]", "") & IIf(InStr(AStrCol, "[Count]") > 0, ", [Count]", "")
                    End If
                ' Folder and Number of Items are optional.
                Case "All Folder Items", "All Folder Items (Library only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Folder]") > 0, ", [Folder]", "") & IIf(InStr(AStrCol, "[Number of Items]") > 0, ", [Number of Items]", "")
                    End If
                ' Version History groups by document, creator or modifier. Document URL, Created
                ' By and Modified By are always selected. When a person is the group, that
                ' person's date column follows it directly.
                Case "Version History", "Version History (Library only)"
                    If LStrGrpByColumn = "Document URL" Then
                        LStrListQUery = "SELECT [Document URL]" & IIf(InStr(AStrCol, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCol, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCol, "[Version ID]") > 0, ", [Version ID]", "") & ", [Created By]" & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & ", [Modified By]" & IIf(InStr(AStrCol, "[Modified Date]") > 0, ", [Modified Date]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Created By" Then
                        LStrListQUery = "SELECT [Created By]" & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & ", [Document URL]" & IIf(InStr(AStrCol, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCol, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCol, "[Version ID]") > 0, ", [Version ID]", "") & ", [Modified By]" & IIf(InStr(AStrCol, "[Modified Date]") > 0, ", [Modified Date]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    ElseIf LStrGrpByColumn = "Modified By" Then
                        LStrListQUery = "SELECT [Modified By]" & IIf(InStr(AStrCol, "[Modified Date]") > 0, ", [Modified Date]", "") & ", [Document URL]" & IIf(InStr(AStrCol, "[Number of Versions]") > 0, ", [Number of Versions]", "") & IIf(InStr(AStrCol, "[Latest Version]") > 0, ", [Latest Version]", "") & IIf(InStr(AStrCol, "[Version ID]") > 0, ", [Version ID]", "") & ", [Created By]" & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCol, "[Size (in MB)]") > 0, ", [Size (in MB)]", "")
                    End If
                ' Created Date, Last Modified Date and Not used (in days) are optional; the day
                ' filter appended later applies either way.
                Case "Stale Lists"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name]" & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Not used (in days)]") > 0, ", [Not used (in days)]", "")
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Not used (in days)]") > 0, ", [Not used (in days)]", "")
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & IIf(InStr(AStrCol, "[Created Date]") > 0, ", [Created Date]", "") & IIf(InStr(AStrCol, "[Last Modified Date]") > 0, ", [Last Modified Date]", "") & IIf(InStr(AStrCol, "[Not used (in days)]") > 0, ", [Not used (in days)]", "")
                    End If
                ' As on Date Last Modified, Last Modified Date is always selected here.
                Case "Unused Lists"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Base Template], [List Name], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", " & " [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "") & ", [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Last Modified Date" Then
                        LStrListQUery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL]" & IIf(InStr(AStrCol, "[Web Title]") > 0, ", [Web Title]", "")
                    End If
            End Select
        Else
            ' With no chosen columns, each tab selects its full column set in a fixed order, led
            ' by the group column. The group strings and scope rules match the branch above.
            Select Case PortalTab.SelectedTab.Text
                Case "List Summary"
                    If LStrGrpByColumn = "Web URL" Then
                        ' The full summary set: the identity columns, then the column count, both
                        ' dates, user, folder and item counts, and size.
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Number of Columns], [Last Modified Date], [Last Deleted Date], [Number of Users], [Number of Folders], [Number of Items], [Size of the List (in MB)]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Number of Columns], [Last Modified Date], [Last Deleted Date], [Number of Users], [Number of Folders], [Number of Items], [Size of the List (in MB)]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Number of Columns], [Last Modified Date], [Last Deleted Date], [Number of Users], [Number of Folders], [Number of Items], [Size of the List (in MB)]"
                    End If
                Case "List General Settings"
                    If LStrGrpByColumn = "Web URL" Then
                        ' All thirteen setting columns, after the identity columns and Web Title.
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Description], [Web Address], [Document Template], [Permission Inheritance], [Generate Versions], [Attachments Enabled], [On Quick Launch Bar], [Content Approval Required], [Show user names in survey results], [Allow Multiple Responses], [Send e-Mail to person assigned to issue], [Read Access], [Edit Access]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Description], [Web Address], [Document Template], [Permission Inheritance], [Generate Versions], [Attachments Enabled], [On Quick Launch Bar], [Content Approval Required], [Show user names in survey results], [Allow Multiple Responses], [Send e-Mail to person assigned to issue], [Read Access], [Edit Access]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Description], [Web Address], [Document Template], [Permission Inheritance], [Generate Versions], [Attachments Enabled], [On Quick Launch Bar], [Content Approval Required], [Show user names in survey results], [Allow Multiple Responses], [Send e-Mail to person assigned to issue], [Read Access], [Edit Access]"
                    End If
                Case "Columns"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Column Name], [Type], [Description], [Required], [Optional Values]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Column Name], [Type], [Description], [Required], [Optional Values]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Column Name], [Type], [Description], [Required], [Optional Values]"
                    End If
                Case "Views"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [View Name], [View Type], [Default]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [View Name], [View Type], [Default]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [View Name], [View Type], [Default]"
                    End If
                Case "List Users", "List Users (Site only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Permission(s)], [Type], [E-mail], [Display Name], [Rights]"

                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Permission(s)], [Type], [E-mail], [Display Name], [Rights]"

                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Permission(s)], [Type], [E-mail], [Display Name], [Rights]"

                    End If
                Case "List Templates"
                    If LStrGrpByColumn = "Web URL" Then
                        ' The template columns, led by Web URL or by List Template Title to match
                        ' the two groupings InitDisplay offers.
                        LStrListQUery = "SELECT [Web URL], [Web Title], [List Template Title], [List Template Name], [List Template Type], [Description], [Is Custom Template]"
                    ElseIf LStrGrpByColumn = "List Template Title" Then
                        LStrListQUery = "SELECT [List Template Title], [Web URL], [Web Title], [List Template Name], [List Template Type], [Description], [Is Custom Template]"
                    End If
                Case "Top List Items"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Number of Items]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Number of Items]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Number of Items]"
                    End If
                Case "Top List Size"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Size (in MB)]"
                    End If
                Case "Date Last Modified"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Last Modified Date" Then
                        ' Grouped by date, the date leads and appears once.
                        LStrListQUery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL], [Web Title]"
                    End If
                Case "Newly Added Items"
                    If LStrGrpByColumn = "Created Date" Then
                        LStrListQUery = "SELECT [Created Date], [Created By], [Item URL], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "Created By" Then
                        LStrListQUery = "SELECT [Created By], [Created Date], [Item URL], [Size (in MB)]"
                    End If
                Case "Last Modified Items"
                    If LStrGrpByColumn = "Modified Date" Then
                        LStrListQUery = "SELECT [Modified Date], [Modified By], [Item URL], [Version ID], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "Modified By" Then
                        LStrListQUery = "SELECT [Modified By], [Modified Date], [Item URL], [Version ID], [Size (in MB)]"
                    End If
                ' Same text as in the chosen-columns branch, since these tabs ignore AStrCol.
                Case "Last Deleted Items", "Last Deleted Items (Library only)"
                    If MIType = 3 Then
                        If LStrGrpByColumn = "Deleted Date" Then
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [SiteName] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, False)
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [SiteName] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, False)
                        End If
                    ElseIf MIType = 2 Then
                        If LStrGrpByColumn = "Deleted Date" Then
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        End If
                    ElseIf MIType = 1 Then
                        If LStrGrpByColumn = "Deleted Date" Then
                            LStrListQUery = "SELECT [Deleted Date], [Item URL], [Deleted By] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%")
                        ElseIf LStrGrpByColumn = "Deleted By" Then
                            LStrListQUery = "SELECT [Deleted By], [Item URL], [Deleted Date] from " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND [Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%")
                        End If
                    End If
                ' The same A/B visit join as above, with every optional column included.
                Case "List Visits"
                    If MIType = 3 Then
                        If LStrGrpByColumn = "Item URL" Then
                            LStrListQUery = "SELECT A.[Item URL], A.[Item Hits] as [Total Visit Count], A.[Accessed By], B.[Visit Count], A.[Accessed Date], A.[Accessed Time] From " & MStrTable & " A,(select [Item URL], count([Item URL]) as [Visit Count], [Accessed By] from " & MStrTable & _
                                                " Group by [Item URL], [Accessed By]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        ElseIf LStrGrpByColumn = "Accessed By" Then
                            LStrListQUery = "SELECT A.[Accessed By], A.[User Hits] as [Total Visit Count], A.[Item URL], B.[Visit Count], A.[Accessed Date], A.[Accessed Time] from " & MStrTable & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                    " Group by [Accessed By], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        ElseIf LStrGrpByColumn = "Accessed Date" Then
                            LStrListQUery = "SELECT A.[Accessed Date], A.[Date Hits] as [Total Visit Count], A.[Item URL], B.[Visit Count], A.[Accessed By], A.[Accessed Time] from " & MStrTable & " A,(select [Accessed Date], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                         " Group by [Accessed Date], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed Date] = B.[Accessed Date] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND (A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  A.[Item URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                        End If
                    Else
                        If LStrGrpByColumn = "Item URL" Then
                            LStrListQUery = "SELECT A.[Item URL], A.[Item Hits] as [Total Visit Count], A.[Accessed By], B.[Visit Count], A.[Accessed Date], A.[Accessed Time] from " & MStrTable & " A,(select [Item URL], count([Item URL]) as [Visit Count], [Accessed By] from " & MStrTable & _
                                                                      " Group by [Item URL], [Accessed By]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Accessed By" Then
                            LStrListQUery = "SELECT A.[Accessed By], A.[User Hits] as [Total Visit Count], A.[Item URL], B.[Visit Count], A.[Accessed Date], A.[Accessed Time] from " & MStrTable & " A,(select [Accessed By], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                                          " Group by [Accessed By], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed By] = B.[Accessed By] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                        ElseIf LStrGrpByColumn = "Accessed Date" Then
                            LStrListQUery = "SELECT A.[Accessed Date], A.[Date Hits] as [Total Visit Count], A.[Item URL], B.[Visit Count], A.[Accessed By], A.[Accessed Time] from " & MStrTable & " A,(select [Accessed Date], [Item URL], count([Item URL]) as [Visit Count] from " & MStrTable & _
                                                " Group by [Accessed Date], [Item URL]) B  Where(A.[Item URL] = B.[Item URL] and A.[Accessed Date] = B.[Accessed Date] and A.[Item URL]<>" & GObjGlobal.Quotes("") & ")" & " AND (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"

                        End If
                    End If
                ' Without chosen columns, Max(Last Accessed Date) is always selected and relies on
                ' the GROUP BY added at the end; scope 3 also adds distinct and the prefix test on
                ' List URL.
                Case "List Hits Summary"
                    If Not (MIType = 3) Then
                        LStrListQUery = "SELECT [List URL], [List Hits], Max([Last Accessed Date]) as [Last Accessed Date] From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([SiteName]=" & GObjGlobal.Quotes(Path) & " OR  [SiteName] = " & GObjGlobal.Quotes(Path & "/") & ")"
                    Else
                        LStrListQUery = "SELECT distinct [List URL], [List Hits], Max([Last Accessed Date]) as [Last Accessed Date] From " & MStrTable & " Where (ListName = " & GObjGlobal.Quotes(MStrListInternalName) & " AND " & "([List URL] LIKE " & GObjGlobal.Quotes(Path & "%") & " OR  [List URL] LIKE " & GObjGlobal.Quotes(Path & "/%") & ")" & GetSubQueryForLists(GObjGlobal, Path, LStrGrpByColumn, PortalTab.SelectedTab.Text, True)
                    End If
                Case "File Types", "File Types (Library only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [File Type], [Count]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [File Type], [Count]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [File Type], [Count]"
                    End If
                Case "All Folder Items", "All Folder Items (Library only)"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Folder], [Number of Items]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Folder], [Number of Items]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Folder], [Number of Items]"
                    End If
                Case "Version History", "Version History (Library only)"
                    If LStrGrpByColumn = "Document URL" Then
                        ' Every version column is present; Created By and Modified By are each
                        ' followed by their dates.
                        LStrListQUery = "SELECT [Document URL], [Number of Versions], [Latest Version], [Version ID], [Created By], [Created Date], [Modified By], [Modified Date], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "Created By" Then
                        LStrListQUery = "SELECT [Created By], [Created Date], [Document URL], [Number of Versions], [Latest Version], [Version ID], [Modified By], [Modified Date], [Size (in MB)]"
                    ElseIf LStrGrpByColumn = "Modified By" Then
                        LStrListQUery = "SELECT [Modified By], [Modified Date], [Document URL], [Number of Versions], [Latest Version], [Version ID], [Created By], [Created Date], [Size (in MB)]"
                    End If
                Case "Stale Lists"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Created Date], [Last Modified Date], [Not used (in days)]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Created Date], [Last Modified Date], [Not used (in days)]"
                    ElseIf LStrGrpByColumn = "List Name" Then

                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Created Date], [Last Modified Date], [Not used (in days)]"

                    End If
                Case "Unused Lists"
                    If LStrGrpByColumn = "Web URL" Then
                        LStrListQUery = "SELECT [Web URL], [Web Title], [Base Template], [List Name], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Base Template" Then
                        LStrListQUery = "SELECT [Base Template], [List Name], [Web URL], [Web Title], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "List Name" Then
                        LStrListQUery = "SELECT [List Name], [Base Template], [Web URL], [Web Title], [Last Modified Date]"
                    ElseIf LStrGrpByColumn = "Last Modified Date" Then
                        LStrListQUery = "SELECT [Last Modified Date], [List Name], [Base Template], [Web URL], [Web Title]"
                    End If
            End Select
        End If

        ' Tabs that built their own From/Where above are left out. Every other tab gets the table
        ' and the LStrWebId filter, still with its parenthesis open.
        If Not (PortalTab.SelectedTab.Text = "List Visits" Or PortalTab.SelectedTab.Text = "List Hits Summary" Or PortalTab.SelectedTab.Text = "Last Deleted Items" Or PortalTab.SelectedTab.Text = "Last Deleted Items (Library only)") Then LStrListQUery = LStrListQUery & " From " & MStrTable & LStrWebId
        ' Each extra filter only adds an And term inside the still-open parenthesis.
        Select Case PortalTab.SelectedTab.Text
            Case "Top List Items"
                ' Keeps lists whose item count is among the top N distinct counts, with N taken
                ' from txtNumrec through Val. Ties are all kept: with N = 2 and counts 90, 90, 80,
                ' 70, the three lists with 90 or 80 stay. The subquery ranks across the whole
                ' table, not just this list's rows, and lists with a count of 0 are removed.
                LStrListQUery = LStrListQUery & " And [Number of Items] in (select top " & Val(txtNumrec.Text) & " [Number of Items] from " & MStrTable & " group by [Number of Items] order by [Number of Items] Desc) And [Number of Items] <> 0"
            Case "Top List Size"
                ' Same ranking on Size (in MB); lists with a size of 0 are removed.
                LStrListQUery = LStrListQUery & " And [Size (in MB)] in (select top " & Val(txtNumrec.Text) & " [Size (in MB)] from " & MStrTable & " group by [Size (in MB)] order by [Size (in MB)] Desc) And [Size (in MB)] <> 0"
            Case "Version History", "Version History (Library only)"
                ' Same ranking on Number of Versions, but without excluding zero.
                LStrListQUery = LStrListQUery & " And [Number of Versions] in (select top " & Val(txtNumrec.Text) & " [Number of Versions] from " & MStrTable & " group by [Number of Versions] order by [Number of Versions] Desc)"
            Case "Stale Lists"
                ' Appends the operator from cmbopr and the day count: with ">" and "30", the term
                ' reads "[Not Used (in days)] >30". Val turns text without a leading number into
                ' 0.
                LStrListQUery = LStrListQUery & " And [Not Used (in days)] " & ComparisonOperator() & Val(txttop.Text)
        End Select

        ' When GroupByField leaves LStrtemp empty, rows are filtered on Web URL, or on List URL
        ' for List Hits Summary.
        GroupByField(LStrtemp)
        If LStrtemp = "" Then
            If PortalTab.SelectedTab.Text = "List Hits Summary" Then
                ' Each variant ends in ")", closing the parenthesis opened in the Where. With
                ' AStrRows "'a','b'", this yields " AND [List URL] in ('a','b'))".
                LStrQuery = IIf(AStrRows.Trim <> "", " AND [List URL] in (" & AStrRows & ")", "") & ")"
            Else
                LStrQuery = IIf(AStrRows.Trim <> "", " AND [Web URL] in (" & AStrRows & ")", "") & ")"
            End If
        Else
            ' On List Visits, the column is qualified with A. because B has columns of the same
            ' names; grouping by Item URL uses the bare name.
            If PortalTab.SelectedTab.Text = "List Visits" Then
                If LStrGrpByColumn <> "Item URL" Then
                    LStrQuery = IIf(AStrRows.Trim <> "", " AND A.[" & LStrtemp & "] in (" & AStrRows & ")", "") & ")"
                Else
                    LStrQuery = IIf(AStrRows.Trim <> "", " AND [" & LStrtemp & "] in (" & AStrRows & ")", "") & ")"
                End If
            Else
                ' Date group columns are compared as Format(..., 'yyyyMMddHHmmss') strings, so
                ' AStrRows must hold 14-digit values of that form. LCase makes the name check
                ' ignore case.
                LStrVal = LCase(LStrtemp)
                If LStrVal = "created date" Or LStrVal = "modified date" Or LStrVal = "last modified date" Or LStrVal = "deleted date" Then
                    LStrQuery = IIf(AStrRows.Trim <> "", " AND Format([" & LStrtemp & "], 'yyyyMMddHHmmss') in (" & AStrRows & ")", "") & ")"
                Else
                    LStrQuery = IIf(AStrRows.Trim <> "", " AND [" & LStrtemp & "] in (" & AStrRows & ")", "") & ")"
                End If

            End If
        End If
        ' Without rows, only the closing parenthesis is added, which is the same text LStrQuery
        ' holds in that case.
        If AStrRows.Trim <> "" Then
            LStrListQUery += LStrQuery
        Else
            LStrListQUery += ")"
        End If
        ' Needed by the Max(Last Accessed Date) column; the distinct variants get this GROUP BY
        ' too.
        If PortalTab.SelectedTab.Text = "List Hits Summary" Then
            LStrListQUery += " Group By [List URL], [List Hits]"
        End If
        ' MakeQuery has no error handler, so an ArgumentException from ComparisonOperator reaches
        ' the caller.
        MakeQuery = LStrListQUery
    End Function

    ''' <summary>
    ''' Returns the selected comparison operator exactly as it is stored in the combo's item list,
    ''' for the Stale Lists day filter.
    ''' </summary>
    Private Function ComparisonOperator() As String
        ' FindStringExact ignores case, so typed text in another case still finds the item, and
        ' the stored text of that item is what is returned.
        Dim LIIndex As Integer = cmbopr.FindStringExact(cmbopr.Text)
        ' Text that matches no item ends the query build with an ArgumentException that names the
        ' text.
        If LIIndex < 0 Then Throw New ArgumentException("Unknown comparison operator: " & cmbopr.Text)
        Return cmbopr.GetItemText(cmbopr.Items(LIIndex))
    End Function
End Class
