''' <summary>
''' Base description of one entry in a feed, with overridable properties for the common fields.
''' Format-specific subclasses such as the Atom entry can point these at their own storage. A
''' string-keyed Properties dictionary gives subclasses that storage, and read-only shortcuts expose
''' the owning feed's title, address and author.
''' </summary>
<Serializable()> _
Public Class FeedEntry
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' When a subclass overrides this, as the Atom entry does for title, url, description, id,
    ''' publication date and author name, this backing field is bypassed.
    ''' </summary>
    Public Overridable Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal value As String)
            titleValue = value
        End Set
    End Property
    Private titleValue As String

    Public Overridable Property Url() As String
        Get
            Return urlValue
        End Get
        Set(ByVal value As String)
            urlValue = value
        End Set
    End Property
    Private urlValue As String

    Public Overridable Property Description() As String
        Get
            Return descriptionValue
        End Get
        Set(ByVal value As String)
            descriptionValue = value
        End Set
    End Property
    Private descriptionValue As String

    Public Overridable Property Id() As String
        Get
            Return idValue
        End Get
        Set(ByVal value As String)
            idValue = value
        End Set
    End Property
    Private idValue As String

    Public Overridable Property PublicationDate() As Date
        Get
            Return publicationDateValue
        End Get
        Set(ByVal value As Date)
            publicationDateValue = value
        End Set
    End Property
    Private publicationDateValue As Date

    Public Overridable Property AuthorName() As String
        Get
            Return authorNameValue
        End Get
        Set(ByVal value As String)
            authorNameValue = value
        End Set
    End Property
    Private authorNameValue As String

    Public Overridable Property Feed() As Feed
        Get
            Return feedValue
        End Get
        Set(ByVal value As Feed)
            feedValue = value
        End Set
    End Property

    ''' <summary>
    ''' These three read straight through Feed on each call. Feed must be set before any of them is
    ''' used, and they reflect later changes to the feed.
    ''' </summary>
    Public ReadOnly Property BlogTitle() As String
        Get
            Return Me.Feed.Title
        End Get
    End Property

    Public ReadOnly Property BlogUrl() As String
        Get
            Return Me.Feed.ContentURL
        End Get
    End Property

    Public ReadOnly Property BlogAuthorName() As String
        Get
            Return Me.Feed.AuthorName
        End Get
    End Property


    ''' <summary>
    ''' Read-only, so the dictionary itself cannot be replaced, though its entries can be added and
    ''' changed. The Atom entry keeps all its values here, keyed by element name.
    ''' </summary>
    Public ReadOnly Property Properties() As Dictionary(Of String, Object)
        Get
            Return propertiesValue
        End Get
    End Property
    Private propertiesValue As New Dictionary(Of String, Object)

    Private feedValue As Feed

    Public Overridable Property CommentRss() As String
        Get
            Return commentsRssValue
        End Get
        Set(ByVal value As String)
            commentsRssValue = value
        End Set
    End Property
    Private commentsRssValue As String

    Public Overridable Property CommentsUrl() As String
        Get
            Return commentsUrlValue
        End Get
        Set(ByVal value As String)
            commentsUrlValue = value
        End Set
    End Property
    Private commentsUrlValue As String

    Public Overridable Property Comments() As Feed

    ''' <summary>
    ''' Does nothing in this class; subclasses can override it to fill Comments.
    ''' </summary>
    Public Overridable Sub LoadComments()

    End Sub

    Private blogTitleValue As String
    Private blogUrlValue As String
    Private blogAuthorNameValue As String

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
