' Defines the two alteration modes: adding as 1 and modifying as 2.
Partial Public Class clsDefinition
    Public Enum enumAlterMode
        AlterAdd = 1
        AlterMod = 2
    End Enum

End Class
