Namespace BrareNex.Libraries

    ''' <summary>An object that a KeyedCollection can look up by a text key.</summary>
    Public Interface IIndexableObject
        ReadOnly Property Key(Optional ByVal KeyType As Object = Nothing) As String
    End Interface

    ''' <summary>
    ''' A list that keeps the order items were added in and can also be searched by key. Several
    ''' items may share a key.
    ''' </summary>
    <Serializable()> _
    Public Class KeyedCollection(Of T As IIndexableObject)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        ''' <summary>True when any item has this key (compared as is).</summary>
        Public Overloads Function Contains(ByVal Key As String) As Boolean
            For Each Itm As T In Me
                If Itm.Key = Key Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
