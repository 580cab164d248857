' Groups enumerations for line kinds, text box genre, decimal places and DM attribute save keys
' under the partial clsDefinition class.
Imports afCommon.CommonDefinition

Partial Public Class clsDefinition

    Public Enum enumLineType
        ''' <summary>
        ''' DummyLine is 0, the default value of an enumLineType variable that was never assigned.
        ''' </summary>
        DummyLine = 0
        MultiLine = 1
        DetailColumn = 2
        TotalColumn = 3
    End Enum

    ''' <summary>テキストボックスの文字／数値（pshtGenre）</summary>
    Public Enum enumTextBoxType
        Character = 0
        Number = 1
    End Enum

    ''' <summary>小数部桁数（pshtDecimal）</summary>
    Public Enum enumDecimal
        ''' <summary>
        ''' Only zero is named, so any other count of decimal places is an unnamed value of this
        ''' enum.
        ''' </summary>
        no = 0
    End Enum

    ''' <summary>DM属性コントロールのDB保存用キー（コントロールのキー番号と重ならない値）</summary>
    Public Enum enumSaveSystemID
        ''' <summary>
        ''' Both keys are negative; any new member should also stay clear of control key numbers.
        ''' </summary>
        DmAttributeMeLevel = -1
        DmAttributeTitle = -2
    End Enum
End Class
