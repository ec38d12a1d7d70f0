Partial Public Class SPTreeNode
    ''' <summary>
    ''' A node with no Guid and no url, such as the search node.
    ''' </summary>
    Public Sub New(ByVal type As SPTreeNodeType, ByVal text As String)
        Me.New(type, text, System.Guid.Empty)
    End Sub
End Class
