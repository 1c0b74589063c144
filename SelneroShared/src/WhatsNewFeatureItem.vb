''' <summary>
''' A What's New entry that hangs under another item through ParentWhatsNewItemId and can hold no
''' child bug fixes or features of its own. It matches WhatsNewBugFixItem member for member, and
''' only the exception messages differ.
''' </summary>
<Serializable()> _
Public Class WhatsNewFeatureItem
    Inherits WhatsNewItem

    Private _parentWhatsNewItemId As Long

    Public Property ParentWhatsNewItemId() As Long
        Get
            Return _parentWhatsNewItemId
        End Get
        Set(ByVal value As Long)
            _parentWhatsNewItemId = value
        End Set
    End Property

    ''' <summary>
    ''' Returning Nothing keeps XmlSerializer from writing this list. Any assignment throws, but for
    ''' the empty list that Mono's XmlSerializer assigns on reading.
    ''' </summary>
    Public Overrides Property BugFixes() As WhatsNewItemCollection
        Get
            Return Nothing
        End Get
        Set(ByVal value As WhatsNewItemCollection)
            ' Passing Nothing also reaches the Throw, because the early exit needs a list that is
            ' not Nothing and has a Count of 0.
            If value IsNot Nothing AndAlso value.Count = 0 Then Exit Property
            Throw New InvalidOperationException("Can not set BugFixes property on WhatsNewFeatureItem")
        End Set
    End Property

    Public Overrides Property Features() As WhatsNewItemCollection
        Get
            Return Nothing
        End Get
        Set(ByVal value As WhatsNewItemCollection)
            If value IsNot Nothing AndAlso value.Count = 0 Then Exit Property
            Throw New InvalidOperationException("Can not set Features property on WhatsNewFeatureItem")
        End Set
    End Property
End Class
