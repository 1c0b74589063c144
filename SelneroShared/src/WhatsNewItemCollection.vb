''' <summary>
''' Wraps an untyped ArrayList as a collection of WhatsNewItem. It adds an indexer that casts each
''' element, the ICollection members for copying, counting and enumerating, and Add and Remove
''' helpers. All of these go straight to the private list.
''' </summary>
<Serializable()> _
Public Class WhatsNewItemCollection
    Implements ICollection

    Public CollectionName As String

    Private whatsNewItemArray As ArrayList

    Default Public ReadOnly Property Item(ByVal index As Integer) As WhatsNewItem
        Get
            ' DirectCast throws InvalidCastException if an element is not a WhatsNewItem, and an
            ' out-of-range index throws from the ArrayList.
            Return DirectCast(Me.whatsNewItemArray(index), WhatsNewItem)
        End Get
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Me.whatsNewItemArray.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Me.whatsNewItemArray.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            ' Reports that it does no internal locking. SyncRoot returns the collection itself for
            ' callers that lock around it.
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.whatsNewItemArray.GetEnumerator()
    End Function

    Public Function Add(ByVal newWhatsNewItem As WhatsNewItem) As Integer
        Me.whatsNewItemArray.Add(newWhatsNewItem)
        ' Returns the new count, not the index of the added item. For example, adding to an empty
        ' collection returns 1 while the item sits at index 0.
        Return Me.whatsNewItemArray.Count
    End Function

    Public Sub Remove(ByVal index As Integer)
        ' Out-of-range indexes are ignored without an error. For example, Remove(3) on a
        ' three-item collection does nothing instead of throwing.
        If index > Count - 1 Or index < 0 Then
            Return
        End If

        Me.whatsNewItemArray.RemoveAt(index)
    End Sub

    Public Sub Remove(ByVal whatsNewItemToRemove As WhatsNewItem)
        ' Removes only the first element that compares equal, and does nothing if there is no
        ' match.
        whatsNewItemArray.Remove(whatsNewItemToRemove)
    End Sub

    Public Sub New()
        MyBase.New()
        Me.whatsNewItemArray = New ArrayList
    End Sub

End Class
