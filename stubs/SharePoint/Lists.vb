' Stand-in for the SharePoint list object model (lists, items, queries, fields, views, list and
' web templates), serving the farm file of FarmStore.
Imports System.Globalization
Imports Microsoft.SharePoint.Stub
Imports Microsoft.SharePoint.Stub.FarmXml

Namespace Microsoft.SharePoint

    Public Enum SPBaseType
        UnspecifiedBaseType = -1
        GenericList = 0
        DocumentLibrary = 1
        Unused = 2
        DiscussionBoard = 3
        Survey = 4
        Issue = 5
    End Enum

    Public Enum SPListTemplateType
        InvalidType = -1
        GenericList = 100
        DocumentLibrary = 101
        Survey = 102
        Links = 103
        Announcements = 104
        Contacts = 105
        Events = 106
        Tasks = 107
        DiscussionBoard = 108
        PictureLibrary = 109
        DataSources = 110
        WebTemplateCatalog = 111
        UserInformation = 112
        WebPartCatalog = 113
        ListTemplateCatalog = 114
        XMLForm = 115
        CustomGrid = 120
        IssueTracking = 1100
    End Enum

    Public Enum SPFieldType
        Invalid = 0
        [Integer] = 1
        Text = 2
        Note = 3
        DateTime = 4
        Counter = 5
        Choice = 6
        Lookup = 7
        [Boolean] = 8
        Number = 9
        Currency = 10
        URL = 11
        Computed = 12
        Threading = 13
        Guid = 14
        MultiChoice = 15
        GridChoice = 16
        Calculated = 17
        File = 18
        Attachments = 19
        User = 20
        Recurrence = 21
        CrossProjectLink = 22
        ModStat = 23
        [Error] = 24
    End Enum

    Public Class SPListCollection
        Inherits FarmCollection(Of SPList)

        Private ReadOnly MWeb As SPWeb

        Friend Sub New(ByVal web As SPWeb, ByVal items As List(Of SPList))
            MyBase.New(items)
            MWeb = web
            For Each l As SPList In items
                l.Owner = Me
            Next
        End Sub

        Public Property IncludeRootFolder As Boolean

        Public ReadOnly Property Web As SPWeb
            Get
                Return MWeb
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(ByVal strListName As String) As SPList
            Get
                Return Find(Function(l) String.Equals(l.Title, strListName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class SPList
        Friend ReadOnly E As XElement
        Friend ReadOnly MWeb As SPWeb
        Friend Owner As SPListCollection

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MWeb = web
            Me.E = e
        End Sub

        Friend Shared Function Create(ByVal web As SPWeb, ByVal e As XElement) As SPList
            Select Case AttrInt(e, "Template", 100)
                Case 109 : Return New SPPictureLibrary(web, e)
                Case 1100 : Return New SPIssueList(web, e)
                Case Else
                    If BaseTypeOf(AttrInt(e, "Template", 100)) = SPBaseType.DocumentLibrary Then Return New SPDocumentLibrary(web, e)
                    Return New SPList(web, e)
            End Select
        End Function

        Friend Shared Function BaseTypeOf(ByVal template As Integer) As SPBaseType
            Select Case template
                Case 101, 109, 110, 111, 113, 114, 115 : Return SPBaseType.DocumentLibrary
                Case 102 : Return SPBaseType.Survey
                Case 108 : Return SPBaseType.DiscussionBoard
                Case 1100 : Return SPBaseType.Issue
                Case Else
                    ' Custom templates name their base type in the farm's template list.
                    For Each t As XElement In FarmStore.Root.Elements("ListTemplate")
                        If AttrInt(t, "Type") = template AndAlso Attr(t, "BaseType") <> "" Then Return AttrEnum(Of SPBaseType)(t, "BaseType")
                    Next
                    Return SPBaseType.GenericList
            End Select
        End Function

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

        Public ReadOnly Property BaseTemplate As SPListTemplateType
            Get
                Return CType(AttrInt(E, "Template", 100), SPListTemplateType)
            End Get
        End Property

        Public ReadOnly Property BaseType As SPBaseType
            Get
                Return BaseTypeOf(AttrInt(E, "Template", 100))
            End Get
        End Property

        Public ReadOnly Property ParentWeb As SPWeb
            Get
                Return MWeb
            End Get
        End Property

        Public ReadOnly Property Lists As SPListCollection
            Get
                If Owner Is Nothing Then Owner = MWeb.Lists
                Return Owner
            End Get
        End Property

        ' Web-relative URL of the list's root folder.
        Friend ReadOnly Property FolderUrl As String
            Get
                Return TrimSlashes(Attr(E, "Folder", If(BaseType = SPBaseType.DocumentLibrary, Title, "Lists/" & Title)))
            End Get
        End Property

        Public ReadOnly Property RootFolder As SPFolder
            Get
                Return New SPFolder(MWeb, FolderUrl)
            End Get
        End Property

        Public ReadOnly Property Created As DateTime
            Get
                Return AttrDate(E, "Created")
            End Get
        End Property

        Public ReadOnly Property LastItemModifiedDate As DateTime
            Get
                Dim d As DateTime = Created
                For Each i As XElement In ItemElements()
                    Dim m As DateTime = AttrDate(i, "Modified")
                    If m > d Then d = m
                Next
                Return d
            End Get
        End Property

        Public ReadOnly Property LastItemDeletedDate As DateTime
            Get
                Dim d As DateTime = AttrDate(E, "LastItemDeleted")
                If d = DateTime.MinValue Then Return Created
                Return d
            End Get
        End Property

        Public ReadOnly Property DefaultViewUrl As String
            Get
                Dim v As SPView = Views.DefaultView
                Return MWeb.ServerRelativeUrl.TrimEnd("/"c) & "/" & If(v Is Nothing, FolderUrl & "/AllItems.aspx", v.Url)
            End Get
        End Property

        Public ReadOnly Property EnableVersioning As Boolean
            Get
                Return AttrBool(E, "EnableVersioning")
            End Get
        End Property

        Public ReadOnly Property EnableAttachments As Boolean
            Get
                Return AttrBool(E, "EnableAttachments", BaseType <> SPBaseType.DocumentLibrary)
            End Get
        End Property

        Public ReadOnly Property EnableModeration As Boolean
            Get
                Return AttrBool(E, "EnableModeration")
            End Get
        End Property

        Public ReadOnly Property OnQuickLaunch As Boolean
            Get
                Return AttrBool(E, "OnQuickLaunch")
            End Get
        End Property

        Public ReadOnly Property Hidden As Boolean
            Get
                Return AttrBool(E, "Hidden")
            End Get
        End Property

        Public ReadOnly Property ReadSecurity As Integer
            Get
                Return AttrInt(E, "ReadSecurity", 1)
            End Get
        End Property

        Public ReadOnly Property WriteSecurity As Integer
            Get
                Return AttrInt(E, "WriteSecurity", 1)
            End Get
        End Property

        Public ReadOnly Property AllowMultiResponses As Boolean
            Get
                Return AttrBool(E, "AllowMultiResponses")
            End Get
        End Property

        Public ReadOnly Property ShowUser As Boolean
            Get
                Return AttrBool(E, "ShowUser", True)
            End Get
        End Property

        Public ReadOnly Property Permissions As SPPermissionCollection
            Get
                If E.Elements("Permission").Any() OrElse Attr(E, "InheritPermissions") = "false" Then
                    Return New SPPermissionCollection(MWeb, E, False)
                End If
                Return New SPPermissionCollection(MWeb, MWeb.SecurityWeb, True)
            End Get
        End Property

        Public ReadOnly Property Fields As SPFieldCollection
            Get
                Return New SPFieldCollection(Me, FieldDefs.For(Me))
            End Get
        End Property

        Public ReadOnly Property Views As SPViewCollection
            Get
                Dim vs As List(Of SPView) = E.Elements("View").Select(Function(v) New SPView(Me, v)).ToList()
                If vs.Count = 0 Then
                    Dim page As String = If(BaseType = SPBaseType.DocumentLibrary, "Forms/AllItems.aspx", "AllItems.aspx")
                    vs.Add(New SPView(Me, New XElement("View", New XAttribute("Title", If(BaseType = SPBaseType.DocumentLibrary, "All Documents", "All Items")), New XAttribute("Default", "true"), New XAttribute("Page", page))))
                End If
                Return New SPViewCollection(vs)
            End Get
        End Property

        ' Items are <Item> (lists) and <File> (libraries) elements at any folder depth.
        Friend Function ItemElements(Optional ByVal recursive As Boolean = True) As List(Of XElement)
            If recursive Then Return E.Descendants().Where(Function(x) x.Name.LocalName = "Item" OrElse x.Name.LocalName = "File").ToList()
            Return E.Elements().Where(Function(x) x.Name.LocalName = "Item" OrElse x.Name.LocalName = "File").ToList()
        End Function

        Public ReadOnly Property ItemCount As Integer
            Get
                Return ItemElements().Count
            End Get
        End Property

        Public ReadOnly Property Items As SPListItemCollection
            Get
                Return New SPListItemCollection(Me, ItemElements().Select(Function(x) New SPListItem(Me, x)).ToList(), Nothing)
            End Get
        End Property

        ' Honours Scope='Recursive' and RowLimit paging; the CAML Query text is not evaluated
        ' (the callers pass an empty one).
        Public Function GetItems(ByVal query As SPQuery) As SPListItemCollection
            ' Any ViewAttributes text containing "Recursive" turns on recursion, so "RecursiveAll"
            ' acts the same as "Recursive". Folder elements never come back as items in either
            ' case. In SharePoint, a non-recursive query also returns the subfolders of the
            ' current folder, and RecursiveAll returns folders at every depth.
            Dim recursive As Boolean = query.ViewAttributes IsNot Nothing AndAlso query.ViewAttributes.IndexOf("Recursive", StringComparison.OrdinalIgnoreCase) >= 0
            Dim all As List(Of XElement) = ItemElements(recursive).OrderBy(Function(x) AttrInt(x, "ID")).ToList()
            Dim start As Integer = 0
            If query.ListItemCollectionPosition IsNot Nothing Then start = query.ListItemCollectionPosition.Index
            Dim take As Integer = If(query.RowLimit = 0, all.Count, CInt(query.RowLimit))
            Dim page As List(Of XElement) = all.Skip(start).Take(take).ToList()
            Dim nextPos As SPListItemCollectionPosition = Nothing
            If start + page.Count < all.Count Then nextPos = New SPListItemCollectionPosition(start + page.Count)
            Return New SPListItemCollection(Me, page.Select(Function(x) New SPListItem(Me, x)).ToList(), nextPos)
        End Function

        Public Function GetItemById(ByVal id As Integer) As SPListItem
            For Each x As XElement In ItemElements()
                If AttrInt(x, "ID") = id Then Return New SPListItem(Me, x)
            Next
            Throw New ArgumentException("Value does not fall within the expected range.")
        End Function

        Public Overrides Function ToString() As String
            Return Title
        End Function
    End Class

    Public Class SPDocumentLibrary
        Inherits SPList

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(web, e)
        End Sub

        ''' <summary>Server-relative, as DefaultViewUrl; the farm file's attribute is web-relative.</summary>
        Public ReadOnly Property DocumentTemplateUrl As String
            Get
                Return MWeb.ServerRelativeUrl.TrimEnd("/"c) & "/" & TrimSlashes(Attr(E, "DocumentTemplateUrl", FolderUrl & "/Forms/template.doc"))
            End Get
        End Property
    End Class

    Public Class SPPictureLibrary
        Inherits SPDocumentLibrary

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(web, e)
        End Sub
    End Class

    Public Class SPIssueList
        Inherits SPList

        Friend Sub New(ByVal web As SPWeb, ByVal e As XElement)
            MyBase.New(web, e)
        End Sub

        Public ReadOnly Property EnableAssignedToEmail As Boolean
            Get
                Return AttrBool(E, "EnableAssignedToEmail")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The position is only an offset into the list's items sorted by ID, with an internal
    ''' constructor. It has no PagingInfo string or public constructor like SharePoint's class, so
    ''' only a position returned by GetItems of this stub can be passed back.
    ''' </summary>
    Public Class SPListItemCollectionPosition
        Friend ReadOnly Index As Integer

        Friend Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub
    End Class

    Public Class SPQuery
        Public Property Query As String = ""
        Public Property ViewAttributes As String = ""
        Public Property RowLimit As UInteger
        Public Property ListItemCollectionPosition As SPListItemCollectionPosition
    End Class

    Public Class SPListItemCollection
        Inherits FarmCollection(Of SPListItem)

        Private ReadOnly MList As SPList
        Private ReadOnly MNext As SPListItemCollectionPosition

        Friend Sub New(ByVal list As SPList, ByVal items As List(Of SPListItem), ByVal nextPos As SPListItemCollectionPosition)
            MyBase.New(items)
            MList = list
            MNext = nextPos
        End Sub

        Public ReadOnly Property ListItemCollectionPosition As SPListItemCollectionPosition
            Get
                Return MNext
            End Get
        End Property

        ' One column per field of the list (by internal name) plus the item's values.
        Public Function GetDataTable() As DataTable
            If Count = 0 Then Return Nothing
            Dim dt As New DataTable(MList.Title)
            Dim defs As List(Of FieldDef) = FieldDefs.For(MList)
            For Each f As FieldDef In defs
                If Not dt.Columns.Contains(f.Name) Then dt.Columns.Add(f.Name, GetType(Object))
            Next
            For Each it As SPListItem In Items()
                Dim r As DataRow = dt.NewRow()
                For Each c As DataColumn In dt.Columns
                    Dim v As Object = it.ValueOf(c.ColumnName)
                    r(c) = If(v Is Nothing, DBNull.Value, v)
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function
    End Class

    Public Class SPListItem
        Friend ReadOnly E As XElement
        Private ReadOnly MList As SPList

        Friend Sub New(ByVal list As SPList, ByVal e As XElement)
            MList = list
            Me.E = e
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return AttrInt(E, "ID")
            End Get
        End Property

        ' Web-relative URL of the item's file or display form.
        Public ReadOnly Property Url As String
            Get
                If E.Name.LocalName = "File" Then Return File.Url
                Return MList.FolderUrl & "/" & ID.ToString(CultureInfo.InvariantCulture) & "_.000"
            End Get
        End Property

        Public ReadOnly Property File As SPFile
            Get
                If E.Name.LocalName <> "File" Then Return Nothing
                Return SPFile.FromElement(MList.ParentWeb, E)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal fieldName As String) As Object
            Get
                Dim def As FieldDef = FieldDefs.For(MList).FirstOrDefault(Function(f) String.Equals(f.Name, fieldName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(f.Title, fieldName, StringComparison.OrdinalIgnoreCase))
                If def Is Nothing Then Throw New ArgumentException("Value does not fall within the expected range.")
                Return ValueOf(def.Name)
            End Get
        End Property

        ' Dates come back in the web's local time, users as "id;#name".
        Friend Function ValueOf(ByVal name As String) As Object
            Dim web As SPWeb = MList.ParentWeb
            Select Case name.ToLowerInvariant()
                Case "id"
                    Return ID
                Case "created", "modified"
                    Dim d As DateTime = AttrDate(E, If(name.ToLowerInvariant() = "created", "Created", "Modified"))
                    If d = DateTime.MinValue Then Return Nothing
                    Return web.RegionalSettings.TimeZone.UTCToLocalTime(d)
                Case "author", "editor"
                    Dim u As SPUser = web.UserById(AttrInt(E, If(name.ToLowerInvariant() = "author", "Author", "Editor"), AttrInt(E, "Author")))
                    If u Is Nothing Then Return Nothing
                    Return u.ID.ToString(CultureInfo.InvariantCulture) & ";#" & u.Name
                Case "title"
                    If E.Attribute("Title") IsNot Nothing Then Return Attr(E, "Title")
                    If E.Name.LocalName = "File" Then Return IO.Path.GetFileNameWithoutExtension(Attr(E, "Name"))
                    Return Nothing
                Case "linkfilename", "fileleafref", "linkfilenamenomenu"
                    If E.Name.LocalName = "File" Then Return Attr(E, "Name")
                    Return ID.ToString(CultureInfo.InvariantCulture) & "_.000"
                Case "fileref"
                    Return web.ServerRelativeUrl.TrimEnd("/"c) & "/" & Url
                Case "file_x0020_size"
                    If E.Name.LocalName = "File" Then Return AttrLong(E, "Length")
                    Return Nothing
                Case "displayresponse"
                    Return "View Response #" & ID.ToString(CultureInfo.InvariantCulture)
                Case "url"
                    If E.Attribute("URL") IsNot Nothing Then Return Attr(E, "URL")
                    Return web.Url & "/" & Url
                Case Else
                    Dim a As XAttribute = E.Attributes().FirstOrDefault(Function(x) String.Equals(x.Name.LocalName, name, StringComparison.OrdinalIgnoreCase))
                    If a Is Nothing Then Return Nothing
                    Return a.Value
            End Select
        End Function
    End Class

    Friend Class FieldDef
        Public Name As String
        Public Title As String
        Public Type As SPFieldType
        Public Required As Boolean
        Public Hidden As Boolean
        Public [ReadOnly] As Boolean
        Public Description As String = ""
        Public Choices As New List(Of String)

        Public Sub New(ByVal name As String, ByVal title As String, ByVal type As SPFieldType, Optional ByVal ro As Boolean = False, Optional ByVal hidden As Boolean = False, Optional ByVal required As Boolean = False)
            Me.Name = name : Me.Title = title : Me.Type = type : [ReadOnly] = ro : Me.Hidden = hidden : Me.Required = required
        End Sub
    End Class

    ' The fields a list of each template has, plus the <Field> elements of the list.
    Friend Module FieldDefs
        Public Function [For](ByVal list As SPList) As List(Of FieldDef)
            Dim r As New List(Of FieldDef)
            r.Add(New FieldDef("ID", "ID", SPFieldType.Counter, True))
            r.Add(New FieldDef("Title", "Title", SPFieldType.Text, False, False, list.BaseType <> SPBaseType.DocumentLibrary))
            r.Add(New FieldDef("Modified", "Modified", SPFieldType.DateTime, True))
            r.Add(New FieldDef("Created", "Created", SPFieldType.DateTime, True))
            r.Add(New FieldDef("Author", "Created By", SPFieldType.User, True))
            r.Add(New FieldDef("Editor", "Modified By", SPFieldType.User, True))
            r.Add(New FieldDef("owshiddenversion", "owshiddenversion", SPFieldType.Integer, True, True))
            r.Add(New FieldDef("_ModerationStatus", "Approval Status", SPFieldType.ModStat, True, True))
            r.Add(New FieldDef("GUID", "GUID", SPFieldType.Guid, True, True))
            If list.BaseType = SPBaseType.DocumentLibrary Then
                r.Add(New FieldDef("FileLeafRef", "Name", SPFieldType.File, False, False, True))
                r.Add(New FieldDef("FileRef", "URL Path", SPFieldType.Lookup, True, True))
                r.Add(New FieldDef("LinkFilename", "Name", SPFieldType.Computed, True))
                r.Add(New FieldDef("File_x0020_Size", "File Size", SPFieldType.Lookup, True, True))
                r.Add(New FieldDef("CheckedOutTitle", "Checked Out To", SPFieldType.Lookup, True))
            Else
                r.Add(New FieldDef("Attachments", "Attachments", SPFieldType.Attachments, False))
                r.Add(New FieldDef("LinkTitle", "Title", SPFieldType.Computed, True))
            End If
            Select Case CInt(list.BaseTemplate)
                Case 103
                    r.Add(New FieldDef("URL", "URL", SPFieldType.URL, False, False, True))
                    r.Add(New FieldDef("Comments", "Notes", SPFieldType.Note))
                Case 104
                    r.Add(New FieldDef("Body", "Body", SPFieldType.Note))
                    r.Add(New FieldDef("Expires", "Expires", SPFieldType.DateTime))
                Case 105
                    r.Add(New FieldDef("FirstName", "First Name", SPFieldType.Text))
                    r.Add(New FieldDef("Email", "E-mail Address", SPFieldType.Text))
                    r.Add(New FieldDef("Company", "Company", SPFieldType.Text))
                    r.Add(New FieldDef("WorkPhone", "Business Phone", SPFieldType.Text))
                Case 106
                    r.Add(New FieldDef("EventDate", "Begin", SPFieldType.DateTime, False, False, True))
                    r.Add(New FieldDef("EndDate", "End", SPFieldType.DateTime))
                    r.Add(New FieldDef("Location", "Location", SPFieldType.Text))
                    r.Add(New FieldDef("fRecurrence", "Recurrence", SPFieldType.Recurrence))
                Case 107, 1100
                    r.Add(New FieldDef("AssignedTo", "Assigned To", SPFieldType.User))
                    r.Add(New FieldDef("Status", "Status", SPFieldType.Choice))
                    r.Last().Choices.AddRange(If(CInt(list.BaseTemplate) = 107, New String() {"Not Started", "In Progress", "Completed", "Deferred", "Waiting on someone else"}, New String() {"Active", "Resolved", "Closed"}))
                    r.Add(New FieldDef("Priority", "Priority", SPFieldType.Choice))
                    r.Last().Choices.AddRange(New String() {"(1) High", "(2) Normal", "(3) Low"})
                    If CInt(list.BaseTemplate) = 107 Then
                        r.Add(New FieldDef("PercentComplete", "% Complete", SPFieldType.Number))
                        r.Add(New FieldDef("DueDate", "Due Date", SPFieldType.DateTime))
                    Else
                        r.Add(New FieldDef("Category", "Category", SPFieldType.Choice))
                        r.Last().Choices.AddRange(New String() {"(1) Category1", "(2) Category2", "(3) Category3"})
                        r.Add(New FieldDef("Comment", "Comment", SPFieldType.Note))
                        r.Add(New FieldDef("IssueID", "Issue ID", SPFieldType.Integer, True))
                    End If
                Case 108
                    r.Add(New FieldDef("Body", "Text", SPFieldType.Note))
                    r.Add(New FieldDef("ThreadIndex", "Thread Index", SPFieldType.Threading, True, True))
                    r.Add(New FieldDef("DiscussionTitle", "Subject", SPFieldType.Computed, True))
                Case 102
                    r.Add(New FieldDef("DisplayResponse", "View Response", SPFieldType.Computed, True))
                Case 109
                    r.Add(New FieldDef("ImageWidth", "Picture Width", SPFieldType.Integer, True))
                    r.Add(New FieldDef("ImageHeight", "Picture Height", SPFieldType.Integer, True))
                    r.Add(New FieldDef("ImageCreateDate", "Date Picture Taken", SPFieldType.DateTime))
            End Select
            For Each f As XElement In list.E.Elements("Field")
                Dim d As New FieldDef(Attr(f, "Name", Attr(f, "Title")), Attr(f, "Title", Attr(f, "Name")),
                    AttrEnum(Of SPFieldType)(f, "Type", "Text"),
                    AttrBool(f, "ReadOnly"), AttrBool(f, "Hidden"), AttrBool(f, "Required"))
                d.Description = Attr(f, "Description")
                d.Choices.AddRange(f.Elements("Choice").Select(Function(c) c.Value))
                r.Add(d)
            Next
            Return r
        End Function
    End Module

    Public Class SPFieldCollection
        Inherits FarmCollection(Of SPField)

        Friend Sub New(ByVal list As SPList, ByVal defs As List(Of FieldDef))
            MyBase.New(defs.Select(Function(d) SPField.Create(list, d)).ToList())
        End Sub

        ' By title, else by internal name.
        Default Public Overloads ReadOnly Property Item(ByVal strDisplayName As String) As SPField
            Get
                ' Falling back to the internal name goes beyond SharePoint, whose string indexer
                ' on this collection matches only the display name and throws ArgumentException
                ' otherwise.
                Return If(Items().FirstOrDefault(Function(f) String.Equals(f.Title, strDisplayName, StringComparison.OrdinalIgnoreCase)),
                    Find(Function(f) String.Equals(f.InternalName, strDisplayName, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property
    End Class

    Public Class SPField
        Friend ReadOnly MDef As FieldDef
        Private ReadOnly MList As SPList

        Friend Sub New(ByVal list As SPList, ByVal d As FieldDef)
            MList = list
            MDef = d
        End Sub

        Friend Shared Function Create(ByVal list As SPList, ByVal d As FieldDef) As SPField
            Select Case d.Type
                Case SPFieldType.Choice : Return New SPFieldChoice(list, d)
                Case SPFieldType.MultiChoice : Return New SPFieldMultiChoice(list, d)
                Case Else : Return New SPField(list, d)
            End Select
        End Function

        Public ReadOnly Property Title As String
            Get
                Return MDef.Title
            End Get
        End Property

        Public ReadOnly Property InternalName As String
            Get
                Return MDef.Name
            End Get
        End Property

        Public ReadOnly Property Type As SPFieldType
            Get
                Return MDef.Type
            End Get
        End Property

        Public ReadOnly Property TypeAsString As String
            Get
                Return MDef.Type.ToString()
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return MDef.Description
            End Get
        End Property

        Public ReadOnly Property Required As Boolean
            Get
                Return MDef.Required
            End Get
        End Property

        Public ReadOnly Property Hidden As Boolean
            Get
                Return MDef.Hidden
            End Get
        End Property

        Public ReadOnly Property ReadOnlyField As Boolean
            Get
                Return MDef.ReadOnly
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Title
        End Function
    End Class

    Public Class SPFieldMultiChoice
        Inherits SPField

        Friend Sub New(ByVal list As SPList, ByVal d As FieldDef)
            MyBase.New(list, d)
        End Sub

        Public ReadOnly Property Choices As System.Collections.Specialized.StringCollection
            Get
                Dim c As New System.Collections.Specialized.StringCollection()
                c.AddRange(MDef.Choices.ToArray())
                Return c
            End Get
        End Property
    End Class

    Public Class SPFieldChoice
        Inherits SPFieldMultiChoice

        Friend Sub New(ByVal list As SPList, ByVal d As FieldDef)
            MyBase.New(list, d)
        End Sub
    End Class

    Public Class SPViewCollection
        Inherits FarmCollection(Of SPView)

        Friend Sub New(ByVal items As List(Of SPView))
            MyBase.New(items)
        End Sub

        Friend ReadOnly Property DefaultView As SPView
            Get
                Return Items().FirstOrDefault(Function(v) v.DefaultView)
            End Get
        End Property
    End Class

    Public Class SPView
        Private ReadOnly E As XElement
        Private ReadOnly MList As SPList

        Friend Sub New(ByVal list As SPList, ByVal e As XElement)
            MList = list
            Me.E = e
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return Attr(E, "Title")
            End Get
        End Property

        Public ReadOnly Property Type As String
            Get
                Return Attr(E, "Type", "HTML")
            End Get
        End Property

        Public ReadOnly Property DefaultView As Boolean
            Get
                Return AttrBool(E, "Default")
            End Get
        End Property

        ' Web-relative URL of the view page.
        Public ReadOnly Property Url As String
            Get
                Return MList.FolderUrl & "/" & Attr(E, "Page", Title.Replace(" ", "") & ".aspx")
            End Get
        End Property
    End Class

    Public Class SPListTemplateCollection
        Inherits FarmCollection(Of SPListTemplate)

        Friend Sub New(ByVal items As List(Of SPListTemplate))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPListTemplate
        Inherits FarmTemplate

        Friend Sub New(ByVal e As XElement, ByVal custom As Boolean)
            MyBase.New(e, custom)
        End Sub

        Public ReadOnly Property InternalName As String
            Get
                Return Attr(E, "InternalName", Name)
            End Get
        End Property

        Public ReadOnly Property Type As SPListTemplateType
            Get
                Return CType(AttrInt(E, "Type", 100), SPListTemplateType)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class SPWebTemplateCollection
        Inherits FarmCollection(Of SPWebTemplate)

        Friend Sub New(ByVal items As List(Of SPWebTemplate))
            MyBase.New(items)
        End Sub
    End Class

    Public Class SPWebTemplate
        Inherits FarmTemplate

        Friend Sub New(ByVal e As XElement, ByVal custom As Boolean)
            MyBase.New(e, custom)
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return Attr(E, "Title")
            End Get
        End Property
    End Class

End Namespace

Namespace Microsoft.SharePoint.Stub

    ' What a list template (SPListTemplate) and a site template (SPWebTemplate) have alike: one of
    ' the farm's templates, or a custom one saved in a site collection's gallery.
    Public MustInherit Class FarmTemplate
        Friend ReadOnly E As XElement
        Private ReadOnly MCustom As Boolean

        Friend Sub New(ByVal e As XElement, ByVal custom As Boolean)
            Me.E = e
            MCustom = custom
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

        Public ReadOnly Property IsCustomTemplate As Boolean
            Get
                Return MCustom
            End Get
        End Property
    End Class

End Namespace
