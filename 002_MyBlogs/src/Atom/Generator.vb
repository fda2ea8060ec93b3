' Holds the generator element of an Atom feed: its text plus optional url and version attributes.
' Load fills it from a reader positioned on that element, or else advances the reader one node.
' Save writes the element back.
Imports System.Xml
Namespace Atom
<Serializable()> _
Public Class Generator

    Friend Const generatorElement As String = "generator"
    Protected Const urlAttribute As String = "url"
    Protected Const versionAttribute As String = "version"

    Public Property Version() As String
        Get
            Return versionValue
        End Get
        Set(ByVal value As String)
            versionValue = value
        End Set
    End Property
    Private versionValue As String

    Public Property Url() As String
        Get
            Return urlValue
        End Get
        Set(ByVal value As String)
            urlValue = value
        End Set
    End Property
    Private urlValue As String

    Public Property Content() As String
        Get
            Return contentValue
        End Get
        Set(ByVal value As String)
            contentValue = value
        End Set
    End Property

    Private contentValue As String

    Friend Sub Load(ByVal xml As XmlReader)
        ' The attributes are read first, because ReadElementContentAsString moves the reader past
        ' the element and its attributes, onto the next node; so Read runs only where it did not.
        If xml.NodeType = XmlNodeType.Element And xml.Name = generatorElement Then
            Url = xml.GetAttribute(urlAttribute)
            Version = xml.GetAttribute(versionAttribute)
            Content = xml.ReadElementContentAsString()
        Else
            ' Reading one node keeps a caller's loop moving when this is called on some other
            ' node.
            xml.Read()
        End If
    End Sub

    Friend Sub Save(ByVal xml As XmlWriter)
        xml.WriteStartElement(generatorElement)
        ' VB treats Nothing as equal to String.Empty here. An attribute that GetAttribute returned
        ' as Nothing on load is therefore left out on save instead of written empty.
        If Me.Url <> String.Empty Then xml.WriteAttributeString(urlAttribute, Me.Url)
        If Me.Version <> String.Empty Then xml.WriteAttributeString(versionAttribute, Me.Version)
        xml.WriteString(Me.Content)
        xml.WriteEndElement()
    End Sub
End Class
End Namespace
