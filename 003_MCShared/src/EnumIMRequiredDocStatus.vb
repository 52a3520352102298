''' <summary>
''' Single-member enum; DocSetTobeRequired_On_IMContract is its only value, 0.
''' </summary>
Public Enum EnumIMRequiredDocStatus
    DocSetTobeRequired_On_IMContract
End Enum
