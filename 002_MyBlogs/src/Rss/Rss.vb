' Models the category, cloud, enclosure, guid and image parts of an RSS feed and moves each
' between an XmlReader and an XmlWriter. Every class pairs a Friend Load, which consumes one
' element starting from its start tag, with a Friend Save, which writes that element back. Cloud
' and Enclosure carry only attributes and leave the reader one Read past their start tag. Category
' and Guid read an attribute and a text node and stop on an end tag or just past a self-closing
' element, while Image walks child elements and stops on its own end tag.
Imports System.ComponentModel
Imports System.Xml

Namespace Rss
    <Serializable()> Public Class Category
        Friend Const categoryElement As String = "category"
        Protected Const domainAttribute As String = "domain"
        Private domainValue As String
        Private hierarchicValue As String

        Public Property Domain() As String
            Get
                Return domainValue
            End Get
            Set(ByVal Value As String)
                domainValue = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return hierarchicValue
            End Get
            Set(ByVal Value As String)
                hierarchicValue = Value
            End Set
        End Property

        ''' <summary>
        ''' The last Text node seen wins. The loop ends at the first end tag of any name, which is
        ''' left unconsumed for the caller, or one step past a self-closing category.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            ' Captured before MoveToAttribute moves off the element, because IsEmptyElement only
            ' reports it while the reader is on the start tag. Loop Until isEmpty then runs the
            ' body exactly once for a self-closing category.
            Dim isEmpty As Boolean = xml.IsEmptyElement
            ' Moves onto the domain attribute if it is present, as Source.Load does.
            xml.MoveToAttribute(domainAttribute)
            Do
                If xml.NodeType = XmlNodeType.Attribute And _
                    xml.Name = domainAttribute Then
                    ' Read from an attribute node moves to the node after the start tag, so the
                    ' text content comes next.
                    Domain = xml.Value
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.Text Then
                    ' Each text node overwrites Value, so text split by a comment, as in a, a
                    ' comment, then b, keeps only b.
                    Value = xml.Value
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.EndElement Then
                    Exit Do
                Else
                    xml.Read()
                End If
            Loop Until isEmpty
        End Sub

        ''' <summary>
        ''' Domain is left out when empty or Nothing. Value is written as escaped text, so markup
        ''' characters in it come out as entities.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(categoryElement)

            If (Domain <> String.Empty) Then
                xml.WriteAttributeString(domainAttribute, Domain)
            End If

            xml.WriteString(Value)

            xml.WriteEndElement() 'category
        End Sub
    End Class

    ''' <summary>
    ''' Holds the five cloud attributes; Load and Save touch only attributes, never child content.
    ''' </summary>
    <Serializable()> Public Class Cloud
        Friend Const cloudElement As String = "cloud"
        Protected Const domainAttribute As String = "domain"
        Protected Const portAttribute As String = "port"
        Protected Const pathAttribute As String = "path"
        Protected Const registerProcedureAttribute As String = "registerProcedure"
        Protected Const protocolAttribute As String = "protocol"
        Private domainValue As String
        Private portValue As Integer
        Private pathValue As String
        Private registerProcedureValue As String
        Private protocolValue As String

        Public Property Domain() As String
            Get
                Return domainValue
            End Get
            Set(ByVal Value As String)
                domainValue = Value
            End Set
        End Property

        Public Property Port() As Integer
            Get
                Return portValue
            End Get
            Set(ByVal Value As Integer)
                portValue = Value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return pathValue
            End Get
            Set(ByVal Value As String)
                pathValue = Value
            End Set
        End Property

        Public Property RegisterProcedure() As String
            Get
                Return registerProcedureValue
            End Get
            Set(ByVal Value As String)
                registerProcedureValue = Value
            End Set
        End Property

        Public Property Protocol() As String
            Get
                Return protocolValue
            End Get
            Set(ByVal Value As String)
                protocolValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Walks the attributes from index 0, so the cloud element must carry at least one, or
        ''' MoveToAttribute(0) throws ArgumentOutOfRangeException. Attribute names not listed below
        ''' are passed over.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            xml.MoveToAttribute(0)
            Do
                If (xml.NodeType = XmlNodeType.Attribute) Then
                    Select Case xml.Name
                        Case domainAttribute
                            Domain = xml.Value
                        Case portAttribute
                            ' Convert.ToInt32 parses the text: a port attribute of 80 gives 80,
                            ' and non-numeric text throws FormatException.
                            Port = Convert.ToInt32(xml.Value)
                        Case pathAttribute
                            Path = xml.Value
                        Case registerProcedureAttribute
                            RegisterProcedure = xml.Value
                        Case protocolAttribute
                            Protocol = xml.Value
                    End Select
                End If
                ' MoveToNextAttribute returns False on the last attribute and leaves the reader
                ' there, which is why MoveToElement follows.
                If (Not xml.MoveToNextAttribute()) Then
                    Exit Do
                End If
            Loop
            ' Back on the element, one Read moves past the start tag: beyond a self-closing cloud,
            ' or onto its first child otherwise.
            xml.MoveToElement()
            xml.Read()
        End Sub

        ''' <summary>
        ''' Writes all five attributes every time, so an unset Port appears as 0.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(cloudElement)

            xml.WriteAttributeString(domainAttribute, Domain)
            xml.WriteAttributeString(portAttribute, Port.ToString())
            xml.WriteAttributeString(pathAttribute, Path)
            xml.WriteAttributeString(registerProcedureAttribute, RegisterProcedure)
            xml.WriteAttributeString(protocolAttribute, Protocol)

            xml.WriteEndElement() 'cloud
        End Sub
    End Class

    <Serializable()> Public Class Enclosure
        Friend Const enclosureElement As String = "enclosure"
        Protected Const urlAttribute As String = "url"
        Protected Const lengthAttribute As String = "length"
        Protected Const typeAttribute As String = "type"
        Private urlValue As String
        Private lengthValue As Integer
        Private typeValue As String

        Public Property Url() As String
            Get
                Return urlValue
            End Get
            Set(ByVal Value As String)
                urlValue = Value
            End Set
        End Property

        Public Property Length() As Integer
            Get
                Return lengthValue
            End Get
            Set(ByVal Value As Integer)
                lengthValue = Value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return typeValue
            End Get
            Set(ByVal Value As String)
                typeValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Same attribute walk as Cloud.Load: MoveToAttribute(0) needs at least one attribute, and
        ''' the reader ends one Read past the start tag.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            xml.MoveToAttribute(0)
            Do
                If (xml.NodeType = XmlNodeType.Attribute) Then

                    Select Case xml.Name
                        Case urlAttribute
                            Url = xml.Value
                        Case lengthAttribute
                            ' Length must fit an Int32: text such as 3000000000 throws
                            ' OverflowException, and non-numeric text throws FormatException.
                            Length = Convert.ToInt32(xml.Value)
                        Case typeAttribute
                            Type = xml.Value
                        Case Else
                            ' Other attributes are passed over; Skip here would skip the element.
                    End Select

                End If
                If (Not xml.MoveToNextAttribute()) Then
                    Exit Do
                End If
            Loop
            xml.MoveToElement()
            xml.Read()
        End Sub

        ''' <summary>
        ''' All three attributes are always written, so an unset Length appears as 0.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(enclosureElement)
            xml.WriteAttributeString(urlAttribute, Url)
            xml.WriteAttributeString(lengthAttribute, Length.ToString())
            xml.WriteAttributeString(typeAttribute, Type)
            xml.WriteEndElement() 'enclosure
        End Sub
    End Class

    <Serializable()> Public Class [Guid]
        Friend Const guidElement As String = "guid"
        Protected Const isPermaLinkAttribute As String = "isPermaLink"
        ''' <summary>
        ''' Defaults to True, so a guid without the attribute loads as a permalink, and Save writes
        ''' the attribute only when it is False.
        ''' </summary>
        Private isPermaLinkValue As Boolean = True
        Private guidValue As String

        Public Property IsPermaLink() As Boolean
            Get
                Return isPermaLinkValue
            End Get
            Set(ByVal Value As Boolean)
                isPermaLinkValue = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return guidValue
            End Get
            Set(ByVal Value As String)
                guidValue = Value
            End Set
        End Property

        Friend Sub Load(ByVal xml As XmlReader)
            ' A self-closing guid has no end tag; one step takes the reader past it.
            Dim isEmpty As Boolean = xml.IsEmptyElement
            ' When isPermaLink is absent, MoveToAttribute returns False and leaves the reader on
            ' the element, so the loop reads on to the text.
            xml.MoveToAttribute(isPermaLinkAttribute)
            Do
                If xml.NodeType = XmlNodeType.Attribute And _
                    xml.Name = isPermaLinkAttribute Then
                    ' Convert.ToBoolean accepts True or False in any case, so an isPermaLink of
                    ' false loads as False, while text such as 1 throws FormatException.
                    IsPermaLink = Convert.ToBoolean(xml.Value)
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.Text Then
                    Value = xml.Value
                    xml.Read()
                ElseIf xml.NodeType = XmlNodeType.EndElement And _
                    xml.Name = guidElement Then
                    ' Stops on guid's own end tag and leaves it for the caller, unlike Category,
                    ' which stops on any end tag.
                    Exit Do
                Else
                    xml.Read()
                End If
            Loop Until isEmpty
        End Sub

        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(guidElement)

            If (IsPermaLink <> True) Then
                ' Boolean.ToString writes False with a capital F, which Convert.ToBoolean in Load
                ' reads back.
                xml.WriteAttributeString(isPermaLinkAttribute, IsPermaLink.ToString())
            End If

            xml.WriteString(Value)

            xml.WriteEndElement() 'guid
        End Sub
    End Class

    <Serializable()> Public Class Image
        Friend Const imageElement As String = "image"
        Protected Const urlElement As String = "url"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const widthElement As String = "width"
        Protected Const heightElement As String = "height"
        Private urlValue As String
        Private titleValue As String
        Private linkValue As String
        Private widthValue As Integer
        Private heightValue As Integer

        Public Property Url() As String
            Get
                Return urlValue
            End Get
            Set(ByVal Value As String)
                urlValue = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return titleValue
            End Get
            Set(ByVal Value As String)
                titleValue = Value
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

        Public Property Width() As Integer
            Get
                Return widthValue
            End Get
            Set(ByVal Value As Integer)
                widthValue = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return heightValue
            End Get
            Set(ByVal Value As Integer)
                heightValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Expects the reader on the image start tag or on nodes before it. Unknown children are
        ''' skipped whole, and each known child is consumed together with its end tag.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case imageElement
                            ' Read steps off the start tag. A self-closing image has no children
                            ' and no end tag, so the loop stops one node past it.
                            Dim isEmpty As Boolean = xml.IsEmptyElement
                            xml.Read()
                            If isEmpty Then
                                Exit Do
                            End If
                        Case titleElement
                            Title = xml.ReadElementContentAsString()
                        Case urlElement
                            Url = xml.ReadElementContentAsString()
                        Case linkElement
                            Link = xml.ReadElementContentAsString()
                        Case widthElement
                            ' ReadElementContentAsInt converts the content and moves past the end
                            ' tag; content that is not an integer makes it throw.
                            Width = xml.ReadElementContentAsInt()
                        Case heightElement
                            Height = xml.ReadElementContentAsInt()
                        Case Else
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And _
                    xml.Name = imageElement Then
                    ' Leaves the reader on image's end tag for the caller.
                    Exit Do
                Else
                    ' False from Read means the input ended before the image closed.
                    If (Not xml.Read()) Then
                        Exit Do
                    End If
                End If
            Loop
        End Sub

        ''' <summary>
        ''' Writes all five children even when unset, so Width and Height appear as 0 and unset
        ''' strings as empty elements.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(imageElement)
            xml.WriteElementString(urlElement, Url)
            xml.WriteElementString(titleElement, Title)
            xml.WriteElementString(linkElement, Link)
            xml.WriteElementString(widthElement, Width.ToString())
            xml.WriteElementString(heightElement, Height.ToString())
            xml.WriteEndElement() 'image
        End Sub
    End Class

End Namespace
