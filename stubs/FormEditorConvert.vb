' Stand-in for the older form editor's entity library (FENDADEX.EV.AF.FormEditor.Convert, with its constants
' PointCtrlTypeConst, BaseCtrlTypeConst, BaseCtrlKindConst) and for FENDADEX.EV.AF.Template.enmResizePoint: the plain,
' binary-serializable data classes an old-format form is read into, with the members the current editor's
' clsMethodConvert copies from. Enum-valued settings of the old format are kept as their Integer values.
Namespace FENDADEX.EV.AF.FormEditor.Convert
    ''' <summary>
    ''' 旧エディタの定数。値は現行エディタの明細コントロールと同じ（pChkPoint：0 範囲外、3 コントロール本体、
    ''' 4 繰り返し領域。種類は basAdvEditCommon.enumControlType（CtrlTypeText は日付テキスト 4）、
    ''' 区分 3 はエディットコントロール）。
    ''' </summary>
    Public Module [Const]
        Public Enum PointCtrlTypeConst As Short
            PointOuter = 0
            PointClick = 3
            PointDetail = 4
        End Enum

        Public Enum BaseCtrlTypeConst As Short
            CtrlTypeText = 4
            CtrlTypeDrop = 3
        End Enum

        Public Enum BaseCtrlKindConst As Short
            CtrlControl = 3
        End Enum
    End Module
End Namespace

Namespace FENDADEX.EV.AF.FormEditor.Convert.Entity.Base
    ''' <summary>旧フォーム（起案番号設定だけを使う）</summary>
    <Serializable()>
    Public Class clsForm
        Public Property pobjJobNo As clsConfigJobNo
    End Class

    ''' <summary>旧フォームの起案番号設定</summary>
    <Serializable()>
    Public Class clsConfigJobNo
        Public Property pstrPrefixBefore As String
    End Class

    ''' <summary>配列の空き要素を表すクラス</summary>
    <Serializable()>
    Public Class clsArrayDummy
    End Class
End Namespace

Namespace FENDADEX.EV.AF.FormEditor.Convert.Entity.Control
    <Serializable()>
    Public Class clsControl
        Public Property pstrCtrlKeyID As String
        ''' <summary>コントロール本体（clsCtrl～ または clsArrayDummy）</summary>
        Public Property pobjCtrl As Object
    End Class

    ''' <summary>旧コントロールの共通項目</summary>
    <Serializable()>
    Public MustInherit Class clsCtrlBase
        Public Property pstrID As String
        Public Property pstrRW As String
        Public Property pstrTitle As String
        Public Property pstrPreFixFore As String
        Public Property pstrPreFixBack As String
    End Class

    <Serializable()>
    Public Class clsCtrlCalc : Inherits clsCtrlBase
        Public Property pblnComma As Boolean
        Public Property pshtDecimal As Short
        Public Property pshtType As Short
        Public Property pstrCalcMethod As String()
        Public Property pstrDetailCalcType As Short
        Public Property pstrDetailCtrl As String
    End Class

    <Serializable()>
    Public Class clsCtrlCheck : Inherits clsCtrlBase
        Public Property pblnCarriageReturn As Boolean
        Public Property pblnInitial As Boolean
    End Class

    <Serializable()>
    Public Class clsCtrlDate : Inherits clsCtrlBase
        Public Property pshtInitial As Short
    End Class

    <Serializable()>
    Public Class clsCtrlDrop : Inherits clsCtrlBase
        Public Property pobjMasterConfig As clsMasterConfig
        Public Property pstrInitial As String
        Public Property pstrValue As String()
    End Class

    ''' <summary>コードコントロールのマスタ設定（penumTableViewType は値のまま）</summary>
    <Serializable()>
    Public Class clsMasterConfig
        Public Property pblnDetail As Boolean
        Public Property penumTableViewType As Integer
        Public Property pshtColmnType As Short
        Public Property pshtMasterType As Short
        Public Property pstrConnectString As String
        Public Property pstrCtrlKeyID As String
        Public Property pstrDataBaseName As String
        Public Property pstrDBName As String
        Public Property pstrDspColumn As String
        Public Property pstrKeyColumn As String
        Public Property pstrPassword As String
        Public Property pstrSchemaName As String
        Public Property pstrSortColumn As String
        Public Property pstrTableName As String
        Public Property pstrTitle As String
        Public Property pstrUserName As String
    End Class

    <Serializable()>
    Public Class clsCtrlJobNo : Inherits clsCtrlBase
    End Class

    <Serializable()>
    Public Class clsCtrlLabel : Inherits clsCtrlBase
    End Class

    <Serializable()>
    Public Class clsCtrlMasterRefer : Inherits clsCtrlBase
        ''' <summary>参照の種類（値のまま）</summary>
        Public Property penumMasterReferType As Integer
        Public Property pintCtrlWidth As Integer
        Public Property pobjMasterReferSetting As Object
        Public Property pstrReferButton As String
    End Class

    <Serializable()>
    Public Class clsCtrlRadioGroup : Inherits clsCtrlBase
        Public Property pintRadioKeyIDCount As Integer
        Public Property pobjRadio As clsCtrlRadio()
        Public Property pshtInitial As Short
    End Class

    <Serializable()>
    Public Class clsCtrlRadio
        Public Property pblnCarriageReturn As Boolean
        Public Property pshtInitial As Short
        Public Property pstrPreFixBack As String
        Public Property pstrRadioKeyID As String
    End Class

    <Serializable()>
    Public Class clsCtrlRouteFinder : Inherits clsCtrlBase
        Public Property pblnComma As Boolean
        Public Property pstrButton As String
        Public Property pstrTargetBack As String
        Public Property pstrTargetFore As String
    End Class

    <Serializable()>
    Public Class clsCtrlTextArea : Inherits clsCtrlBase
        Public Property pblnIME As Boolean
        Public Property pintMaxLength As Integer
        Public Property pintRow As Integer
        Public Property pstrInitial As String
    End Class

    <Serializable()>
    Public Class clsCtrlTextBox : Inherits clsCtrlBase
        Public Property pblnComma As Boolean
        Public Property pblnIME As Boolean
        Public Property pblnWidth As Boolean
        Public Property pintCtrlWidth As Integer
        Public Property pintMaxLength As Integer
        Public Property pobjApplyInitialValue As clsTextBoxInitialValue
        Public Property pshtCharKind As Short
        Public Property pshtDecimal As Short
        Public Property pshtGenre As Short
        Public Property pstrInitial As String
    End Class

    ''' <summary>テキストボックスの申請者情報による初期値（各種類は値のまま）</summary>
    <Serializable()>
    Public Class clsTextBoxInitialValue
        Public Property penumApplyAgentType As Integer
        Public Property penumApplyInitialType As Integer
        Public Property penumApplySectionChange As Integer
    End Class
End Namespace

Namespace FENDADEX.EV.AF.Template
    ''' <summary>明細コントロールの位置判定の結果（0 は範囲外）</summary>
    Public Enum enmResizePoint As Short
        borderRect = 3
        ctrlRect = 4
    End Enum
End Namespace
