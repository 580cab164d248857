' Column data kinds: varchar text is 1, float is 2 and none is 3.
Partial Public Class clsDefinition
    Public Enum ColumnType
        varcharType = 1
        floatType = 2
        None = 3
    End Enum
End Class
