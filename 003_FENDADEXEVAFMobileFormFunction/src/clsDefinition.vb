' Groups the numeric enumerations shared by the form code: input, load, table, column, escape,
' calculation, numeric, drop-down and attribute-add types.
Option Explicit On 

Public Class clsDefinition
#Region "入力タイプ"
    ''' <summary>
    ''' A member without an explicit value continues from the one before it, so OptionalType is 2
    ''' and NotInputType is 4. In enums that start at 1, an unset variable holds 0, which matches no
    ''' member.
    ''' </summary>
    Public Enum enumInputType
        MustType = 1
        OptionalType
        OtherType
        NotInputType
    End Enum
#End Region
#Region "ロードタイプ"
    Public Enum enumLoadType
        MainPage = 1
        PrintPage
    End Enum
#End Region
#Region "テーブルタイプ"
    Public Enum enumDBTableType
        Main = 1
        Detail
    End Enum
#End Region
#Region "コラムタイプ"
    Public Enum enumColumnType
        CharType = 1
        NumericType = 2
        DateType = 3
    End Enum
#End Region
#Region "コントロールエスケープタイプ"
    ''' <summary>
    ''' NoneType is 0, the default for an unset variable. ColumnEscapeType writes only BracketType
    ''' or DoubleQuotation and otherwise leaves the variable as it was.
    ''' </summary>
    Public Enum enumColumnEscapeType
        NoneType = 0
        BracketType = 1
        DoubleQuotation = 2
    End Enum
#End Region
#Region "計算タイプ"
    ''' <summary>
    ''' mRegistCalculateScript emits account settings first, then subtotal settings, then summary
    ''' settings, and drops settings of any other type.
    ''' </summary>
    Public Enum enumCalcType
        ''' <summary>
        ''' 科目タイプ
        ''' </summary>
        ''' <remarks>+ 、-、(×)、(÷)</remarks>
        AccountType = 1
        ''' <summary>
        ''' 小計タイプ
        ''' </summary>
        ''' <remarks>グループ小計</remarks>
        SubtotalType
        ''' <summary>
        ''' サマリータイプ
        ''' </summary>
        SummaryType
    End Enum
#End Region
#Region "計算アカウントタイプ"
    Public Enum enumCalcAccountType
        ''' <summary>
        ''' 加算
        ''' </summary>
        AddType = 1
        ''' <summary>
        ''' 減算
        ''' </summary>
        MinusType
        ''' <summary>
        ''' 乗算
        ''' </summary>
        MultipleType
        ''' <summary>
        ''' 除算
        ''' </summary>
        DivideType
        ''' <summary>
        ''' 等号
        ''' </summary>
        EqualType
    End Enum
#End Region
#Region "計算アイテムタイプ"
    Public Enum enumCalcItemType
        HTMLControl = 1
        FixedValue
    End Enum
#End Region
#Region "計算端数処理"
    Public Enum enumCalcRoundType
        RoundDown = 1
        RoundOff
    End Enum
#End Region
#Region "集計タイプ"
    Public Enum enumCalcSummaryType
        MaxType = 1
        MinType
        SumType
        Average
    End Enum
#End Region
#Region "数値タイプ"
    Public Enum enumNumericType
        InputType = 1
        CalculateType
    End Enum
#End Region
#Region "DropDownListタイプ"
    Public Enum enumDropDownListType
        ItemType = 1
        MasterType
    End Enum
#End Region
#Region "DB連動タイプ"
    Public Enum enumAttributeAdd
        ''' <summary>
        ''' 自動
        ''' </summary>
        Auto = 1
        ''' <summary>
        ''' 手動
        ''' </summary>
        Manual
    End Enum
#End Region
#Region "HTML AttributeAddタイプ"
    ''' <summary>
    ''' mHTMLCustomAdd compares this value by equality only, so All gets no special handling there.
    ''' </summary>
    Public Enum enumHTMLAttributeAddType
        ''' <summary>
        ''' 全て適用
        ''' </summary>
        All = 1
        ''' <summary>
        ''' 書込み状態に適用
        ''' </summary>
        ReadWriteState
        ''' <summary>
        ''' 読取り状態に適用
        ''' </summary>
        ReadOnlyState
    End Enum
#End Region
End Class
