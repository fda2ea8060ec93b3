Imports System.IO
Imports Xunit

Public Class OpmlTests
    <Fact>
    Public Sub ReadsGroupsOfBlogs()
        ' The outline tree puts one blog at the top level, then a Tech outline holding blog B, a
        ' blog without xmlUrl and a Deep outline holding blog D.
        Dim groups As List(Of BlogGroup) = New Blogs().ReadOpml(FeedTests.WriteTemp(
            "<opml version=""1.0""><body>" &
            "<outline title=""Loose"" htmlUrl=""http://a.example/"" xmlUrl=""http://a.example/rss""/>" &
            "<outline text=""Tech""><outline title=""B"" htmlUrl=""http://b.example/"" xmlUrl=""http://b.example/rss""/>" &
            "<outline title=""No feed"" htmlUrl=""http://c.example/""/>" &
            "<outline title=""Deep""><outline title=""D"" htmlUrl=""http://d.example/"" xmlUrl=""http://d.example/rss""/></outline>" &
            "</outline></body></opml>"))
        ' The expected groups show that the loose top-level blog lands in a group named Group1,
        ' and that Deep becomes its own group after Tech instead of staying inside it.
        Assert.Equal({"Group1", "Tech", "Deep"}, groups.Select(Function(g) g.Name).ToArray())
        Assert.Equal("http://a.example/rss", Assert.Single(groups(0)).FeedUrl)
        ' Tech holds only B, so the outline without xmlUrl is not read as a blog.
        Assert.Equal("B", Assert.Single(groups(1)).Title)
        Assert.Equal("http://d.example/", Assert.Single(groups(2)).Url)
    End Sub

    <Fact>
    Public Sub WrittenFileReadsBack()
        Dim group As New BlogGroup With {.Name = "Friends"}
        group.Add(New BlogInfo With {.Title = "Ann", .Url = "http://ann.example/", .FeedUrl = "http://ann.example/rss"})
        group.Add(New BlogInfo With {.Title = "Bob", .Url = "http://bob.example/", .FeedUrl = "http://bob.example/atom"})
        ' The empty file only supplies a path; WriteOpml replaces its content, as the read-back
        ' below shows.
        Dim path As String = FeedTests.WriteTemp("")

        Call New Blogs().WriteOpml(New List(Of BlogGroup) From {group}, path)

        Dim back As BlogGroup = Assert.Single(New Blogs().ReadOpml(path))
        Assert.Equal("Friends", back.Name)
        ' The order of the blogs and all three of their fields survive the write and the read.
        Assert.Equal({"Ann", "Bob"}, back.Select(Function(b) b.Title).ToArray())
        Assert.Equal({"http://ann.example/", "http://bob.example/"}, back.Select(Function(b) b.Url).ToArray())
        Assert.Equal({"http://ann.example/rss", "http://bob.example/atom"}, back.Select(Function(b) b.FeedUrl).ToArray())
        ' ReadOpml has closed the file, so the list can be written back where it came from.
        Call New Blogs().WriteOpml(New List(Of BlogGroup) From {back}, path)
    End Sub
End Class
