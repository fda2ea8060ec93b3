Imports System.Xml

Namespace Atom
    ''' <summary>
    ''' An Atom 0.3 feed: title, link, author and generator, and one AtomFeedEntry per entry.
    ''' ContentURL is the link's Href and AuthorName the author's Name.
    ''' </summary>
    Public Class AtomFeed
        Inherits Feed

        Friend Const atomNamespace As String = "http://purl.org/atom/ns#"

        Public Property Link() As Link
        Public Property Author() As Person
        Public Property Generator() As Generator

        ''' <summary>
        ''' Reads the document from the reader's start; unknown elements are skipped whole.
        ''' </summary>
        Friend Overrides Sub Load(ByVal xml As XmlReader)
            ' These are cleared because Refresh loads into the same object, and a document without
            ' these parts would otherwise keep the old ones. Feed.Fill has already emptied the
            ' entries.
            Link = Nothing
            Author = Nothing
            Generator = Nothing
            ' Non-element nodes are stepped over one Read at a time, and the loop ends when Read
            ' finds no more nodes. Each case below must move the reader forward, or the loop would
            ' meet the same element again.
            Do
                If xml.NodeType <> XmlNodeType.Element Then
                    If Not xml.Read() Then Exit Do
                Else
                    Select Case xml.Name
                        Case "feed"
                            ' Reading into the root, rather than skipping it, lets this same loop
                            ' handle its children.
                            xml.Read()
                        Case "title"
                            Title = xml.ReadElementContentAsString()
                        Case Link.linkElement
                            Link = New Link
                            Link.Load(xml)
                            ' The link's Href fills the base ContentURL, the address every Feed
                            ' exposes.
                            ContentURL = Link.Href
                        Case "author"
                            Author = New Person("author")
                            Author.Load(xml)
                            AuthorName = Author.Name
                        Case Generator.generatorElement
                            Generator = New Generator
                            Generator.Load(xml)
                        Case AtomFeedEntry.entryElement
                            Dim entry As New AtomFeedEntry
                            entry.Load(xml)
                            Entries.Add(entry)
                        Case Else
                            ' Skip jumps over the whole unknown element, children included.
                            xml.Skip()
                    End Select
                End If
            Loop
        End Sub

        Friend Overrides Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement("feed", atomNamespace)
            xml.WriteAttributeString("version", "0.3")
            xml.WriteElementString("title", Title)
            ' Each part is written only when present, in the order title, link, author, generator,
            ' entries.
            If Link IsNot Nothing Then Link.Save(xml)
            If Author IsNot Nothing Then Author.Save(xml)
            If Generator IsNot Nothing Then Generator.Save(xml)
            For Each entry As AtomFeedEntry In Entries
                entry.Save(xml)
            Next
            xml.WriteEndElement() 'feed
        End Sub
    End Class
End Namespace
