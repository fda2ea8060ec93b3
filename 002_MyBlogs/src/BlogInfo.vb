''' <summary>
''' Plain holder for one blog: its title, site address and feed address. BlogGroup fills these from,
''' and writes them to, the title, htmlUrl and xmlUrl attributes of an OPML outline element.
''' </summary>
<Serializable()> _
Public Class BlogInfo

    Public Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal value As String)
            titleValue = value
        End Set
    End Property
    Private titleValue As String

    Public Property Url() As String
        Get
            Return urlValue
        End Get
        Set(ByVal value As String)
            urlValue = value
        End Set
    End Property
    Private urlValue As String

    Public Property FeedUrl() As String
        Get
            Return feedURLValue
        End Get
        Set(ByVal value As String)
            feedURLValue = value
        End Set
    End Property

    Private feedURLValue As String
End Class
