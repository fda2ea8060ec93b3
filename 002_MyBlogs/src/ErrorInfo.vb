''' <summary>
''' A plain container with one public String field, e, and no behavior.
''' </summary>
Public Class ErrorInfo
    Public e As String
End Class
