' Sends blog posts to a server as metaWeblog XML-RPC calls and reports server faults as
' exceptions. The shared PublishEntry overloads pick a concrete provider through Create and call
' its publish or modify method, chosen by the isNewEntry flag. MetaWebLogPublishProvider writes
' the call body with ComposeEntry and posts it through CreateHTTPRequest. It then reads the reply
' and checks it for a result or a fault. When only a blog URL is given, ParseMetablogAPIData first
' splits it into the service endpoint and the blog id.
Imports System.IO
Imports System.Text
Imports System.Xml


Public MustInherit Class PublishProvider
    Friend Const userAgent As String = "My.Blogs"

    ''' <summary>
    ''' Subclasses implement two shapes of each operation: one takes the service endpoint and id
    ''' directly, the other takes a blog page URL and must work out both itself.
    ''' </summary>
    Public MustOverride Sub PublishEntry(ByVal Address As String, ByVal BlogId As String, _
                                    ByVal UserName As String, ByVal Password As String, _
                                    ByVal Title As String, ByVal Description As String)
    Public MustOverride Sub ModifyEntry(ByVal Address As String, ByVal BlogId As String, _
                                    ByVal UserName As String, ByVal Password As String, _
                                    ByVal Title As String, ByVal Description As String)

    Public MustOverride Sub PublishEntry(ByVal BlogURL As String, ByVal UserName As String, ByVal Password As String, _
                                    ByVal Title As String, ByVal Description As String)
    Public MustOverride Sub ModifyEntry(ByVal BlogURL As String, ByVal UserName As String, ByVal Password As String, _
                                    ByVal Title As String, ByVal Description As String)

    ''' <summary>
    ''' For edits, Blogs.EditEntry passes the post id in the blogId position, so the id sent to the
    ''' server names the post rather than the blog.
    ''' </summary>
    Public Shared Sub PublishEntry(ByVal format As PublishFormat, ByVal address As String, ByVal blogId As String, _
                            ByVal userName As String, ByVal userPassword As String, _
                            ByVal entryTitle As String, ByVal entryDescription As String, _
                            ByVal isNewEntry As Boolean)
        Dim p As PublishProvider = PublishProvider.Create(format)
        If isNewEntry Then
            p.PublishEntry(address, blogId, userName, userPassword, entryTitle, entryDescription)
        Else
            p.ModifyEntry(address, blogId, userName, userPassword, entryTitle, entryDescription)
        End If
    End Sub

    Public Shared Sub PublishEntry(ByVal format As PublishFormat, ByVal address As String, _
                            ByVal userName As String, ByVal userPassword As String, _
                            ByVal entryTitle As String, ByVal entryDescription As String, _
                            ByVal isNewEntry As Boolean)
        Dim p As PublishProvider = PublishProvider.Create(format)
        If isNewEntry Then
            p.PublishEntry(address, userName, userPassword, entryTitle, entryDescription)
        Else
            p.ModifyEntry(address, userName, userPassword, entryTitle, entryDescription)
        End If
    End Sub

    Friend Shared Function Create(ByVal format As PublishFormat) As PublishProvider
        Dim p As PublishProvider = Nothing

        ' Unknown fails with a named message, and any value not listed here fails with a plain
        ' Exception, so the result is never Nothing.
        Select Case format
            Case PublishFormat.Unknown
                Throw New Exception("PublishFormat.Unknown")
            Case PublishFormat.MetaWebLog
                p = New MetaWebLogPublishProvider
            ' MoveableType is served by the same metaWeblog provider, so both formats send the
            ' same XML-RPC call.
            Case PublishFormat.MoveableType
                p = New MetaWebLogPublishProvider
            Case Else
                Throw New Exception
        End Select

        Return p
    End Function

    ''' <summary>
    ''' Returns the request with its body already written but not yet sent; the caller must call
    ''' GetResponse to send it and read the answer.
    ''' </summary>
    Protected Function CreateHTTPRequest(ByVal address As String, ByVal content As String) As System.Net.HttpWebRequest
        Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(address), System.Net.HttpWebRequest)
        ' The call is sent as the UTF-8 that ComposeEntry declares, so its length is the bytes' count.
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(content)

        Try
            ' Sends the credentials of the current security context along with the user name and
            ' password that sit inside the XML body.
            request.UseDefaultCredentials = True
            request.UserAgent = PublishProvider.userAgent
            request.Method = "POST"
            request.ContentType = "text/xml"
            request.ProtocolVersion = New Version(1, 0)

            ' A deflate-compressed answer is inflated before the caller reads the response stream.
            request.AutomaticDecompression = System.Net.DecompressionMethods.Deflate

            'write the request to the stream
            Dim stream As System.IO.Stream = request.GetRequestStream
            stream.Write(bytes, 0, bytes.Length)
            stream.Flush()
            stream.Close()

            Return request
        Catch ex As Exception
            'the XML publishing failed
        End Try

        ' Reached only when the first attempt threw. The same setup and write are repeated without
        ' the default-credentials flag, and any exception from this second attempt reaches the
        ' caller.
        request.UserAgent = PublishProvider.userAgent
        request.Method = "POST"
        request.ContentType = "text/xml"
        request.ProtocolVersion = New Version(1, 0)

        request.AutomaticDecompression = System.Net.DecompressionMethods.Deflate

        'write the request to the stream
        Dim requestStream As System.IO.Stream = request.GetRequestStream
        requestStream.Write(bytes, 0, bytes.Length)
        requestStream.Flush()
        requestStream.Close()

        Return request
    End Function

    Protected Function GetStringFromMemStream(ByVal memStream As MemoryStream) As String
        ' Skips the whole UTF-8 preamble, the three-byte byte order mark that ComposeEntry's
        ' writer puts first, and decodes the rest as UTF-8.
        Dim preamble As Integer = System.Text.Encoding.UTF8.GetPreamble().Length
        ' For a 103-byte stream the array holds 100 bytes, indexes 0 to 99, read from offset 3 to
        ' the end.
        Dim bytes(CInt(memStream.Length) - preamble - 1) As Byte
        memStream.Seek(preamble, SeekOrigin.Begin)
        memStream.Read(bytes, 0, bytes.GetLength(0))
        Return System.Text.Encoding.UTF8.GetString(bytes)
    End Function


#Region " Metablog Service classes "

    ''' <summary>
    ''' Holds the endpoint and blog id that ParseMetablogAPIData derives, for PublishInternal to
    ''' use.
    ''' </summary>
    Protected Class MetablogAPIData
        Public apiURL As String
        Public blogID As String

        Public Sub New(ByVal apiURL As String, ByVal blogID As String)
            Me.apiURL = apiURL
            Me.blogID = blogID
        End Sub
    End Class

    Protected Function ParseMetablogAPIData(ByVal blogURL As String) As MetablogAPIData
        Dim apiURL As String = ""
        Dim blogID As String = ""

        If Uri.IsWellFormedUriString(blogURL, UriKind.Absolute) Then
            Dim uri As New Uri(blogURL)

            apiURL = uri.GetLeftPart(UriPartial.Path)
            If uri.Segments.GetLength(0) > 1 Then
                Dim seg As Integer = uri.Segments.GetLength(0)
                Dim ext As String = IO.Path.GetExtension(blogURL)
                If ext <> "" Then
                    apiURL = apiURL.Replace(uri.Segments(seg - 1), "")
                    seg = seg - 1
                End If
                If seg > 1 Then
                    blogID = uri.Segments(seg - 1)
                    ' Only the trailing segment is removed, so a parent of the same name stays.
                    apiURL = apiURL.Remove(apiURL.LastIndexOf(blogID))
                    blogID = blogID.Trim("/"c)
                    ' An empty MetablogAPIEndpoint setting falls back to metablog.aspx; any other
                    ' value is appended in its place, next to the blog's parent directory.
                    If My.Settings.MetablogAPIEndpoint = "" Then
                        apiURL = apiURL + "metablog.aspx"
                    Else
                        apiURL = apiURL + My.Settings.MetablogAPIEndpoint
                    End If
                    Return New MetablogAPIData(apiURL, blogID)
                Else : Throw New ArgumentException("No blog directory was passed, so there is no blog id.", "BlogURL")
                End If
            Else : Throw New ArgumentException("No blog directory was passed, so there is no blog id.", "BlogURL")
            End If

        Else : Throw New ArgumentException("The url passed was not a valid URI.", "BlogURL")
        End If
    End Function

#End Region

End Class

''' <summary>
''' Implements both shapes of publish and modify over metaWeblog.newPost and metaWeblog.editPost;
''' all four overrides end in the endpoint-and-id PublishInternal.
''' </summary>
Public Class MetaWebLogPublishProvider
    Inherits PublishProvider

    Public Overrides Sub ModifyEntry(ByVal serviceAPIURL As String, ByVal blogId As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(serviceAPIURL, blogId, userName, userPassword, entryTitle, entryDescription, False)
    End Sub

    Public Overrides Sub ModifyEntry(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(blogURL, userName, userPassword, entryTitle, entryDescription, False)
    End Sub

    Public Overrides Sub PublishEntry(ByVal serviceAPIURL As String, ByVal blogId As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(serviceAPIURL, blogId, userName, userPassword, entryTitle, entryDescription, True)
    End Sub

    Public Overrides Sub PublishEntry(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(blogURL, userName, userPassword, entryTitle, entryDescription, True)
    End Sub

    ''' <summary>
    ''' Derives the endpoint and id from the page URL; a malformed URL or one with no directory
    ''' throws ArgumentException before anything is sent.
    ''' </summary>
    Friend Sub PublishInternal(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNew As Boolean)
        Dim metablogData As MetablogAPIData = ParseMetablogAPIData(blogURL)
        PublishInternal(metablogData.apiURL, metablogData.blogID, userName, userPassword, entryTitle, entryDescription, isNew)
    End Sub

    ''' <summary>
    ''' Returns normally only when the server answers 200 with a methodResponse result. Every other
    ''' outcome throws: a transport error, a non-200 status, a fault, or a reply with neither a
    ''' result nor a fault.
    ''' </summary>
    Friend Sub PublishInternal(ByVal serviceAPIURL As String, ByVal blogID As String, ByVal userName As String, _
                            ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, _
                            ByVal isNew As Boolean)

        Dim HTTPWebRes As System.Net.HttpWebResponse = Nothing
        Dim HTTPWebReq As System.Net.HttpWebRequest = Nothing

        Dim xml As String = ComposeEntry(blogID, userName, userPassword, entryTitle, entryDescription, isNew)

        HTTPWebReq = CreateHTTPRequest(serviceAPIURL, xml)
        Try
            ' Only a WebException that carries a server answer is caught, so that answer can be
            ' closed; the exception itself is rethrown unchanged.
            HTTPWebRes = CType(HTTPWebReq.GetResponse(), System.Net.HttpWebResponse)
        Catch ex As System.Net.WebException When ex.Response IsNot Nothing
            ' The answer that the exception holds keeps its connection until it is closed.
            ex.Response.Close()
            Throw
        End Try

        If HTTPWebRes.StatusCode = Net.HttpStatusCode.OK Then
            Dim postResponse As String = ""
            Dim doc As New XmlDocument
            Dim root As XmlNode

            ' With no resolver, loading the reply cannot fetch external DTDs or entities named in
            ' it.
            doc.XmlResolver = Nothing
            postResponse = New StreamReader(HTTPWebRes.GetResponseStream()).ReadToEnd()
            ' Closing the answer gives its connection back, so later calls to the server don't wait.
            HTTPWebRes.Close()

            doc.LoadXml(postResponse)

            ' The returned value is not used further; its presence alone marks success.
            root = doc.SelectSingleNode("/methodResponse/params/param/value")
            If IsNothing(root) Then
                ' An XML-RPC fault carries a struct whose faultString member holds the server's
                ' message, which becomes the exception text.
                root = doc.SelectSingleNode("/methodResponse/fault/value/struct/member[name='faultString']")

                If root Is Nothing Then
                    Throw New Exception("(unable to parse error message)")
                Else
                    Throw New Exception(root.Item("value").InnerText)
                End If
            End If

        Else
            ' The description is read before Close, because the response is released after that.
            Dim status As String = HTTPWebRes.StatusDescription
            HTTPWebRes.Close()
            Throw New Exception(status)
        End If
    End Sub

    ''' <summary>
    ''' Builds the XML-RPC body as a string. The five parameters are positional: the id, the user
    ''' name, the password, a struct with title and description, and a publish flag. A server reads
    ''' them by order, so their order must not change.
    ''' </summary>
    Friend Function ComposeEntry(ByVal id As String, ByVal userName As String, ByVal userPassword As String, _
                                ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNew As Boolean) As String
        Dim stream As New MemoryStream
        ' The UTF-8 writer puts a byte order mark first, which GetStringFromMemStream skips.
        Dim xmlw As New XmlTextWriter(stream, System.Text.Encoding.UTF8)

        xmlw.Formatting = Formatting.None

        ' Writes the XML declaration with standalone="yes".
        xmlw.WriteStartDocument(True)
        xmlw.WriteStartElement("methodCall")
        If isNew Then
            xmlw.WriteElementString("methodName", "metaWeblog.newPost")
        Else : xmlw.WriteElementString("methodName", "metaWeblog.editPost")
        End If
        xmlw.WriteStartElement("params")

        'blog id
        xmlw.WriteStartElement("param")
        xmlw.WriteStartElement("value")
        xmlw.WriteElementString("string", id)
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()

        'user name
        xmlw.WriteStartElement("param")
        xmlw.WriteStartElement("value")
        xmlw.WriteElementString("string", userName)
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()

        'user password
        xmlw.WriteStartElement("param")
        xmlw.WriteStartElement("value")
        xmlw.WriteElementString("string", userPassword)
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()

        'new entry content
        xmlw.WriteStartElement("param")
        xmlw.WriteStartElement("value")
        ' Title and description go in as bare value text, which XML-RPC reads as strings; the
        ' writer escapes characters such as < and &.
        xmlw.WriteStartElement("struct")

        xmlw.WriteStartElement("member")
        xmlw.WriteElementString("name", "title")
        xmlw.WriteElementString("value", entryTitle)
        xmlw.WriteEndElement()

        xmlw.WriteStartElement("member")
        xmlw.WriteElementString("name", "description")
        xmlw.WriteElementString("value", entryDescription)
        xmlw.WriteEndElement()

        ' Closes struct, value and param, in that order.
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()

        'do not consider this as a draft
        xmlw.WriteStartElement("param")
        xmlw.WriteStartElement("value")
        ' A value of 1 asks the server to publish the entry now rather than keep it as a draft.
        xmlw.WriteElementString("boolean", "1")
        xmlw.WriteEndElement()
        xmlw.WriteEndElement()

        xmlw.WriteEndElement()
        xmlw.WriteEndElement()
        ' The writer buffers its output, so it must be flushed before the memory stream is read.
        xmlw.Flush()

        Dim request As String
        request = GetStringFromMemStream(stream)
        ' Closing the writer closes the memory stream too, so this must come after the stream is
        ' read.
        xmlw.Close()

        Return request
    End Function

End Class
