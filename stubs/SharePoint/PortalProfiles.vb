' Stand-in for the Portal Server's user profiles, their alerts and the audiences
' (Microsoft.SharePoint.Portal.UserProfiles, .Alerts, .Audience), read from a <PortalSite> of the
' farm file:
'   <UserProfiles>
'     <Property Name/>                      the profile properties, in order
'     <UserProfile>
'       <Value Name>text</Value>            one per property that is set
'       <Alert Name ObjectUrl Active DeliveryText ConditionText/>
'     </UserProfile>
'   </UserProfiles>
'   <Audiences>
'     <Audience Id Name Site Description GroupOperation LastCompilation LastRuleUpdate LastError/>
'   </Audiences>
' An audience without Id has no rules (its ID is empty). Dates are UTC.
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml
Imports Microsoft.SharePoint.Portal.Alerts

Namespace Microsoft.SharePoint.Portal.UserProfiles

    Public Class UserProfileManager
        Implements IEnumerable

        Private ReadOnly E As XElement

        Public Sub New(ByVal context As PortalContext)
            E = PortalContext.Require(context).Site.Element("UserProfiles")
            If E Is Nothing Then E = New XElement("UserProfiles")
        End Sub

        Public ReadOnly Property Count As Long
            Get
                Return E.Elements("UserProfile").Count()
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return New PropertyCollection(E.Elements("Property").Select(Function(x) New [Property](x)).ToList())
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return E.Elements("UserProfile").Select(Function(x) New UserProfile(x)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class UserProfile
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        ' The value of a profile property (names ignore case), Nothing when it is not set.
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim defs As XElement = E.Parent
                If ElementWith(defs, "Property", "Name", propertyName) Is Nothing Then
                    Throw New ArgumentException("The user profile property '" & propertyName & "' does not exist.", "propertyName")
                End If
                Dim v As XElement = ElementWith(E, "Value", "Name", propertyName)
                If v Is Nothing Then Return Nothing
                Return v.Value
            End Get
        End Property

        Public ReadOnly Property Alerts As AlertCollection
            Get
                Return New AlertCollection(E.Elements("Alert").Select(Function(x) New Alert(x)).ToList())
            End Get
        End Property
    End Class

    Public Class [Property]
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property
    End Class

    Public Class PropertyCollection
        Inherits FarmEnumerable(Of [Property])

        Friend Sub New(ByVal items As List(Of [Property]))
            MyBase.New(items)
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.Portal.Alerts

    Public Class Alert
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property ObjectUrl As String
            Get
                Return Attr(E, "ObjectUrl")
            End Get
        End Property

        Public ReadOnly Property Active As Boolean
            Get
                Return AttrBool(E, "Active", True)
            End Get
        End Property

        Public ReadOnly Property DeliveryText As String
            Get
                Return Attr(E, "DeliveryText")
            End Get
        End Property

        Public ReadOnly Property ConditionText As String
            Get
                Return Attr(E, "ConditionText")
            End Get
        End Property
    End Class

    Public Class AlertCollection
        Inherits FarmEnumerable(Of Alert)

        Friend Sub New(ByVal items As List(Of Alert))
            MyBase.New(items)
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.Portal.Audience

    Public Enum AudienceGroupOperation
        AUDIENCE_NOGROUP_OPERATION = 0
        AUDIENCE_AND_OPERATION = 1
        AUDIENCE_OR_OPERATION = 2
        AUDIENCE_MIX_OPERATION = 3
    End Enum

    Public Class AudienceManager
        Private ReadOnly Ctx As PortalContext

        Public Sub New(ByVal context As PortalContext)
            Ctx = PortalContext.Require(context)
        End Sub

        Public ReadOnly Property Audiences As AudienceCollection
            Get
                Dim list As XElement = Ctx.Site.Element("Audiences")
                If list Is Nothing Then Return New AudienceCollection(New List(Of Audience))
                Return New AudienceCollection(list.Elements("Audience").Select(Function(x) New Audience(x)).ToList())
            End Get
        End Property
    End Class

    Public Class AudienceCollection
        Inherits FarmEnumerable(Of Audience)

        Friend Sub New(ByVal items As List(Of Audience))
            MyBase.New(items)
        End Sub
    End Class

    Public Class Audience
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property AudienceID As Guid
            Get
                Return AttrGuid(E, "Id")
            End Get
        End Property

        Public ReadOnly Property AudienceName As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property AudienceSite As String
            Get
                Return Attr(E, "Site")
            End Get
        End Property

        Public ReadOnly Property AudienceDescription As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        ' GroupOperation="AND", "OR", "MIX" or "NOGROUP".
        Public ReadOnly Property GroupOperation As AudienceGroupOperation
            Get
                Dim s As String = Attr(E, "GroupOperation", "NOGROUP")
                Return CType([Enum].Parse(GetType(AudienceGroupOperation), "AUDIENCE_" & s & "_OPERATION", True), AudienceGroupOperation)
            End Get
        End Property

        Public ReadOnly Property LastCompilation As DateTime
            Get
                Return AttrDate(E, "LastCompilation")
            End Get
        End Property

        Public ReadOnly Property LastRuleUpdate As DateTime
            Get
                Return AttrDate(E, "LastRuleUpdate")
            End Get
        End Property

        Public ReadOnly Property LastError As String
            Get
                Return Attr(E, "LastError")
            End Get
        End Property
    End Class

End Namespace
