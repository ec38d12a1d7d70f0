' Stand-in for the Portal Server object model's entry points and topology
' (Microsoft.SharePoint.Portal, Microsoft.SharePoint.Portal.Topology), serving the <Portal>
' element of the farm file (see FarmStore): its portal sites and the single sign-on database.
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml
Imports Microsoft.SharePoint.Portal.Topology

Namespace Microsoft.SharePoint.Stub

    ' The farm file's <Portal> element:
    '   <Portal>
    '     <PortalSite Url="http://server">  (the site collection at Url is the portal's)
    '       <Area ...>  the home area and its sub-areas (see SiteData)
    '       <Area SystemArea="Keywords" ...>  keywords and best bets
    '       <UserProfiles>, <Audiences>, <SearchScopes>
    '     </PortalSite>
    '     <SingleSignOn ...>  (see SingleSignon)
    '   </Portal>
    Friend Module PortalStore

        ' An empty element when the farm has no portal, so a plain farm lists no portal sites.
        Friend Function PortalElement() As XElement
            Dim p As XElement = FarmStore.Root.Element("Portal")
            If p Is Nothing Then Return New XElement("Portal")
            Return p
        End Function

        Friend Function PortalSiteUrl(ByVal site As XElement) As String
            Return Attr(site, "Url").TrimEnd("/"c)
        End Function

        ' The web at exactly this URL, or Nothing when the farm has none there.
        Friend Function OpenWebAt(ByVal url As String) As SPWeb
            Try
                Dim s As New SPSite(url)
                Return s.OpenWeb(Uri.UnescapeDataString(New Uri(url).AbsolutePath))
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Module

End Namespace

Namespace Microsoft.SharePoint.Portal

    ' The portal site that the area, profile, audience and search calls work on.
    Public Class PortalContext
        Friend ReadOnly Site As XElement

        Friend Sub New(ByVal site As XElement)
            Me.Site = site
        End Sub

        Friend ReadOnly Property Url As String
            Get
                Return PortalSiteUrl(Site)
            End Get
        End Property

        ' Throws for a missing context, as every portal call does.
        Friend Shared Function Require(ByVal ctx As PortalContext) As PortalContext
            If ctx Is Nothing Then Throw New ArgumentNullException("context", "A portal context is required.")
            Return ctx
        End Function
    End Class

    Public NotInheritable Class PortalApplication
        Private Sub New()
        End Sub

        Public Shared Function GetContext(ByVal portalSiteId As Guid) As PortalContext
            For Each ps As PortalSite In New TopologyManager().PortalSites
                If ps.ID.Equals(portalSiteId) Then Return New PortalContext(ps.E)
            Next
            Throw New ArgumentException("No portal site has the ID " & portalSiteId.ToString("B") & ".", "portalSiteId")
        End Function
    End Class

End Namespace

Namespace Microsoft.SharePoint.Portal.Topology

    Public Class TopologyManager
        Public ReadOnly Property PortalSites As PortalSiteCollection
            Get
                Return New PortalSiteCollection()
            End Get
        End Property

        Public ReadOnly Property GlobalProperties As GlobalProperties
            Get
                Return New GlobalProperties()
            End Get
        End Property
    End Class

    ' Read when enumerated, so creating a TopologyManager does not load the farm file.
    Public Class PortalSiteCollection
        Inherits FarmCountable(Of PortalSite)

        Public Sub New()
            MyBase.New(Function() PortalElement().Elements("PortalSite").Select(Function(e) New PortalSite(e)).ToList())
        End Sub
    End Class

    Public Class PortalSite
        Friend ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        ' The ID of the portal's site collection.
        Public ReadOnly Property ID As Guid
            Get
                Dim s As New SPSite(PortalSiteUrl(E))
                Return s.ID
            End Get
        End Property

        Public ReadOnly Property VirtualServer As VirtualServer
            Get
                Dim admin As New SPGlobalAdmin()
                Return New VirtualServer(admin.OpenVirtualServer(New Uri(PortalSiteUrl(E))).VirtualServerId)
            End Get
        End Property
    End Class

    ' The virtual server a portal site lives on.
    Public Class VirtualServer
        Private ReadOnly MId As Guid

        Friend Sub New(ByVal id As Guid)
            MId = id
        End Sub

        Public ReadOnly Property ID As Guid
            Get
                Return MId
            End Get
        End Property
    End Class

    Public Class GlobalProperties
        Public ReadOnly Property SSODatabaseConnectionString As DatabaseConnectionString
            Get
                Return New DatabaseConnectionString(PortalElement().Element("SingleSignOn"))
            End Get
        End Property
    End Class

    ' Server and database of the single sign-on database (<SingleSignOn Server Database>).
    Public Class DatabaseConnectionString
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Server As String
            Get
                Return Attr(E, "Server")
            End Get
        End Property

        Public ReadOnly Property Database As String
            Get
                Return Attr(E, "Database")
            End Get
        End Property
    End Class

End Namespace
