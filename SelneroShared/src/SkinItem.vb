''' <summary>
''' One named item of an <see cref="ApplicationSkin"></see>.
''' </summary>
<Serializable()> _
Public Class SkinItem
    Private _itemName As String
    Private _skinDirectory As String

    Public Property ItemName() As String
        Get
            Return _itemName
        End Get
        Set(ByVal value As String)
            _itemName = value
        End Set
    End Property

    ''' <summary>
    ''' Set from the skin file's folder by ApplicationSkin.loadSkinDefinition.
    ''' </summary>
    Public Property SkinDirectory() As String
        Get
            Return _skinDirectory
        End Get
        Set(ByVal value As String)
            _skinDirectory = value
        End Set
    End Property
End Class
