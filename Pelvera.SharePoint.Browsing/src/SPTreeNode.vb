' Tree node for the SharePoint browse tree that records its kind, URL and GUID and picks its icon
' from the kind. The constructor and both SetImageInfo overloads go through GetImageIndex, which
' for sites, webs and areas also looks at a template id and a configuration number.
' GetTypeAsString supplies the label that SPListViewItem shows beside the node.
Imports System
Imports Microsoft.SharePoint.Administration
''' <summary>
''' Node of the browse tree
''' </summary>
Partial Public Class SPTreeNode
     Inherits Windows.Forms.TreeNode
    Public Type As SPTreeNodeType
    Public Url As String
    Public Guid As System.Guid
    Public ToolTipText As String
    Public Sub New(ByVal type As SPTreeNodeType, ByVal text As String, ByVal guid As System.Guid, Optional ByVal url As String = "")
        MyBase.New(text)
        Dim nodeImageIndex As Integer = GetImageIndex(type)
        Me.ImageIndex = nodeImageIndex
        Me.SelectedImageIndex = nodeImageIndex
        Me.Type = type
        Me.Url = url
        Me.Guid = guid
        ' Trims only one trailing backslash, so a\b\ becomes a\b and a\b\\ keeps one; the tooltip
        ' then shows the trimmed URL.
        If Me.Url.EndsWith("\") Then
            Me.Url = Me.Url.Substring(0, Me.Url.LastIndexOf("\"c))
        End If
        Me.ToolTipText = Me.Url
    End Sub
    Public Function GetTypeAsString() As String
        Select Case Me.Type
            Case SPTreeNodeType.None
                Return ""
            Case SPTreeNodeType.Root
                Return "Machine"
            Case SPTreeNodeType.Search
                Return "Processing"
            Case SPTreeNodeType.VirtualServer
                Return "Virtual Server"
            Case SPTreeNodeType.PortalSite
                ' PortalSite shares the VirtualServer label, just as it shares its image in
                ' GetImageIndex.
                Return "Virtual Server"
            Case SPTreeNodeType.Area
                Return "Area"
            Case SPTreeNodeType.Site
                Return "Site"
            Case SPTreeNodeType.Web
                Return "Web"
            Case SPTreeNodeType.Library
                Return "Library"
            Case SPTreeNodeType.Folder
                Return "Folder"
            Case SPTreeNodeType.File
                Return "File"
            Case Else
                ' Kinds not listed fall back to the enum member's name.
                Return Me.Type.ToString()
        End Select
    End Function
    Public Sub SetImageInfo(ByVal type As SPTreeNodeType)
        Dim nodeImageIndex As Integer = GetImageIndex(type)
        Me.ImageIndex = nodeImageIndex
        Me.SelectedImageIndex = nodeImageIndex
    End Sub
    ''' <summary>
    ''' Uses the node's stored Type, so it changes the icon only of Site, Web and Area nodes; for
    ''' other kinds the template values are ignored.
    ''' </summary>
    Public Sub SetImageInfo(ByVal webTemplateId As Integer, Optional ByVal webConfiguration As Integer = -1)
        Dim nodeImageIndex As Integer = GetImageIndex(Me.Type, webTemplateId, webConfiguration)
        Me.ImageIndex = nodeImageIndex
        Me.SelectedImageIndex = nodeImageIndex
    End Sub
    Private Function GetImageIndex(ByVal type As SPTreeNodeType, Optional ByVal webTemplateId As Integer = -1, Optional ByVal webConfiguration As Integer = -1) As Integer
        Select Case type
            Case SPTreeNodeType.Root
                Return 17
            Case SPTreeNodeType.VirtualServer, SPTreeNodeType.PortalSite
                Return 18
            Case SPTreeNodeType.Site, SPTreeNodeType.Web
                ' The template id is checked before the configuration: a Web with template 21 gets
                ' 9 whatever its configuration, while template 7 with configuration 2 gets 0 and
                ' with -1 gets 3.
                Select Case webTemplateId
                    Case 2
                        Return 2
                    Case 20
                        Return 4
                    Case 21
                        Return 9
                    Case Else
                        Select Case webConfiguration
                            Case 2
                                Return 0
                            Case Else
                                Return 3
                        End Select
                End Select
            Case SPTreeNodeType.Library
                Return 10
            Case SPTreeNodeType.Area
                ' Areas look only at the template id: 20 gives 4 and anything else gives 8.
                Select Case webTemplateId
                    Case 20
                        Return 4
                    Case Else
                        Return 8
                End Select
            Case SPTreeNodeType.Folder
                Return 13
            Case SPTreeNodeType.File
                Return 22
            Case SPTreeNodeType.Search
                Return 12
            Case Else
                ' None and any unlisted kind get 5.
                Return 5
        End Select
    End Function
    ''' <summary>
    ''' Builds a Search node whose text is the search text.
    ''' </summary>
    Public Shared Function SearchNode(ByVal searchText As String) As SPTreeNode
        Return New SPTreeNode(SPTreeNodeType.Search, searchText)
    End Function
End Class
