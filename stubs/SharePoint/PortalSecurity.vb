' Stand-in for the Portal Server's area security (Microsoft.SharePoint.Portal.Security): the rights
' granted on an area, read from the <Permission> elements of its <Area> in the farm file:
'   <Permission Login Name Email DomainGroup Rights/>   a user or a domain group
'   <Permission Role Description Rights/>                a portal role (site group)
' Rights lists PortalRight names separated by commas. An area with InheritSecurity="true" has the
' rights of its parent area.
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml
Imports Microsoft.SharePoint.Portal.SiteData

Namespace Microsoft.SharePoint.Portal.Security

    <Flags()>
    Public Enum PortalRight
        None = 0
        ViewArea = 1
        AddListItems = 2
        EditListItems = 4
        DeleteListItems = 8
        ApproveListings = 16
        CreateSubAreas = 32
        ManageArea = 64
        ManageSecurity = 128
    End Enum

    Public NotInheritable Class SecurityManager
        Private Sub New()
        End Sub

        Public Shared Function ManageAreaSecurity(ByVal context As PortalContext, ByVal areaId As Guid) As PermissionCollection
            Dim e As XElement = AreaManager.GetArea(context, areaId).E
            Do While AttrBool(e, "InheritSecurity") AndAlso e.Parent IsNot Nothing AndAlso e.Parent.Name.LocalName = "Area"
                e = e.Parent
            Loop
            Return New PermissionCollection(e.Elements("Permission").Select(Function(x) New Permission(x)).ToList())
        End Function
    End Class

    Public Class PermissionCollection
        Inherits FarmCountable(Of Permission)

        Friend Sub New(ByVal items As List(Of Permission))
            MyBase.New(items)
        End Sub
    End Class

    Public Class Permission
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        ' A Role or a User.
        Public ReadOnly Property Member As Object
            Get
                If E.Attribute("Role") IsNot Nothing Then Return New Role(E)
                Return New User(E)
            End Get
        End Property

        Public ReadOnly Property PortalMask As PortalRight
            Get
                Dim s As String = Attr(E, "Rights")
                If s.Trim() = "" Then Return PortalRight.None
                Return CType([Enum].Parse(GetType(PortalRight), s, True), PortalRight)
            End Get
        End Property
    End Class

    Public Class User
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property LoginName As String
            Get
                Return Attr(E, "Login")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name", LoginName)
            End Get
        End Property

        Public ReadOnly Property Email As String
            Get
                Return Attr(E, "Email")
            End Get
        End Property

        Public ReadOnly Property IsDomainGroup As Boolean
            Get
                Return AttrBool(E, "DomainGroup")
            End Get
        End Property
    End Class

    Public Class Role
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Role")
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property
    End Class

End Namespace
