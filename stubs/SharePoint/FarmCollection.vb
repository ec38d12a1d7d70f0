' Stand-in for the collection classes of the SharePoint object model: the common part of them
' (enumerating, counting and indexing a list of objects read from the farm file, see FarmStore).
Namespace Microsoft.SharePoint.Stub

    ' A collection that is only enumerated. The list is given, or read again on every use.
    Public MustInherit Class FarmEnumerable(Of T)
        Implements IEnumerable

        Private ReadOnly MRead As Func(Of List(Of T))

        Friend Sub New(ByVal items As List(Of T))
            MRead = Function() items
        End Sub

        Friend Sub New(ByVal read As Func(Of List(Of T)))
            MRead = read
        End Sub

        Protected Function Items() As List(Of T)
            Return MRead()
        End Function

        ' The first item that matches; a missing one fails as the object model does.
        Protected Function Find(ByVal match As Func(Of T, Boolean)) As T
            For Each x As T In Items()
                If match(x) Then Return x
            Next
            Throw New ArgumentException("Value does not fall within the expected range.")
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function
    End Class

    ' A collection that is enumerated and counted.
    Public MustInherit Class FarmCountable(Of T)
        Inherits FarmEnumerable(Of T)

        Friend Sub New(ByVal items As List(Of T))
            MyBase.New(items)
        End Sub

        Friend Sub New(ByVal read As Func(Of List(Of T)))
            MyBase.New(read)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property
    End Class

    ' A collection that is enumerated, counted and indexed by position.
    Public MustInherit Class FarmCollection(Of T)
        Inherits FarmCountable(Of T)

        Friend Sub New(ByVal items As List(Of T))
            MyBase.New(items)
        End Sub

        Friend Sub New(ByVal read As Func(Of List(Of T)))
            MyBase.New(read)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return Items()(index)
            End Get
        End Property
    End Class

End Namespace
