' Reads and writes the item and textInput elements of an RDF feed, moving values between an
' XmlReader or XmlWriter and in-memory objects. RdfFeedEntry keeps every value in the inherited
' Properties map under its element name, so the FeedEntry overrides and the Dublin Core properties
' read and write shared slots. Each Load starts at or before its own start tag and walks forward
' by qualified name. It stops with the reader on the matching end tag, which the caller still has
' to consume. Each Save emits the element and only the values that are not empty, with Dublin Core
' values placed in RdfFeed.dcNamespace.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml

Namespace Rdf
    <Serializable()> _
    Public Class RdfFeedEntry
        Inherits FeedEntry
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Load compares these names with XmlReader.Name, which includes the prefix. Dublin Core
        ''' elements are therefore only recognized when the document uses the dc prefix; under any
        ''' other prefix they fall through to Skip.
        ''' </summary>
        Friend Const itemElement As String = "item"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const descriptionElement As String = "description"

        ''' <summary>
        ''' This is the spelling Load matches for the date element. The value read under it is
        ''' stored through dcDate, whose slot is keyed by dcDateElement below, a name that differs
        ''' in case.
        ''' </summary>
        Protected Const alternateDate As String = "dc:date"

        Protected Const dcCreatorElement As String = "dc:creator"
        Protected Const dcTitleElement As String = "dc:title"
        Protected Const dcSubjectElement As String = "dc:subject"
        Protected Const dcDescriptionElement As String = "dc:description"
        Protected Const dcPublisherElement As String = "dc:publisher"
        Protected Const dcContributorElement As String = "dc:contributor"
        ''' <summary>
        ''' Used only as the Properties key for the date slot and never matched against input;
        ''' PublicationDate and dcDate both read and write it.
        ''' </summary>
        Protected Const dcDateElement As String = "dc:Date"
        Protected Const dcTypeElement As String = "dc:type"
        Protected Const dcFormatElement As String = "dc:format"
        Protected Const dcIdentifierElement As String = "dc:identifier"
        Protected Const dcSourceElement As String = "dc:source"
        Protected Const dcLanguageElement As String = "dc:language"
        Protected Const dcReleationElement As String = "dc:relation"
        Protected Const dcCoverageElement As String = "dc:coverage"
        Protected Const dcRightsElement As String = "dc:rights"
        Protected Const dcRelationElement As String = "dc:relation"

        ''' <summary>
        ''' Seeds every slot so the property getters find a key and the Save checks see
        ''' String.Empty, or DateTime.MinValue for the date. Save treats those defaults as unset and
        ''' omits them.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            MyBase.Properties.Add(titleElement, String.Empty)
            MyBase.Properties.Add(linkElement, String.Empty)
            MyBase.Properties.Add(descriptionElement, String.Empty)

            MyBase.Properties.Add(dcTitleElement, String.Empty)
            MyBase.Properties.Add(dcCreatorElement, String.Empty)
            MyBase.Properties.Add(dcSubjectElement, String.Empty)
            MyBase.Properties.Add(dcDescriptionElement, String.Empty)
            MyBase.Properties.Add(dcPublisherElement, String.Empty)
            MyBase.Properties.Add(dcContributorElement, String.Empty)
            MyBase.Properties.Add(dcDateElement, DateTime.MinValue)
            MyBase.Properties.Add(dcTypeElement, String.Empty)
            MyBase.Properties.Add(dcFormatElement, String.Empty)
            MyBase.Properties.Add(dcIdentifierElement, String.Empty)
            MyBase.Properties.Add(dcSourceElement, String.Empty)
            MyBase.Properties.Add(dcLanguageElement, String.Empty)
            MyBase.Properties.Add(dcRelationElement, String.Empty)
            MyBase.Properties.Add(dcCoverageElement, String.Empty)
            MyBase.Properties.Add(dcRightsElement, String.Empty)
        End Sub

#Region " properties inherited from FeedEntry "

        ''' <summary>
        ''' Shares the dc:identifier slot with dcIdentifier, and the link stands in when that slot
        ''' is empty: an entry with no identifier and Url 'a' reports Id 'a'.
        ''' </summary>
        Public Overrides Property Id() As String
            Get
                ' VB string = treats Nothing as equal to String.Empty, so a Nothing identifier
                ' also falls back to Url.
                If (dcIdentifier = String.Empty) Then
                    Return Url
                End If

                Return CType(MyBase.Properties(dcIdentifierElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcIdentifierElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Same slot as dcDate, so setting PublicationDate makes Save write a dc date element; the
        ''' constructor's MinValue means no date.
        ''' </summary>
        Public Overrides Property PublicationDate() As DateTime
            Get
                Return DirectCast(MyBase.Properties(dcDateElement), DateTime)
            End Get
            Set(ByVal Value As DateTime)
                MyBase.Properties(dcDateElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Same slot as dcCreator, so the author name round-trips through the Dublin Core creator
        ''' element.
        ''' </summary>
        Public Overrides Property AuthorName() As String
            Get
                Return DirectCast(MyBase.Properties(dcCreatorElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcCreatorElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Title, Url and Description use unprefixed keys, so they stay independent of dcTitle and
        ''' dcDescription even though Save writes both pairs with the same local names.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return DirectCast(MyBase.Properties(titleElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(titleElement) = Value
            End Set
        End Property

        Public Overrides Property Url() As String
            Get
                Return DirectCast(MyBase.Properties(linkElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(linkElement) = Value
            End Set
        End Property

        Public Overrides Property Description() As String
            Get
                Return DirectCast(MyBase.Properties(descriptionElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(descriptionElement) = Value
            End Set
        End Property

#End Region

#Region " properties unique to Rss (derived from Dublin Core) "

        ''' <summary>
        ''' Each of these wraps one Properties slot seeded in the constructor. The DirectCast
        ''' getters need the slot to hold a String, or a DateTime for dcDate, so storing another
        ''' type there through Properties makes them throw InvalidCastException.
        ''' </summary>
        Public Property dcTitle() As String
            Get
                Return DirectCast(MyBase.Properties(dcTitleElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcTitleElement) = Value
            End Set
        End Property
        Public Property dcCreator() As String
            Get
                Return DirectCast(MyBase.Properties(dcCreatorElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcCreatorElement) = Value
            End Set
        End Property
        Public Property dcSubject() As String
            Get
                Return DirectCast(MyBase.Properties(dcSubjectElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcSubjectElement) = Value
            End Set
        End Property
        Public Property dcDescription() As String
            Get
                Return DirectCast(MyBase.Properties(dcDescriptionElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcDescriptionElement) = Value
            End Set
        End Property
        Public Property dcPublisher() As String
            Get
                Return DirectCast(MyBase.Properties(dcPublisherElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcPublisherElement) = Value
            End Set
        End Property
        Public Property dcContributor() As String
            Get
                Return DirectCast(MyBase.Properties(dcContributorElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcContributorElement) = Value
            End Set
        End Property
        ''' <summary>
        ''' Backed by the dcDateElement key, which Load fills from the input element named by
        ''' alternateDate.
        ''' </summary>
        Public Property dcDate() As DateTime
            Get
                Return DirectCast(MyBase.Properties(dcDateElement), DateTime)
            End Get
            Set(ByVal Value As DateTime)
                MyBase.Properties(dcDateElement) = Value
            End Set
        End Property
        Public Property dcType() As String
            Get
                Return CType(MyBase.Properties(dcTypeElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcTypeElement) = Value
            End Set
        End Property
        Public Property dcFormat() As String
            Get
                Return CType(MyBase.Properties(dcFormatElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcFormatElement) = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting this also changes Id, which returns it whenever it is not empty.
        ''' </summary>
        Public Property dcIdentifier() As String
            Get
                Return DirectCast(MyBase.Properties(dcIdentifierElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcIdentifierElement) = Value
            End Set
        End Property
        Public Property dcSource() As String
            Get
                Return DirectCast(MyBase.Properties(dcSourceElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcSourceElement) = Value
            End Set
        End Property
        Public Property dcLanguage() As String
            Get
                Return DirectCast(MyBase.Properties(dcLanguageElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcLanguageElement) = Value
            End Set
        End Property
        Public Property dcRelation() As String
            Get
                Return CType(MyBase.Properties(dcRelationElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcRelationElement) = Value
            End Set
        End Property
        Public Property dcCoverage() As String
            Get
                Return CType(MyBase.Properties(dcCoverageElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcCoverageElement) = Value
            End Set
        End Property
        Public Property dcRights() As String
            Get
                Return DirectCast(MyBase.Properties(dcRightsElement), String)
            End Get
            Set(ByVal Value As String)
                MyBase.Properties(dcRightsElement) = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Expects the reader on the item start tag or on whitespace before it. Each known child is
        ''' consumed whole by ReadElementContentAsString, which leaves the reader on the following
        ''' node, so the loop calls no extra Read after it.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case itemElement
                            ' Read rather than ReadElementContentAsString, so the loop goes on to
                            ' visit item's children one by one instead of taking its content as
                            ' one string.
                            xml.Read()
                        Case titleElement
                            Title = xml.ReadElementContentAsString()
                        Case linkElement
                            Url = xml.ReadElementContentAsString()
                        Case descriptionElement
                            Description = xml.ReadElementContentAsString()

                        Case dcTitleElement
                            Me.dcTitle = xml.ReadElementContentAsString()
                        Case dcCreatorElement
                            Me.dcCreator = xml.ReadElementContentAsString()
                        Case dcSubjectElement
                            Me.dcSubject = xml.ReadElementContentAsString()
                        Case dcDescriptionElement
                            Me.dcDescription = xml.ReadElementContentAsString()
                        Case dcPublisherElement
                            Me.dcPublisher = xml.ReadElementContentAsString()
                        Case dcContributorElement
                            Me.dcContributor = xml.ReadElementContentAsString()
                        Case alternateDate
                            ' The text goes through Feed.ParseDate before it is stored in the date
                            ' slot; Save later writes it back in the sortable pattern.
                            Me.dcDate = MyBlogs.Feed.ParseDate(xml.ReadElementContentAsString())
                        Case dcTypeElement
                            Me.dcType = xml.ReadElementContentAsString()
                        Case dcFormatElement
                            Me.dcFormat = xml.ReadElementContentAsString()
                        Case dcIdentifierElement
                            Me.dcIdentifier = xml.ReadElementContentAsString()
                        Case dcSourceElement
                            Me.dcSource = xml.ReadElementContentAsString()
                        Case dcLanguageElement
                            Me.dcLanguage = xml.ReadElementContentAsString()
                        Case dcRelationElement
                            Me.dcRelation = xml.ReadElementContentAsString()
                        Case dcCoverageElement
                            Me.dcCoverage = xml.ReadElementContentAsString()
                        Case dcRightsElement
                            Me.dcRights = xml.ReadElementContentAsString()

                        ' Unknown children, including nested markup, are skipped as whole
                        ' subtrees, so their content never reaches a property.
                        Case Else
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement _
                  And xml.Name = itemElement Then
                    ' The reader is left on item's end tag for the caller. A known child that
                    ' appears twice simply overwrites the earlier value.
                    Exit Do
                Else
                    ' Text, whitespace and other nodes are stepped over. False from Read means the
                    ' input ended before item closed, and the loop stops with whatever was read.
                    If (Not xml.Read()) Then
                        Exit Do
                    End If
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Writes one item element and leaves out values equal to their constructor defaults. VB
        ''' string &lt;&gt; treats Nothing as String.Empty, so Nothing values are left out too.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            ' Passing False ignores user overrides of en-US settings. SortableDateTimePattern
            ' gives year-month-day, a T, then hours, minutes and seconds, with no offset.
            Dim dtfi As DateTimeFormatInfo = New CultureInfo("en-US", False).DateTimeFormat

            xml.WriteStartElement(itemElement)

            If (Url <> String.Empty) Then
                ' Passing Nothing for the namespace makes the writer resolve the rdf prefix from
                ' declarations already in scope, so the enclosing element must have declared it
                ' before this call.
                xml.WriteAttributeString("rdf", "about", Nothing, Url)
            End If

            If (Title <> String.Empty) Then
                xml.WriteElementString(titleElement, Title)
            End If
            ' Url is written twice, as rdf:about above and as the link element here, so both
            ' appear or neither does.
            If (Url <> String.Empty) Then
                xml.WriteElementString(linkElement, Url)
            End If
            If (Description <> String.Empty) Then
                xml.WriteElementString(descriptionElement, Description)
            End If

            ' Each Dublin Core element is written by local name in the Dublin Core namespace. The
            ' writer takes the prefix from whatever declaration for that URI is in scope, not from
            ' the qualified keys that Load matches.
            If (dcTitle <> String.Empty) Then
                ' titleElement and descriptionElement double as local names here, giving the dc
                ' title and dc description elements rather than the unprefixed ones.
                xml.WriteElementString(titleElement, RdfFeed.dcNamespace, dcTitle)
            End If
            If (dcCreator <> String.Empty) Then
                xml.WriteElementString("creator", RdfFeed.dcNamespace, dcCreator)
            End If
            If (dcSubject <> String.Empty) Then
                xml.WriteElementString("subject", RdfFeed.dcNamespace, dcSubject)
            End If
            If (dcDescription <> String.Empty) Then
                xml.WriteElementString(descriptionElement, RdfFeed.dcNamespace, dcDescription)
            End If
            If (dcPublisher <> String.Empty) Then
                xml.WriteElementString("publisher", RdfFeed.dcNamespace, dcPublisher)
            End If
            If (dcContributor <> String.Empty) Then
                xml.WriteElementString("contributor", RdfFeed.dcNamespace, dcContributor)
            End If
            ' MinValue is the constructor's default, so an entry whose date was never set writes
            ' no date element.
            If (dcDate <> DateTime.MinValue) Then
                ' The local name date in the Dublin Core namespace comes out as dc:date when that
                ' prefix is in scope. That is the name Load matches through alternateDate, not the
                ' key dcDateElement.
                xml.WriteElementString("date", RdfFeed.dcNamespace, dcDate.ToString(dtfi.SortableDateTimePattern))
            End If
            If (dcType <> String.Empty) Then
                xml.WriteElementString("type", RdfFeed.dcNamespace, dcType)
            End If
            If (dcFormat <> String.Empty) Then
                xml.WriteElementString("format", RdfFeed.dcNamespace, dcFormat)
            End If
            If (dcIdentifier <> String.Empty) Then
                xml.WriteElementString("identifier", RdfFeed.dcNamespace, dcIdentifier)
            End If
            If (dcSource <> String.Empty) Then
                xml.WriteElementString("source", RdfFeed.dcNamespace, dcSource)
            End If
            If (dcLanguage <> String.Empty) Then
                xml.WriteElementString("language", RdfFeed.dcNamespace, dcLanguage)
            End If
            If (dcRelation <> String.Empty) Then
                xml.WriteElementString("relation", RdfFeed.dcNamespace, dcRelation)
            End If
            If (dcCoverage <> String.Empty) Then
                xml.WriteElementString("coverage", RdfFeed.dcNamespace, dcCoverage)
            End If
            If (dcRights <> String.Empty) Then
                xml.WriteElementString("rights", RdfFeed.dcNamespace, dcRights)
            End If

            xml.WriteEndElement() 'item
        End Sub

    End Class

    ''' <summary>
    ''' Holds the four text values of a feed's textInput element in plain fields that start as
    ''' Nothing, unlike RdfFeedEntry's seeded property map.
    ''' </summary>
    <Serializable()> Public Class TextInput

        Friend Const textInputElement As String = "textInput"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const descriptionElement As String = "description"
        Protected Const nameElement As String = "name"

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

        ''' <summary>
        ''' Matches both textInput and the all-lowercase textinput as start and end tags, so either
        ''' spelling loads, but Save always writes textInput.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case textInputElement, "textinput"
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
                            ' Unknown children are skipped whole, and known ones are consumed
                            ' together with their end tags. The loop stops on the closing
                            ' textInput tag and leaves it for the caller.
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement _
                  And (xml.Name = textInputElement Or xml.Name = "textinput") Then
                    Exit Do
                Else
                    ' False from Read means the input ended before the closing tag.
                    If (Not xml.Read()) Then
                        Exit Do
                    End If
                End If
            Loop

        End Sub

        ''' <summary>
        ''' Unset fields are Nothing, which VB's &lt;&gt; treats as String.Empty, so a TextInput
        ''' that was never loaded writes an empty textInput element.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(textInputElement)

            If (Link <> String.Empty) Then
                ' Needs an rdf prefix declaration in scope, as in RdfFeedEntry.Save; Link appears
                ' both here and as the link child below.
                xml.WriteAttributeString("rdf", "about", Nothing, Link)
            End If
            If (Title <> String.Empty) Then
                xml.WriteElementString(titleElement, Title)
            End If
            If (Description <> String.Empty) Then
                xml.WriteElementString(descriptionElement, Description)
            End If
            If (Name <> String.Empty) Then
                xml.WriteElementString(nameElement, Name)
            End If
            If (Link <> String.Empty) Then
                xml.WriteElementString(linkElement, Link)
            End If

            xml.WriteEndElement() 'textInput
        End Sub

    End Class

End Namespace
