''' <summary>Archive field types as colFormatStruct.fieldType gives them.</summary>
Public Enum DataType
    tBLOB = 12
End Enum
