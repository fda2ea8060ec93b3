Imports System.Xml

Namespace Atom
''' <summary>
''' Represents an Atom document person construct.
''' </summary>
<Serializable()> _
Public Class Person

    Protected Const nameElement As String = "name"
    Protected Const emailElement As String = "email"
    Protected Const urlElement As String = "url"

    ''' <summary>
    ''' Stores the root element name, so one class can load and save both author and contributor.
    ''' Use this constructor for any instance that will be loaded or saved. The other constructor
    ''' leaves the root name as Nothing.
    ''' </summary>
    Public Sub New(ByVal rootElement As String)
        rootElementValue = rootElement
    End Sub

    Public Sub New(ByVal name As String, ByVal email As String, ByVal url As String)
        nameValue = name
        emailValue = email
        If Not url Is Nothing Then urlValue = url
    End Sub

    ''' <summary>
    ''' Gets or sets the name of the person.
    ''' </summary>
    ''' <value>The name of the Person.</value>
    ''' <returns>The name of the Person.</returns>
    Public Property Name() As String
        Get
            Return nameValue
        End Get
        Set(value As String)
            nameValue = value
        End Set
    End Property
    Private nameValue As String

    ''' <summary>
    ''' Gets or sets the URL of the person's resource.
    ''' </summary>
    ''' <value>The URL to the person's resource.</value>
    ''' <returns>The URL to the person's resource.</returns>
    Public Property Url() As String
        Get
            Return urlValue
        End Get
        Set(value As String)
            urlValue = value
        End Set
    End Property
    Private urlValue As String

    ''' <summary>
    ''' Get or sets the person's email address.
    ''' </summary>
    ''' <value>The email address of the person.</value>
    ''' <returns>The email address of the person.</returns>
    Public Property Email() As String
        Get
            Return emailValue
        End Get
        Set(value As String)
            emailValue = value
        End Set
    End Property
    Private emailValue As String

  Private rootElementValue As String

    ''' <summary>
    ''' Stops at the closing root tag, right after a self-closing root, or at the end of input.
    ''' Children other than name, url and email are skipped.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
        While True
            Dim empty As Boolean
            If xml.NodeType = XmlNodeType.Element Then
                Select Case xml.Name
                    Case rootElementValue
                        ' IsEmptyElement has to be read before Read, which moves off the element.
                        ' A self-closing root has no end tag to wait for.
                        empty = xml.IsEmptyElement
                        xml.Read()
                        If empty Then Exit While
                    Case nameElement
                        Name = xml.ReadElementContentAsString()
                    Case urlElement
                        Url = xml.ReadElementContentAsString()
                    Case emailElement
                        Email = xml.ReadElementContentAsString()
                    Case Else
                        xml.Skip()
                End Select
            ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = rootElementValue Then
                Exit While
            Else
                If Not xml.Read() Then Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Always writes name, url and email in that order. A Nothing value produces an empty element.
    ''' </summary>
    Friend Sub Save(ByVal xml As XmlWriter)
        xml.WriteStartElement(rootElementValue)
        xml.WriteElementString(nameElement, Name)
        xml.WriteElementString(urlElement, Url)
        xml.WriteElementString(emailElement, Email)
        xml.WriteEndElement()
    End Sub
End Class
End Namespace
