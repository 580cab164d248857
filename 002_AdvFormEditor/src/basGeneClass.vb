''' <summary>
''' 生成用の共通定義
''' </summary>
Public Module basGeneClass
    ''' <summary>計算コントロールの計算タイプ（clsCtrlCalc.pshtType）</summary>
    Public Enum enumCalcType
        ''' <summary>
        ''' Explicit values keep these numbers fixed if members are reordered.
        ''' </summary>
        Arithmetic = 0
        DetailCalc = 1
    End Enum
End Module
