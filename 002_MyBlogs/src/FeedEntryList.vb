Imports System.Collections.Generic

''' <summary>
''' Represents a list of feed entries.
''' </summary>
Public Class FeedEntryList
    Inherits List(Of FeedEntry)

    ''' <summary>
    ''' Initializes a new instance of the FeedEntryList class.
    ''' </summary>
    Public Sub New()
        ' Starts empty. Entries of any FeedEntry subclass, such as AtomFeedEntry, can be added.
        MyBase.New()
    End Sub


End Class
