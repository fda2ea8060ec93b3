''' <summary>
''' The publishing protocols that PublishProvider.Create knows. Unknown is refused there.
''' </summary>
Public Enum PublishFormat
    Unknown
    MetaWebLog
    MoveableType
End Enum
