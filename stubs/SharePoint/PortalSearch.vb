' Stand-in for the Portal Server's search scopes (Microsoft.SharePoint.Portal.Search.ObjectModel),
' read from a <PortalSite> of the farm file:
'   <SearchScopes>
'     <SearchScope Name IsDefault>
'       <Entity>__includeallcat__</Entity>   a marker, a content source group name or an area ID
'       <Entity Area="Topics/Sales"/>         the area whose web has this path: its ID
'     </SearchScope>
'   </SearchScopes>
Imports Microsoft.SharePoint.Stub.FarmXml
Imports Microsoft.SharePoint.Portal.SiteData

Namespace Microsoft.SharePoint.Portal.Search.ObjectModel

    Public Class SearchScopes
        Private ReadOnly Ctx As PortalContext

        Public Sub New(ByVal context As PortalContext)
            Ctx = PortalContext.Require(context)
        End Sub

        Public Function GetAllScopes() As SearchScope()
            Dim list As XElement = Ctx.Site.Element("SearchScopes")
            If list Is Nothing Then Return New SearchScope() {}
            Return list.Elements("SearchScope").Select(Function(x) New SearchScope(Ctx, x)).ToArray()
        End Function
    End Class

    Public Class SearchScope
        Private ReadOnly Ctx As PortalContext
        Private ReadOnly E As XElement

        Friend Sub New(ByVal ctx As PortalContext, ByVal e As XElement)
            Me.Ctx = ctx
            Me.E = e
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property IsDefault As Boolean
            Get
                Return AttrBool(E, "IsDefault")
            End Get
        End Property

        Public Function GetEntities() As SearchScopeEntity()
            Return E.Elements("Entity").Select(Function(x) New SearchScopeEntity(Ctx, x)).ToArray()
        End Function
    End Class

    Public Class SearchScopeEntity
        Private ReadOnly Ctx As PortalContext
        Private ReadOnly E As XElement

        Friend Sub New(ByVal ctx As PortalContext, ByVal e As XElement)
            Me.Ctx = ctx
            Me.E = e
        End Sub

        Public ReadOnly Property Value As String
            Get
                If E.Attribute("Area") Is Nothing Then Return E.Value
                Dim p As String = TrimSlashes(Attr(E, "Area"))
                For Each a As XElement In Ctx.Site.Descendants("Area")
                    If a.Attribute("Url") IsNot Nothing AndAlso String.Equals(TrimSlashes(Attr(a, "Url")), p, StringComparison.OrdinalIgnoreCase) Then
                        Return New Area(Ctx, a).ID.ToString()
                    End If
                Next
                ' A path that names no area stays as written.
                Return Attr(E, "Area")
            End Get
        End Property
    End Class

End Namespace
