''' <summary>
''' Carry event data about a feed. FeedUpdatedArgs holds the updated feed; FeedErrorArgs holds the
''' feed that failed and a message. Values are fixed in the constructors and exposed only through
''' read-only properties.
''' </summary>
Public Class FeedUpdatedArgs
    Public Sub New(ByVal newFeed As Feed)
        Me.newfeedValue = newFeed
    End Sub

    Public ReadOnly Property NewFeed() As Feed
        Get
            Return Me.newfeedValue
        End Get
    End Property
    Private newfeedValue As Feed
End Class

Public Class FeedErrorArgs
  Public Sub New(ByVal errorFeed As Feed, ByVal errorString As String)
        Me.errorFeedValue = errorFeed
        Me.errorStringValue = errorString
    End Sub

    Public ReadOnly Property ErrorFeed() As Feed
        Get
            Return Me.errorFeedValue
        End Get
    End Property
  Private errorFeedValue As Feed

    Public ReadOnly Property ErrorString() As String
        Get
            Return Me.errorStringValue
        End Get
    End Property
  Private errorStringValue As String

End Class
