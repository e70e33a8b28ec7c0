''' <summary>
''' Three lock states a field can take: open, editable or fixed.
''' </summary>
Public Enum FieldLock
    Open
    EditableLock
    FixedLock
End Enum
