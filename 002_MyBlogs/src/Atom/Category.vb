Namespace Atom
''' <summary>
''' Serializable lets the runtime serializer copy the three private fields below, Nothing values
''' included, so renaming those fields changes the serialized shape.
''' </summary>
<Serializable()> _
Public Class Category
    ''' <summary>
    ''' Only Term is required. Scheme and Label stay Nothing when omitted.
    ''' </summary>
    Public Sub New(ByVal term As String, Optional ByVal scheme As System.Uri = Nothing, Optional ByVal label As String = Nothing)
        termValue = term
        ' Scheme is kept as a Uri object, so callers must parse any scheme string before
        ' constructing.
        schemeValue = scheme
        labelValue = label
    End Sub

    Public Property Term() As String
        Get
            Return termValue
        End Get
        Set(ByVal value As String)
            termValue = value
        End Set
    End Property
    Private termValue As String

    Public Property Scheme() As Uri
        Get
            Return schemeValue
        End Get
        Set(ByVal value As Uri)
            schemeValue = value
        End Set
    End Property
    Private schemeValue As Uri

    ''' <summary>
    ''' Label, like Term and Scheme, is a plain read-write wrapper that does no conversion or check
    ''' on set.
    ''' </summary>
    Public Property Label() As String
        Get
            Return labelValue
        End Get
        Set(ByVal value As String)
            labelValue = value
        End Set
    End Property
    Private labelValue As String
End Class
End Namespace
