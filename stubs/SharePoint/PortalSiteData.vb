' Stand-in for the Portal Server's areas (Microsoft.SharePoint.Portal.SiteData): the area tree,
' keywords with their best bets and listings, read from the <Area> elements of a <PortalSite> in
' the farm file:
'   <Area Title Description Url CreatedBy Created Modified Template InheritSecurity System SystemArea Id>
'     <Synonym>text</Synonym>  <Listing Title Description Url Status/>  <Permission .../>  <Area .../>
'   </Area>
' Url is the server-relative path of the area's web in the portal's site collection ("" for the
' home area); an area with a web has that web's ID. Areas without a web (keywords) carry an Id.
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint.Portal.SiteData

    Public Enum SystemArea
        Home = 1
        Topics = 2
        News = 3
        SitesDirectory = 4
        MySite = 5
        Keywords = 6
    End Enum

    Public Enum ListingStatus
        Pending = 0
        Approved = 1
        Rejected = 2
        Archived = 3
    End Enum

    Public NotInheritable Class AreaManager
        Private Sub New()
        End Sub

        ' Throws when the portal has no area with this ID, as for a web that is no area.
        Public Shared Function GetArea(ByVal context As PortalContext, ByVal areaId As Guid) As Area
            PortalContext.Require(context)
            For Each e As XElement In context.Site.Descendants("Area")
                Dim a As New Area(context, e)
                If a.HasId(areaId) Then Return a
            Next
            Throw New ArgumentException("The area " & areaId.ToString("B") & " does not exist in the portal " & context.Url & ".", "areaId")
        End Function

        Public Shared Function GetSystemAreaGuid(ByVal context As PortalContext, ByVal area As SystemArea) As Guid
            PortalContext.Require(context)
            For Each e As XElement In context.Site.Descendants("Area")
                If String.Equals(Attr(e, "SystemArea"), area.ToString(), StringComparison.OrdinalIgnoreCase) Then Return New Area(context, e).ID
            Next
            Throw New ArgumentException("The portal " & context.Url & " has no " & area.ToString() & " area.", "area")
        End Function
    End Class

    Public Class Area
        Friend ReadOnly Ctx As PortalContext
        Friend ReadOnly E As XElement

        Friend Sub New(ByVal ctx As PortalContext, ByVal e As XElement)
            Me.Ctx = ctx
            Me.E = e
        End Sub

        Private ReadOnly Property HasWeb As Boolean
            Get
                Return E.Attribute("Url") IsNot Nothing
            End Get
        End Property

        ' Cheap test first: an explicit Id, then the web's ID.
        Friend Function HasId(ByVal id As Guid) As Boolean
            If E.Attribute("Id") IsNot Nothing AndAlso AttrGuid(E, "Id").Equals(id) Then Return True
            If Not HasWeb Then Return False
            Dim w As SPWeb = Web
            Return w IsNot Nothing AndAlso w.ID.Equals(id)
        End Function

        Public ReadOnly Property ID As Guid
            Get
                If HasWeb Then
                    Dim w As SPWeb = Web
                    If w IsNot Nothing Then Return w.ID
                End If
                Return AttrGuid(E, "Id")
            End Get
        End Property

        ' The area's web, or Nothing for an area without one.
        Public ReadOnly Property Web As SPWeb
            Get
                If Not HasWeb Then Return Nothing
                Dim url As String = Ctx.Url
                Dim p As String = TrimSlashes(Attr(E, "Url"))
                If p <> "" Then url &= "/" & p
                Return OpenWebAt(url)
            End Get
        End Property

        ' Server-relative URL of the area's web ("/Topics/Sales"), Nothing without a web.
        Public ReadOnly Property WebUrl As String
            Get
                If Not HasWeb Then Return Nothing
                Return "/" & TrimSlashes(Attr(E, "Url"))
            End Get
        End Property

        ' The attribute when the area has it, else the value of the area's web (if any).
        Private Function AttrOrWeb(ByVal name As String, ByVal ofWeb As Func(Of SPWeb, String)) As String
            If E.Attribute(name) Is Nothing AndAlso HasWeb Then
                Dim w As SPWeb = Web
                If w IsNot Nothing Then Return ofWeb(w)
            End If
            Return Attr(E, name)
        End Function

        Public ReadOnly Property Title As String
            Get
                Return AttrOrWeb("Title", Function(w) w.Title)
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        ' The titles from below the top area down to this one, each after a colon: ":Topics:Sales".
        Public ReadOnly Property Path As String
            Get
                Dim parts As New List(Of String)
                Dim e As XElement = Me.E
                Do While e.Parent IsNot Nothing AndAlso e.Parent.Name.LocalName = "Area"
                    parts.Insert(0, New Area(Ctx, e).Title)
                    e = e.Parent
                Loop
                If parts.Count = 0 Then Return ""
                Return ":" & String.Join(":", parts.ToArray())
            End Get
        End Property

        Public ReadOnly Property Areas As AreaCollection
            Get
                Return New AreaCollection(E.Elements("Area").Select(Function(x) New Area(Ctx, x)).ToList())
            End Get
        End Property

        ' Keywords and everything below the keyword area.
        Public ReadOnly Property IsKeywordItem As Boolean
            Get
                Return E.AncestorsAndSelf("Area").Any(Function(x) String.Equals(Attr(x, "SystemArea"), SystemArea.Keywords.ToString(), StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public ReadOnly Property System As Boolean
            Get
                Return AttrBool(E, "System")
            End Get
        End Property

        Public ReadOnly Property CreatedBy As String
            Get
                Return Attr(E, "CreatedBy")
            End Get
        End Property

        Public ReadOnly Property CreationDate As DateTime
            Get
                Return AttrDate(E, "Created")
            End Get
        End Property

        Public ReadOnly Property LastModified As DateTime
            Get
                If E.Attribute("Modified") Is Nothing Then Return CreationDate
                Return AttrDate(E, "Modified")
            End Get
        End Property

        Public ReadOnly Property InheritSecurity As Boolean
            Get
                Return AttrBool(E, "InheritSecurity")
            End Get
        End Property

        ' The area template, else its web's template.
        Public ReadOnly Property AreaTemplate As String
            Get
                Return AttrOrWeb("Template", Function(w) w.WebTemplate)
            End Get
        End Property

        Public ReadOnly Property Listings As AreaListingCollection
            Get
                Return New AreaListingCollection(E.Elements("Listing").Select(Function(x) New AreaListing(x)).ToList())
            End Get
        End Property

        Public ReadOnly Property Synonyms As String()
            Get
                Return E.Elements("Synonym").Select(Function(x) x.Value).ToArray()
            End Get
        End Property
    End Class

    Public Class AreaCollection
        Inherits FarmEnumerable(Of Area)

        Friend Sub New(ByVal items As List(Of Area))
            MyBase.New(items)
        End Sub
    End Class

    Public Class AreaListing
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return Attr(E, "Title")
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        Public ReadOnly Property URL As String
            Get
                Return Attr(E, "Url")
            End Get
        End Property

        Public ReadOnly Property Status As ListingStatus
            Get
                Return AttrEnum(Of ListingStatus)(E, "Status", "Pending")
            End Get
        End Property
    End Class

    Public Class AreaListingCollection
        Inherits FarmCountable(Of AreaListing)

        Friend Sub New(ByVal items As List(Of AreaListing))
            MyBase.New(items)
        End Sub
    End Class

End Namespace
