Imports System.IO
Imports Xunit

Public Class FeedTests
    ''' <summary>
    ''' {0} is a String.Format placeholder for the first item's wfw:commentRss, so each test chooses
    ''' the comments address. Every channel part appears once; the first item carries every item
    ''' element, and the second has only a title and a dc:date.
    ''' </summary>
    Private Const RssFeedText As String = "<?xml version=""1.0""?>" &
        "<rss version=""2.0"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:wfw=""http://wellformedweb.org/CommentAPI/""><channel>" &
        "<title>Blog</title><link>http://example.com/</link><description>About</description><managingEditor>ed@example.com</managingEditor>" &
        "<category domain=""dir"">News</category>" &
        "<cloud domain=""rpc.example.com"" port=""80"" path=""/RPC2"" registerProcedure=""notify"" protocol=""xml-rpc""/>" &
        "<image><url>http://example.com/i.png</url><title>Logo</title><link>http://example.com/</link><width>88</width><height>31</height></image>" &
        "<textInput><title>Search</title><description>Find</description><name>q</name><link>http://example.com/s</link></textInput>" &
        "<skipHours><hour>1</hour><hour>2</hour></skipHours><skipDays><day>Monday</day><day>Sunday</day></skipDays>" &
        "<item><title>First</title><link>http://example.com/1</link><description>Text one</description><dc:creator>Ann</dc:creator>" &
        "<pubDate>Sat, 07 Sep 2002 00:00:01 -0500</pubDate><category domain=""tags"">vb</category><comments>http://example.com/1#c</comments>" &
        "<wfw:commentRss>{0}</wfw:commentRss><enclosure url=""http://example.com/a.mp3"" length=""123"" type=""audio/mpeg""/>" &
        "<guid isPermaLink=""false"">g1</guid><source url=""http://example.org/rss"">Origin</source></item>" &
        "<item><title>Second</title><dc:date>2002-09-08T00:00:00Z</dc:date></item>" &
        "</channel></rss>"

    ''' <summary>
    ''' GetTempFileName creates an empty file and returns its path, and the text then replaces that
    ''' content, so each call yields a separate file.
    ''' </summary>
    Friend Shared Function WriteTemp(ByVal text As String) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>The values that Read gives and that Save writes back.</summary>
    Private Shared Sub AssertRssValues(ByVal feed As Rss.RssFeed)
        Assert.Equal("Blog", feed.Title)
        Assert.Equal("http://example.com/", feed.ContentURL)
        Assert.Equal("About", feed.Description)
        Assert.Equal("ed@example.com", feed.AuthorName)
        Assert.Equal("dir", feed.Categories(0).Domain)
        Assert.Equal("News", feed.Categories(0).Value)
        Assert.Equal(80, feed.Cloud.Port)
        Assert.Equal("notify", feed.Cloud.RegisterProcedure)
        Assert.Equal("Logo", feed.Image.Title)
        Assert.Equal(31, feed.Image.Height)
        Assert.Equal("Find", feed.TextInput.Description)
        Assert.Equal("http://example.com/s", feed.TextInput.Link)
        Assert.Equal({1, 2}, feed.SkipHours.ToArray())
        Assert.Equal({DayOfWeek.Monday, DayOfWeek.Sunday}, feed.SkipDays.ToArray())
        Assert.Equal(2, feed.Entries.Count)

        Dim first As Rss.RssFeedEntry = CType(feed.Entries(0), Rss.RssFeedEntry)
        ' Each entry's Feed points back to the feed that loaded it, and BlogTitle is expected to
        ' give that feed's title.
        Assert.Same(feed, first.Feed)
        Assert.Equal("Blog", first.BlogTitle)
        Assert.Equal("First", first.Title)
        Assert.Equal("http://example.com/1", first.Url)
        Assert.Equal("Text one", first.Description)
        Assert.Equal("Ann", first.AuthorName)
        ' The -0500 offset is applied: 00:00:01 at that offset is 05:00:01 UTC.
        Assert.Equal(New Date(2002, 9, 7, 5, 0, 1), first.PublicationDate)
        Assert.Equal("tags", first.Categories(0).Domain)
        Assert.Equal("vb", first.Categories(0).Value)
        Assert.Equal("http://example.com/1#c", first.CommentsUrl)
        Assert.Equal(123, first.Enclosure.Length)
        Assert.Equal("audio/mpeg", first.Enclosure.Type)
        Assert.Equal("g1", first.Id)
        ' Guid keeps the isPermaLink attribute, while Id gives the guid's text.
        Assert.False(first.Guid.IsPermaLink)
        Assert.Equal("http://example.org/rss", first.Source.Url)
        Assert.Equal("Origin", first.Source.Value)
        Assert.Equal("Second", feed.Entries(1).Title)
    End Sub

    <Fact>
    Public Sub ReadsRss()
        ' The comments address is a plain name here. Without downloadComments it is only stored.
        Dim feed As Rss.RssFeed = CType(New Blogs().Read(WriteTemp(String.Format(RssFeedText, "c.xml"))), Rss.RssFeed)
        AssertRssValues(feed)
        Assert.Equal("c.xml", feed.Entries(0).CommentRss)
        ' A dc:date ending in Z parses to midnight UTC, so this entry gets a date even though it
        ' has no pubDate.
        Assert.Equal(New Date(2002, 9, 8), feed.Entries(1).PublicationDate)
        ' With no downloadComments argument, comments are not loaded and Comments stays Nothing.
        Assert.Null(feed.Entries(0).Comments)
    End Sub

    <Fact>
    Public Sub SavedRssReadsBack()
        Dim path As String = WriteTemp(String.Format(RssFeedText, ""))
        ' The pubDate is written with English names whatever the user's culture.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under fr-FR, culture-formatted day and month names would not be English. FormatDate uses
        ' en-US, so ParseDate, which reads with the invariant culture, accepts the written
        ' pubDate.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            ' The saved feed overwrites the file it was read from, so the second Read sees only
            ' what Save wrote.
            Call New Blogs().Read(path).Save(path)
        Finally
            ' The culture is restored in Finally so later tests on this thread do not run in
            ' French, even if Read or Save throws.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        AssertRssValues(CType(New Blogs().Read(path), Rss.RssFeed))
    End Sub

    <Fact>
    Public Sub ReadsSelfClosingPartsAndWhatFollowsThem()
        ' The parts here are empty self-closing elements, one with an unknown attribute and its
        ' attributes out of order, and more elements follow each of them inside the item.
        Dim path As String = WriteTemp("<rss version=""2.0""><channel><title>Blog</title><skipDays/>" &
            "<item><enclosure type=""audio/mpeg"" extra=""x"" url=""http://example.com/a.mp3""/><title>First</title>" &
            "<guid isPermaLink=""false""/><source url=""http://example.org/rss""/><link>http://example.com/1</link></item>" &
            "<item><title>Second</title></item></channel></rss>")
        ' A part that looked for an end tag it doesn't have read on forever.
        Dim reading As Task(Of Feed) = Task.Run(Function() New Blogs().Read(path))
        ' A Wait with a timeout turns a hang into a failing assertion, instead of a test run that
        ' never ends.
        Assert.True(reading.Wait(TimeSpan.FromSeconds(10)), "the feed was not read")
        Dim feed As Rss.RssFeed = CType(reading.Result, Rss.RssFeed)
        ' An empty skipDays still creates a SkipDays object, and Assert.Empty needs it to exist
        ' with no days.
        Assert.Empty(feed.SkipDays)
        ' Both items are read, so no self-closing part swallowed the elements after it.
        Assert.Equal({"First", "Second"}, feed.Entries.Select(Function(e) e.Title).ToArray())
        Dim first As Rss.RssFeedEntry = CType(feed.Entries(0), Rss.RssFeedEntry)
        Assert.Equal("http://example.com/a.mp3", first.Enclosure.Url)
        Assert.False(first.Guid.IsPermaLink)
        Assert.Equal("http://example.org/rss", first.Source.Url)
        Assert.Equal("http://example.com/1", first.Url)
    End Sub

    <Fact>
    Public Sub ContentThatIsNoFeedFails()
        ' ThrowsAny accepts any exception type. The page holds none of "<rss", "<rdf" or "<feed",
        ' so it is refused, and the message must name the three formats.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() New Blogs().Read(WriteTemp("<html><body>no feed</body></html>")))
        Assert.Contains("not valid RSS 2, RDF 1 or Atom", ex.Message)
    End Sub

    <Fact>
    Public Sub ReadWithCommentsLoadsEachCommentFeed()
        ' The comments feed is a separate RSS file whose path becomes the first item's commentRss.
        Dim comments As String = WriteTemp("<rss version=""2.0""><channel><title>Comments</title><item><title>Nice</title></item></channel></rss>")
        ' True asks for comments to be loaded. The second item has no commentRss and is expected
        ' to keep Nothing.
        Dim feed As Feed = New Blogs().Read(WriteTemp(String.Format(RssFeedText, comments)), True)
        Assert.Equal("Nice", feed.Entries(0).Comments.Entries(0).Title)
        Assert.Null(feed.Entries(1).Comments)
    End Sub

    <Fact>
    Public Sub ReadLeavesOutEntriesBeforeTheSubscriptionDate()
        ' The subscription date is noon. The first item, at 05:00:01 UTC that day, is left out,
        ' while the second, at midnight of the next day, is kept.
        Dim feed As Feed = New Blogs().Read(WriteTemp(String.Format(RssFeedText, "")), False, New Date(2002, 9, 7, 12, 0, 0))
        Assert.Equal("Second", Assert.Single(feed.Entries).Title)
    End Sub

    <Fact>
    Public Sub RefreshReadsAgainAndTellsOfErrors()
        Dim path As String = WriteTemp("<rss version=""2.0""><channel><title>Old</title><item><title>A</title></item></channel></rss>")
        Dim feed As Feed = New Blogs().Read(path)
        Dim updated As FeedUpdatedArgs = Nothing, failed As FeedErrorArgs = Nothing
        AddHandler feed.FeedUpdated, Sub(sender, e) updated = e
        AddHandler feed.FeedError, Sub(sender, e) failed = e

        File.WriteAllText(path, "<rss version=""2.0""><channel><title>New</title><item><title>B</title></item><item><title>C</title></item></channel></rss>")
        ' Refresh downloads the stored Url again and fills the same object. The event therefore
        ' carries this feed, and Fill's Clear replaces the entries instead of adding to them.
        feed.Refresh()
        Assert.Same(feed, updated.NewFeed)
        Assert.Equal("New", feed.Title)
        Assert.Equal({"B", "C"}, feed.Entries.Select(Function(e) e.Title).ToArray())
        Assert.Null(failed)

        ' The cut text still holds "<rss", but Refresh keeps the RssFeed it has. The unclosed
        ' elements make the XmlReader throw, and Refresh turns that exception into FeedError.
        File.WriteAllText(path, "<rss><channel><title>cut")
        feed.Refresh()
        Assert.Same(feed, failed.ErrorFeed)
        Assert.False(String.IsNullOrEmpty(failed.ErrorString))
    End Sub

    <Fact>
    Public Sub ParseDateReadsRfc822AndW3cDates()
        ' "GMT" is turned into " +00:00" before parsing, so the time is unchanged.
        Assert.Equal(New Date(2002, 9, 7, 0, 0, 1), Feed.ParseDate("Sat, 07 Sep 2002 00:00:01 GMT"))
        ' "-0500" becomes "-05:00", which DateTimeOffset reads, and five hours are added to reach
        ' UTC.
        Assert.Equal(New Date(2002, 9, 7, 5, 0, 1), Feed.ParseDate("Sat, 07 Sep 2002 00:00:01 -0500"))
        Assert.Equal(New Date(2002, 9, 7, 0, 0, 1), Feed.ParseDate("2002-09-07T00:00:01Z"))
        ' 18:30:02 at +01:00 is 17:30:02 UTC.
        Assert.Equal(New Date(2003, 12, 13, 17, 30, 2), Feed.ParseDate("2003-12-13T18:30:02+01:00"))
        ' A date without time or zone is taken as UTC through AssumeUniversal, which gives
        ' midnight.
        Assert.Equal(New Date(2002, 9, 7), Feed.ParseDate("2002-09-07"))
        ' Text that fails TryParse gives Date.MinValue rather than an exception.
        Assert.Equal(Date.MinValue, Feed.ParseDate("not a date"))
    End Sub
    ''' <summary>
    ''' The channel holds the image and textinput only as empty rdf:resource references, and lists
    ''' items in an rdf:Seq. The full image, item and textinput follow the channel at the top level,
    ''' where RdfFeed.Load reads them.
    ''' </summary>
    Private Const RdfFeedText As String = "<?xml version=""1.0""?>" &
        "<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/"" xmlns:dc=""http://purl.org/dc/elements/1.1/"">" &
        "<channel rdf:about=""http://example.com/""><title>Rdf Blog</title><link>http://example.com/</link><description>About</description>" &
        "<dc:creator>Ann</dc:creator><image rdf:resource=""http://example.com/i.png""/>" &
        "<items><rdf:Seq><rdf:li rdf:resource=""http://example.com/1""/></rdf:Seq></items><textinput rdf:resource=""http://example.com/s""/></channel>" &
        "<image rdf:about=""http://example.com/""><url>http://example.com/i.png</url><title>Logo</title><link>http://example.com/</link></image>" &
        "<item rdf:about=""http://example.com/1""><title>First</title><link>http://example.com/1</link><description>Text one</description>" &
        "<dc:creator>Bob</dc:creator><dc:date>2002-09-07T00:00:01Z</dc:date><dc:subject>VB</dc:subject><dc:publisher>Pub</dc:publisher></item>" &
        "<textinput rdf:about=""http://example.com/s""><title>Search</title><description>Find</description><name>q</name><link>http://example.com/s</link></textinput>" &
        "</rdf:RDF>"

    Private Shared Sub AssertRdfValues(ByVal feed As Rdf.RdfFeed)
        Assert.Equal("Rdf Blog", feed.Title)
        Assert.Equal("http://example.com/", feed.ContentURL)
        Assert.Equal("About", feed.Description)
        Assert.Equal("Ann", feed.AuthorName)
        Assert.Equal("Logo", feed.Image.Title)
        ' These values come from the top-level image, since Load skips the empty reference inside
        ' the channel.
        Assert.Equal("http://example.com/i.png", feed.Image.Url)
        Assert.Equal("Search", feed.TextInput.Title)
        Assert.Equal("q", feed.TextInput.Name)
        ' Single holds because the rdf:li reference inside items is not read as an entry; items is
        ' skipped whole.
        Dim entry As Rdf.RdfFeedEntry = CType(Assert.Single(feed.Entries), Rdf.RdfFeedEntry)
        Assert.Equal("Rdf Blog", entry.BlogTitle)
        Assert.Equal("First", entry.Title)
        Assert.Equal("http://example.com/1", entry.Url)
        Assert.Equal("Text one", entry.Description)
        Assert.Equal("Bob", entry.dcCreator)
        Assert.Equal(New Date(2002, 9, 7, 0, 0, 1), entry.dcDate)
        Assert.Equal("VB", entry.dcSubject)
        Assert.Equal("Pub", entry.dcPublisher)
    End Sub

    <Fact>
    Public Sub ReadsRdf()
        AssertRdfValues(CType(New Blogs().Read(WriteTemp(RdfFeedText)), Rdf.RdfFeed))
    End Sub

    <Fact>
    Public Sub SavedRdfReadsBack()
        Dim path As String = WriteTemp(RdfFeedText)
        ' Save writes the top-level parts and the namespace declarations that the second Read
        ' needs to find the same values.
        Call New Blogs().Read(path).Save(path)
        AssertRdfValues(CType(New Blogs().Read(path), Rdf.RdfFeed))
    End Sub

    ' No whitespace follows the generator, so a Read too many would step into the entry.
    Private Const AtomFeedText As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<feed version=""0.3"" xmlns=""http://purl.org/atom/ns#""><title>Atom Blog</title>" &
        "<link rel=""alternate"" type=""text/html"" href=""http://example.com/""/><author><name>Ann</name><email>ann@example.com</email></author>" &
        "<generator url=""http://example.com/gen"" version=""1.0"">Gen</generator><entry><title>First</title>" &
        "<link rel=""alternate"" type=""text/html"" href=""http://example.com/1""/><id>tag:example.com,2003:1</id><created>2003-12-13T18:30:02Z</created>" &
        "<summary>Text one</summary></entry></feed>"

    Private Shared Sub AssertAtomValues(ByVal feed As Atom.AtomFeed)
        Assert.Equal("Atom Blog", feed.Title)
        Assert.Equal("http://example.com/", feed.ContentURL)
        Assert.Equal("alternate", feed.Link.Rel)
        ' AuthorName is copied from the author element's name, while Author keeps the whole
        ' element.
        Assert.Equal("Ann", feed.AuthorName)
        Assert.Equal("ann@example.com", feed.Author.Email)
        Assert.Equal("Gen", feed.Generator.Content)
        Assert.Equal("1.0", feed.Generator.Version)
        Dim entry As FeedEntry = Assert.Single(feed.Entries)
        Assert.Equal("Atom Blog", entry.BlogTitle)
        Assert.Equal("First", entry.Title)
        Assert.Equal("http://example.com/1", entry.Url)
        Assert.Equal("tag:example.com,2003:1", entry.Id)
        Assert.Equal("Text one", entry.Description)
        ' ToUniversalTime lets the check pass whether PublicationDate comes back in UTC or in
        ' local time.
        Assert.Equal(New Date(2003, 12, 13, 18, 30, 2), entry.PublicationDate.ToUniversalTime())
    End Sub

    <Fact>
    Public Sub ReadsAtom()
        AssertAtomValues(CType(New Blogs().Read(WriteTemp(AtomFeedText)), Atom.AtomFeed))
    End Sub

    <Fact>
    Public Sub SavedAtomReadsBack()
        Dim path As String = WriteTemp(AtomFeedText)
        ' Outside UTC the dates are read in local time, and must be saved in GMT.
        Dim zone As String = Environment.GetEnvironmentVariable("TZ")
        ' Where the runtime takes the local zone from TZ, this moves the test away from UTC.
        ' ClearCachedData makes TimeZoneInfo.Local pick up the change.
        Environment.SetEnvironmentVariable("TZ", "Europe/Berlin")
        TimeZoneInfo.ClearCachedData()
        Try
            Call New Blogs().Read(path).Save(path)
            ' The assertions stay inside Try so they run under the changed zone.
            AssertAtomValues(CType(New Blogs().Read(path), Atom.AtomFeed))
        Finally
            ' Restoring TZ and clearing the cache again returns later tests to the original zone.
            Environment.SetEnvironmentVariable("TZ", zone)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub
End Class
