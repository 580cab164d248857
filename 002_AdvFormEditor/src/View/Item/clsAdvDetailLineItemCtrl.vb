Namespace View.Item
#Region "　明細行項目コントロール　clsAdvDetailLineItemCtrl　"
''' <summary>
''' クラス名     : clsAdvDetailLineItemCtrl
''' 機能         : 項目コントロール情報クラス
''' 備考         : 
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class clsAdvDetailLineItemCtrl
    Inherits AdvFormEditor.View.Item.clsAdvItemCtrlBase

End Class

#End Region
End Namespace
