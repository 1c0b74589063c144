''' <summary>
''' The skin items of an ApplicationSkin. XmlSerializer reads and writes it as a list.
''' </summary>
<Serializable()> _
Public Class SkinItemCollection
    Inherits List(Of SkinItem)
End Class
