Imports afCommon.CommonDefinition

Partial Public Class clsDefinition

    ''' <summary>
    ''' DummyLine is 0, so an unset enumLineType variable reads as DummyLine.
    ''' </summary>
    Public Enum enumLineType
        DummyLine = 0
        MultiLine = 1
        DetailColumn = 2
    End Enum
End Class
