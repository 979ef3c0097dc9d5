''' <summary>
''' Byte-backed choice between generating an insert or an update; an unset value is zero, meaning
''' Insert.
''' </summary>
Public Enum SqlGenerateActionEnum As Byte
    Insert = 0
    Update = 1
End Enum
