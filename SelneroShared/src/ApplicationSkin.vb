Imports System.IO
Imports System.Xml.Serialization


''' <summary>
''' Represents the full skin description for an application.
''' </summary>
''' <remarks>The information from the configuration file is loaded into an object of this type which all the rest of the 
''' application refers to. It contains all the skin items.</remarks>
<Serializable()> _
Public Class ApplicationSkin

    ''' <summary>
    ''' The lookup table is private and not serialized, so it is empty after deserialization until
    ''' loadSkinDefinition fills it.
    ''' </summary>
    Sub New()
        _skinItemsHashtable = New Hashtable
    End Sub

    ''' <summary>
    ''' A collection of <see cref="SkinItem"></see> elements.
    ''' </summary>
    ''' <value>An <see cref="SkinItemCollection"></see> object representing the collection of skin items for this application.</value>
    ''' <returns>An <see cref="SkinItemCollection"></see> object.</returns>
    ''' <remarks>Defaults to an empty collection. Should be defined for a fully functional application.</remarks>
    Public Property Items() As SkinItemCollection
        Get
            Return _skinItems
        End Get
        Set(ByVal value As SkinItemCollection)
            ' Replacing Items does not rebuild the lookup table, so the indexer still returns the
            ' old items.
            _skinItems = value
        End Set
    End Property

    Public Property SkinDirectory() As String
        Get
            Return _skinDirectory
        End Get
        Set(ByVal value As String)
            _skinDirectory = Value
        End Set
    End Property

    Public Sub saveSkinDefinition(ByVal fileToSaveTo As System.IO.FileInfo)
        Dim mySer As New XmlSerializer(GetType(ApplicationSkin))
        Using myStream As FileStream = fileToSaveTo.OpenWrite
            mySer.Serialize(myStream, Me)
            ' OpenWrite does not truncate an existing file. Cutting the length at the current
            ' position removes leftover bytes when the new XML is shorter.
            myStream.SetLength(myStream.Position)
        End Using
    End Sub

    Shared Function loadSkinDefinition(ByVal fileToLoad As System.IO.FileInfo) As ApplicationSkin
        Dim skinDefinition As ApplicationSkin = Nothing
        Dim mySer As New XmlSerializer(GetType(ApplicationSkin))
        Dim myStream As FileStream = Nothing
        Try
            myStream = fileToLoad.OpenRead()
            skinDefinition = CType(mySer.Deserialize(myStream), ApplicationSkin)
            ' Taken from the file's folder, overriding any SkinDirectory stored in the XML.
            skinDefinition.SkinDirectory = fileToLoad.DirectoryName
            ' we need to populate the hash table so lookups are faster
            For Each skinItem As SkinItem In skinDefinition.Items
                ' Hashtable.Add throws on a repeated or Nothing ItemName, so such a file fails to
                ' load.
                skinDefinition._skinItemsHashtable.Add(skinItem.ItemName, skinItem)
            Next
            ' need to propogate some data to the children
            For Each skinItem As SkinItem In skinDefinition.Items
                skinItem.SkinDirectory = skinDefinition.SkinDirectory
            Next
        Catch ex As FileNotFoundException
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            ' Closes the file even when deserialization fails.
            If Not (myStream Is Nothing) Then
                myStream.Close()
            End If
        End Try

        Return skinDefinition
    End Function

    ''' <summary>
    ''' An indexer for easy access into the <see cref="SkinItemCollection"></see> instance.
    ''' </summary>
    ''' <param name="itemName">A <see cref="SkinItem.ItemName"></see> that represents the specific <see cref="SkinItem"></see> that will be retrieved.</param>
    ''' <value>A <see cref="SkinItem.ItemName"></see> element invalidates the invalid configuration file information. Defaulting to 
    ''' <code>Nothing</code></value>
    ''' <returns>A <see cref="SkinItem"></see> object. If a skin item could not be found it defaults to <code>Nothing</code></returns>
    ''' <remarks>This is an O(1) lookup.</remarks>
    <Xml.Serialization.XmlIgnore()> _
    Default Public ReadOnly Property Item(ByVal itemName As String) As SkinItem
        Get
            ' A missing name returns Nothing; a Nothing itemName throws.
            Return DirectCast(_skinItemsHashtable(itemName), SkinItem)
        End Get
    End Property

    Private _skinItemsHashtable As Hashtable
    Private _skinDirectory As String
    Private _skinItems As New SkinItemCollection

    ''' <summary>
    ''' Keeps Items and the lookup table in step; a duplicate name throws from the table.
    ''' </summary>
    Public Sub addSkinItem(ByVal item As SkinItem)
        Items.Add(item)
        _skinItemsHashtable.Add(item.ItemName, item)
    End Sub

End Class
