' Stand-in for a MetaWeblog blog server, for trying and testing MyBlogs' publishing where no blog
' can be had. It answers metaWeblog.newPost and metaWeblog.editPost over XML-RPC on
' http://127.0.0.1:PORT/ and keeps the posts in memory. Start: BlogServer.exe PORT USER PASSWORD
Imports System.Net
Imports System.Xml

Public Class BlogServer
    ''' <summary>The stored posts by id: blog id, title and description.</summary>
    Public ReadOnly Posts As New Dictionary(Of String, String())
    Public ReadOnly Url As String
    Private ReadOnly listener As New HttpListener
    Private ReadOnly userName As String
    Private ReadOnly password As String

    Public Shared Sub Main(ByVal args As String())
        Dim server As New BlogServer(CInt(args(0)), args(1), args(2))
        Console.WriteLine("MetaWeblog stand-in listening on " & server.Url)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(ByVal port As Integer, ByVal userName As String, ByVal password As String)
        Me.userName = userName
        Me.password = password
        Url = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(Url)
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return ' stopped
            End Try
            Dim result As String
            Try
                result = "<params><param><value>" & Answer(context.Request.InputStream) & "</value></param></params>"
            Catch ex As Exception
                result = "<fault><value><struct><member><name>faultCode</name><value><int>4</int></value></member>" &
                    "<member><name>faultString</name><value><string>" & System.Security.SecurityElement.Escape(ex.Message) &
                    "</string></value></member></struct></value></fault>"
            End Try
            Dim body As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?><methodResponse>" & result & "</methodResponse>")
            context.Response.ContentType = "text/xml"
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>Carries out the call and returns its value; a fault is thrown with its text.</summary>
    Private Function Answer(ByVal request As IO.Stream) As String
        Dim doc As New XmlDocument
        doc.Load(request)
        Dim method As String = doc.SelectSingleNode("/methodCall/methodName").InnerText
        Dim params As XmlNodeList = doc.SelectNodes("/methodCall/params/param/value")
        ' Only newPost and editPost are served; other MetaWeblog methods, such as getPost, get a
        ' fault here.
        If method <> "metaWeblog.newPost" And method <> "metaWeblog.editPost" Then
            Throw New InvalidOperationException("Unknown method " & method)
        End If
        If params(1).InnerText <> userName Or params(2).InnerText <> password Then
            Throw New UnauthorizedAccessException("Wrong user name or password")
        End If
        Dim id As String = params(0).InnerText
        ' The fifth parameter, publish, is never read, so drafts and published posts are stored
        ' alike.
        Dim post As String() = {id, Member(params(3), "title"), Member(params(3), "description")}
        SyncLock Posts
            If method = "metaWeblog.newPost" Then
                id = (Posts.Count + 1).ToString()
            ElseIf Posts.ContainsKey(id) Then
                post(0) = Posts(id)(0) ' editPost's first value is the post id; the blog stays
            Else
                Throw New KeyNotFoundException("No post with id " & id)
            End If
            Posts(id) = post
        End SyncLock
        Console.WriteLine("Post {0} in blog {1}: {2}" & vbLf & "{3}", id, post(0), post(1), post(2))
        Return If(method = "metaWeblog.newPost", "<string>" & id & "</string>", "<boolean>1</boolean>")
    End Function

    Private Shared Function Member(ByVal struct As XmlNode, ByVal name As String) As String
        Return struct.SelectSingleNode("struct/member[name='" & name & "']/value").InnerText
    End Function
End Class
