' Stand-in for Microsoft.SharePoint.Administration (SharePoint farm administration object model),
' serving the farm file of FarmStore.
Imports System.IO
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml
Imports Microsoft.SharePoint.Utilities

Namespace Microsoft.SharePoint.Administration

    ' Started is the same state as Ready (callers test either name).
    Public Enum SPVirtualServerState
        NeedExtend = 0
        Started = 1
        Ready = 1
        [Error] = 2
        RestartRequired = 3
        NotAdministrable = 4
    End Enum

    Public Class SPGlobalAdmin
        Inherits FarmClosable

        Public Sub New()
            ' Loading here makes a missing or broken farm file fail at construction, as a missing
            ' configuration database does.
            Dim r As XElement = FarmStore.Root
        End Sub

        Public ReadOnly Property VirtualServers As SPVirtualServerCollection
            Get
                Return New SPVirtualServerCollection(VirtualServerElements().Select(Function(e) New SPVirtualServer(e)).ToList())
            End Get
        End Property

        Public Function OpenVirtualServer(ByVal url As Uri) As SPVirtualServer
            Dim e As XElement = FindVirtualServer(url)
            If e Is Nothing Then Throw New SPException("The virtual server that is referenced here is not in the config database.")
            Return New SPVirtualServer(e)
        End Function

        Public ReadOnly Property ServerLanguage As SPLanguage
            Get
                Return SPLanguage.FromLcid(AttrInt(FarmStore.Root, "ServerLanguage", 1033))
            End Get
        End Property

        Public ReadOnly Property Version As Version
            Get
                ' Without a Version attribute on the farm element, this stub reports a fixed
                ' version number. The real class reports the version of the installed farm.
                Return New Version(Attr(FarmStore.Root, "Version", "6.0.2.6411"))
            End Get
        End Property

        Public ReadOnly Property AdminPortIISInstanceId As Integer
            Get
                Return AttrInt(FarmStore.Root, "AdminPortIISInstanceId")
            End Get
        End Property

        Public ReadOnly Property UsageSettings As SPUsageSettings
            Get
                Return New SPUsageSettings()
            End Get
        End Property

        Public ReadOnly Property TimeZones As SPTimeZoneCollection
            Get
                Return New SPTimeZoneCollection(FarmStore.Root.Elements("TimeZone").Select(Function(e) New SPTimeZone(e)).ToList())
            End Get
        End Property
    End Class

    Public Class SPUsageSettings
        ' Relative folders in the farm file are taken from the farm file's folder.
        Public ReadOnly Property LogFilesDirectory As String
            Get
                Return FarmPath(Attr(FarmStore.Root, "UsageLogFilesDirectory", "UsageLogs"))
            End Get
        End Property

        Friend Shared Function FarmPath(ByVal p As String) As String
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(FarmStore.FilePath), p))
        End Function
    End Class

    Public Class SPVirtualServerCollection
        Inherits FarmCollection(Of SPVirtualServer)

        Friend Sub New(ByVal items As List(Of SPVirtualServer))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPVirtualServer
        Friend ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Url As Uri
            Get
                Return New Uri(Attr(E, "Url"))
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        Public ReadOnly Property State As SPVirtualServerState
            Get
                Return AttrEnum(Of SPVirtualServerState)(E, "State", "Ready")
            End Get
        End Property

        Public ReadOnly Property VirtualServerId As Guid
            Get
                Return AttrGuid(E, "Id")
            End Get
        End Property

        Public ReadOnly Property IISInstanceId As Integer
            Get
                Return AttrInt(E, "IISInstanceId")
            End Get
        End Property

        Public ReadOnly Property HostName As String
            Get
                Return Url.Host
            End Get
        End Property

        Public ReadOnly Property Port As Integer
            Get
                Return Url.Port
            End Get
        End Property

        Public ReadOnly Property Version As Version
            Get
                Return New Version(Attr(E, "Version", Attr(FarmStore.Root, "Version", "6.0.2.6411")))
            End Get
        End Property

        Public ReadOnly Property MailFromAddress As String
            Get
                Return Attr(E, "MailFromAddress")
            End Get
        End Property

        Public ReadOnly Property MailReplyToAddress As String
            Get
                Return Attr(E, "MailReplyToAddress")
            End Get
        End Property

        Public ReadOnly Property OutboundSmtpServer As String
            Get
                Return Attr(E, "OutboundSmtpServer")
            End Get
        End Property

        ' A virtual server that is not extended has no site collections.
        Public ReadOnly Property Sites As SPSiteCollection
            Get
                Return New SPSiteCollection(Me)
            End Get
        End Property

        Public ReadOnly Property ContentDatabases As SPContentDatabaseCollection
            Get
                Return New SPContentDatabaseCollection(E.Elements("ContentDatabase").Select(Function(x) New SPContentDatabase(x)).ToList())
            End Get
        End Property

        Public ReadOnly Property Config As SPVirtualServerConfig
            Get
                Return New SPVirtualServerConfig(E)
            End Get
        End Property
    End Class

    Public Class SPVirtualServerConfig
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Properties As SPPropertyBag
            Get
                Dim bag As New SPPropertyBag()
                For Each p As XElement In E.Elements("Property")
                    bag(Attr(p, "Key")) = Attr(p, "Value")
                Next
                Return bag
            End Get
        End Property

        ' The configuration as XML: regional settings, then the site map settings with the included
        ' and the excluded managed paths, then the properties.
        Public Function ToXmlString() As String
            Dim doc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing),
                New XElement("VirtualServerConfig",
                    New XElement("RegionalSettings", New XAttribute("Language", Attr(FarmStore.Root, "ServerLanguage", "1033"))),
                    New XElement("SiteMapSettings",
                        New XElement("IncludedPaths", E.Elements("IncludedPath").Select(Function(p) New XElement("Path", New XAttribute("Type", Attr(p, "Type", "Explicit")), p.Value))),
                        New XElement("ExcludedPaths", E.Elements("ExcludedPath").Select(Function(p) New XElement("Path", p.Value)))),
                    New XElement("Properties", E.Elements("Property").Select(Function(p) New XElement("Property", New XAttribute("Key", Attr(p, "Key")), Attr(p, "Value"))))))
            Return doc.Declaration.ToString() & doc.Root.ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    Public Class SPSiteCollection
        Inherits FarmCollection(Of SPSite)

        Friend Sub New(ByVal vs As SPVirtualServer)
            MyBase.New(Function() vs.E.Elements("Site").Select(Function(s) New SPSite(s)).ToList())
        End Sub
    End Class

    Public Class SPContentDatabaseCollection
        Inherits FarmCollection(Of SPContentDatabase)

        Friend Sub New(ByVal items As List(Of SPContentDatabase))
            MyBase.New(items)
        End Sub
    End Class

    Public Enum SPObjectStatus
        Online = 0
        Disabled = 1
        Offline = 2
    End Enum

    Public Class SPContentDatabase
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

        Public ReadOnly Property Server As String
            Get
                Return Attr(E, "Server")
            End Get
        End Property

        Public ReadOnly Property Status As SPObjectStatus
            Get
                Return AttrEnum(Of SPObjectStatus)(E, "Status", "Online")
            End Get
        End Property

        ' Counted from the site collections that name this database.
        Public ReadOnly Property CurrentSiteCount As Integer
            Get
                Return E.Parent.Elements("Site").Where(Function(s) String.Equals(Attr(s, "ContentDatabase"), Name, StringComparison.OrdinalIgnoreCase)).Count()
            End Get
        End Property

        Public ReadOnly Property WarningSiteCount As Integer
            Get
                Return AttrInt(E, "WarningSiteCount", 9000)
            End Get
        End Property

        Public ReadOnly Property MaximumSiteCount As Integer
            Get
                Return AttrInt(E, "MaximumSiteCount", 15000)
            End Get
        End Property
    End Class

    Public Class SPQuota
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property StorageMaximumLevel As Long
            Get
                Return AttrLong(E, "StorageMaximumLevel")
            End Get
        End Property

        Public ReadOnly Property StorageWarningLevel As Long
            Get
                Return AttrLong(E, "StorageWarningLevel")
            End Get
        End Property
    End Class

End Namespace
