' Stand-in for the SharePoint file object model (folders, files, versions, web part pages).
' Files written through it are stored in FarmStore.ContentFolder and recorded in the farm file.
Imports System.Globalization
Imports System.IO
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint

    Public Class SPFolder
        Private ReadOnly MWeb As SPWeb
        Private ReadOnly MUrl As String
        Private MList As XElement
        Private MContainer As XElement
        Private MVirtual As Boolean

        ' url is web-relative.
        Friend Sub New(ByVal web As SPWeb, ByVal url As String)
            MWeb = web
            MUrl = TrimSlashes(url)
            Resolve()
        End Sub

        Private Sub Resolve()
            If MUrl = "" Then MContainer = MWeb.E : Exit Sub
            For Each l As XElement In MWeb.E.Elements("List")
                Dim lf As String = New SPList(MWeb, l).FolderUrl
                If MUrl.Equals(lf, StringComparison.OrdinalIgnoreCase) Then MList = l : MContainer = l : Exit Sub
                If MUrl.StartsWith(lf & "/", StringComparison.OrdinalIgnoreCase) Then
                    MList = l
                    Dim c As XElement = l
                    For Each seg As String In MUrl.Substring(lf.Length + 1).Split("/"c)
                        If c Is Nothing Then Exit For
                        If seg.Equals("Forms", StringComparison.OrdinalIgnoreCase) AndAlso c Is l AndAlso New SPList(MWeb, l).BaseType = SPBaseType.DocumentLibrary Then
                            ' A library's Forms folder exists here only as a virtual folder with
                            ' no container, so its Files collection is always empty. In
                            ' SharePoint, the Forms folder holds the library's view and form
                            ' pages.
                            MVirtual = True
                            c = Nothing
                            Exit For
                        End If
                        c = ElementWith(c, "Folder", "Name", seg)
                    Next
                    If MVirtual AndAlso Not MUrl.Equals(lf & "/Forms", StringComparison.OrdinalIgnoreCase) Then MVirtual = False
                    MContainer = c
                    Exit Sub
                End If
            Next
            ' A path part of a list's folder ("Lists") exists without holding files.
            For Each l As XElement In MWeb.E.Elements("List")
                If New SPList(MWeb, l).FolderUrl.StartsWith(MUrl & "/", StringComparison.OrdinalIgnoreCase) Then MVirtual = True : Exit Sub
            Next
        End Sub

        Friend ReadOnly Property Web As SPWeb
            Get
                Return MWeb
            End Get
        End Property

        Friend ReadOnly Property Container As XElement
            Get
                Return MContainer
            End Get
        End Property

        Friend ReadOnly Property ListElement As XElement
            Get
                Return MList
            End Get
        End Property

        Public ReadOnly Property Exists As Boolean
            Get
                Return MContainer IsNot Nothing OrElse MVirtual
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return MUrl.Substring(MUrl.LastIndexOf("/"c) + 1)
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return MUrl
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl As String
            Get
                Return MWeb.ServerRelativeUrl.TrimEnd("/"c) & "/" & MUrl
            End Get
        End Property

        Public ReadOnly Property ParentFolder As SPFolder
            Get
                If MUrl = "" Then Return Nothing
                Dim i As Integer = MUrl.LastIndexOf("/"c)
                Return New SPFolder(MWeb, If(i < 0, "", MUrl.Substring(0, i)))
            End Get
        End Property

        Public ReadOnly Property SubFolders As SPFolderCollection
            Get
                Dim names As New List(Of String)
                If MContainer IsNot Nothing AndAlso MContainer.Name.LocalName <> "Web" Then
                    If MContainer Is MList AndAlso New SPList(MWeb, MList).BaseType = SPBaseType.DocumentLibrary Then names.Add("Forms")
                    names.AddRange(MContainer.Elements("Folder").Select(Function(f) Attr(f, "Name")))
                ElseIf Exists AndAlso MList Is Nothing Then
                    For Each l As XElement In MWeb.E.Elements("List")
                        Dim lf As String = New SPList(MWeb, l).FolderUrl
                        Dim prefix As String = If(MUrl = "", "", MUrl & "/")
                        If lf.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
                            Dim seg As String = lf.Substring(prefix.Length).Split("/"c)(0)
                            If Not names.Contains(seg, StringComparer.OrdinalIgnoreCase) Then names.Add(seg)
                        End If
                    Next
                End If
                Dim pre As String = If(MUrl = "", "", MUrl & "/")
                Return New SPFolderCollection(names.Select(Function(n) New SPFolder(MWeb, pre & n)).ToList())
            End Get
        End Property

        Public ReadOnly Property Files As SPFileCollection
            Get
                Return New SPFileCollection(Me)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return MUrl
        End Function
    End Class

    Public Class SPFolderCollection
        Inherits FarmCollection(Of SPFolder)

        Friend Sub New(ByVal items As List(Of SPFolder))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPFileCollection
        Inherits FarmCollection(Of SPFile)

        Private ReadOnly MFolder As SPFolder

        Friend Sub New(ByVal folder As SPFolder)
            MyBase.New(Function()
                           If folder.Container Is Nothing Then Return New List(Of SPFile)
                           Return folder.Container.Elements("File").Select(Function(f) New SPFile(folder, Attr(f, "Name"))).ToList()
                       End Function)
            MFolder = folder
        End Sub

        ' A plain name is taken in this folder, anything with a slash from the web.
        Private Function Locate(ByVal urlOfFile As String) As SPFile
            If urlOfFile.Contains("/") OrElse urlOfFile.Contains("\") Then Return MFolder.Web.GetFile(urlOfFile.Replace("\", "/"))
            Return New SPFile(MFolder, urlOfFile)
        End Function

        Public Function Add(ByVal urlOfFile As String, ByVal file() As Byte) As SPFile
            Return Add(urlOfFile, file, False)
        End Function

        Public Function Add(ByVal urlOfFile As String, ByVal file() As Byte, ByVal overwrite As Boolean) As SPFile
            Dim f As SPFile = Locate(urlOfFile)
            f.Write(file, overwrite)
            Return f
        End Function

        Public Function Add(ByVal urlOfFile As String, ByVal file As Stream, ByVal overwrite As Boolean) As SPFile
            Using ms As New MemoryStream()
                file.CopyTo(ms)
                Return Add(urlOfFile, ms.ToArray(), overwrite)
            End Using
        End Function

        Public Sub Delete(ByVal urlOfFile As String)
            Dim f As SPFile = Locate(urlOfFile)
            If Not f.Exists Then Throw New SPException("The file " & urlOfFile & " does not exist.")
            f.Delete()
        End Sub
    End Class

    Public Class SPFile
        Public Enum SPCheckOutStatus
            None = 0
            LongTerm = 1
            ShortTerm = 2
        End Enum

        Private ReadOnly MFolder As SPFolder
        Private ReadOnly MName As String

        Friend Sub New(ByVal folder As SPFolder, ByVal name As String)
            MFolder = folder
            MName = name
        End Sub

        ' The file of a <File> element of a web.
        Friend Shared Function FromElement(ByVal web As SPWeb, ByVal e As XElement) As SPFile
            Dim parts As New List(Of String)
            Dim c As XElement = e.Parent
            Do While c IsNot Nothing AndAlso c.Name.LocalName = "Folder"
                parts.Insert(0, Attr(c, "Name"))
                c = c.Parent
            Loop
            If c IsNot Nothing AndAlso c.Name.LocalName = "List" Then parts.Insert(0, New SPList(web, c).FolderUrl)
            Return New SPFile(New SPFolder(web, String.Join("/", parts.ToArray())), Attr(e, "Name"))
        End Function

        Friend ReadOnly Property E As XElement
            Get
                If MFolder.Container Is Nothing Then Return Nothing
                Return ElementWith(MFolder.Container, "File", "Name", MName)
            End Get
        End Property

        Private Function Need() As XElement
            Dim x As XElement = E
            If x Is Nothing Then Throw New FileNotFoundException("The file " & Url & " does not exist.")
            Return x
        End Function

        Public ReadOnly Property Exists As Boolean
            Get
                Return E IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Dim x As XElement = E
                If x Is Nothing Then Return MName
                Return Attr(x, "Name")
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return Attr(Need(), "Title", "")
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                If MFolder.Url = "" Then Return Name
                Return MFolder.Url & "/" & Name
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl As String
            Get
                Return MFolder.Web.ServerRelativeUrl.TrimEnd("/"c) & "/" & Url
            End Get
        End Property

        Public ReadOnly Property ParentFolder As SPFolder
            Get
                Return MFolder
            End Get
        End Property

        Public ReadOnly Property Length As Long
            Get
                Return AttrLong(Need(), "Length")
            End Get
        End Property

        ' The file's own size (with its Web Parts, which have no size in the farm file), not its versions.
        Public ReadOnly Property TotalLength As Long
            Get
                Return AttrLong(Need(), "Length")
            End Get
        End Property

        Public ReadOnly Property TimeCreated As DateTime
            Get
                Return AttrDate(Need(), "Created")
            End Get
        End Property

        Public ReadOnly Property TimeLastModified As DateTime
            Get
                Dim x As XElement = Need()
                If x.Attribute("Modified") Is Nothing Then Return AttrDate(x, "Created")
                Return AttrDate(x, "Modified")
            End Get
        End Property

        Public ReadOnly Property Author As SPUser
            Get
                Return MFolder.Web.UserById(AttrInt(Need(), "Author"))
            End Get
        End Property

        Public ReadOnly Property ModifiedBy As SPUser
            Get
                Dim x As XElement = Need()
                Return MFolder.Web.UserById(AttrInt(x, "Editor", AttrInt(x, "Author")))
            End Get
        End Property

        Public ReadOnly Property CheckOutStatus As SPCheckOutStatus
            Get
                Return AttrEnum(Of SPCheckOutStatus)(Need(), "CheckOutStatus", "None")
            End Get
        End Property

        ' The current version number: one more than the earlier versions kept.
        Friend ReadOnly Property VersionNumber As Integer
            Get
                Dim x As XElement = Need()
                Return AttrInt(x, "Version", x.Elements("Version").Count() + 1)
            End Get
        End Property

        Public ReadOnly Property Properties As Hashtable
            Get
                Dim x As XElement = Need()
                Dim h As New Hashtable(StringComparer.OrdinalIgnoreCase)
                For Each p As XElement In x.Elements("Property")
                    h(Attr(p, "Key")) = Attr(p, "Value")
                Next
                h("vti_sourcecontrolversion") = "V" & VersionNumber.ToString(CultureInfo.InvariantCulture)
                h("vti_filesize") = Length
                h("vti_title") = Title
                Return h
            End Get
        End Property

        Public ReadOnly Property Versions As SPFileVersionCollection
            Get
                Dim x As XElement = Need()
                Return New SPFileVersionCollection(x.Elements("Version").Select(Function(v) New SPFileVersion(Me, v)).ToList())
            End Get
        End Property

        Public Function GetWebPartCollection(ByVal storage As WebPartPages.Storage) As SPWebPartCollection
            Dim x As XElement = Need()
            Return New SPWebPartCollection(x.Elements("WebPart").Where(Function(w) String.Equals(Attr(w, "Storage", "Shared"), storage.ToString(), StringComparison.OrdinalIgnoreCase)).Select(Function(w) New WebPartPages.WebPart(w)).ToList())
        End Function

        Friend ReadOnly Property ContentPath As String
            Get
                Dim vs As New Uri(Attr(MFolder.Web.VSElement, "Url"))
                Dim rel As String = (vs.Host & "_" & vs.Port.ToString(CultureInfo.InvariantCulture) & "/" & ServerRelativeUrl.TrimStart("/"c)).Replace("/"c, Path.DirectorySeparatorChar)
                Return Path.Combine(FarmStore.ContentFolder(), rel)
            End Get
        End Property

        ' Stores the bytes beside the farm file; overwriting keeps the former file as a version when
        ' the list keeps versions.
        Friend Sub Write(ByVal data() As Byte, ByVal overwrite As Boolean)
            If MFolder.Container Is Nothing Then Throw New SPException("The folder " & MFolder.Url & " does not exist.")
            Dim site As XElement = MFolder.Web.SiteElement
            Dim user As Integer = CurrentUserId(site)
            Dim now As String = DateText(DateTime.UtcNow)
            Dim x As XElement = E
            If x IsNot Nothing Then
                If Not overwrite Then Throw New SPException("A file with the name " & Url & " already exists.")
                If AttrBool(MFolder.ListElement, "EnableVersioning") Then
                    Dim n As Integer = VersionNumber
                    x.Add(New XElement("Version", New XAttribute("ID", n), New XAttribute("Size", AttrLong(x, "Length")),
                        New XAttribute("Created", Attr(x, "Modified", Attr(x, "Created"))), New XAttribute("CreatedBy", AttrInt(x, "Editor", AttrInt(x, "Author")))))
                    x.SetAttributeValue("Version", n + 1)
                End If
            Else
                x = New XElement("File")
                If MFolder.ListElement IsNot Nothing Then x.SetAttributeValue("ID", NextId(MFolder.ListElement, "File"))
                x.SetAttributeValue("Name", MName)
                x.SetAttributeValue("Created", now)
                x.SetAttributeValue("Author", user)
                MFolder.Container.Add(x)
            End If
            x.SetAttributeValue("Length", data.LongLength)
            x.SetAttributeValue("Modified", now)
            x.SetAttributeValue("Editor", user)
            Directory.CreateDirectory(Path.GetDirectoryName(ContentPath))
            File.WriteAllBytes(ContentPath, data)
            FarmStore.Save()
        End Sub

        Public Sub Delete()
            Dim x As XElement = Need()
            If File.Exists(ContentPath) Then File.Delete(ContentPath)
            x.Remove()
            If MFolder.ListElement IsNot Nothing Then MFolder.ListElement.SetAttributeValue("LastItemDeleted", DateText(DateTime.UtcNow))
            FarmStore.Save()
        End Sub

        ' The user running the program, added to the site collection on first write.
        Private Shared Function CurrentUserId(ByVal site As XElement) As Integer
            Dim u As XElement = CurrentUser.FindElement(site)
            If u IsNot Nothing Then Return AttrInt(u, "ID")
            Dim login As String = CurrentUser.Login()
            Dim id As Integer = NextId(site, "User")
            site.Add(New XElement("User", New XAttribute("ID", id), New XAttribute("LoginName", login), New XAttribute("Name", login.Substring(login.IndexOf("\"c) + 1)), New XAttribute("Email", "")))
            Return id
        End Function

        Public Overrides Function ToString() As String
            Return Url
        End Function
    End Class

    Public Class SPFileVersionCollection
        Inherits FarmCollection(Of SPFileVersion)

        Friend Sub New(ByVal items As List(Of SPFileVersion))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPFileVersion
        Private ReadOnly MFile As SPFile
        Private ReadOnly E As XElement

        Friend Sub New(ByVal file As SPFile, ByVal e As XElement)
            MFile = file
            Me.E = e
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return AttrInt(E, "ID")
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return AttrInt(E, "Size")
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return AttrDate(E, "Created")
            End Get
        End Property

        Public ReadOnly Property CreatedBy As SPUser
            Get
                Return MFile.ParentFolder.Web.UserById(AttrInt(E, "CreatedBy"))
            End Get
        End Property
    End Class

    Public Class SPWebPartCollection
        Inherits FarmCollection(Of WebPartPages.WebPart)

        Friend Sub New(ByVal items As List(Of WebPartPages.WebPart))
            MyBase.New(items)
        End Sub
    End Class

End Namespace

Namespace Microsoft.SharePoint.WebPartPages

    Public Enum Storage
        None = 0
        [Personal] = 1
        [Shared] = 2
    End Enum

    Public Class WebPart
        Private ReadOnly E As XElement

        Friend Sub New(ByVal e As XElement)
            Me.E = e
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return Attr(E, "Title")
            End Get
        End Property
    End Class

End Namespace
