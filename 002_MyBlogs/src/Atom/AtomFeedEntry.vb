' Models one Atom entry and moves it to and from XML. Its values live in the inherited Properties
' dictionary, keyed by XML element name. Load walks an XmlReader through an entry element and
' fills those values. It hands link, author and contributor elements to Link and Person, which
' read their own markup and advance the reader. Save writes the entry back and leaves out any
' value still at its constructor default. The base members Description, PublicationDate, Url and
' Id map onto the Atom summary, created date, link href and id.
Imports System.Xml

Namespace Atom
''' <summary>
''' Represents an Atom entry within a feed.
''' </summary>
<Serializable()> _
Public Class AtomFeedEntry
    Inherits FeedEntry

    ''' <summary>
    ''' The element names are also the keys in Properties, so the constructor, the property
    ''' accessors, Load and Save all use the same strings.
    ''' </summary>
    Public Const entryElement As String = "entry"
    Protected Const titleElement As String = "title"
    Protected Const linkElement As String = "link"
    Protected Const authorElement As String = "author"
    Protected Const contributorElement As String = "contributor"
    Protected Const idElement As String = "id"
    Protected Const modifiedElement As String = "modified"
    Protected Const issuedElement As String = "issued"
    Protected Const createdElement As String = "created"
    Protected Const summaryElement As String = "summary"
    Protected Const contentElement As String = "content"

    ''' <summary>
    ''' Seeds every key so no getter meets a missing dictionary key. The defaults String.Empty,
    ''' Nothing and Date.MinValue are the values Save treats as absent.
    ''' </summary>
    Friend Sub New()
        Properties.Add(titleElement, String.Empty)
        Properties.Add(linkElement, Nothing)
        Properties.Add(authorElement, Nothing)
        Properties.Add(contributorElement, Nothing)
        Properties.Add(idElement, String.Empty)
        Properties.Add(modifiedElement, Date.MinValue)
        Properties.Add(issuedElement, Date.MinValue)
        Properties.Add(createdElement, Date.MinValue)
        Properties.Add(summaryElement, String.Empty)
        Properties.Add(contentElement, String.Empty)
    End Sub
    Public Overrides Property AuthorName() As String
        Get
            Return Me.Author.Name
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Summary() As String
        Get
            Return DirectCast(Properties.Item(summaryElement), String)
        End Get
        Set(ByVal value As String)
            Properties.Item(summaryElement) = value
        End Set
    End Property

    Public Property Modified() As Date
        Get
            Return DirectCast(Properties.Item(modifiedElement), Date)
        End Get
        Set(ByVal value As Date)
            Properties.Item(modifiedElement) = value
        End Set
    End Property

    Public Property Issued() As Date
        Get
            Return DirectCast(Properties.Item(issuedElement), Date)
        End Get
        Set(ByVal value As Date)
            Properties.Item(issuedElement) = value
        End Set
    End Property

    Public Property Author() As Person
        Get
            Return CType(Properties.Item(authorElement), Person)
        End Get
        Set(ByVal value As Person)
            Properties.Item(authorElement) = value
        End Set
    End Property

    Public Property Contributor() As Person
        Get
            Return CType(Properties.Item(contributorElement), Person)
        End Get
        Set(ByVal value As Person)
            Properties.Item(contributorElement) = value
        End Set
    End Property

    Public Property Created() As Date
        Get
            Return DirectCast(Properties.Item(createdElement), Date)
        End Get
        Set(ByVal value As Date)
            Properties.Item(createdElement) = value
        End Set
    End Property

    Public Overrides Property Description() As String
        Get
            Return Me.Summary
        End Get
        Set(ByVal value As String)
            Me.Summary = value
        End Set
    End Property

    Public Property Content() As String
        Get
            Return DirectCast(Properties.Item(contentElement), String)
        End Get
        Set(ByVal value As String)
            Properties.Item(contentElement) = value
        End Set
    End Property

    Public Overrides Property Id() As String
        Get
            Return DirectCast(Properties.Item(idElement), String)
        End Get
        Set(ByVal value As String)
            Properties.Item(idElement) = value
        End Set
    End Property

    Public Property LinkObject() As Link
        Get
            Return CType(Properties.Item(linkElement), Link)
        End Get
        Set(ByVal value As Link)
            Properties.Item(linkElement) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the href of the stored Link object and has no value of its own, so a Link
    ''' must be set by Load or LinkObject before this is used.
    ''' </summary>
    Public Overrides Property Url() As String
        Get
            Return CType(Properties.Item(linkElement), Link).Href
        End Get
        Set(ByVal value As String)
            CType(Properties.Item(linkElement), Link).Href = value
        End Set
    End Property

    ''' <summary>
    ''' The base publication date is the Atom created date; issued and modified are stored
    ''' separately and not used here.
    ''' </summary>
    Public Overrides Property PublicationDate() As Date
        Get
            Return Me.Created
        End Get
        Set(ByVal value As Date)
            Me.Created = value
        End Set
    End Property

    Public Overrides Property Title() As String
        Get
            Return DirectCast(Properties.Item(titleElement), String)
        End Get
        Set(ByVal value As String)
            Properties.Item(titleElement) = value
        End Set
    End Property

    ''' <summary>
    ''' Loops until it meets the entry end tag or the reader runs out. ReadElementContentAsString,
    ''' ReadInnerXml, Skip and the Link and Person loaders already leave the reader on the next
    ''' node, so only the final Else calls Read. For example, on
    ''' &lt;entry&gt;&lt;title&gt;A&lt;/title&gt;&lt;x/&gt;&lt;id&gt;7&lt;/id&gt;&lt;/entry&gt; the
    ''' loop steps into entry, reads "A" and lands on x. It then skips x, reads "7" and stops on the
    ''' end tag.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
        While True
            If xml.NodeType = XmlNodeType.Element Then

                Select Case xml.Name
                    Case entryElement
                        ' Only the start tag is consumed, so the next pass sees the entry's first
                        ' child.
                        xml.Read()
                    Case titleElement
                        Title = xml.ReadElementContentAsString()
                    Case linkElement
                        LinkObject = New Link()
                        LinkObject.Load(xml)
                    Case authorElement
                        Author = New Person(authorElement)
                        Author.Load(xml)
                    Case contributorElement
                        Contributor = New Person(contributorElement)
                        Contributor.Load(xml)
                    Case idElement
                        Id = xml.ReadElementContentAsString()
                    Case modifiedElement
                        ' Date.Parse uses the current culture. It throws FormatException on text
                        ' it cannot read, and that exception leaves Load.
                        Modified = Date.Parse(xml.ReadElementContentAsString())
                    Case issuedElement
                        Issued = Date.Parse(xml.ReadElementContentAsString())
                    Case createdElement
                        Created = Date.Parse(xml.ReadElementContentAsString())
                    Case summaryElement
                        ' ReadInnerXml keeps child markup as raw text instead of dropping it, so
                        ' HTML inside summary or content is kept.
                        Summary = xml.ReadInnerXml()
                    Case contentElement
                        Content = xml.ReadInnerXml()
                    Case Else
                        ' Unknown elements are skipped together with their children, so their text
                        ' is never taken as entry data.
                        xml.Skip()
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = entryElement Then
                ' The reader is left on the entry end tag.
                Exit While
            Else
                If Not xml.Read() Then Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Writes only values that differ from the constructor defaults. VB string comparison treats
    ''' Nothing as equal to String.Empty, so a null string is also left out. WriteElementString
    ''' escapes its text, so markup captured by ReadInnerXml comes back out as escaped characters.
    ''' </summary>
    Friend Sub Save(ByVal xml As XmlWriter)
        xml.WriteStartElement(entryElement)
        If Me.Title <> String.Empty Then xml.WriteElementString(titleElement, Me.Title)
        If Not Me.LinkObject Is Nothing Then Me.LinkObject.Save(xml)
        If Not Me.Author Is Nothing Then Me.Author.Save(xml)
        If Not Me.Contributor Is Nothing Then Me.Contributor.Save(xml)
        If Me.Id <> String.Empty Then xml.WriteElementString(idElement, Me.Id) 'required
        If Me.Modified <> Date.MinValue Then xml.WriteElementString(modifiedElement, MyBlogs.Feed.FormatDate(Me.Modified))
        If Me.Issued <> Date.MinValue Then xml.WriteElementString(issuedElement, MyBlogs.Feed.FormatDate(Me.Issued))
        If Me.Created <> Date.MinValue Then xml.WriteElementString(createdElement, MyBlogs.Feed.FormatDate(Me.Created))
        If Me.Summary <> String.Empty Then xml.WriteElementString(summaryElement, Me.Description)
        If Me.Content <> String.Empty Then xml.WriteElementString(contentElement, Me.Content)

        xml.WriteEndElement()
    End Sub
End Class
End Namespace
