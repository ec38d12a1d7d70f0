' Stand-in for the SharePoint security and alert object model (users, site groups/roles,
' cross-site groups, permissions, rights, alerts), serving the farm file of FarmStore.
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint

    <Flags()>
    Public Enum SPRights
        EmptyMask = 0
        ViewListItems = &H1
        AddListItems = &H2
        EditListItems = &H4
        DeleteListItems = &H8
        CancelCheckout = &H100
        ManagePersonalViews = &H200
        ManageListPermissions = &H400
        ManageLists = &H800
        ViewFormPages = &H1000
        ViewPages = &H20000
        AddAndCustomizePages = &H40000
        ApplyThemeAndBorder = &H80000
        ApplyStyleSheets = &H100000
        ViewUsageData = &H200000
        CreateSSCSite = &H400000
        ManageSubwebs = &H800000
        CreatePersonalGroups = &H1000000
        ManageRoles = &H2000000
        BrowseDirectories = &H4000000
        BrowseUserInfo = &H8000000
        AddDelPrivateWebParts = &H10000000
        UpdatePersonalWebParts = &H20000000
        ManageWeb = &H40000000
        FullMask = -1
    End Enum

    Public Enum SPRoleType
        None = 0
        Guest = 1
        Reader = 2
        Contributor = 3
        WebDesigner = 4
        Administrator = 5
    End Enum

    Public Enum SPEventType
        All = -1
        Add = 1
        Modify = 2
        Delete = 4
        Discussion = 4080
    End Enum

    Public Enum SPAlertFrequency
        Immediate = 0
        Daily = 1
        Weekly = 2
    End Enum

    Public Enum SPAlertType
        List = 0
        Item = 1
        Custom = 2
    End Enum

    Public MustInherit Class SPMember
        Friend ReadOnly E As XElement

        Protected Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return AttrInt(E, "ID")
            End Get
        End Property

        ' A site group or cross-site group that has the user as a <Member>.
        Friend Function HasUser(ByVal userId As Integer) As Boolean
            Return E.Elements("Member").Any(Function(m) AttrInt(m, "User", -1) = userId)
        End Function
    End Class

    Public Class SPUser
        Inherits SPMember

        Private ReadOnly MWeb As SPWeb

        Friend Sub New(ByVal e As XElement, ByVal web As SPWeb)
            MyBase.New(e)
            MWeb = web
        End Sub

        Friend Shared Function ById(ByVal site As XElement, ByVal id As Integer, Optional ByVal web As SPWeb = Nothing) As SPUser
            For Each u As XElement In site.Elements("User")
                If AttrInt(u, "ID") = id Then Return New SPUser(u, web)
            Next
            Return Nothing
        End Function

        Public ReadOnly Property LoginName As String
            Get
                Return Attr(E, "LoginName")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property Email As String
            Get
                Return Attr(E, "Email")
            End Get
        End Property

        Public ReadOnly Property IsDomainGroup As Boolean
            Get
                Return AttrBool(E, "IsDomainGroup")
            End Get
        End Property

        Friend ReadOnly Property IsSiteAdmin As Boolean
            Get
                Return AttrBool(E, "IsSiteAdmin")
            End Get
        End Property

        ' The web the user was read through, else the top-level web of the user's site collection.
        Private ReadOnly Property OwnWeb As SPWeb
            Get
                If MWeb IsNot Nothing Then Return MWeb
                Return New SPSite(SiteOf(E)).RootWeb
            End Get
        End Property

        ' The site groups of the web that hold the user.
        Public ReadOnly Property Roles As SPRoleCollection
            Get
                Dim myId As Integer = ID
                Return New SPRoleCollection(OwnWeb.Roles.Cast(Of SPRole)().Where(Function(r) r.HasUser(myId)).ToList())
            End Get
        End Property

        ''' <summary>
        ''' Friend here, while SharePoint's SPUser exposes its cross-site groups through a public
        ''' Groups property, so program code cannot read them through this stub; the same holds for
        ''' IsSiteAdmin above.
        ''' </summary>
        Friend ReadOnly Property Groups As SPGroupCollection
            Get
                Dim myId As Integer = ID
                Return New SPGroupCollection(OwnWeb.SiteGroups.Cast(Of SPGroup)().Where(Function(g) g.HasUser(myId)).ToList())
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return LoginName
        End Function
    End Class

    Public Class SPUserCollection
        Inherits FarmCollection(Of SPUser)

        Friend Sub New(ByVal items As List(Of SPUser))
            MyBase.New(items)
        End Sub
    End Class

    ' A site group of a web (<Role> in the farm file).
    Public Class SPRole
        Inherits FarmGroup

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(web, e)
        End Sub

        Public ReadOnly Property Type As SPRoleType
            Get
                Return AttrEnum(Of SPRoleType)(E, "Type", "None")
            End Get
        End Property

        Public ReadOnly Property PermissionMask As SPRights
            Get
                Return CType(AttrInt(E, "PermissionMask"), SPRights)
            End Get
        End Property

        Public ReadOnly Property Users As SPUserCollection
            Get
                Return New SPUserCollection(E.Elements("Member").Where(Function(m) m.Attribute("User") IsNot Nothing).Select(Function(m) MWeb.UserById(AttrInt(m, "User"))).Where(Function(u) u IsNot Nothing).ToList())
            End Get
        End Property
    End Class

    Public Class SPRoleCollection
        Inherits FarmCollection(Of SPRole)

        Friend Sub New(ByVal items As List(Of SPRole))
            MyBase.New(items)
        End Sub
    End Class

    ' A cross-site group of the site collection (<Group> in the farm file).
    Public Class SPGroup
        Inherits FarmGroup

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(web, e)
        End Sub

        ' A user, or another group when the owner attribute names one.
        Public ReadOnly Property Owner As SPMember
            Get
                If E.Attribute("OwnerGroup") IsNot Nothing Then
                    Return MWeb.SiteGroups.ById(AttrInt(E, "OwnerGroup"))
                End If
                Return MWeb.UserById(AttrInt(E, "Owner"))
            End Get
        End Property

        Public ReadOnly Property Users As SPUserCollection
            Get
                Return New SPUserCollection(E.Elements("Member").Select(Function(m) MWeb.UserById(AttrInt(m, "User"))).Where(Function(u) u IsNot Nothing).ToList())
            End Get
        End Property
    End Class

    Public Class SPGroupCollection
        Inherits FarmCollection(Of SPGroup)

        Friend Sub New(ByVal items As List(Of SPGroup))
            MyBase.New(items)
        End Sub

        Friend Function ById(ByVal id As Integer) As SPGroup
            Return Items().FirstOrDefault(Function(g) g.ID = id)
        End Function
    End Class

    Public Class SPPermission
        Private ReadOnly MMember As SPMember
        Private ReadOnly MMask As SPRights

        Friend Sub New(ByVal member As SPMember, ByVal mask As SPRights)
            MMember = member
            MMask = mask
        End Sub

        Public ReadOnly Property Member As SPMember
            Get
                Return MMember
            End Get
        End Property

        Public ReadOnly Property PermissionMask As SPRights
            Get
                Return MMask
            End Get
        End Property
    End Class

    ' The permissions of a web or list: one per site group of the web, plus the <Permission>
    ' elements (User, Role or Group with a Mask) of the web or list.
    Public Class SPPermissionCollection
        Inherits FarmCollection(Of SPPermission)

        Private ReadOnly MWeb As SPWeb
        Private ReadOnly MInherited As Boolean

        Friend Sub New(ByVal web As SPWeb, ByVal holder As XElement, ByVal inherited As Boolean)
            MyBase.New(New List(Of SPPermission))
            MWeb = web
            MInherited = inherited
            Dim roles As List(Of SPRole) = web.Roles.Cast(Of SPRole)().ToList()
            If holder.Name.LocalName = "Web" Then
                For Each r As SPRole In roles
                    Items().Add(New SPPermission(r, r.PermissionMask))
                Next
            End If
            For Each p As XElement In holder.Elements("Permission")
                Dim m As SPMember = Nothing
                If p.Attribute("User") IsNot Nothing Then
                    m = web.UserById(AttrInt(p, "User"))
                ElseIf p.Attribute("Group") IsNot Nothing Then
                    m = web.SiteGroups.ById(AttrInt(p, "Group"))
                Else
                    m = roles.FirstOrDefault(Function(r) String.Equals(r.Name, Attr(p, "Role"), StringComparison.OrdinalIgnoreCase))
                End If
                If m Is Nothing Then Continue For
                Dim mask As SPRights = If(p.Attribute("Mask") Is Nothing AndAlso TypeOf m Is SPRole, DirectCast(m, SPRole).PermissionMask, CType(AttrInt(p, "Mask"), SPRights))
                Items().Add(New SPPermission(m, mask))
            Next
        End Sub

        Public ReadOnly Property Inherited As Boolean
            Get
                Return MInherited
            End Get
        End Property

        ' The rights of the account the program runs as: site administrators have all; others the
        ' union of the entries naming them, their site groups and cross-site groups.
        Public Function DoesUserHavePermissions(ByVal permissionMask As SPRights) As Boolean
            ' SharePoint answers for the user of the current context. This stub instead looks up
            ' the login from CurrentUser.Login among the site collection's users. A login that is
            ' not listed there gets False for every mask, including EmptyMask.
            Dim u As SPUser = CurrentUser.Find(MWeb.SiteElement, MWeb)
            If u Is Nothing Then Return False
            If u.IsSiteAdmin Then Return True
            Dim groups As List(Of Integer) = u.Groups.Cast(Of SPGroup)().Select(Function(g) g.ID).ToList()
            Dim have As Integer = 0
            For Each p As SPPermission In Items()
                Dim m As SPMember = p.Member
                Dim applies As Boolean
                If TypeOf m Is SPUser Then
                    applies = m.ID = u.ID
                ElseIf TypeOf m Is SPGroup Then
                    applies = groups.Contains(m.ID)
                Else
                    applies = m.E.Elements("Member").Any(Function(x) AttrInt(x, "User", -1) = u.ID OrElse groups.Contains(AttrInt(x, "Group", -1)))
                End If
                If applies Then have = have Or CInt(p.PermissionMask)
            Next
            Return (have And CInt(permissionMask)) = CInt(permissionMask)
        End Function
    End Class

    ' The account the program runs as, as the site collection knows it: ARKSP_USER if set, else
    ' the farm file's ProcessAccount, else the Windows-style DOMAIN\user of the process.
    Friend Module CurrentUser
        Public Function Login() As String
            Dim l As String = Environment.GetEnvironmentVariable("ARKSP_USER")
            If String.IsNullOrEmpty(l) Then l = Attr(FarmStore.Root, "ProcessAccount")
            If String.IsNullOrEmpty(l) Then l = Environment.UserDomainName & "\" & Environment.UserName
            Return l
        End Function

        Public Function FindElement(ByVal site As XElement) As XElement
            Return ElementWith(site, "User", "LoginName", Login())
        End Function

        Public Function Find(ByVal site As XElement, ByVal web As SPWeb) As SPUser
            Dim e As XElement = FindElement(site)
            If e Is Nothing Then Return Nothing
            Return New SPUser(e, web)
        End Function
    End Module

    Public Class SPAlert
        Private ReadOnly MWeb As SPWeb
        Private ReadOnly E As XElement

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MWeb = web
            Me.E = e
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return Attr(E, "Title")
            End Get
        End Property

        Public ReadOnly Property User As SPUser
            Get
                Return MWeb.UserById(AttrInt(E, "User"))
            End Get
        End Property

        Public ReadOnly Property AlertFrequency As SPAlertFrequency
            Get
                Return AttrEnum(Of SPAlertFrequency)(E, "Frequency", "Immediate")
            End Get
        End Property

        Public ReadOnly Property AlertType As SPAlertType
            Get
                Return AttrEnum(Of SPAlertType)(E, "Type", "List")
            End Get
        End Property

        Public ReadOnly Property EventType As SPEventType
            Get
                Return AttrEnum(Of SPEventType)(E, "EventType", "All")
            End Get
        End Property
    End Class

    Public Class SPAlertCollection
        Inherits FarmCollection(Of SPAlert)

        Friend Sub New(ByVal items As List(Of SPAlert))
            MyBase.New(items)
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.Stub

    ' What a site group (SPRole) and a cross-site group (SPGroup) have alike: the web they were
    ' read through, a name and a description.
    Public MustInherit Class FarmGroup
        Inherits SPMember

        Friend ReadOnly MWeb As SPWeb

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(e)
            MWeb = web
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        Public ReadOnly Property ParentWeb As SPWeb
            Get
                Return MWeb
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Namespace
