' Builds the SQL SELECT text for the site-level report tab the form currently shows.
' GetSiteAreaQuery picks a column layout by the form's MStrTabName; on tabs with a grouping choice
' it then picks by the group-by value, and on some tabs by GBlnIsWss and by whether MStrUrl is a
' portal or area. Each optional column is added only when its bracketed name appears in AStrCols.
' The text ends with the form's MStrTableName and whatever SubQuery returns for the connection
' type. Errors are logged through MObjGlobal and execution continues.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmSchedule
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' AStrCols is searched as plain text, so it can hold the chosen column names in any order and
    ''' with any separators. AStrConnectionType must be numeric text because it goes through CInt
    ''' before SubQuery. The result is Nothing when MStrTabName, or the group-by value on a grouped
    ''' tab, matches no case below, because control then reaches Exit Function with no return value
    ''' set.
    ''' </summary>
    Private Function GetSiteAreaQuery(ByVal AStrCols As String, ByVal AStrGroupBy As String, ByVal AStrURL As String, ByVal AStrConnectionType As String) As String
        ' Any runtime error jumps to PROC_ERR. It is logged there, and the method carries on
        ' rather than throwing to the caller.
        On Error GoTo PROC_ERR
        Dim i As Integer
        Dim StrColName As String
        Dim StrColValue As String
        Dim arrGroup() As String
        ' This runs only when the group-by text spans several lines. Such a value also matches
        ' none of the single-name group-by cases below, so grouped tabs return Nothing for it.
        If VB.InStr(AStrGroupBy, vbNewLine) > 0 Then
            arrGroup = VB.Split(AStrGroupBy, vbNewLine)
            ' The loop body runs once because of Exit For, so it only reads the first line as a
            ' name and the second as a value. The Split above yields at least two elements
            ' whenever InStr found a line break, so index i + 1 exists.
            For i = 0 To UBound(arrGroup)
                StrColName = arrGroup(i)
                StrColValue = arrGroup(i + 1)
                Exit For
            Next
        End If
        ' Every branch puts the key column first, or the group-by column first on grouped tabs.
        ' The remaining columns then follow in the fixed order written in the code, not in the
        ' order they appear in AStrCols.
        Select Case MStrTabName
            Case "Site Summary"
                ' Each IIf adds ", [Name]" only when "[Name]" occurs in AStrCols. The brackets
                ' keep names from matching inside longer ones: "[Recent Day]" is not found in
                ' "[Recent Day Hits]", and "[Description]" is not found in "[Site Group
                ' Description]". A CInt failure here sends control to the handler.
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Author]") > 0, ", [Author]", "") & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(VB.InStr(AStrCols, "[Created On]") > 0, ", [Created On]", "") & IIf(VB.InStr(AStrCols, "[Last Modified]") > 0, ", [Last Modified]", "") & IIf(VB.InStr(AStrCols, "[Web Size (in MB)]") > 0, ", [Web Size (in MB)]", "") & IIf(VB.InStr(AStrCols, "[Sub Webs]") > 0, ", [Sub Webs]", "") & IIf(VB.InStr(AStrCols, "[Number of Lists]") > 0, ", [Number of Lists]", "") & IIf(VB.InStr(AStrCols, "[Number of Alerts]") > 0, ", [Number of Alerts]", "") & IIf(VB.InStr(AStrCols, "[Number of Users]") > 0, ", [Number of Users]", "") & IIf(VB.InStr(AStrCols, "[Number of Site Groups]") > 0, ", [Number of Site Groups]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            Case "Site Settings"
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Time Zone]") > 0, ", [Time Zone]", "") & IIf(VB.InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(VB.InStr(AStrCols, "[Inherits Security]") > 0, ", [Inherits Security]", "") & IIf(VB.InStr(AStrCols, "[Theme]") > 0, ", [Theme]", "") & IIf(VB.InStr(AStrCols, "[Template]") > 0, ", [Template]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            Case "Site Hits Summary"
                ' Worked example: with AStrCols "[Total Hits], [Web Title]", this returns "Select
                ' [Web URL], [Web Title], [Total Hits] From " followed by MStrTableName, a space,
                ' and the SubQuery text. Web Title comes first because the code's order wins.
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Total Hits]") > 0, ", [Total Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Month Hits]") > 0, ", [Recent Month Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Day]") > 0, ", [Recent Day]", "") & IIf(VB.InStr(AStrCols, "[Recent Day Hits]") > 0, ", [Recent Day Hits]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            Case "Page Hits"
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[File URL]") > 0, ", [File URL]", "") & IIf(VB.InStr(AStrCols, "[Total Hits]") > 0, ", [Total Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Month Hits]") > 0, ", [Recent Month Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Day]") > 0, ", [Recent Day]", "") & IIf(VB.InStr(AStrCols, "[Recent Day Hits]") > 0, ", [Recent Day Hits]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            Case "Site Visitors"
                ' The group-by value must equal one of the case names exactly. Any other value
                ' falls out of this Select with no Return, which yields Nothing.
                Select Case AStrGroupBy
                    Case "User"
                        ' Grouping by user moves [User] to the front and always includes it,
                        ' whether or not AStrCols names it.
                        Return "Select [User], [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Total Hits]") > 0, ", [Total Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Month Hits]") > 0, ", [Recent Month Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Day]") > 0, ", [Recent Day]", "") & IIf(VB.InStr(AStrCols, "[Recent Day Hits]") > 0, ", [Recent Day Hits]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                    Case "Web URL"
                        ' When grouping by site, [User] is still always included, placed after the
                        ' optional [Web Title]. This layout is also the only one on the tab that
                        ' can add [Template].
                        Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [User]" & IIf(VB.InStr(AStrCols, "[Total Hits]") > 0, ", [Total Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Month Hits]") > 0, ", [Recent Month Hits]", "") & IIf(VB.InStr(AStrCols, "[Recent Day]") > 0, ", [Recent Day]", "") & IIf(VB.InStr(AStrCols, "[Recent Day Hits]") > 0, ", [Recent Day Hits]", "") & IIf(VB.InStr(AStrCols, "[Template]") > 0, ", [Template]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                End Select
            Case "Site Groups"
                Select Case AStrGroupBy
                    Case "Web URL"
                        ' When GBlnIsWss is True, the portal and area checks are skipped entirely.
                        ' The plain layout without [Path] is then used.
                        If GBlnIsWss = False Then
                            ' Because Or is not short-circuiting, both IsPortal and IsArea are
                            ' called even when the first returns True. If either is True, the
                            ' layout gains an optional [Path] column.
                            If ARKSPSupport.clsInfo.IsPortal(MStrUrl) Or ARKSPSupport.clsInfo.IsArea(MObjGlobal, MStrUrl) Then
                                ' Whatever AStrCols contains, both [Web URL] and [Site Group] are
                                ' always selected in this group. [Path] sits between [Web URL] and
                                ' [Web Title].
                                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Path]") > 0, ", [Path]", "") & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            Else
                                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            End If
                        Else
                            Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                        End If
                    ' This mirrors the Web URL grouping with the order reversed. [Site Group] and
                    ' its detail columns come first, then the always-present [Web URL] and the
                    ' site columns.
                    Case "Site Group"
                        If GBlnIsWss = False Then
                            If ARKSPSupport.clsInfo.IsPortal(MStrUrl) Or ARKSPSupport.clsInfo.IsArea(MObjGlobal, MStrUrl) Then
                                Return "Select [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Path]") > 0, ", [Path]", "") & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            Else
                                ' This and the WSS layout below build the same text. They differ
                                ' from the portal or area layout only in lacking [Path].
                                Return "Select [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            End If
                        Else
                            Return "Select [Site Group]" & IIf(VB.InStr(AStrCols, "[Site Group Description]") > 0, ", [Site Group Description]", "") & IIf(VB.InStr(AStrCols, "[Rights]") > 0, ", [Rights]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                        End If
                End Select
            Case "Site Users"
                Select Case AStrGroupBy
                    Case "Web URL"
                        ' Site Users uses the same GBlnIsWss, portal and area gate as Site Groups.
                        ' Here, though, passing it adds both [Path] and [Permissions].
                        If GBlnIsWss = False Then
                            If ARKSPSupport.clsInfo.IsPortal(MStrUrl) Or ARKSPSupport.clsInfo.IsArea(MObjGlobal, MStrUrl) Then
                                ' [User Name] is always selected alongside [Web URL]. In this
                                ' layout, [Web Title] comes before [Path], the reverse of the Site
                                ' Groups portal layout.
                                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Path]") > 0, ", [Path]", "") & ", [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & IIf(VB.InStr(AStrCols, "[Permissions]") > 0, ", [Permissions]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            Else
                                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            End If
                        Else
                            Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                        End If
                    ' Grouping by user puts [User Name] first, followed by that user's optional
                    ' contact columns, the always-present [Web URL], and then the site and
                    ' membership columns.
                    Case "User Name"
                        If GBlnIsWss = False Then
                            If ARKSPSupport.clsInfo.IsPortal(MStrUrl) Or ARKSPSupport.clsInfo.IsArea(MObjGlobal, MStrUrl) Then
                                Return "Select [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Path]") > 0, ", [Path]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & IIf(VB.InStr(AStrCols, "[Permissions]") > 0, ", [Permissions]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            Else
                                Return "Select [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                            End If

                        Else

                            ' The WSS layout matches the non-portal layout just above, so [Path]
                            ' and [Permissions] can never appear in it.
                            Return "Select [User Name]" & IIf(VB.InStr(AStrCols, "[Display Name]") > 0, ", [Display Name]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & ", [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Member Of]") > 0, ", [Member Of]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                        End If
                End Select
            ' Both tab names share one layout, so the two tabs differ only in the table and
            ' SubQuery text they are built with.
            Case "Cross-site Groups", "Cross-site Groups (Site only)"
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Cross-site Group]") > 0, ", [Cross-site Group]", "") & IIf(VB.InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(VB.InStr(AStrCols, "[Owner]") > 0, ", [Owner]", "") & IIf(VB.InStr(AStrCols, "[Parent Web]") > 0, ", [Parent Web]", "") & IIf(VB.InStr(AStrCols, "[Members]") > 0, ", [Members]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            Case "Alerts"
                ' When GBlnIsWss is False, a wider layout is used. It adds [Alert URL], [Alert
                ' State], [Delivery Text], [Conditional Text] and [E-mail], and puts [User] near
                ' the end.
                If Not GBlnIsWss Then
                    Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Alert Title]") > 0, ", [Alert Title]", "") & IIf(VB.InStr(AStrCols, "[Alert URL]") > 0, ", [Alert URL]", "") & IIf(VB.InStr(AStrCols, "[Alert State]") > 0, ", [Alert State]", "") & IIf(VB.InStr(AStrCols, "[Frequency]") > 0, ", [Frequency]", "") & IIf(VB.InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(VB.InStr(AStrCols, "[Send Alerts About]") > 0, ", [Send Alerts About]", "") & IIf(VB.InStr(AStrCols, "[Delivery Text]") > 0, ", [Delivery Text]", "") & IIf(VB.InStr(AStrCols, "[Conditional Text]") > 0, ", [Conditional Text]", "") & IIf(VB.InStr(AStrCols, "[User]") > 0, ", [User]", "") & IIf(VB.InStr(AStrCols, "[E-mail]") > 0, ", [E-mail]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                Else
                    ' The WSS layout keeps six possible columns, with [User] moved up right after
                    ' [Alert Title].
                    Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Alert Title]") > 0, ", [Alert Title]", "") & IIf(VB.InStr(AStrCols, "[User]") > 0, ", [User]", "") & IIf(VB.InStr(AStrCols, "[Frequency]") > 0, ", [Frequency]", "") & IIf(VB.InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & IIf(VB.InStr(AStrCols, "[Send Alerts About]") > 0, ", [Send Alerts About]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                End If
            Case "Site Templates"
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Site Template Title]") > 0, ", [Site Template Title]", "") & IIf(VB.InStr(AStrCols, "[Site Template Name]") > 0, ", [Site Template Name]", "") & IIf(VB.InStr(AStrCols, "[Description]") > 0, ", [Description]", "") & IIf(VB.InStr(AStrCols, "[Is Custom Template]") > 0, ", [Is Custom Template]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
            ' Both tab names share these layouts. Apart from the group-by column placed first,
            ' [Web Page Title] and [Web Part Title] are always selected.
            Case "Web Pages", "Web Pages (Site only)"
                Select Case AStrGroupBy
                    Case "Web URL"
                        ' When grouping by site, [Web Part Title] is appended last, after all the
                        ' optional page columns.
                        Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Web Page Title]" & IIf(VB.InStr(AStrCols, "[Web Page URL]") > 0, ", [Web Page URL]", "") & IIf(VB.InStr(AStrCols, "[Author]") > 0, ", [Author]", "") & IIf(VB.InStr(AStrCols, "[Created On]") > 0, ", [Created On]", "") & IIf(VB.InStr(AStrCols, "[Last Modified]") > 0, ", [Last Modified]", "") & IIf(VB.InStr(AStrCols, "[Size (in KB)]") > 0, ", [Size (in KB)]", "") & ", [Web Part Title]" & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                    Case "Web Page Title"
                        ' [Web URL] is always second here, directly after the grouping column.
                        Return "Select [Web Page Title], [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Web Page URL]") > 0, ", [Web Page URL]", "") & IIf(VB.InStr(AStrCols, "[Author]") > 0, ", [Author]", "") & IIf(VB.InStr(AStrCols, "[Created On]") > 0, ", [Created On]", "") & IIf(VB.InStr(AStrCols, "[Last Modified]") > 0, ", [Last Modified]", "") & IIf(VB.InStr(AStrCols, "[Size (in KB)]") > 0, ", [Size (in KB)]", "") & ", [Web Part Title]" & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                    Case "Web Part Title"
                        ' Grouping by web part moves [Web Part Title] to the front. It is
                        ' therefore not appended again at the end, unlike the two layouts above.
                        Return "Select [Web Part Title], [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & ", [Web Page Title]" & IIf(VB.InStr(AStrCols, "[Web Page URL]") > 0, ", [Web Page URL]", "") & IIf(VB.InStr(AStrCols, "[Author]") > 0, ", [Author]", "") & IIf(VB.InStr(AStrCols, "[Created On]") > 0, ", [Created On]", "") & IIf(VB.InStr(AStrCols, "[Last Modified]") > 0, ", [Last Modified]", "") & IIf(VB.InStr(AStrCols, "[Size (in KB)]") > 0, ", [Size (in KB)]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
                End Select
            Case "Web Parts"
                ' Unlike Web Pages, every column after [Web URL] here is optional, including [Web
                ' Part Title].
                Return "Select [Web URL]" & IIf(VB.InStr(AStrCols, "[Web Title]") > 0, ", [Web Title]", "") & IIf(VB.InStr(AStrCols, "[Web Part Title]") > 0, ", [Web Part Title]", "") & IIf(VB.InStr(AStrCols, "[Web Part Name]") > 0, ", [Web Part Name]", "") & IIf(VB.InStr(AStrCols, "[Parent Folder]") > 0, ", [Parent Folder]", "") & IIf(VB.InStr(AStrCols, "[Author]") > 0, ", [Author]", "") & IIf(VB.InStr(AStrCols, "[Created On]") > 0, ", [Created On]", "") & IIf(VB.InStr(AStrCols, "[Last Modified]") > 0, ", [Last Modified]", "") & IIf(VB.InStr(AStrCols, "[Size (in KB)]") > 0, ", [Size (in KB)]", "") & " From " & MStrTableName & " " & SubQuery(CInt(AStrConnectionType))
        End Select
        ' Reached only when no branch returned. This also happens when Resume Next skips past a
        ' failed Return, so the caller receives Nothing in both cases.
        Exit Function
PROC_ERR:
        ' The log entry records the form's name and this method's name with the Err details. The
        ' empty final argument carries no extra context.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, VB.Err.Erl, VB.Err.Number, VB.Err.Description, "")
        ' Execution resumes at the statement after the one that failed. When the failure came from
        ' building a Return expression, that means leaving the Select and exiting with no result.
        Resume Next

    End Function
End Class
