Imports System.Xml

Namespace Rss
    ''' <summary>
    ''' An RSS 2.0 feed: the values of rss/channel, its parts through their own classes, and one
    ''' RssFeedEntry per item.
    ''' </summary>
    Public Class RssFeed
        Inherits Feed

        ''' <summary>
        ''' Load replaces Categories with a new list and sets every other part to Nothing until its
        ''' element is met. After a load, Nothing means the channel had no such element.
        ''' </summary>
        Public Property Categories() As List(Of Category)
        Public Property Cloud() As Cloud
        Public Property Image() As Image
        Public Property TextInput() As TextInput
        Public Property SkipHours() As SkipHours
        Public Property SkipDays() As SkipDays

        ''' <summary>
        ''' Reads the document from the reader's start. The parts of an earlier load are dropped
        ''' first, and unknown elements are skipped whole.
        ''' </summary>
        Friend Overrides Sub Load(ByVal xml As XmlReader)
            ' Everything is reset first because Refresh reloads the same object. Without this, a
            ' refreshed channel that drops a part would keep the old one.
            Categories = New List(Of Category)
            Cloud = Nothing
            Image = Nothing
            TextInput = Nothing
            SkipHours = Nothing
            SkipDays = Nothing
            Do
                ' Non-element nodes are stepped over one Read at a time until the document ends.
                ' Each case must move the reader forward, or the loop would handle the same
                ' element again.
                If xml.NodeType <> XmlNodeType.Element Then
                    If Not xml.Read() Then Exit Do
                Else
                    Select Case xml.Name
                        Case "rss", "channel"
                            ' rss and channel are read into, not skipped, so their children come
                            ' through this same loop.
                            xml.Read()
                        Case "title"
                            Title = xml.ReadElementContentAsString()
                        Case "link"
                            ContentURL = xml.ReadElementContentAsString()
                        Case "description"
                            Description = xml.ReadElementContentAsString()
                        Case "managingEditor"
                            ' managingEditor is the channel's author and fills the base
                            ' AuthorName.
                            AuthorName = xml.ReadElementContentAsString()
                        Case Category.categoryElement
                            ' Categories may repeat and collect in a list. Each single part below
                            ' is replaced when its element appears again, so the last one wins.
                            Dim c As New Category
                            c.Load(xml)
                            Categories.Add(c)
                        Case Cloud.cloudElement
                            Cloud = New Cloud
                            Cloud.Load(xml)
                        Case Image.imageElement
                            Image = New Image
                            Image.Load(xml)
                        Case TextInput.textInputElement
                            TextInput = New TextInput
                            TextInput.Load(xml)
                        Case SkipHours.skipHoursElement
                            SkipHours = New SkipHours
                            SkipHours.Load(xml)
                        Case SkipDays.skipDaysElement
                            SkipDays = New SkipDays
                            SkipDays.Load(xml)
                        Case RssFeedEntry.ItemElement
                            Dim entry As New RssFeedEntry
                            entry.Load(xml)
                            Entries.Add(entry)
                        Case Else
                            ' Unknown elements are skipped whole, so a title or link nested inside
                            ' them cannot overwrite the channel's own values.
                            xml.Skip()
                    End Select
                End If
            Loop
        End Sub

        Friend Overrides Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement("rss")
            xml.WriteAttributeString("version", "2.0")
            ' RssFeedEntry.Save writes dc:creator in this namespace.
            xml.WriteAttributeString("xmlns", "dc", Nothing, dcNamespace)
            xml.WriteStartElement("channel")
            xml.WriteElementString("title", Title)
            xml.WriteElementString("link", ContentURL)
            xml.WriteElementString("description", Description)
            ' VB compares Nothing as equal to an empty string, so the element is left out both
            ' when AuthorName is Nothing and when it is empty.
            If AuthorName <> String.Empty Then xml.WriteElementString("managingEditor", AuthorName)
            ' Channel parts are always written before the items, whatever order they were read in.
            For Each c As Category In Categories
                c.Save(xml)
            Next
            If Cloud IsNot Nothing Then Cloud.Save(xml)
            If Image IsNot Nothing Then Image.Save(xml)
            If TextInput IsNot Nothing Then TextInput.Save(xml)
            If SkipHours IsNot Nothing Then SkipHours.Save(xml)
            If SkipDays IsNot Nothing Then SkipDays.Save(xml)
            For Each entry As RssFeedEntry In Entries
                entry.Save(xml)
            Next
            xml.WriteEndElement() 'channel
            xml.WriteEndElement() 'rss
        End Sub
    End Class
End Namespace
