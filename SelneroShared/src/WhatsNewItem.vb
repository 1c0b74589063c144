''' <summary>
''' Holds one "what's new" entry: an id, a date, a message, a version string and two nested
''' collections of child entries for bug fixes and features. The XmlInclude attributes let
''' XmlSerializer write and read the derived WhatsNewFeatureItem and WhatsNewBugFixItem types
''' through this base type. The two collection properties are overridable so that a derived type can
''' replace them.
''' </summary>
<Serializable(), Xml.Serialization.XmlInclude(GetType(WhatsNewFeatureItem)), Xml.Serialization.XmlInclude(GetType(WhatsNewBugFixItem))> _
Public Class WhatsNewItem
    Private _whatsNewItemId As Long
    Private _theDate As DateTime
    Private _message As String = String.Empty
    Private _bugFixes As WhatsNewItemCollection
    Private _features As WhatsNewItemCollection
    Private _version As String = String.Empty

    ''' <summary>
    ''' Both collections start empty rather than Nothing, so callers can Add to a base instance
    ''' without a null check. A derived override such as WhatsNewBugFixItem's still returns Nothing.
    ''' </summary>
    Public Sub New()
        _bugFixes = New WhatsNewItemCollection
        _features = New WhatsNewItemCollection
    End Sub

    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property WhatsNewItemId() As Long
        Get
            Return _whatsNewItemId
        End Get
        Set(ByVal value As Long)
            _whatsNewItemId = value
        End Set
    End Property

    Public Property TheDate() As DateTime
        Get
            Return _theDate
        End Get
        Set(ByVal value As DateTime)
            _theDate = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the reference it is given, including Nothing, so code reading this
    ''' property afterwards cannot assume a list is present.
    ''' </summary>
    Public Overridable Property BugFixes() As WhatsNewItemCollection
        Get
            Return _bugFixes
        End Get
        Set(ByVal value As WhatsNewItemCollection)
            _bugFixes = value
        End Set
    End Property

    Public Overridable Property Features() As WhatsNewItemCollection
        Get
            Return _features
        End Get
        Set(ByVal value As WhatsNewItemCollection)
            _features = value
        End Set
    End Property
End Class
