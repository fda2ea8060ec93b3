Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' The class each format's feed derives from. Read chooses the format from the content; the
''' format's class loads and saves its own elements through the Load and Save methods of its parts.
''' </summary>
Public MustInherit Class Feed
    ''' <summary>The Dublin Core namespace, of dc:creator and dc:date.</summary>
    Friend Const dcNamespace As String = "http://purl.org/dc/elements/1.1/"

    Public Property Title() As String
    Public Property ContentURL() As String
    Public Property AuthorName() As String
    Public Property Description() As String

    ''' <summary>
    ''' The address Read found the feed at; Refresh reads it again from there.
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return urlValue
        End Get
    End Property
    Private urlValue As String
    Private downloadComments As Boolean
    Private subscriptionDate As Date

    Public ReadOnly Property Entries() As FeedEntryList
        Get
            Return entriesValue
        End Get
    End Property
    Private entriesValue As New FeedEntryList

    Public Event FeedUpdated(ByVal sender As Object, ByVal e As FeedUpdatedArgs)
    Public Event FeedError(ByVal sender As Object, ByVal e As FeedErrorArgs)

    Friend MustOverride Sub Load(ByVal xml As XmlReader)
    Friend MustOverride Sub Save(ByVal xml As XmlWriter)

    Public Shared Function Read(ByVal url As String) As Feed
        Return Read(url, False)
    End Function

    Public Shared Function Read(ByVal url As String, ByVal downloadComments As Boolean) As Feed
        Return Read(url, downloadComments, Date.MinValue)
    End Function

    ''' <summary>
    ''' Content holding "&lt;rss" is RSS 2.0, "&lt;rdf" RDF and "&lt;feed" Atom. Entries published
    ''' before subscriptionDate are left out; with downloadComments each kept entry loads its
    ''' comments.
    ''' </summary>
    Public Shared Function Read(ByVal url As String, ByVal downloadComments As Boolean, ByVal subscriptionDate As Date) As Feed
        Dim content As Byte() = Download(url)
        Dim text As String = System.Text.Encoding.UTF8.GetString(content)
        Dim result As Feed

        If text.Contains("<rss") Then
            result = New Rss.RssFeed
        ElseIf text.Contains("<rdf") Then
            result = New Rdf.RdfFeed
        ElseIf text.Contains("<feed") Then
            result = New Atom.AtomFeed
        Else
            Throw New FormatException(My.Resources.InvalidContent)
        End If

        result.urlValue = url
        result.downloadComments = downloadComments
        result.subscriptionDate = subscriptionDate
        result.Fill(content)
        Return result
    End Function

    ''' <summary>
    ''' Reads the feed again, replacing its values and entries. An error raises FeedError instead
    ''' of being thrown.
    ''' </summary>
    Public Sub Refresh()
        Try
            Fill(Download(Url))
        Catch ex As Exception
            RaiseEvent FeedError(Me, New FeedErrorArgs(Me, ex.Message))
            Return
        End Try
        RaiseEvent FeedUpdated(Me, New FeedUpdatedArgs(Me))
    End Sub

    ''' <summary>
    ''' Writes the feed to a local file in its own format.
    ''' </summary>
    Public Sub Save(ByVal path As String)
        Using xml As XmlWriter = XmlWriter.Create(path)
            Save(xml)
        End Using
    End Sub

    Private Sub Fill(ByVal content As Byte())
        Entries.Clear()
        ' The reader takes the encoding from the document itself.
        Using xml As XmlReader = XmlReader.Create(New IO.MemoryStream(content))
            Load(xml)
        End Using
        Entries.RemoveAll(Function(entry) entry.PublicationDate < subscriptionDate)
        For Each entry As FeedEntry In Entries
            entry.Feed = Me
            If downloadComments Then entry.LoadComments()
        Next
    End Sub

    Private Shared Function Download(ByVal url As String) As Byte()
        If IO.File.Exists(url) Then Return IO.File.ReadAllBytes(url)
        Using client As New System.Net.WebClient
            Return client.DownloadData(url)
        End Using
    End Function

    ''' <summary>
    ''' Reads the RFC 822 dates of pubDate and the W3C dates of dc:date, and returns them in UTC.
    ''' Text that is no date gives Date.MinValue, the mark the entries use for no date.
    ''' </summary>
    Public Shared Function ParseDate(ByVal text As String) As Date
        ' DateTimeOffset reads "+01:00", but not RFC 822's "+0100", "GMT" or "UT".
        Dim value As String = Regex.Replace(text.Trim(), "\s(GMT|UTC?)$", " +00:00")
        value = Regex.Replace(value, "([+-]\d\d)(\d\d)$", "$1:$2")
        Dim result As DateTimeOffset
        If DateTimeOffset.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal, result) Then
            Return result.UtcDateTime
        End If
        Return Date.MinValue
    End Function

    ''' <summary>
    ''' Writes a date as RFC 1123 text in GMT, with the en-US culture's English day and month names
    ''' (user overrides off), so the text is the same on every machine.
    ''' </summary>
    Friend Shared Function FormatDate(ByVal value As Date) As String
        Dim culture As New CultureInfo("en-US", False)
        Return value.ToUniversalTime().ToString(culture.DateTimeFormat.RFC1123Pattern, culture)
    End Function
End Class
