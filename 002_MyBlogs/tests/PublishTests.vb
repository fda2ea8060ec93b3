Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test and disposes it afterwards, so every test gets its own
''' server on a fresh port and post ids start again at 1.
''' </summary>
Public Class PublishTests
    Implements IDisposable

    Private ReadOnly server As Stubs.BlogServer = StartBlogServer()
    Private ReadOnly endpoint As String = server.Url & "blogs/metablogapi.aspx"

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    <Fact>
    Public Sub PublishesByBlogUrl()
        Dim blogs As New Blogs
        ' Given a blog page URL and no blog id, the call must find the endpoint and take myblog
        ' from the path, as the stored blog id shows.
        blogs.PublishEntry(PublishFormat.MetaWebLog, server.Url & "blogs/myblog/default.aspx", "ann", "secret", "Hello", "First post")
        Assert.Equal({"myblog", "Hello", "First post"}, server.Posts("1"))
    End Sub

    <Fact>
    Public Sub PublishesByEndpointAndBlogId()
        Dim blogs As New Blogs
        ' The stub only accepts metaWeblog methods, so a stored post shows that the MoveableType
        ' format also posts with metaWeblog.newPost.
        blogs.PublishEntry(PublishFormat.MoveableType, endpoint, "other", "ann", "secret", "Hi", "Text")
        Assert.Equal({"other", "Hi", "Text"}, server.Posts("1"))
    End Sub

    <Fact>
    Public Sub PublishesThreePostsInOneRunWithTextOutsideAscii()
        Dim blogs As New Blogs
        ' Publishing runs on a task with a time limit, so a hang fails the test instead of
        ' blocking it.
        Dim publishing As Task = Task.Run(Sub()
                                              For Each title As String In {"One", "Crème brûlée", "Three"}
                                                  blogs.PublishEntry(PublishFormat.MetaWebLog, endpoint, "myblog", "ann", "secret", title, "Zürich – 5 €")
                                              Next
                                          End Sub)
        Assert.True(publishing.Wait(TimeSpan.FromSeconds(30)), "the posts were not all published")
        Assert.Equal(3, server.Posts.Count)
        ' Post 2 is the accented title; it must reach the server's XML parser with the same
        ' characters, dash and euro sign included.
        Assert.Equal({"myblog", "Crème brûlée", "Zürich – 5 €"}, server.Posts("2"))
    End Sub

    <Fact>
    Public Sub EditsAPost()
        Dim blogs As New Blogs
        blogs.PublishEntry(PublishFormat.MetaWebLog, endpoint, "myblog", "ann", "secret", "Hi", "Text")
        ' Editing post 1 keeps blog myblog and leaves a single stored post.
        blogs.EditEntry(PublishFormat.MetaWebLog, endpoint, "1", "ann", "secret", "Hi again", "New text")
        Assert.Equal({"myblog", "Hi again", "New text"}, Assert.Single(server.Posts).Value)
    End Sub

    <Fact>
    Public Sub PublishingErrorsAreThrown()
        Dim blogs As New Blogs
        Dim fault As Exception = Assert.ThrowsAny(Of Exception)(Sub() blogs.PublishEntry(PublishFormat.MetaWebLog, endpoint, "myblog", "ann", "wrong", "Hi", "Text"))
        ' The server's fault string becomes the exception message.
        Assert.Equal("Wrong user name or password", fault.Message)
        Assert.Throws(Of ArgumentException)(Sub() blogs.PublishEntry(PublishFormat.MetaWebLog, "not a url", "ann", "secret", "Hi", "Text"))
        ' A URL without a folder before default.aspx gives no blog id and is refused.
        Assert.Throws(Of ArgumentException)(Sub() blogs.PublishEntry(PublishFormat.MetaWebLog, server.Url & "default.aspx", "ann", "secret", "Hi", "Text"))
        Assert.ThrowsAny(Of Exception)(Sub() blogs.PublishEntry(PublishFormat.Unknown, endpoint, "myblog", "ann", "secret", "Hi", "Text"))
        ' None of the failed calls stored a post.
        Assert.Empty(server.Posts)
    End Sub

    <Fact>
    Public Sub AnswersOtherThanOkAreThrownWithoutHoldingTheConnection()
        Dim accepting As New Net.HttpListener
        accepting.Prefixes.Add("http://127.0.0.1:" & FreePort() & "/")
        accepting.Start()
        ' Answers each of three calls with status 202 and the body Queued, after reading the
        ' request in full.
        Task.Run(Sub()
                     For i As Integer = 1 To 3
                         Dim context As Net.HttpListenerContext = accepting.GetContext()
                         context.Request.InputStream.CopyTo(IO.Stream.Null)
                         context.Response.StatusCode = 202
                         context.Response.Close(Text.Encoding.UTF8.GetBytes("Queued"), False)
                     Next
                 End Sub)
        ' An answer left open kept its connection, so the third call waited for a free one.
        Dim blogs As New Blogs
        Dim publishing As Task = Task.Run(Sub()
                                              For i As Integer = 1 To 3
                                                  Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() blogs.PublishEntry(PublishFormat.MetaWebLog, accepting.Prefixes.First(), "myblog", "ann", "secret", "Hi", "Text"))
                                                  ' The message is the status description Accepted,
                                                  ' not the body, so answers other than OK are turned
                                                  ' into exceptions.
                                                  Assert.Equal("Accepted", ex.Message)
                                              Next
                                          End Sub)
        Dim done As Boolean = publishing.Wait(TimeSpan.FromSeconds(30))
        ' The listener is closed before the assertion, so a timed-out run does not leave it open.
        accepting.Close()
        Assert.True(done, "the third call waited for a connection")
    End Sub
End Class
