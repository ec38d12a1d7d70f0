' A list row that copies a tree node's text and image, shows its type label as a second column and
' keeps the node in Tag.
Imports System.Windows.Forms
Public Class SPListViewItem
    Inherits ListViewItem
    Public Sub New(ByVal node As SPTreeNode)
        MyBase.New(node.Text)
        Me.ImageIndex = node.ImageIndex
        Me.Tag = node
        Me.SubItems.Add(node.GetTypeAsString)
    End Sub
End Class
