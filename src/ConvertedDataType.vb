''' <summary>
''' The kind of value a DirtyFieldData holds, as DirtyFieldData.ConvertDataType maps it.
''' </summary>
Public Enum ConvertedDataType
    [String]
    Numeric
    [Date]
    Null
End Enum
