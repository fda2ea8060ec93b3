Imports System.Xml

Namespace Rdf
    ''' <summary>
    ''' An RDF (RSS 1.0) feed: the channel's values, the top-level image and textinput, and one
    ''' RdfFeedEntry per item.
    ''' </summary>
    Public Class RdfFeed
        Inherits Feed

        Friend Const rdfNamespace As String = "http://www.w3.org/1999/02/22-rdf-syntax-ns#"
        Friend Const rssNamespace As String = "http://purl.org/rss/1.0/"

        Public Property Image() As Image
        Public Property TextInput() As TextInput

        ''' <summary>
        ''' Reads the document from the reader's start. The channel's own image and textinput are
        ''' empty references to the top-level ones, and items, holding only rdf:Seq, is skipped.
        ''' </summary>
        Friend Overrides Sub Load(ByVal xml As XmlReader)
            Image = Nothing
            TextInput = Nothing
            Do
                If xml.NodeType <> XmlNodeType.Element Then
                    If Not xml.Read() Then Exit Do
                Else
                    Select Case xml.Name
                        Case "rdf:RDF", "channel"
                            xml.Read()
                        Case "title"
                            Title = xml.ReadElementContentAsString()
                        Case "link"
                            ContentURL = xml.ReadElementContentAsString()
                        Case "description"
                            Description = xml.ReadElementContentAsString()
                        Case "dc:creator"
                            AuthorName = xml.ReadElementContentAsString()
                        Case Image.imageElement
                            If xml.IsEmptyElement Then
                                xml.Skip()
                            Else
                                Image = New Image
                                Image.Load(xml)
                            End If
                        Case TextInput.textInputElement, "textinput"
                            If xml.IsEmptyElement Then
                                xml.Skip()
                            Else
                                TextInput = New TextInput
                                TextInput.Load(xml)
                            End If
                        Case RdfFeedEntry.itemElement
                            Dim entry As New RdfFeedEntry
                            entry.Load(xml)
                            Entries.Add(entry)
                        Case Else
                            xml.Skip()
                    End Select
                End If
            Loop
        End Sub

        ''' <summary>
        ''' The root declares the rdf and dc prefixes and the RSS 1.0 default namespace, which the
        ''' Save methods of the entries, Image and TextInput rely on.
        ''' </summary>
        Friend Overrides Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement("rdf", "RDF", rdfNamespace)
            xml.WriteAttributeString("xmlns", rssNamespace)
            xml.WriteAttributeString("xmlns", "dc", Nothing, dcNamespace)
            xml.WriteStartElement("channel")
            xml.WriteAttributeString("rdf", "about", Nothing, ContentURL)
            xml.WriteElementString("title", Title)
            xml.WriteElementString("link", ContentURL)
            xml.WriteElementString("description", Description)
            If AuthorName <> String.Empty Then xml.WriteElementString("creator", dcNamespace, AuthorName)
            xml.WriteEndElement() 'channel
            If Image IsNot Nothing Then Image.Save(xml)
            For Each entry As RdfFeedEntry In Entries
                entry.Save(xml)
            Next
            If TextInput IsNot Nothing Then TextInput.Save(xml)
            xml.WriteEndElement() 'rdf:RDF
        End Sub
    End Class
End Namespace
