''' <summary>
''' Three tree tracking kinds; Class is bracketed because it is a keyword.
''' </summary>
Public Enum TreeTrackingType
    History
    [Class]
    Status
End Enum
