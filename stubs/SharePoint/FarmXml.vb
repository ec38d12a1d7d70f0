' Stand-in for the SharePoint object model's plumbing: helpers that read values from the farm
' file (see FarmStore) and turn URLs into farm elements.
Imports System.Globalization
Imports System.IO

Namespace Microsoft.SharePoint.Stub

    Public Module FarmXml

        Public Function Attr(ByVal e As XElement, ByVal name As String, Optional ByVal def As String = "") As String
            If e Is Nothing Then Return def
            Dim a As XAttribute = e.Attribute(name)
            If a Is Nothing Then Return def
            Return a.Value
        End Function

        ' The first child element of that name whose attribute has the value, ignoring case.
        Public Function ElementWith(ByVal parent As XElement, ByVal name As String, ByVal attrName As String, ByVal value As String) As XElement
            Return parent.Elements(name).FirstOrDefault(Function(x) String.Equals(Attr(x, attrName), value, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function AttrInt(ByVal e As XElement, ByVal name As String, Optional ByVal def As Integer = 0) As Integer
            Dim s As String = Attr(e, name)
            Dim v As Integer
            If Integer.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, v) Then Return v
            Return def
        End Function

        Public Function AttrLong(ByVal e As XElement, ByVal name As String, Optional ByVal def As Long = 0) As Long
            Dim s As String = Attr(e, name)
            Dim v As Long
            If Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, v) Then Return v
            Return def
        End Function

        Public Function AttrBool(ByVal e As XElement, ByVal name As String, Optional ByVal def As Boolean = False) As Boolean
            Dim s As String = Attr(e, name)
            If s = "" Then Return def
            Return s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse s = "1"
        End Function

        ' Dates in the farm file are UTC, written as yyyy-MM-ddTHH:mm:ss.
        Public Function AttrDate(ByVal e As XElement, ByVal name As String) As DateTime
            Dim s As String = Attr(e, name)
            Dim v As DateTime
            If DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, v) Then Return v
            Return DateTime.MinValue
        End Function

        ' A value of the enumeration T written by its name (case ignored).
        Public Function AttrEnum(Of T)(ByVal e As XElement, ByVal name As String, Optional ByVal def As String = "") As T
            Return DirectCast([Enum].Parse(GetType(T), Attr(e, name, def), True), T)
        End Function

        Public Function AttrGuid(ByVal e As XElement, ByVal name As String) As Guid
            Dim s As String = Attr(e, name)
            If s = "" Then Return Guid.Empty
            Return New Guid(s)
        End Function

        Public Function DateText(ByVal d As DateTime) As String
            Return d.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ' "http://host:port/a/b" -> scheme://host:port, lower case, default port dropped.
        Public Function Authority(ByVal u As Uri) As String
            Return u.GetLeftPart(UriPartial.Authority).ToLowerInvariant()
        End Function

        Public Function TrimSlashes(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("\", "/").Trim("/"c)
        End Function

        Public Function VirtualServerElements() As IEnumerable(Of XElement)
            Return FarmStore.Root.Elements("VirtualServer")
        End Function

        ' The virtual server whose Url has the same scheme, host and port as u.
        Public Function FindVirtualServer(ByVal u As Uri) As XElement
            Dim a As String = Authority(u)
            For Each vs As XElement In VirtualServerElements()
                If Authority(New Uri(Attr(vs, "Url"))) = a Then Return vs
            Next
            Return Nothing
        End Function

        ' Server-relative path of a site or web element ("" for the root).
        Public Function SitePath(ByVal site As XElement) As String
            Return TrimSlashes(Attr(site, "Path"))
        End Function

        Public Function WebPath(ByVal web As XElement) As String
            Dim parts As New List(Of String)
            Dim e As XElement = web
            Do While e IsNot Nothing AndAlso e.Name.LocalName = "Web"
                If e.Parent IsNot Nothing AndAlso e.Parent.Name.LocalName = "Web" Then parts.Insert(0, Attr(e, "Name"))
                e = e.Parent
            Loop
            Dim sp As String = SitePath(e)
            If sp <> "" Then parts.Insert(0, sp)
            Return String.Join("/", parts.ToArray())
        End Function

        Public Function JoinUrl(ByVal vs As XElement, ByVal path As String) As String
            Dim b As String = Attr(vs, "Url").TrimEnd("/"c)
            If path = "" Then Return b
            Return b & "/" & path
        End Function

        ' Server-relative path of an absolute URL, a server-relative or a plain path.
        Public Function PathOf(ByVal url As String) As String
            If url Is Nothing Then Return ""
            Dim u As Uri = Nothing
            If Uri.TryCreate(url, UriKind.Absolute, u) AndAlso (u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps) Then
                Return TrimSlashes(Uri.UnescapeDataString(u.AbsolutePath))
            End If
            Return TrimSlashes(url)
        End Function

        ' The site collection of a virtual server that holds the server-relative path (longest match).
        Public Function FindSite(ByVal vs As XElement, ByVal path As String) As XElement
            Dim best As XElement = Nothing
            Dim bestLen As Integer = -1
            Dim p As String = path.ToLowerInvariant()
            For Each s As XElement In vs.Elements("Site")
                Dim sp As String = SitePath(s).ToLowerInvariant()
                If sp = "" OrElse p = sp OrElse p.StartsWith(sp & "/") Then
                    If sp.Length > bestLen Then best = s : bestLen = sp.Length
                End If
            Next
            Return best
        End Function

        ' The deepest web of a site collection that holds the server-relative path.
        Public Function FindWeb(ByVal site As XElement, ByVal path As String) As XElement
            Dim web As XElement = site.Element("Web")
            If web Is Nothing Then Return Nothing
            Dim rest As String = TrimSlashes(path.Substring(Math.Min(path.Length, SitePath(site).Length)))
            Do While rest <> ""
                Dim seg As String = rest.Split("/"c)(0)
                Dim nextWeb As XElement = ElementWith(web, "Web", "Name", seg)
                If nextWeb Is Nothing Then Exit Do
                web = nextWeb
                rest = TrimSlashes(rest.Substring(seg.Length))
            Loop
            Return web
        End Function

        Public Function SiteOf(ByVal e As XElement) As XElement
            Do While e IsNot Nothing AndAlso e.Name.LocalName <> "Site"
                e = e.Parent
            Loop
            Return e
        End Function

        Public Function NextId(ByVal scope As XElement, ByVal elementName As String) As Integer
            Dim m As Integer = 0
            For Each e As XElement In scope.Descendants(elementName)
                m = Math.Max(m, AttrInt(e, "ID"))
            Next
            Return m + 1
        End Function

    End Module

End Namespace
