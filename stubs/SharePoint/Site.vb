' Stand-in for the SharePoint site object model (SPSite, SPWeb and their collections, regional
' settings, usage data), serving the farm file of FarmStore.
Imports System.Globalization
Imports System.IO
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint

    Public Enum SPUsageReportType
        url = 0
        user = 1
    End Enum

    ''' <summary>
    ''' Only lastMonth is defined in this stub, whereas SharePoint's SPUsagePeriodType also has day.
    ''' </summary>
    Public Enum SPUsagePeriodType
        lastMonth = 1
    End Enum

    Public Class SPSite
        Inherits FarmClosable

        Friend ReadOnly E As XElement
        Friend ReadOnly VS As XElement
        ' Server-relative path of the URL the site was opened with.
        Private ReadOnly MRequestPath As String

        ' An absolute URL anywhere inside a site collection.
        Public Sub New(ByVal requestUrl As String)
            Dim u As Uri = Nothing
            If Not Uri.TryCreate(requestUrl, UriKind.Absolute, u) Then Throw New UriFormatException("Invalid URI: The format of the URI could not be determined.")
            VS = FindVirtualServer(u)
            MRequestPath = PathOf(requestUrl)
            If VS IsNot Nothing Then E = FindSite(VS, MRequestPath)
            If E Is Nothing Then Throw New FileNotFoundException("The site " & requestUrl & " could not be found in the Web application.")
        End Sub

        ' A site collection by its id.
        Public Sub New(ByVal id As Guid)
            For Each v As XElement In VirtualServerElements()
                For Each s As XElement In v.Elements("Site")
                    If AttrGuid(s, "Id") = id Then E = s : VS = v
                Next
            Next
            If E Is Nothing Then Throw New FileNotFoundException("The site with the id " & id.ToString("B") & " could not be found.")
        End Sub

        Friend Sub New(ByVal site As XElement)
            E = site
            VS = site.Parent
        End Sub

        Public ReadOnly Property ID As Guid
            Get
                Return AttrGuid(E, "Id")
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return JoinUrl(VS, SitePath(E))
            End Get
        End Property

        Public ReadOnly Property RootWeb As SPWeb
            Get
                Return New SPWeb(Me, E.Element("Web"))
            End Get
        End Property

        ' The web at the URL the site was opened with (the deepest web holding it).
        Public Function OpenWeb() As SPWeb
            If String.IsNullOrEmpty(MRequestPath) Then Return RootWeb
            Return New SPWeb(Me, FindWeb(E, MRequestPath))
        End Function

        ' A web by its server-relative or site-relative URL.
        Public Function OpenWeb(ByVal strUrl As String) As SPWeb
            Dim p As String = PathOf(strUrl)
            If Not strUrl.StartsWith("/") AndAlso Not strUrl.Contains("://") Then p = TrimSlashes(SitePath(E) & "/" & p)
            Dim w As XElement = FindWeb(E, p)
            If w Is Nothing OrElse WebPath(w).ToLowerInvariant() <> p.ToLowerInvariant() Then Throw New FileNotFoundException("There is no Web named """ & strUrl & """.")
            Return New SPWeb(Me, w)
        End Function

        Public Function OpenWeb(ByVal gWebId As Guid) As SPWeb
            For Each w As XElement In E.Descendants("Web")
                If AttrGuid(w, "ID") = gWebId Then Return New SPWeb(Me, w)
            Next
            Throw New FileNotFoundException("There is no Web with the id " & gWebId.ToString("B") & ".")
        End Function

        Public ReadOnly Property AllWebs As SPWebCollection
            Get
                Return New SPWebCollection(E.Descendants("Web").Select(Function(w) New SPWeb(Me, w)).ToList())
            End Get
        End Property

        Public ReadOnly Property Owner As SPUser
            Get
                Return SPUser.ById(E, AttrInt(E, "Owner"))
            End Get
        End Property

        Public ReadOnly Property SecondaryContact As SPUser
            Get
                Return SPUser.ById(E, AttrInt(E, "SecondaryContact"))
            End Get
        End Property

        Public ReadOnly Property Quota As SPQuota
            Get
                Return New SPQuota(E)
            End Get
        End Property

        Public ReadOnly Property Usage As UsageInfo
            Get
                Return New UsageInfo(Me)
            End Get
        End Property

        ''' <summary>
        ''' This stub keeps only Storage, whereas SharePoint's UsageInfo also carries hits, visits,
        ''' bandwidth and discussion storage.
        ''' </summary>
        Public Structure UsageInfo
            Public Storage As Long

            ' Storage is the size of every file of the site collection with its earlier versions.
            Friend Sub New(ByVal site As SPSite)
                For Each f As XElement In site.E.Descendants("File")
                    Storage += AttrLong(f, "Length")
                    For Each v As XElement In f.Elements("Version")
                        Storage += AttrLong(v, "Size")
                    Next
                Next
            End Sub
        End Structure

        ' A catalog list of the top-level web (web part, list template or site template gallery).
        Public Function GetCatalog(ByVal typeCatalog As SPListTemplateType) As SPList
            Dim root As SPWeb = RootWeb
            For Each l As SPList In root.Lists
                If l.BaseTemplate = typeCatalog Then Return l
            Next
            Throw New SPException("The catalog " & typeCatalog.ToString() & " does not exist.")
        End Function

        ''' <summary>
        ''' LCID is not read, so every web template of the farm file comes back whatever language is
        ''' asked for, whereas SharePoint returns the templates for the given language.
        ''' </summary>
        Public Function GetWebTemplates(ByVal LCID As UInteger) As SPWebTemplateCollection
            Dim all As New List(Of SPWebTemplate)
            For Each t As XElement In FarmStore.Root.Elements("WebTemplate")
                all.Add(New SPWebTemplate(t, False))
            Next
            Return New SPWebTemplateCollection(all)
        End Function

        ' Templates saved in the site template gallery of this site collection.
        Public Function GetCustomWebTemplates(ByVal LCID As UInteger) As SPWebTemplateCollection
            ' LCID is ignored here as well: the same gallery templates come back for any language,
            ' whereas SharePoint filters them by the language passed.
            Return New SPWebTemplateCollection(E.Elements("WebTemplate").Select(Function(t) New SPWebTemplate(t, True)).ToList())
        End Function

        ' Templates saved in the list template gallery of this site collection.
        Public Function GetCustomListTemplates(ByVal web As SPWeb) As SPListTemplateCollection
            ' The web argument is ignored: the same site collection templates come back for any
            ' web, whereas SharePoint gets the custom list templates for the web passed.
            Return New SPListTemplateCollection(E.Elements("ListTemplate").Select(Function(t) New SPListTemplate(t, True)).ToList())
        End Function
    End Class

    Public Class SPWebCollection
        Inherits FarmCollection(Of SPWeb)

        Friend Sub New(ByVal items As List(Of SPWeb))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPWeb
        Inherits FarmClosable

        Friend ReadOnly E As XElement
        Private ReadOnly MSite As SPSite

        Friend Sub New(ByVal site As SPSite, ByVal web As XElement)
            MSite = site
            E = web
        End Sub

        Friend ReadOnly Property VSElement As XElement
            Get
                Return MSite.VS
            End Get
        End Property

        Friend ReadOnly Property SiteElement As XElement
            Get
                Return MSite.E
            End Get
        End Property

        ' A user of the site collection by ID, as read through this web; Nothing when there is none.
        Friend Function UserById(ByVal id As Integer) As SPUser
            Return SPUser.ById(MSite.E, id, Me)
        End Function

        Public ReadOnly Property ID As Guid
            Get
                Return AttrGuid(E, "ID")
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return JoinUrl(MSite.VS, WebPath(E))
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl As String
            Get
                Return "/" & WebPath(E)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Attr(E, "Name")
            End Get
        End Property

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

        ' Template name and configuration come from "Template" written as NAME#configuration.
        Public ReadOnly Property WebTemplate As String
            Get
                Return Attr(E, "Template", "STS#0").Split("#"c)(0)
            End Get
        End Property

        Public ReadOnly Property Configuration As Short
            Get
                Dim p() As String = Attr(E, "Template", "STS#0").Split("#"c)
                If p.Length < 2 Then Return 0
                Return CShort(p(1))
            End Get
        End Property

        ' The numeric id of the web template, from the farm's template list.
        Public ReadOnly Property WebTemplateId As Integer
            Get
                For Each t As XElement In FarmStore.Root.Elements("WebTemplate")
                    If Attr(t, "Name").Split("#"c)(0).Equals(WebTemplate, StringComparison.OrdinalIgnoreCase) Then Return AttrInt(t, "ID")
                Next
                Return -1
            End Get
        End Property

        Public ReadOnly Property Theme As String
            Get
                Return Attr(E, "Theme")
            End Get
        End Property

        Public ReadOnly Property Language As UInteger
            Get
                Return CUInt(AttrInt(E, "Language", AttrInt(FarmStore.Root, "ServerLanguage", 1033)))
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return AttrDate(E, "Created")
            End Get
        End Property

        ' The latest change to any item or file of the web's lists, else the web's creation.
        Public ReadOnly Property LastItemModifiedDate As DateTime
            Get
                Dim d As DateTime = Created
                For Each l As SPList In Lists
                    If l.LastItemModifiedDate > d Then d = l.LastItemModifiedDate
                Next
                Return d
            End Get
        End Property

        Public ReadOnly Property IsRootWeb As Boolean
            Get
                Return E.Parent Is MSite.E
            End Get
        End Property

        Public ReadOnly Property Author As SPUser
            Get
                Return SPUser.ById(MSite.E, AttrInt(E, "Author", AttrInt(MSite.E, "Owner")))
            End Get
        End Property

        Public ReadOnly Property ParentWeb As SPWeb
            Get
                If IsRootWeb Then Return Nothing
                Return New SPWeb(MSite, E.Parent)
            End Get
        End Property

        Public ReadOnly Property Site As SPSite
            Get
                Return MSite
            End Get
        End Property

        Public ReadOnly Property Webs As SPWebCollection
            Get
                Return New SPWebCollection(E.Elements("Web").Select(Function(w) New SPWeb(MSite, w)).ToList())
            End Get
        End Property

        ''' <summary>
        ''' Every subweb is returned with no check of the current user's rights, unlike SharePoint,
        ''' which returns only the subwebs the current user may access.
        ''' </summary>
        Public Function GetSubwebsForCurrentUser() As SPWebCollection
            Return Webs
        End Function

        Public ReadOnly Property Lists As SPListCollection
            Get
                Return New SPListCollection(Me, E.Elements("List").Select(Function(l) SPList.Create(Me, l)).ToList())
            End Get
        End Property

        Public Function GetListsOfType(ByVal baseType As SPBaseType) As SPListCollection
            Return New SPListCollection(Me, E.Elements("List").Select(Function(l) SPList.Create(Me, l)).Where(Function(l) l.BaseType = baseType).ToList())
        End Function

        ' The farm's list definitions; the site's list template gallery is SPSite.GetCustomListTemplates.
        Public ReadOnly Property ListTemplates As SPListTemplateCollection
            Get
                Return New SPListTemplateCollection(FarmStore.Root.Elements("ListTemplate").Select(Function(t) New SPListTemplate(t, False)).ToList())
            End Get
        End Property

        ' The web that holds the role definitions: this one, or the parent it inherits from.
        Friend ReadOnly Property SecurityWeb As XElement
            Get
                Dim w As XElement = E
                Do While AttrBool(w, "InheritPermissions", False) AndAlso w.Parent IsNot Nothing AndAlso w.Parent.Name.LocalName = "Web"
                    w = w.Parent
                Loop
                Return w
            End Get
        End Property

        Public ReadOnly Property Roles As SPRoleCollection
            Get
                Return New SPRoleCollection(SecurityWeb.Elements("Role").Select(Function(r) New SPRole(Me, r)).ToList())
            End Get
        End Property

        ' Users given access to the web through a role.
        Public ReadOnly Property Users As SPUserCollection
            Get
                Dim ids As New List(Of Integer)
                For Each r As XElement In SecurityWeb.Elements("Role")
                    For Each m As XElement In r.Elements("Member")
                        Dim id As Integer = AttrInt(m, "User", -1)
                        If id >= 0 AndAlso Not ids.Contains(id) Then ids.Add(id)
                    Next
                Next
                Return New SPUserCollection(ids.Select(Function(i) UserById(i)).Where(Function(u) u IsNot Nothing).ToList())
            End Get
        End Property

        Public ReadOnly Property SiteGroups As SPGroupCollection
            Get
                Return New SPGroupCollection(MSite.E.Elements("Group").Select(Function(g) New SPGroup(Me, g)).ToList())
            End Get
        End Property

        Public ReadOnly Property Alerts As SPAlertCollection
            Get
                Return New SPAlertCollection(E.Elements("Alert").Select(Function(a) New SPAlert(Me, a)).ToList())
            End Get
        End Property

        Public ReadOnly Property Permissions As SPPermissionCollection
            Get
                Return New SPPermissionCollection(Me, SecurityWeb, Not SecurityWeb Is E)
            End Get
        End Property

        Public ReadOnly Property RegionalSettings As SPRegionalSettings
            Get
                Return New SPRegionalSettings(Me)
            End Get
        End Property

        Public ReadOnly Property DataRetrievalServicesSettings As SPDataRetrievalServicesSettings
            Get
                Dim d As XElement = MSite.VS.Element("DataRetrieval")
                If d Is Nothing Then Return Nothing
                Return New SPDataRetrievalServicesSettings(d)
            End Get
        End Property

        Public ReadOnly Property RootFolder As SPFolder
            Get
                Return New SPFolder(Me, "")
            End Get
        End Property

        Public ReadOnly Property Files As SPFileCollection
            Get
                Return RootFolder.Files
            End Get
        End Property

        ' A full URL, a server-relative URL or a web-relative URL.
        Public Function GetFolder(ByVal strUrl As String) As SPFolder
            Return New SPFolder(Me, WebRelative(strUrl))
        End Function

        Public Function GetFile(ByVal strUrl As String) As SPFile
            Dim rel As String = WebRelative(strUrl)
            Dim i As Integer = rel.LastIndexOf("/"c)
            Dim folder As New SPFolder(Me, If(i < 0, "", rel.Substring(0, i)))
            Return New SPFile(folder, rel.Substring(i + 1))
        End Function

        Friend Function WebRelative(ByVal strUrl As String) As String
            Dim p As String = PathOf(strUrl)
            Dim wp As String = WebPath(E)
            If strUrl.Contains("://") OrElse strUrl.StartsWith("/") Then
                If wp = "" Then Return p
                If p.Equals(wp, StringComparison.OrdinalIgnoreCase) Then Return ""
                If p.StartsWith(wp & "/", StringComparison.OrdinalIgnoreCase) Then Return p.Substring(wp.Length + 1)
                Return "../" & p
            End If
            Return p
        End Function

        ' Usage of the web from the usage log files: per page (url) or per user, in the columns
        ' page, folder (url only), total hits, hits in the most recent month, most recent day, hits
        ' on that day. The callers ask for lastMonth only, whose table counts every logged hit.
        Public Function GetUsageData(ByVal type As SPUsageReportType, ByVal period As SPUsagePeriodType) As DataTable
            Dim dt As New DataTable("UsageData")
            Dim keyOf As Func(Of UsageHit, String())
            Select Case type
                Case SPUsageReportType.url
                    dt.Columns.Add("Page", GetType(String))
                    dt.Columns.Add("Folder", GetType(String))
                    keyOf = Function(h)
                                Dim d As String = h.Document.Replace("\", "/")
                                Dim i As Integer = d.LastIndexOf("/"c)
                                Return New String() {d.Substring(i + 1), If(i < 0, "", d.Substring(0, i))}
                            End Function
                Case Else
                    dt.Columns.Add("User", GetType(String))
                    keyOf = Function(h) New String() {h.User}
            End Select
            Dim nKey As Integer = dt.Columns.Count
            dt.Columns.Add("Total Hits", GetType(Integer))
            dt.Columns.Add("Most Recent Month", GetType(Integer))
            dt.Columns.Add("Most Recent Day", GetType(DateTime))
            dt.Columns.Add("Most Recent Day Hits", GetType(Integer))

            Dim myUrl As String = Url.TrimEnd("/"c)
            Dim today As DateTime = DateTime.Today
            Dim rows As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
            For Each h As UsageHit In UsageLog.Hits(MSite.VS)
                If Not String.Equals(h.WebUrl.TrimEnd("/"c), myUrl, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim k() As String = keyOf(h)
                Dim key As String = String.Join(vbTab, k)
                Dim r As DataRow = Nothing
                If Not rows.TryGetValue(key, r) Then
                    r = dt.NewRow()
                    For i As Integer = 0 To nKey - 1
                        r(i) = k(i)
                    Next
                    r(nKey) = 0 : r(nKey + 1) = 0 : r(nKey + 2) = h.Time.Date : r(nKey + 3) = 0
                    rows.Add(key, r)
                    dt.Rows.Add(r)
                End If
                r(nKey) = CInt(r(nKey)) + 1
                If h.Time >= today.AddMonths(-1) Then r(nKey + 1) = CInt(r(nKey + 1)) + 1
                If h.Time.Date > CDate(r(nKey + 2)) Then
                    r(nKey + 2) = h.Time.Date : r(nKey + 3) = 1
                ElseIf h.Time.Date = CDate(r(nKey + 2)) Then
                    r(nKey + 3) = CInt(r(nKey + 3)) + 1
                End If
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        Public Overrides Function ToString() As String
            Return Title
        End Function
    End Class

    ' One line of a usage log file.
    Friend Class UsageHit
        Public Time As DateTime
        Public WebUrl As String
        Public Document As String
        Public User As String
    End Class

    ' Reads the usage log files of a virtual server: LogFilesDirectory\<virtual server id>\
    ' yyyy-MM-dd\*.log, one tab-separated hit a line (see SampleFarm\usage-format.txt).
    Friend Module UsageLog
        Public Function Hits(ByVal vs As XElement) As List(Of UsageHit)
            Dim result As New List(Of UsageHit)
            Dim root As String = Path.Combine(New SPUsageSettings().LogFilesDirectory, AttrGuid(vs, "Id").ToString())
            If Not Directory.Exists(root) Then Return result
            For Each dayDir As String In Directory.GetDirectories(root)
                For Each f As String In Directory.GetFiles(dayDir, "*.log")
                    For Each line As String In File.ReadAllLines(f)
                        If line = "" OrElse line.StartsWith("#") Then Continue For
                        Dim p() As String = line.Split(ControlChars.Tab)
                        If p.Length < 8 Then Continue For
                        Dim h As New UsageHit()
                        If Not DateTime.TryParseExact(p(0), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, h.Time) Then Continue For
                        h.WebUrl = p(2) : h.Document = p(3) : h.User = p(4)
                        result.Add(h)
                    Next
                Next
            Next
            Return result
        End Function
    End Module

    Public Class SPRegionalSettings
        Private ReadOnly MWeb As SPWeb

        Friend Sub New(ByVal web As SPWeb)
            MWeb = web
        End Sub

        Public ReadOnly Property TimeZone As SPTimeZone
            Get
                Dim id As Integer = AttrInt(MWeb.E, "TimeZone", AttrInt(MWeb.SiteElement.Element("Web"), "TimeZone", 2))
                For Each t As XElement In FarmStore.Root.Elements("TimeZone")
                    If AttrInt(t, "ID") = id Then Return New SPTimeZone(t)
                Next
                Return New SPTimeZone(New XElement("TimeZone", New XAttribute("ID", id), New XAttribute("Bias", 0)))
            End Get
        End Property
    End Class

    Public Class SPTimeZone
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Description As String
            Get
                Return Attr(E, "Description")
            End Get
        End Property

        ' Bias in minutes as in the farm file: local time = UTC - bias.
        Public Function UTCToLocalTime(ByVal [date] As DateTime) As DateTime
            ' Only the fixed bias is applied and no daylight saving shift is made, while
            ' SharePoint's time zones also follow their daylight saving rules.
            Return [date].AddMinutes(-AttrInt(E, "Bias"))
        End Function

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class SPTimeZoneCollection
        Inherits FarmCollection(Of SPTimeZone)

        Friend Sub New(ByVal items As List(Of SPTimeZone))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPLanguage
        Private ReadOnly MLcid As Integer

        Private Sub New(ByVal lcid As Integer)
            MLcid = lcid
        End Sub

        Friend Shared Function FromLcid(ByVal lcid As Integer) As SPLanguage
            Return New SPLanguage(lcid)
        End Function

        Public ReadOnly Property DisplayName As String
            Get
                Try
                    Return New CultureInfo(MLcid).DisplayName
                Catch ex As ArgumentException
                    Return MLcid.ToString()
                End Try
            End Get
        End Property
    End Class

    Public Class SPDataRetrievalServicesSettings
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property ServicesEnabled As Boolean
            Get
                Return AttrBool(E, "ServicesEnabled", True)
            End Get
        End Property

        Public ReadOnly Property UpdateAllowed As Boolean
            Get
                Return AttrBool(E, "UpdateAllowed")
            End Get
        End Property

        Public ReadOnly Property MaxResponseSize As Integer
            Get
                Return AttrInt(E, "MaxResponseSize", 10000)
            End Get
        End Property

        Public ReadOnly Property RequestTimeout As Integer
            Get
                Return AttrInt(E, "RequestTimeout", 30)
            End Get
        End Property

        Public ReadOnly Property EnabledOleDbProviders As String()
            Get
                Return E.Elements("OleDbProvider").Select(Function(p) p.Value).ToArray()
            End Get
        End Property
    End Class

    Public Class SPException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
            HResult = &H81020014
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
            HResult = &H81020014
        End Sub

        Public ReadOnly Property ErrorCode As Integer
            Get
                Return HResult
            End Get
        End Property
    End Class

End Namespace

Namespace Microsoft.SharePoint.Utilities

    ' Keys are kept in lower case, as in a StringDictionary.
    Public Class SPPropertyBag
        Inherits System.Collections.Specialized.StringDictionary
    End Class

    ''' <summary>
    ''' This stub has no members besides its private constructor, whereas SharePoint's SPUtility
    ''' offers many shared helper methods.
    ''' </summary>
    Public NotInheritable Class SPUtility
        Private Sub New()
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.WebControls
    Friend Module WebControlsNamespace
    End Module
End Namespace
