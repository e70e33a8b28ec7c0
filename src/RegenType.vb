''' <summary>
''' Two Regen categories, Seedlings and Saplings, as an enumeration.
''' </summary>
Public Enum RegenType
    Seedlings
    Saplings
End Enum
