' Holds the image block of an RDF feed as five strings: its address, title, link, width and
' height. Load fills them from a reader that is positioned on or inside the image element. It
' stops on the image end tag or on the first element it does not know. Save writes the block back
' out and repeats the link as an rdf:about attribute.
Imports System.Xml

Namespace Rdf
    <Serializable()> _
    Public Class Image
        ''' <summary>
        ''' These names are compared exactly with the reader's qualified names, so prefixed elements
        ''' do not match.
        ''' </summary>
        Friend Const imageElement As String = "image"
        Protected Const urlElement As String = "url"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const widthElement As String = "width"
        Protected Const heightElement As String = "height"

        Public Property Url() As String
            Get
                Return urlValue
            End Get
            Set(ByVal value As String)
                urlValue = value
            End Set
        End Property
        Private urlValue As String

        Public Property Title() As String
            Get
                Return titleValue
            End Get
            Set(ByVal value As String)
                titleValue = value
            End Set
        End Property
        Private titleValue As String

        Public Property Link() As String
            Get
                Return linkValue
            End Get
            Set(ByVal value As String)
                linkValue = value
            End Set
        End Property
        Private linkValue As String

        ''' <summary>
        ''' Kept as text even though Load parses it as an integer.
        ''' </summary>
        Public Property Width() As String
            Get
                Return widthValue
            End Get
            Set(ByVal value As String)
                widthValue = value
            End Set
        End Property
        Private widthValue As String

        Public Property Height() As String
            Get
                Return heightValue
            End Get
            Set(ByVal value As String)
                heightValue = value
            End Set
        End Property
        Private heightValue As String

        'Load the nodes in the collection
        Friend Sub Load(ByVal xml As XmlReader)
            ' Set only on the image start tag and used right after it.
            Dim empty As Boolean

            Do
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        ' Reads past the start tag. A self-closed image tag has no children, so
                        ' loading ends at once.
                        Case imageElement
                            'save state
                            empty = xml.IsEmptyElement

                            xml.Read()

                            If empty Then
                                Exit Do
                            End If

                        Case titleElement
                            ' The ReadElementContentAs calls move past the element's end tag, so
                            ' the loop goes on without a separate Read.
                            Me.Title = xml.ReadElementContentAsString
                        Case urlElement
                            Me.Url = xml.ReadElementContentAsString
                        Case linkElement
                            Me.Link = xml.ReadElementContentAsString
                        Case widthElement
                            ' The text must be an integer or the read throws; the number is kept
                            ' in its string form, so 080 is stored as 80.
                            Me.Width = xml.ReadElementContentAsInt
                        Case heightElement
                            Me.Height = xml.ReadElementContentAsInt
                        ' The first element outside the image's known children ends loading, and
                        ' the reader is left on that element for the caller.
                        Case Else
                            Exit Do
                    End Select

                ElseIf xml.NodeType = XmlNodeType.EndElement And _
                       xml.Name = imageElement Then

                    ' The image end tag is not consumed, so the reader stays on it.
                    Exit Do
                Else

                    ' Text, whitespace and other nodes are skipped; the end of the input also ends
                    ' loading.
                    If xml.Read() = False Then
                        Exit Do
                    End If

                End If

            Loop
        End Sub

        'Save the collection to the xml stream
        Friend Sub Save(ByVal xml As XmlWriter)
            'notation:
            ' <elementName attributeName="attributeValue">
            ' <elementName attributeName="attributeValue">elementContent</elementName>

            xml.WriteStartElement(Image.imageElement)

            ' The namespace argument is Nothing, so the rdf prefix must already be declared on an
            ' enclosing element.
            If Me.Link <> String.Empty Then
                xml.WriteAttributeString("rdf", _
                                         "about", _
                                         Nothing, Me.Link)
            End If

            ' In Visual Basic a string that is Nothing compares equal to String.Empty, so
            ' properties that were never set are left out.
            If Me.Url <> String.Empty Then
                xml.WriteElementString(Image.urlElement, Me.Url)
            End If
            If Me.Title <> String.Empty Then
                xml.WriteElementString(Image.titleElement, Me.Title)
            End If
            If Me.Link <> String.Empty Then
                xml.WriteElementString(Image.linkElement, Me.Link)
            End If
            If Me.Width <> String.Empty Then
                xml.WriteElementString(Image.widthElement, Me.Width)
            End If
            If Me.Height <> String.Empty Then
                xml.WriteElementString(Image.heightElement, Me.Height)
            End If

            ' Children are always written in the order url, title, link, width, height, whatever
            ' order Load met them in.
            xml.WriteEndElement()

        End Sub
    End Class
End Namespace
