''' <summary>
''' The skin items of an ApplicationSkin, in the form of WhatsNewItemCollection.
''' </summary>
<Serializable()> _
Public Class SkinItemCollection
    Implements ICollection

    Private skinItemArray As New ArrayList

    ''' <summary>
    ''' XmlSerializer reads and writes this list through Add and the Integer indexer.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As SkinItem
        Get
            Return DirectCast(Me.skinItemArray(index), SkinItem)
        End Get
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Me.skinItemArray.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Me.skinItemArray.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.skinItemArray.GetEnumerator()
    End Function

    Public Function Add(ByVal newSkinItem As SkinItem) As Integer
        Me.skinItemArray.Add(newSkinItem)
        Return Me.skinItemArray.Count
    End Function
End Class
