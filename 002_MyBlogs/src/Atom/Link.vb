' Holds one Atom link element's href, rel, type and title attributes. Load reads the attributes of
' the element the reader is on, then moves past its start tag. Save writes a link element carrying
' all four attributes.
Imports System.Xml
Namespace Atom
<Serializable()> _
Public Class Link
    Public Const linkElement As String = "link"

    Protected Const hrefAttribute As String = "href"
    Protected Const relAttribute As String = "rel"
    Protected Const typeAttribute As String = "type"
    Protected Const titleAttribute As String = "title"

    Public Property Href() As String
        Get
            Return hrefValue
        End Get
        Set(ByVal value As String)
            hrefValue = value
        End Set
    End Property
    Private hrefValue As String

    Public Property Rel() As String
        Get
            Return relValue
        End Get
        Set(ByVal value As String)
            relValue = value
        End Set
    End Property
    Private relValue As String

    Public Property Type() As String
        Get
            Return typeValue
        End Get
        Set(ByVal value As String)
            typeValue = value
        End Set
    End Property
    Private typeValue As String

    Public Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal value As String)
            titleValue = value
        End Set
    End Property
    Private titleValue As String

    Friend Sub Load(ByVal xml As XmlReader)
        ' If the element has no attributes, the reader stays on the element, whose node type is
        ' not Attribute. Nothing is set, and MoveToNextAttribute then returns False to end the
        ' loop.
        xml.MoveToFirstAttribute()
        While True
            If xml.NodeType = XmlNodeType.Attribute Then
                ' Attributes other than these four are passed over.
                Select Case xml.Name
                    Case hrefAttribute
                        Href = xml.Value
                    Case relAttribute
                        Rel = xml.Value
                    Case typeAttribute
                        Type = xml.Value
                    Case titleAttribute
                        Title = xml.Value
                End Select
            End If

            If Not xml.MoveToNextAttribute() Then Exit While

        End While

        ' Moves back from the last attribute to the element, so the following Read advances to the
        ' node after the link start tag.
        xml.MoveToElement()
        xml.Read()

    End Sub

    ''' <summary>
    ''' All four attributes are written every time, whatever their values.
    ''' </summary>
    Friend Sub Save(ByVal xml As XmlWriter)
        xml.WriteStartElement(linkElement)

        ' Write the required href attribute. 
        xml.WriteAttributeString(hrefAttribute, Me.Href)

        ' Write the optional attributes. 
        xml.WriteAttributeString(relAttribute, Rel)
        xml.WriteAttributeString(typeAttribute, Type)
        xml.WriteAttributeString(titleAttribute, Title)

        xml.WriteEndElement()
    End Sub
End Class
End Namespace
