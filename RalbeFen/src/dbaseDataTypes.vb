''' <summary>
''' The dBase field types that dBaseIV reads and writes: C, D, L and N (F is read as N).
''' The values follow the order of the field-type combo in dialogDBFieldDef (index plus one)
''' and are stored as Int32 in the .GKT_SHPTMP templates.
''' </summary>
Public Enum dbaseDataTypes
    xDate = 1
    xCharacter = 2
    xLogical = 3
    xNumeric = 4
End Enum
