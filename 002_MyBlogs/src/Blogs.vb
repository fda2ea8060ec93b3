Imports MyBlogs.Rdf

''' <summary>
''' Defines the class that provides access points to the different
''' operations provided by MyBlogs.
''' </summary>
''' <example>
''' This sample shows how to publish an entry in a blog.
''' <code>
''' Dim BlogClient As New MyBlogs.Blogs 
''' BlogClient.PublishEntry(PublishFormat.MetaWebLog, BlogURL, UserName, UserPassword, EntryTitle, EntryDescription)
''' </code>
''' </example>
''' <remarks>
''' Want to add new services? Just add new methods in this class and it will be accessible thru the <seealso cref="My.MyBlogs"></seealso> class.
''' </remarks>
Public Class Blogs
    ''' <summary>Use this overload to specify no downloading comments</summary>
    Public Function Read(ByVal feedURL As String) As Feed
        ' Reads the feed without downloading its comments.
        Return Feed.Read(feedURL)
    End Function

    ''' <summary>Use this overload to specify the downloading comments</summary>
    Public Function Read(ByVal feedURL As String, ByVal downloadComments As Boolean) As Feed
        Return Feed.Read(feedURL, downloadComments)
    End Function

    ''' <summary>Use this overload to specify the downloading comments and a subscriptionDate</summary>
    Public Function Read(ByVal feedURL As String, ByVal downloadComments As Boolean, ByVal subscriptionDate As DateTime) As Feed
        Return Feed.Read(feedURL, downloadComments, subscriptionDate)
    End Function

    ''' <summary>
    ''' The provider splits blogURL into the service endpoint and the blog id, so the URL must
    ''' name a blog directory. True makes this a new post.
    ''' </summary>
    Public Sub PublishEntry(ByVal format As PublishFormat, ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishProvider.PublishEntry(format, blogURL, userName, userPassword, entryTitle, entryDescription, True)
    End Sub

    ''' <summary>
    ''' Use this overload when the service endpoint and blog id are already known. Nothing is
    ''' derived from a URL.
    ''' </summary>
    Public Sub PublishEntry(ByVal format As PublishFormat, ByVal serviceAPIURL As String, ByVal blogID As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishProvider.PublishEntry(format, serviceAPIURL, blogID, userName, userPassword, entryTitle, entryDescription, True)
    End Sub

    ''' <summary>
    ''' blogURL is sent unchanged as the endpoint. postID fills the first parameter slot, which
    ''' editPost reads as the post id. False selects an edit.
    ''' </summary>
    Public Sub EditEntry(ByVal format As PublishFormat, ByVal blogURL As String, ByVal postID As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishProvider.PublishEntry(format, blogURL, postID, userName, userPassword, entryTitle, entryDescription, False)
    End Sub

    Public Function ReadOpml(ByVal opmlURL As String) As List(Of BlogGroup)
        Return BlogGroup.ReadOpml(opmlURL)
    End Function

    Public Sub WriteOpml(ByVal blogList As List(Of BlogGroup), ByVal opmlURL As String)
        BlogGroup.WriteOpml(blogList, opmlURL)
    End Sub

End Class
