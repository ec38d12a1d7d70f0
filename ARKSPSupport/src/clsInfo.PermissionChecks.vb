' Builds a readable list of the SharePoint rights the calling user lacks for a named report tab,
' collecting it in a string the caller passes by reference. Each routine maps the tab name to a
' set of SPRights and tests each one against the given SPWeb's permission collection. When a right
' is missing, its label, such as " - View Pages", is written into the message. The first label
' stands alone and later ones follow a newline and a tab, so one string can gather results from
' several calls before it is shown. SitePermCheck is public, while the list and portal variants
' are private to clsInfo.
Imports Microsoft.SharePoint

Partial Public Class clsInfo

#Region " Permission Checking Support Functions "

    ''' <summary>
    ''' Checks the rights for site-level report tabs. strPermissionsMsg is ByRef, so the caller must
    ''' start it empty (or Nothing) and can reuse it across calls. VB's string = treats Nothing as
    ''' equal to "", so a Nothing message behaves like an empty one on the first missing right.
    ''' </summary>
    Public Shared Sub SitePermCheck(ByVal AStrTabName As String, ByVal AWeb As SPWeb, ByRef strPermissionsMsg As String)
        ' Tab names are compared to the literal Case strings. There is no Case Else, so an
        ' unlisted tab name returns with the message exactly as it came in.
        Select Case AStrTabName
            Case "Site Summary"
                ' DoesUserHavePermissions asks about the current user's rights on this web. Each
                ' check below is independent, so one call can add several labels, in the order the
                ' checks appear.
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    ' Labels are added using IIf. If the message is empty, it becomes just the
                    ' label. If InStr finds no earlier copy of the label (it returns 0), the label
                    ' is appended after vbNewLine and vbTab. IIf evaluates all of its arguments,
                    ' so the InStr test and the concatenation run even when the message is empty.
                    ' For example, a user on "Site Summary" who lacks ViewPages and ManageWeb,
                    ' starting from "", ends with " - View Pages" & vbNewLine & vbTab & " - Manage
                    ' Web Site".
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                'view pages
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    ' The same add-label pattern is used for every right below. Only the SPRights
                    ' value and the label text change from one check to the next.
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                'Manage Web design & template
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageWeb) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Web Site", IIf(InStr(strPermissionsMsg, " - Manage Web Site") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Web Site"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageLists) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Lists", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If


            ' The settings tab needs only page viewing and role management. It does not check
            ' BrowseDirectories, unlike most other site tabs.
            Case "Site Settings"
                'Manage Site Pages
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    ' ViewPages is tested before ManageRoles, so " - View Pages" comes first in
                    ' the message when both are missing.
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageRoles) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Site Groups", IIf(InStr(strPermissionsMsg, " - Manage Site Groups") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Site Groups"))
                End If

            ' Alerts uses the same first three checks as "Site Summary". Its fourth check is
            ' ManageListPermissions rather than ManageLists.
            Case "Alerts"

                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If

                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                'Manage Web design & template
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageWeb) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Web Site", IIf(InStr(strPermissionsMsg, " - Manage Web Site") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Web Site"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageListPermissions) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage List Permissions", IIf(InStr(strPermissionsMsg, " - Manage List Permissions") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage List Permissions"))
                End If

            ' These four user and group tabs share one set of checks: directory browsing, page
            ' viewing and ManageRoles, which is labelled " - Manage Site Groups".
            Case "Site Users", "Site Groups", "Cross-site Groups", "Cross-site Groups (Site only)"

                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If

                ' ManageRoles is reported under the label " - Manage Site Groups", not under the
                ' enum name.
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageRoles) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Site Groups", IIf(InStr(strPermissionsMsg, " - Manage Site Groups") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Site Groups"))
                End If
            ' Both usage tabs add ViewUsageData to the basic browse and view checks.
            Case "Page Hits", "Site Visitors"
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If

                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                ' Manage usage analysis
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewUsageData) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Usage Data", IIf(InStr(strPermissionsMsg, " - View Usage Data") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Usage Data"))
                End If
            ' The web page tabs also test ViewListItems, for the lists web part these reports
            ' show.
            Case "Web Pages", "Web Pages (Site only)"
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                'list for lists webpart
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewListItems) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Items", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If
            ' This tab tests only ViewListItems, so a user lacking any other right gets no label
            ' added here.
            Case "Web Parts"

                'view web parts in site summary page reports , create list view web part
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewListItems) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Items", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs the list-tab checks, but the rights are still read from the SPWeb's permission
    ''' collection. Rights set on an individual list are not consulted. Being Private Shared, it is
    ''' reachable only from code inside clsInfo.
    ''' </summary>
    Private Shared Sub ListPermCheck(ByVal AStrTabName As String, ByVal web As SPWeb, ByRef strPermissionsMsg As String)
        Select Case AStrTabName
            ' For these four tabs, the only right checked is ManageListPermissions.
            Case "List General Settings", "File Types", "Newly Added Items", "Last Modified Items"
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ManageListPermissions) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage List Permissions", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If
            ' These tabs read list items, folders or versions, so ViewListItems is the only right
            ' they require.
            Case "Views", "Columns", "Version History", "Version History (Library only)", "All Folder Items"
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ViewListItems) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Items", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If
            ' The list user tabs combine the basic browse and view checks with
            ' ManageListPermissions, in that order.
            Case "List Users", "List Users (Site only)"
                If Not web.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ManageListPermissions) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage List Permissions", IIf(InStr(strPermissionsMsg, " - Manage List Permissions") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage List Permissions"))
                End If
            ' The list size and staleness reports test four rights. If all four are missing from
            ' an empty start, the labels appear in order: Manage Lists, Manage Browse Directories,
            ' View Pages, View Items.
            Case "List Summary", "Top List Size", "Unused Lists", "Stale Lists", "Top List Items"
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ManageLists) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Lists", IIf(InStr(strPermissionsMsg, " - Manage Lists") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Lists"))
                End If
                If Not web.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                'list for lists webpart
                If Not web.Permissions.DoesUserHavePermissions(SPRights.ViewListItems) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Items", IIf(InStr(strPermissionsMsg, " - View Items") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Items"))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Performs the portal user check with the same pattern as the site routines. It is private, so
    ''' only clsInfo code can call it.
    ''' </summary>
    Private Shared Sub PortalPermCheck(ByVal AStrTabName As String, ByVal AWeb As SPWeb, ByRef strPermissionsMsg As String)
        Select Case AStrTabName
            ' "Portal Users" is the only tab handled here. It repeats the checks used for the site
            ' user and group tabs.
            Case "Portal Users"
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.BrowseDirectories) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Browse Directories", IIf(InStr(strPermissionsMsg, " - Manage Browse Directories") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Browse Directories"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ViewPages) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - View Pages", IIf(InStr(strPermissionsMsg, " - View Pages") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - View Pages"))
                End If
                If Not AWeb.Permissions.DoesUserHavePermissions(SPRights.ManageRoles) Then
                    strPermissionsMsg = IIf(strPermissionsMsg = "", " - Manage Site Groups", IIf(InStr(strPermissionsMsg, " - Manage Site Groups") > 0, "", strPermissionsMsg & vbNewLine & vbTab & " - Manage Site Groups"))
                End If
        End Select
    End Sub

#End Region
End Class
