' Reads and writes the parts of an RSS document below the channel: items, skipDays, skipHours, an
' item's source, and textInput. Each class pairs a Friend Load, which walks an XmlReader from its
' element's start tag until its own end tag or the end of input, with a Friend Save, which writes
' a matching element through an XmlWriter. RssFeedEntry keeps its fields in the inherited
' Properties store, keyed by element name, and hands category, enclosure, guid and source elements
' to those types' own Load and Save. Dates are parsed and formatted through Feed, and comment
' feeds are fetched through Feed.Read.
Imports System.Xml

Namespace Rss
    ''' <summary>
    ''' An item may represent a "story" -- much like a story in a newspaper or magazine;
    ''' if so its description is a synopsis of the story, and the link points to the
    ''' full story. An item may also be complete in itself, if so, the description contains
    ''' the text (entity-encoded HTML is allowed), and the link and title may be omitted.
    ''' All elements of an item are optional, however at least one of title or
    ''' description must be present.
    ''' </summary>
    <Serializable()> _
    Public Class RssFeedEntry
        Inherits FeedEntry

#Region "Const"

        ''' <summary>
        ''' Each name serves twice: as the XML name matched in Load or written in Save, and as the
        ''' Properties key of that value. The dc: and wfw: names carry their prefixes because Load
        ''' compares the reader's qualified Name, so the same element under another prefix is
        ''' skipped.
        ''' </summary>
        Friend Const ItemElement As String = "item"
        Protected Const TitleElement As String = "title"
        Protected Const LinkElement As String = "link"
        Protected Const DescriptionElement As String = "description"
        Protected Const PubDateElement As String = "pubDate"
        Protected Const DcDateElement As String = "dc:date"
        Protected Const DcCreatorElement As String = "dc:creator"
        Protected Const CommentsElement As String = "comments"
        Protected Const CommentRssElement As String = "wfw:commentRss"

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Seeds every key the getters read, so a fresh entry returns empty strings, an empty
        ''' category list and Date.MinValue. Date.MinValue marks a date as unset for PublicationDate
        ''' and Save.
        ''' </summary>
        Sub New()
            Properties.Add(TitleElement, String.Empty)
            Properties.Add(LinkElement, String.Empty)
            Properties.Add(PubDateElement, Date.MinValue)
            Properties.Add(DcDateElement, Date.MinValue)
            Properties.Add(DescriptionElement, String.Empty)
            Properties.Add(DcCreatorElement, String.Empty)
            Properties.Add("category", New List(Of Category))
            Properties.Add(CommentsElement, String.Empty)
            Properties.Add(CommentRssElement, String.Empty)
            ' These start as Nothing so that Save's IsNot Nothing checks leave the elements out
            ' until Load or a setter supplies an object.
            Properties.Add("enclosure", Nothing)
            Properties.Add("guid", Nothing)
            Properties.Add("source", Nothing)
        End Sub

#End Region

#Region "Properties"

        Public Overrides Property Title() As String
            Get
                ' If the key has been removed, an empty title is added first, so the getter still
                ' returns an empty string.
                If Not Properties.ContainsKey(TitleElement) Then
                    Properties.Add(TitleElement, String.Empty)
                End If
                Return CType(Properties(TitleElement), String)
            End Get
            Set(ByVal value As String)
                Properties(TitleElement) = value
            End Set
        End Property

        Public Overrides Property Url() As String
            Get
                Return CType(Properties(LinkElement), String)
            End Get
            Set(ByVal value As String)
                Properties(LinkElement) = value
            End Set
        End Property

        ''' <summary>
        ''' Prefers pubDate and falls back to dc:date only while pubDate is Date.MinValue. With only
        ''' a dc:date loaded, that date is returned; with neither, the result is Date.MinValue.
        ''' </summary>
        Public Overrides Property PublicationDate() As DateTime
            Get
                If PubDate = Date.MinValue Then
                    Return CType(Properties(DcDateElement), Date)
                Else
                    Return PubDate
                End If
            End Get
            Set(ByVal value As DateTime)
                ' The setter writes pubDate only, so once it is set any dc:date value is no longer
                ' returned.
                PubDate = value
            End Set
        End Property

        Public Property PubDate() As Date
            Get
                Return CType(Properties(PubDateElement), Date)
            End Get
            Set(ByVal value As Date)
                Properties(PubDateElement) = value
            End Set
        End Property

        Public Overrides Property Description() As String
            Get
                Return CType(Properties(DescriptionElement), String)
            End Get
            Set(ByVal value As String)
                Properties(DescriptionElement) = value
            End Set
        End Property

        ''' <summary>
        ''' Shares the dc:creator value with Author; setting either changes both.
        ''' </summary>
        Public Overrides Property AuthorName() As String
            Get
                Return Author
            End Get
            Set(ByVal value As String)
                Author = value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return CType(Properties(DcCreatorElement), String)
            End Get
            Set(ByVal value As String)
                Properties(DcCreatorElement) = value
            End Set
        End Property

        ''' <summary>
        ''' Save iterates this list, so it must not be Nothing; Load appends to it, so categories
        ''' from repeated loads accumulate.
        ''' </summary>
        Public Property Categories() As List(Of Category)
            Get
                Return CType(Properties("category"), List(Of Category))
            End Get
            Set(ByVal value As List(Of Category))
                Properties("category") = value
            End Set
        End Property

        Public Overrides Property CommentsUrl() As String
            Get
                Return CType(Properties(CommentsElement), String)
            End Get
            Set(ByVal value As String)
                Properties(CommentsElement) = value
            End Set
        End Property

        Public Overrides Property CommentRss() As String
            Get
                Return CType(Properties(CommentRssElement), String)
            End Get
            Set(ByVal value As String)
                Properties(CommentRssElement) = value
            End Set
        End Property

        Public Property Enclosure() As Enclosure
            Get
                Return CType(Properties("enclosure"), Enclosure)
            End Get
            Set(ByVal value As Enclosure)
                Properties("enclosure") = value
            End Set
        End Property

        ''' <summary>
        ''' Guid here is the feed's guid element object, which Id and Save test against Nothing. A
        ''' missing key is re-added as Nothing before reading.
        ''' </summary>
        Public Property Guid() As Guid
            Get
                If Not Properties.ContainsKey("guid") Then
                    Properties.Add("guid", Nothing)
                End If
                Return CType(Properties("guid"), Guid)
            End Get
            Set(ByVal value As Guid)
                Properties("guid") = value
            End Set
        End Property

        ''' <summary>
        ''' With no guid the link stands in as the id; with a guid whose Value is empty or Nothing
        ''' the id is an empty string, even when a link exists. For example, a link "a" and no guid
        ''' give "a", while the same link with an empty guid gives "".
        ''' </summary>
        Public Overrides Property Id() As String
            Get
                If Guid Is Nothing Then
                    Return Url
                Else
                    If String.IsNullOrEmpty(Guid.Value) Then
                        Return String.Empty
                    Else
                        Return Guid.Value
                    End If
                End If
            End Get
            Set(ByVal value As String)
                ' Setting the id always replaces the stored guid object with a new one holding
                ' only this value.
                Guid = New Guid()
                Guid.Value = value
            End Set
        End Property

        Public Property Source() As Source
            Get
                Return CType(Properties("source"), Source)
            End Get
            Set(ByVal value As Source)
                Properties("source") = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Expects the reader on the item start tag or inside the item. It returns at the item end
        ''' tag without consuming it, or when the input runs out; each known child sets one field,
        ''' and anything unknown is skipped whole.
        ''' </summary>
        Friend Sub Load(ByVal xml As System.Xml.XmlReader)
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case ItemElement
                            ' Steps inside the item start tag so its children are visited in the
                            ' following passes.
                            xml.Read()
                        Case TitleElement
                            ' ReadElementContentAsString consumes the whole element and leaves the
                            ' reader on the next node, so these cases need no extra Read.
                            Title = xml.ReadElementContentAsString()
                        Case DescriptionElement
                            Description = xml.ReadElementContentAsString()
                        Case LinkElement
                            Url = xml.ReadElementContentAsString()
                        Case DcCreatorElement
                            Author = xml.ReadElementContentAsString()
                        Case PubDateElement
                            PubDate = Feed.ParseDate(xml.ReadElementContentAsString())
                        Case DcDateElement
                            ' dc:date has no property of its own, so it is stored straight into
                            ' Properties; PublicationDate reads it as the fallback.
                            Properties(DcDateElement) = Feed.ParseDate(xml.ReadElementContentAsString())
                        Case "category"
                            Dim c As New Category
                            ' Category, Enclosure, Guid and Source each receive the reader on
                            ' their own start tag and do their own reading.
                            c.Load(xml)
                            Me.Categories.Add(c)
                        Case CommentRssElement
                            CommentRss = xml.ReadElementContentAsString()
                        Case CommentsElement
                            CommentsUrl = xml.ReadElementContentAsString()
                        Case "enclosure"
                            Enclosure = New Enclosure()
                            Enclosure.Load(xml)
                        Case "guid"
                            Guid = New Guid()
                            Guid.Load(xml)
                        Case "source"
                            Source = New Source()
                            Source.Load(xml)
                        Case Else
                            ' Skip moves past the element and all its children, so an unknown
                            ' element's nested item or title is never mistaken for this item's.
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = ItemElement Then
                    ' Leaves the reader on the item end tag, which the caller has to move past.
                    Return
                Else
                    ' Advances over text, whitespace and other end tags; a False from Read means
                    ' the input ended before the item closed.
                    If Not xml.Read() Then
                        Return
                    End If
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Does nothing without a comment feed URL. The first call reads that feed into Comments,
        ''' and later calls refresh the same object instead of reading a new one.
        ''' </summary>
        Public Overrides Sub LoadComments()
            If String.IsNullOrEmpty(CommentRss) Then
                Return
            End If
            If Comments Is Nothing Then
                Comments = Feed.Read(CommentRss)
            Else
                Comments.Refresh()
            End If
        End Sub

        Friend Sub Save(ByVal xml As XmlWriter)
            ' Only fields holding a value are written, in the order title, link, description,
            ' creator, categories, comments, enclosure, guid, pubDate, source. In Visual Basic,
            ' Nothing compares equal to String.Empty, so string fields that are Nothing are left
            ' out as well. dc:date and wfw:commentRss are read by Load but not written here.
            xml.WriteStartElement(ItemElement)

            'The title usually displayed.
            If Title <> String.Empty Then
                xml.WriteElementString(TitleElement, Title)
            End If

            'The permanent link to the entry
            If Url <> String.Empty Then
                xml.WriteElementString(LinkElement, Url)
            End If

            'A summary or the full text.
            If Description <> String.Empty Then
                xml.WriteElementString(DescriptionElement, Description)
            End If

            If AuthorName <> String.Empty Then
                ' Written by local name and namespace rather than as "dc:creator", so the prefix
                ' comes from the writer's handling of that namespace.
                xml.WriteElementString("creator", RssFeed.dcNamespace, AuthorName)
            End If

            ' Each category writes itself; an empty list writes nothing.
            For Each c As Category In Categories
                c.Save(xml)
            Next

            If CommentsUrl <> String.Empty Then
                xml.WriteElementString(CommentsElement, CommentsUrl)
            End If

            'Specifies a media object associated with the post.
            If Enclosure IsNot Nothing Then
                Enclosure.Save(xml)
            End If

            'A unique identifier.
            If Guid IsNot Nothing Then
                Guid.Save(xml)
            End If

            ' Only pubDate is checked, so an entry whose date came solely from dc:date is written
            ' without a date element.
            If PubDate <> Date.MinValue Then
                xml.WriteElementString(PubDateElement, MyBlogs.Feed.FormatDate(PubDate))
            End If

            'The original RSS feed that this post came from.
            If Source IsNot Nothing Then
                Source.Save(xml)
            End If

            xml.WriteEndElement()
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Holds the weekdays listed in a skipDays element, in document order and with duplicates kept.
    ''' </summary>
    <Serializable()> _
    Public Class SkipDays
        Inherits List(Of DayOfWeek)

#Region "Const"

        Friend Const skipDaysElement As String = "skipDays"
        Protected Const dayElement As String = "day"

#End Region

#Region "Methods"

        ''' <summary>
        ''' This returns at the skipDays end tag or at the end of input. Each day element is read and
        ''' passed through DayFromString.
        ''' </summary>
        Friend Sub Load(ByVal xml As System.Xml.XmlReader)
            ' Steps past the skipDays start tag, as SkipHours.Load does, so that it is not skipped
            ' whole as an unknown element. A self-closing skipDays has no days and no end tag.
            Dim isEmpty As Boolean = xml.IsEmptyElement
            xml.Read()
            If isEmpty Then Return
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case dayElement
                            Add(DayFromString(xml.ReadElementContentAsString()))
                        Case Else
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = skipDaysElement Then
                    Return
                Else
                    If Not xml.Read() Then Return
                End If
            Loop
        End Sub

        ''' <summary>
        ''' The match is exact and case-sensitive on English day names. Any other text, for example
        ''' "sunday" or "Sun", becomes Saturday, so unreadable values never fail the load.
        ''' </summary>
        Public Shared Function DayFromString(ByVal day As String) As DayOfWeek
            Select Case day
                Case "Sunday"
                    Return DayOfWeek.Sunday
                Case "Monday"
                    Return DayOfWeek.Monday
                Case "Tuesday"
                    Return DayOfWeek.Tuesday
                Case "Wednesday"
                    Return DayOfWeek.Wednesday
                Case "Thursday"
                    Return DayOfWeek.Thursday
                Case "Friday"
                    Return DayOfWeek.Friday
                Case "Saturday"
                    Return DayOfWeek.Saturday
                Case Else
                    Return DayOfWeek.Saturday
            End Select
        End Function

        ''' <summary>
        ''' DayOfWeek.ToString gives the English names that DayFromString matches, so saved days
        ''' load back unchanged.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(skipDaysElement)
            For Each d As DayOfWeek In Me
                xml.WriteElementString(dayElement, d.ToString())
            Next
            xml.WriteEndElement()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the hour values of a skipHours element as integers, in document order, with no range
    ''' check and duplicates kept.
    ''' </summary>
    <Serializable()> _
    Public Class SkipHours
        Inherits List(Of Int32)

#Region "Const"

        Friend Const skipHoursElement As String = "skipHours"
        Protected Const hourElement As String = "hour"

#End Region

#Region "Methods"

        Friend Sub Load(ByVal xml As System.Xml.XmlReader)
            ' Steps off the skipHours start tag so the loop sees its hour children rather than the
            ' container.
            xml.Read()
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case hourElement
                            ' ReadElementContentAsInt throws when the hour text is not an integer,
                            ' which aborts the load.
                            Add(xml.ReadElementContentAsInt())
                        Case Else
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = skipHoursElement Then
                    Return
                Else
                    If Not xml.Read() Then Return
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Each hour is written with Int32.ToString, the same number that ReadElementContentAsInt
        ''' reads back.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(skipHoursElement)
            For Each i As Int32 In Me
                xml.WriteElementString(hourElement, i.ToString())
            Next
            xml.WriteEndElement()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds an item's source element: the url attribute and the element's text.
    ''' </summary>
    <Serializable()> _
    Public Class Source

#Region "Const"

        Friend Const sourceElement As String = "source"
        Protected Const urlElement As String = "url"

#End Region

#Region "Properties"

        Private urlValue As String
        Private valueValue As String

        Public Property Url() As String
            Get
                Return urlValue
            End Get
            Set(ByVal Value As String)
                urlValue = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return valueValue
            End Get
            Set(ByVal Value As String)
                valueValue = Value
            End Set
        End Property

#End Region

#Region "Methods"

        Friend Sub Load(ByVal xml As System.Xml.XmlReader)
            ' This moves onto the url attribute if it is present, and otherwise leaves the reader
            ' on the source element. A Read from the attribute goes on to the element's content, or
            ' past a self-closing source, which has no end tag to stop at.
            Dim isEmpty As Boolean = xml.IsEmptyElement
            xml.MoveToAttribute(urlElement)
            Do
                ' Reached only when MoveToAttribute found url; the Read that follows leaves the
                ' attribute for the element's content.
                If xml.NodeType = XmlNodeType.Attribute And xml.Name = urlElement Then
                    Url = xml.Value
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.Text Then
                    ' Only Text nodes set Value, each replacing the last; CDATA and whitespace
                    ' nodes fall through to the plain Read below.
                    Me.Value = xml.Value
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = sourceElement Then
                    ' Loading stops at the source end tag, or after one step past a self-closing source.
                    Return
                Else
                    xml.Read()
                End If
            Loop Until isEmpty
        End Sub

        ''' <summary>
        ''' The url attribute is left out when Url is empty or Nothing; the text is always written,
        ''' so a source with no Value comes out as an empty element.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(sourceElement)
            If Url <> String.Empty Then
                xml.WriteAttributeString(urlElement, Url)
            End If
            xml.WriteString(Me.Value)
            xml.WriteEndElement()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the title, description, name and link of a textInput element.
    ''' </summary>
    <Serializable()> _
    Public Class TextInput

#Region "Const"

        Friend Const textInputElement As String = "textInput"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const descriptionElement As String = "description"
        Protected Const nameElement As String = "name"

#End Region

#Region "Properties"

        Private titleValue As String
        Private descriptionValue As String
        Private nameValue As String
        Private linkValue As String

        Public Property Title() As String
            Get
                Return titleValue
            End Get
            Set(ByVal Value As String)
                titleValue = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return descriptionValue
            End Get
            Set(ByVal Value As String)
                descriptionValue = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return nameValue
            End Get
            Set(ByVal Value As String)
                nameValue = Value
            End Set
        End Property

        Public Property Link() As String
            Get
                Return linkValue
            End Get
            Set(ByVal Value As String)
                linkValue = Value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Follows the same walk as RssFeedEntry.Load: it steps inside its own start tag, reads the
        ''' four known children, skips the rest, and returns at its end tag without consuming it, or
        ''' at the end of input.
        ''' </summary>
        Friend Sub Load(ByVal xml As System.Xml.XmlReader)
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case textInputElement
                            xml.Read()
                        Case titleElement
                            Title = xml.ReadElementContentAsString()
                        Case descriptionElement
                            Description = xml.ReadElementContentAsString()
                        Case linkElement
                            Link = xml.ReadElementContentAsString()
                        Case nameElement
                            Name = xml.ReadElementContentAsString()
                        Case Else
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = textInputElement Then
                    Return
                Else
                    If Not xml.Read() Then Return
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Unlike RssFeedEntry.Save, all four children are written every time, in the order title,
        ''' description, name, link, whether or not they hold a value.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(textInputElement)
            xml.WriteElementString(titleElement, Title)
            xml.WriteElementString(descriptionElement, Description)
            xml.WriteElementString(nameElement, Name)
            xml.WriteElementString(linkElement, Link)
            xml.WriteEndElement()
        End Sub

#End Region

    End Class
End Namespace
