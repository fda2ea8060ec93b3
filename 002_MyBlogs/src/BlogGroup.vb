Imports System.Xml
Imports System.Globalization

''' <summary>
''' A named folder of blogs. As a List(Of BlogInfo), the group's own items are the blogs it holds.
''' </summary>
<Serializable()> _
Public Class BlogGroup
    Inherits System.Collections.Generic.List(Of BlogInfo)
    Public Property Name() As String
        Get
            Return nameValue
        End Get
        Set(ByVal value As String)
            nameValue = value
        End Set
    End Property

    Private nameValue As String

    ''' <summary>
    ''' Reads the file flat and does not track depth. A non-empty outline opens a new group, and
    ''' each self-closing outline becomes a blog in the most recent group. Nested folders therefore
    ''' end up as sibling groups. Blogs that come before any folder go into a default "Group1"
    ''' group. The method returns at the closing opml tag or at the end of input, and returns an
    ''' empty list if there are no outlines.
    ''' </summary>
    Friend Shared Function ReadOpml(ByVal url As String) As System.Collections.Generic.List(Of BlogGroup)
        Dim groupList As New System.Collections.Generic.List(Of BlogGroup)
        Dim tmpGroup As New BlogGroup
        Dim reader As XmlReader = Nothing

        tmpGroup.Name = "Group1"
        reader = XmlReader.Create(url)

        ' Closing the reader closes the file or network stream it opened, on every way out.
        Try
            While reader.Read()
                Dim text As String = String.Empty
                Dim title As String = String.Empty
                Dim xmlUrl As String = String.Empty
                Dim htmlUrl As String = String.Empty

                ' We're only looking for elements.
                If reader.NodeType = XmlNodeType.Element Then
                    ' Lets see if this is a outline element.
                    If reader.Name = "outline" Then
                        text = reader.GetAttribute("text")
                        title = reader.GetAttribute("title")
                        xmlUrl = reader.GetAttribute("xmlUrl")
                        htmlUrl = reader.GetAttribute("htmlUrl")

                        ' A folder is an outline with content; a feed is a self-closing outline.
                        If Not reader.IsEmptyElement Then
                            tmpGroup = New BlogGroup

                            ' Name the group after the text attribute, else after the title.
                            If text <> String.Empty Then
                                tmpGroup.Name = text
                            ElseIf title <> String.Empty Then
                                tmpGroup.Name = title
                            Else
                                tmpGroup.Name = "Group1"
                            End If
                            ' Add the new group.
                            groupList.Add(tmpGroup)
                        Else
                            ' A self-closing outline missing either URL is dropped.
                            If xmlUrl <> String.Empty And htmlUrl <> String.Empty Then
                                Dim blog As New BlogInfo
                                blog.Title = title
                                blog.FeedUrl = xmlUrl
                                blog.Url = htmlUrl
                                tmpGroup.Add(blog)
                                ' Contains compares by reference here. The default group is added on
                                ' its first blog, and folder groups are already in the list.
                                If Not groupList.Contains(tmpGroup) Then groupList.Add(tmpGroup)
                            End If

                        End If
                    End If

                ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "opml" Then
                    Return groupList
                End If
            End While
        Finally
            reader.Close()
        End Try

        Return groupList
    End Function

    ''' <summary>
    ''' Writes opml and body, then one outline per group with one nested outline per blog. The
    ''' target can be a local path, written through a file stream, or a URI that accepts uploads,
    ''' opened with WebClient.OpenWrite.
    ''' </summary>
    Friend Shared Sub WriteOpml(ByVal blogList As List(Of BlogGroup), ByVal url As String)

        Dim client As New System.Net.WebClient()
        Dim stream As IO.Stream = Nothing, writer As XmlWriter = Nothing
        Dim target As Uri = Nothing

        Try
            ' WebClient.OpenWrite on a file waits for a response that never comes.
            If Uri.TryCreate(url, UriKind.Absolute, target) AndAlso Not target.IsFile Then
                stream = client.OpenWrite(url)
            Else
                stream = IO.File.Create(If(target Is Nothing, url, target.LocalPath))
            End If
            writer = XmlWriter.Create(stream)

            writer.WriteStartElement("opml")
            writer.WriteStartElement("body")

            For Each group As BlogGroup In blogList
                writer.WriteStartElement("outline")
                ' The group name goes in text and the blog title in title, the attributes ReadOpml
                ' reads first, so both round-trip.
                writer.WriteAttributeString("text", group.Name)
                For Each feed As BlogInfo In group
                    writer.WriteStartElement("outline")
                    writer.WriteAttributeString("title", feed.Title)
                    writer.WriteAttributeString("htmlUrl", feed.Url)
                    writer.WriteAttributeString("xmlUrl", feed.FeedUrl)
                    writer.WriteEndElement()
                Next
                ' A group with no blogs is written with an end tag, so it is not read as a blog.
                writer.WriteFullEndElement()
            Next

            writer.WriteEndElement()
            writer.WriteEndElement()
        Catch ex As Exception
            Throw ex
        Finally
            ' The writer is closed before the stream so that its buffered output is flushed into
            ' the stream first.
            If Not writer Is Nothing Then writer.Close()
            If Not stream Is Nothing Then stream.Close()
        End Try

    End Sub

End Class
