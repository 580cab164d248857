' Collects the definitions and helpers shared across the form editor: control-type and data-type
' enumerations with converters to and from their stored numeric codes, layout and limit constants,
' menu, status and error texts, and module-level fields that hold the shared editing objects and
' the identity of the form being edited. The message-box helpers give each dialog the same short
' caption, and the logging helper also appends to Error.log beside the executable and writes a
' binary snapshot of the current form. The string helpers measure and cut text by byte width and
' look for forbidden characters. The database helpers each run one query through AdvDataAccess
' against FORM_MST or ROUTE_MST and mostly report failure through a ByRef error string rather than
' by throwing.
Imports System.IO
Imports System.Text

Imports afCommon
Imports AdvFormEditor.Entity
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Logic
Imports AdvFormEditor.Logic.FormCtrl
Imports AdvFormEditor.Logic.FormCommon
Imports AdvFormEditor.Logic.Common

''' <summary>
''' As a Module, every member here is shared, so the fields below form one copy of editor state for
''' the whole process, and callers use the constants and functions without naming the module.
''' </summary>
Public Module basAdvEditCommon
#Region "定数定義"
    '　定数（プロダクト名）
    Public Const WFS_STR_TITLE As String = "eValue NS ワークフロー 申請フォームエディタ"
    ''' <summary>
    ''' Used as the caption of every message box raised by the basWfs_ helpers further down, so
    ''' changing it renames all of those dialogs at once.
    ''' </summary>
    Public Const WFS_STR_TITLE_SHORT As String = "申請フォームエディタ"
    Public Const WFS_STR_THREAD_NAME As String = "AdvFormEditor"

    Public Const WFS_STR_USERMAX_NUM As Short = 1000

    Public Const ADV_JINJI_USER_NAME_COLUMNSIZE As Integer = 255
    Public Const ADV_JINJI_DIVISION_NAME_COLUMNSIZE As Integer = 255
    Public Const ADV_JINJI_GROUP_NAME_COLUMNSIZE As Integer = 255

    ''' <summary>
    ''' The numeric values are the codes stored for each control and match the ADV_EDIT_CTYPE_*
    ''' constants one for one; ReferenceControl is listed out of order but its value 15 is what
    ''' counts, and mGetEnumControlType maps raw codes onto these members.
    ''' </summary>
    Enum enumControlType
        DummyControl = 0
        TextBoxControl = 1
        TextAreaControl = 2
        DropDownListControl = 3
        DateControl = 4
        CheckBoxControl = 5
        RadioButtonControl = 6
        CalcControl = 7
        LabelControl = 8
        JobNoControl = 9
        RouteControl = 10
        MasterReferControl = 11
        ReferenceControl = 15
        DetailCalc = 12
        DetailSum = 13
        DMAttribute = 14
    End Enum

    ''' <summary>クリップボードに保持する編集対象の種類（clsAdvClipboardData.pshtKind）</summary>
    Enum enumEditKind
        CtrlKind = 1
        MultiLineKind = 2
        BlockKind = 3
    End Enum

    ''' <summary>ブロック区分（clsAdvBlockBase.pshtKind）</summary>
    Enum enumAdvBlockKind
        detailLine = 1
    End Enum

    ''' <summary>グリッドの表示タイプ（clsAdvEditWork.pshtGridViewType）</summary>
    Enum GRID_VIEWTYPE
        Line = 0
        Point = 1
    End Enum

    ''' <summary>ラジオボタンの初期選択状態（pshtInitial）</summary>
    Enum ControlCheckStatus
        enumUnkown = -1
    End Enum

    ''' <summary>テキストボックスの文字種（pshtCharKind）。新規テキストボックスは全角可（2）。</summary>
    Enum enumCharKindType
        ZenKaku = 2
    End Enum

    ''' <summary>関連申請の起動フォーム（clsCtrlReference.pshtForm）</summary>
    Enum enumReferenceFormType
        Appointed = 1
    End Enum

    ''' <summary>表紙リンク使用（clsForm.pintVFLink）</summary>
    Enum enumVFLinkType
        VFLink = 1
    End Enum

    ''' <summary>起票済み画面登録方式（clsForm.pshtDMDisplayForm）</summary>
    Enum enumDispFormType
        Display = 1
    End Enum

    ''' <summary>
    ''' Paired with mGetEnumDBColumnDataType and mSetEnumDBColumnDataType; NoneType (-1) is the
    ''' catch-all for any code other than 0, 1 or 2 in both directions.
    ''' </summary>
    Enum enumDBColumnDataType
        CharType = 0
        NumberType = 1
        DateType = 2
        NoneType = -1
    End Enum

    ''' <summary>
    ''' The values 0, 1 and 2 are the same numbers as ADV_EDIT_CTEXT_CHAR, ADV_EDIT_CTEXT_NUMBER and
    ''' ADV_EDIT_CTEXT_MONEY, so a stored text-type code converts directly through mGetEnumDataType.
    ''' </summary>
    Public Enum enumDataType
        CharType = 0
        NumberType = 1
        MoneyType = 2
    End Enum

    ''' <summary>
    ''' Turns a stored control code into enumControlType by testing it against each Short literal
    ''' from 0 to 15 in turn, for example a code of 12 returns DetailCalc. A code outside 0–15
    ''' matches no branch, so the function falls off its end and VB returns the enum's default,
    ''' which is 0 (DummyControl), not an error.
    ''' </summary>
    Public Function mGetEnumControlType(ByVal vshtControlType As Object) As enumControlType
        ' A is typed Object, so each comparison below is late-bound and compares by numeric value;
        ' an Integer 7 or a Short 7 both reach CalcControl.
        Dim A = vshtControlType
        If A = 0S Then
            Return enumControlType.DummyControl
        ElseIf A = 1S Then
            Return enumControlType.TextBoxControl
        ElseIf A = 2S Then
            Return enumControlType.TextAreaControl
        ElseIf A = 3S Then
            Return enumControlType.DropDownListControl
        ElseIf A = 4S Then
            Return enumControlType.DateControl
        ElseIf A = 5S Then
            Return enumControlType.CheckBoxControl
        ElseIf A = 6S Then
            Return enumControlType.RadioButtonControl
        ElseIf A = 7S Then
            Return enumControlType.CalcControl
        ElseIf A = 8S Then
            Return enumControlType.LabelControl
        ElseIf A = 9S Then
            Return enumControlType.JobNoControl
        ElseIf A = 10S Then
            Return enumControlType.RouteControl
        ElseIf A = 11S Then
            Return enumControlType.MasterReferControl
        ElseIf A = 12S Then
            Return enumControlType.DetailCalc
        ElseIf A = 13S Then
            Return enumControlType.DetailSum
        ElseIf A = 14S Then
            Return enumControlType.DMAttribute
        ElseIf A = 15S Then
            Return enumControlType.ReferenceControl
        End If
    End Function
    ''' <summary>
    ''' Gives the display name for a control type by returning one of the ADV_STR_CTRL_NAME_* fields
    ''' declared near the end of this module. Those are ordinary fields rather than constants, so
    ''' the text returned is whatever they hold at the time of the call.
    ''' </summary>
    Public Function mGetControlTypeName(ByVal venumControlType As enumControlType) As String
        Select Case venumControlType
            Case enumControlType.TextBoxControl
                Return ADV_STR_CTRL_NAME_TEXTBOX
            Case enumControlType.TextAreaControl
                Return ADV_STR_CTRL_NAME_TEXTAREA
            Case enumControlType.DropDownListControl
                Return ADV_STR_CTRL_NAME_DDL
            Case enumControlType.DateControl
                Return ADV_STR_CTRL_NAME_DATE
            Case enumControlType.CheckBoxControl
                Return ADV_STR_CTRL_NAME_CHECKBOX
            Case enumControlType.RadioButtonControl
                Return ADV_STR_CTRL_NAME_RADIO
            Case enumControlType.CalcControl
                Return ADV_STR_CTRL_NAME_CALC
            Case enumControlType.LabelControl
                Return ADV_STR_CTRL_NAME_LABEL
            Case enumControlType.JobNoControl
                Return ADV_STR_CTRL_NAME_JOBNO
            Case enumControlType.RouteControl
                Return ADV_STR_CTRL_NAME_ROUTE
            Case enumControlType.MasterReferControl
                Return ADV_STR_CTRL_NAME_MASTERREFER
            Case enumControlType.DetailCalc
                Return ADV_STR_CTRL_NAME_DETAILCALC
            Case enumControlType.DetailSum
                Return ADV_STR_CTRL_NAME_DETAILSUM
            Case enumControlType.ReferenceControl
                Return ADV_STR_CTRL_REFERENCE
            ' DummyControl, DMAttribute and any value outside the enum have no display name and
            ' land here, raising an exception whose message embeds the enum value's name, for
            ' example "DMAttribute".
            Case Else
                Throw New Exception(String.Format("{0}の定義がありません", venumControlType.ToString))
        End Select
    End Function

    ''' <summary>
    ''' Maps 0, 1 and 2 to the three data types; any other number matches no Case, so the function
    ''' returns the enum default 0, which is CharType.
    ''' </summary>
    Public Function mGetEnumDataType(ByVal vintDataType As Integer) As enumDataType
        Select Case vintDataType
            Case 0
                Return enumDataType.CharType
            Case 1
                Return enumDataType.NumberType
            Case 2
                Return enumDataType.MoneyType
        End Select
    End Function
    ''' <summary>
    ''' Reverse of mGetEnumDataType; a value outside the three members returns the Integer default
    ''' 0, the same as CharType.
    ''' </summary>
    Public Function mSetEnumDataType(ByVal venumDataType As enumDataType) As Integer
        Select Case venumDataType
            Case enumDataType.CharType
                Return 0
            Case enumDataType.NumberType
                Return 1
            Case enumDataType.MoneyType
                Return 2
        End Select
    End Function
    ''' <summary>
    ''' Unlike mGetEnumDataType, an unknown code here is mapped explicitly to NoneType, so a value
    ''' of 5 yields NoneType rather than CharType.
    ''' </summary>
    Public Function mGetEnumDBColumnDataType(ByVal vintDataType As Integer) As enumDBColumnDataType
        Select Case vintDataType
            Case 0
                Return enumDBColumnDataType.CharType
            Case 1
                Return enumDBColumnDataType.NumberType
            Case 2
                Return enumDBColumnDataType.DateType
            Case Else
                Return enumDBColumnDataType.NoneType
        End Select
    End Function
    ''' <summary>
    ''' Reverse of mGetEnumDBColumnDataType; NoneType and any undefined member both come back as -1,
    ''' so a round trip of -1 stays -1.
    ''' </summary>
    Public Function mSetEnumDBColumnDataType(ByVal venumDataType As enumDBColumnDataType) As Integer
        Select Case venumDataType
            Case enumDBColumnDataType.CharType
                Return 0
            Case enumDBColumnDataType.NumberType
                Return 1
            Case enumDBColumnDataType.DateType
                Return 2
            Case Else
                Return -1
        End Select
    End Function
    ''' <summary>
    ''' Gives the column type name to use for variable-length character columns, chosen from
    ''' AdvCommonDefine.ADV_INT_DBTYPE at each read: the EnumORACLE_JP setting yields VARGRAPHIC and
    ''' every other setting yields varchar.
    ''' </summary>
    Public ReadOnly Property ADV_STR_TYPE_VCHAR As Object
        Get
            Select Case AdvCommonDefine.ADV_INT_DBTYPE
                Case AdvCommonDefine.enumDBType.EnumORACLE_JP
                    Return "VARGRAPHIC"
                Case Else
                    Return "varchar"
            End Select
        End Get
    End Property

    '面積定数（単位：ミクロン）
    Public Const ADV_EDIT_WORK_WIDTH As Short = 800
    ''' <summary>
    ''' The work, tool and property area sizes here and the minimum sizes below are all in the unit
    ''' named by the heading comment above.
    ''' </summary>
    Public Const ADV_EDIT_WORK_HEIGHT As Short = 1600
    Public Const ADV_EDIT_TOOL_WIDTH As Short = 250
    Public Const ADV_EDIT_TOOL_HEIGHT As Short = 500
    Public Const ADV_EDIT_PROP_WIDTH As Short = 250
    Public Const ADV_EDIT_PROP_HEIGHT As Short = 500
    '最小サイズ（ミクロン）
    Public Const ADV_EDIT_VWORK_WMINI As Short = 200
    Public Const ADV_EDIT_VTOOL_HMINI As Short = 250
    Public Const ADV_EDIT_VPROP_HMINI As Short = 250
    Public Const ADV_EDIT_CLIENT_WMINI As Short = 450
    Public Const ADV_EDIT_CLIENT_HMINI As Short = 500

    '選択可能なオブジェクトの種類
    '　ブロック１（ラベルブロック２・明細行ブロック３・集計ブロック５）
    '　　行：２
    '　　　コントロール：３（ラベルブロックはCトルのみ）
    '　複数行選択：４
    Public Const ADV_EDIT_OTYPE_BLOCK As Short = 1
    Public Const ADV_EDIT_OTYPE_LINE As Short = 2
    Public Const ADV_EDIT_OTYPE_CTRL As Short = 3
    Public Const ADV_EDIT_OTYPE_MLINE As Short = 4
    Public Const ADV_EDIT_OTYPE_ITEM As Short = 5
    '　テーブル用インデックス拡張数
    Public Const ADV_EDIT_EXPAND_CNT As Short = 100

    Public Const ADV_EDIT_DUMMY As Short = 0
    '線の種類
    Public Const ADV_EDIT_BTYPE_LINE As Short = 1
    Public Const ADV_EDIT_BTYPE_LABEL As Short = 2
    Public Const ADV_EDIT_BTYPE_DETAIL As Short = 3
    Public Const ADV_EDIT_BTYPE_MLINE As Short = 4
    Public Const ADV_EDIT_BTYPE_DUMMY As Short = 5
    '必須オプションの種類
    Public Const ADV_EDIT_OPTI As Short = 0
    Public Const ADV_EDIT_MUST As Short = 1
    '印鑑枠線設定
    Public Const ADV_SEALTYPE_NRIGHT As Short = 1 '名前右
    Public Const ADV_SEALTYPE_NUNDER As Short = 2 '名前下
    Public Const ADV_SEALTYPE_DRIGHT As Short = 3 '日付右
    Public Const ADV_SEALTYPE_DUNDER As Short = 4 '日付下

    'コントロールの種類
    Public Const ADV_EDIT_CTYPE_TEXT As Short = 1
    Public Const ADV_EDIT_CTYPE_TEXTAREA As Short = 2
    Public Const ADV_EDIT_CTYPE_DDL As Short = 3
    Public Const ADV_EDIT_CTYPE_DATE As Short = 4
    Public Const ADV_EDIT_CTYPE_CHECK As Short = 5
    Public Const ADV_EDIT_CTYPE_RADIO As Short = 6
    Public Const ADV_EDIT_CTYPE_CALC As Short = 7
    Public Const ADV_EDIT_CTYPE_LABEL As Short = 8
    Public Const ADV_EDIT_CTYPE_JOBNO As Short = 9
    Public Const ADV_EDIT_CTYPE_ROUTE As Short = 10
    Public Const ADV_EDIT_CTYPE_MASTER As Short = 11
    Public Const ADV_EDIT_CTYPE_DETAILCALC As Short = 12
    Public Const ADV_EDIT_CTYPE_DETAILSUM As Short = 13
    Public Const ADV_EDIT_CTYPE_DMATTRIBUTE As Short = 14
    Public Const ADV_EDIT_CTYPE_REFERENCE As Short = 15

    ''Control定数
    Public Const ADV_EDIT_HEADTITLE_SIZE As Short = 100
    Public Const ADV_EDIT_TITLE_SIZE As Short = 20
    Public Const ADV_EDIT_RDOCTRL_SIZE As Short = 50
    Public Const ADV_EDIT_DDLCTRL_SIZE As Short = 50
    Public Const ADV_EDIT_CHKCTRL_SIZE As Short = 50
    'ルートコントロール定数
    Public Const ADV_EDIT_ROUTECTRL_SIZE As Short = 10
    Public Const ADV_EDIT_MASTERCTRL_SIZE As Short = 50
    Public Const ADV_EDIT_MASTERBUTTON_SIZE As Short = 20
    Public Const ADV_EDIT_GUIDANCE_SIZE As Short = 255
    Public Const ADV_EDIT_REFERENCEBUTTON_SIZE As Short = 20

    'コントロール数を固定（テキスト・日付・ラジオボタン・チェックボックスはフレームオブジェクトに分類）
    '　テキスト
    Public Const ADV_EDIT_TXTCTRL_MAX As Short = 1         '1つに制限
    Public Const ADV_EDIT_ATXTCTRL_MAX As Short = 1        '1つに制限
    ''' <summary>
    ''' Date text boxes are the only control allowed twice in one item; ADV_TEXTNOTES_DTXT states
    ''' the same limit of two, so keep the two in step.
    ''' </summary>
    Public Const ADV_EDIT_DTXTCTRL_MAX As Short = 2        '2つに制限
    Public Const ADV_EDIT_DETAIL_DTXTCTRL_MAX As Short = 1  'Detail行は1つに制限
    '　ラジオボタン
    Public Const ADV_EDIT_RADIOCTRL_MAX As Short = 1       '1つに制限
    '　チェックボックス
    Public Const ADV_EDIT_CHECHCTRL_MAX As Short = 3       '3つに制限
    ''' <summary>
    ''' The 20 here matches the count written into ADV_TEXTNOTES_CHECK and ADV_TEXTNOTES_RADIO and
    ''' the value of ADV_EDIT_ITEM_RADIO_MAX; change them together.
    ''' </summary>
    Public Const ADV_EDIT_ITEM_CHECHCTRL_MAX As Short = 20 '20個
    Public Const ADV_EDIT_DETAIL_CHECHCTRL_MAX As Short = 1 'Detail行は1つに制限
    '　ドロップダウンリスト
    Public Const ADV_EDIT_DROPCTRL_MAX As Short = 1        '1つに制限
    '　計算
    Public Const ADV_EDIT_CALCCTRL_MAX As Short = 1        '1つに制限
    '　採番
    Public Const ADV_EDIT_NUMCTRL_MAX As Short = 1         '1つに制限
    '　乗り換え
    Public Const ADV_EDIT_ROUTECTRL_MAX As Short = 1       '1つに制限
    '　マスタ参照
    Public Const ADV_EDIT_MASTERCTRL_MAX As Short = 1       '1つに制限
    '　関連申請
    Public Const ADV_EDIT_REFERENCECTRL_MAX As Short = 1       '1つに制限
    ''' <summary>
    ''' A per-form limit, not a per-item one; the figure 5 is repeated in the text of
    ''' ADV_ERR_REFERENCE_FORM_MAX, which must be kept in step.
    ''' </summary>
    Public Const ADV_EDIT_REFERENCECTRL_FORM_MAX As Short = 5 '一つのフォームの関連申請は5つまで

    'コントロールテキストタイプ
    Public Const ADV_EDIT_CTEXT_ZENKAKU As Short = 0
    Public Const ADV_EDIT_CTEXT_HANKAKU As Short = 1
    Public Const ADV_EDIT_CTEXT_MIX As Short = 2

    'テキスト数値／文字固定オプション
    Public Const ADV_EDIT_CTEXT_CHAR As Short = 0
    Public Const ADV_EDIT_CTEXT_NUMBER As Short = 1
    Public Const ADV_EDIT_CTEXT_MONEY As Short = 2

    'テキスト省略化オプション
    Public Const ADV_EDIT_CTEXT_OMISSION_TRUE As Short = 0
    Public Const ADV_EDIT_CTEXT_OMISSION_FALSE As Short = 1

    '　計算
    Public Const ADV_EDIT_CCALC_TEXT As Short = 0
    Public Const ADV_EDIT_CCALC_DETAIL As Short = 1
    Public Const ADV_EDIT_CCALC_DTLLINE As Short = 2

    'テーブル定義
    Public Const ADV_EDIT_CALC_TSUM As Short = 0 '計算テキスト計算方法-合計
    ''' <summary>
    ''' The four calculation methods are numbered 0 to 3 in the order sum, maximum, minimum,
    ''' average, and these numbers are the stored codes.
    ''' </summary>
    Public Const ADV_EDIT_CALC_TMAX As Short = 1 '計算テキスト計算方法-最大
    Public Const ADV_EDIT_CALC_TMIN As Short = 2 '計算テキスト計算方法-最小
    Public Const ADV_EDIT_CALC_TAVG As Short = 3 '計算テキスト計算方法-平均

    Public Const ADV_EDIT_DETAIL_SUM As String = "明細行ブロックの合計値"
    Public Const ADV_EDIT_DETAIL_COL As String = "<明細>"
    ''' <summary>
    ''' Flag values for the detail-sum check: 0 means unchecked and 1 means checked, the same
    ''' encoding as the line-number display flags that follow.
    ''' </summary>
    Public Const ADV_EDIT_DSUM_CHKFALSE As Short = 0
    Public Const ADV_EDIT_DSUM_CHKTRUE As Short = 1

    Public Const ADV_EDIT_LNUM_DISP_CHKFALSE As Short = 0
    Public Const ADV_EDIT_LNUM_DISP_CHKTRUE As Short = 1

    '　ブロックレイアウト用定数（画面上でピクセル取り扱い　ミクロン周囲）;
    Public Const ADV_EDIT_BATR_XMARGIN As Short = 5
    Public Const ADV_EDIT_BATR_YMARGIN As Short = 5
    Public Const ADV_EDIT_BATR_BMARGIN As Short = 10
    Public Const ADV_EDIT_BATR_TABLEFRAME As Short = 2
    Public Const ADV_EDIT_BATR_SELECTFRAME As Short = 1
    '　行ブロック
    Public Const ADV_EDIT_BATR_LINEWIDTH As Short = 790
    Public Const ADV_EDIT_BATR_LINEHEIGHT As Short = 26
    Public Const ADV_EDIT_BATR_DEFLINE As Short = 3
    Public Const ADV_EDIT_BATR_LINEFRAME As Short = 1
    Public Const ADV_EDIT_BATR_TITLEWIDTH As Short = 150
    ''' <summary>
    ''' Lines per line block range from ADV_EDIT_BATR_LINEMIN to this value, 1 to 100.
    ''' </summary>
    Public Const ADV_EDIT_BATR_LINEMAX As Short = 100
    Public Const ADV_EDIT_BATR_LINEMIN As Short = 1
    Public Const ADV_EDIT_BATR_LINETITLE As String = "項目"
    Public Const ADV_EDIT_BATR_SELECTWIDTH As Short = 75
    Public Const ADV_EDIT_BATR_ITEMMIN As Short = 1
    Public Const ADV_EDIT_BATR_ITEMDEF As Short = 1
    Public Const ADV_EDIT_BATR_INPUTWIDTH As Short = 110
    Public Const ADV_EDIT_BATR_LABELWIDTH As Short = 790
    Public Const ADV_EDIT_BATR_LABELHEIGHT As Short = 20
    Public Const ADV_EDIT_BATR_LABELTITLE As String = "ラベル"
    '　明細行ブロック
    Public Const ADV_EDIT_BATR_DROWHEIGHT As Short = 26
    Public Const ADV_EDIT_BATR_DDEFROW As Short = 5
    Public Const ADV_EDIT_BATR_DDEFLINE As Short = 5
    Public Const ADV_EDIT_BATR_DLINEFRAME As Short = 1
    Public Const ADV_EDIT_BATR_DTITLEHEIGHT As Short = 26
    Public Const ADV_EDIT_BATR_DLINENUMWIDTH As Short = 20
    ''' <summary>
    ''' Detail-line blocks allow 1 to 99 lines, one fewer than ordinary line blocks.
    ''' </summary>
    Public Const ADV_EDIT_BATR_DLINEMAX As Short = 99
    Public Const ADV_EDIT_BATR_DLINEMIN As Short = 1
    Public Const ADV_EDIT_BATR_DLINETITLE As String = "A"
    Public Const ADV_EDIT_BATR_DSELECTWIDTH As Short = 25
    Public Const ADV_EDIT_BATR_DSELECTHEIGHT As Short = 13
    Public Const ADV_EDIT_BATR_DROWWIDTH As Short = 150
    Public Const ADV_EDIT_BATR_MININPUTWIDTH As Short = 150

    'クリップボード
    Public Const ADV_EDIT_CLIPBD_NAME As String = "AdvFormEditorObject"

    'コントロール初期化用
    Public Const ADV_EDIT_CTEXT_FRAME As Short = 1
    Public Const ADV_EDIT_CTEXT_SIZE As Short = 10
    Public Const ADV_EDIT_DTEXT_BUTTON As Short = 48
    Public Const ADV_EDIT_DTEXT_WIDTH As Short = 100
    Public Const ADV_EDIT_ATEXT_ROW As Short = 3
    Public Const ADV_EDIT_ATEXT_WIDTH As Short = 200
    Public Const ADV_EDIT_CHECH_BUTTON As Short = 24
    Public Const ADV_EDIT_DROP_SIZE As Short = 280
    Public Const ADV_EDIT_DROP_MINSIZE As Short = 50
    Public Const ADV_EDIT_NUMERIC_LENGTH As Short = 12
    Public Const ADV_EDIT_ROUTE_BUTTON As Short = 48
    Public Const ADV_EDIT_ROUTE_BTNSPACE As Short = 6
    Public Const ADV_EDIT_ROUTE_WIDTH As Short = 100
    Public Const ADV_EDIT_MASTER_BTNSPACE As Short = 6
    '　メニュー選択
    Public Const ADV_EDIT_MNU_SELECTNO As Short = 0
    Public Const ADV_EDIT_MNU_SELECTBLOCK As Short = 1
    Public Const ADV_EDIT_MNU_SELECTLINE As Short = 2
    Public Const ADV_EDIT_MNU_SELECTCTRL As Short = 3
#End Region

#Region "変数宣言"
    '　クラス生成（作業操作）
    Public pobjAdvEditWork As clsAdvEditWork

    '　クラス生成（ブロックレイアウト操作）
    Public pobjAdvBlockLayout As clsAdvBlockLayout

    '　クラス生成（選択状態操作）
    Public pobjAdvSelect As clsAdvSelect

    '　クラス生成（アンドゥー）
    Public pobjAdvUndo As clsAdvUndo

    '　クラス生成（クリップボード操作）
    Public pobjAdvClipboard As clsAdvClipboard

    '　カーソル選択状態
    Public Const ADV_CURSOLTYPE_NOSEL As Short = 0
    Public Const ADV_CURSOLTYPE_ABLOCK As Short = 1
    Public Const ADV_CURSOLTYPE_LBLOCK As Short = 2
    Public Const ADV_CURSOLTYPE_LINE As Short = 3
    Public Const ADV_CURSOLTYPE_CTRL As Short = 4
    Public Const ADV_CURSOLTYPE_DBLOCK As Short = 5
    Public Const ADV_CURSOLTYPE_DLINE As Short = 6
    Public Const ADV_CURSOLTYPE_DCTRL As Short = 7

    '　クラス生成（フォーム構成）
    Public pobjAdvForm As clsForm
    '　更新時（レイアウト読込後作業）
    Public pobjAdvFormRead As clsForm

    ''' <summary>
    ''' The only object field created when the module loads; the other pobj fields above start as
    ''' Nothing and must be assigned before use.
    ''' </summary>
    Public pobjFormController As clsAdvFormControl = New clsAdvFormControl
    '　クラス生成（共通設定操作）
    Public pobjAdvToolCommon As clsCommonSetting

    ''' <summary>
    ''' A plain field rather than a constant, so the value shown is only a default and can be
    ''' replaced at run time.
    ''' </summary>
    Public pstrAFInstallPath As String = "c:\inetpub\wwwroot\AdvFlow04\" 'アドフローが配置されているパス
    '    保存した各XMLタイプとその登録日時を格納
    Public pobjHistoryList As New ArrayList()

    ''' <summary>
    ''' These x-prefixed fields carry the identity of the form being edited (name, number, file,
    ''' folder, route, class, user) as shared state; they start empty or zero and are filled by
    ''' other parts of the editor.
    ''' </summary>
    Public xstrFormName As String = ""
    Public xstrFormNo As String = ""
    Public xstrFileName As String = ""
    Public xstrFolderName As String = ""
    Public xstrRouteNum As String = ""
    Public xintFormClassNum As Integer = 0
    Public xstrUserNum As String = ""
    ''' <summary>
    ''' Starts at 1 rather than 0, unlike the other numeric fields in this group.
    ''' </summary>
    Public xintOutputIndex As Integer = 1
    Public xstrRouteName As String = ""
    Public xstrFormClassName As String = ""
    Public xstrUserName As String = ""
    ''' <summary>
    ''' The values 0 and 1 are the same as WFS_INT_MODE_NEW and WFS_INT_MODE_UPD declared below, so
    ''' those constants can be compared against this field.
    ''' </summary>
    Public pintEditMode As Integer = 0  '（0：新規　1：更新）
    Public pstrEditFormNo As String = ""

    '　採番テーブル
    Public Const ADV_EDIT_TBL_JOBNO As String = "_NO"
    ''' <summary>
    ''' Column names of the numbering table, whose table name is built with the ADV_EDIT_TBL_JOBNO
    ''' suffix declared just above.
    ''' </summary>
    Public Const ADV_EDIT_CLM_NO As String = "K_NO"
    Public Const ADV_EDIT_CLM_STR As String = "K_PRESTR"
    Public Const ADV_EDIT_CLM_ZERO As String = "6"

#End Region

#Region "項目設定デリゲート"
    ''行ブロック追加
    Public Const ADV_EDIT_CMNU_LBLOCKADD As String = "行ブロック追加"
    ''ラベルブロック追加
    Public Const ADV_EDIT_CMNU_ABLOCKADD As String = "ラベルブロック追加"
    ''明細行ブロック追加
    Public Const ADV_EDIT_CMNU_DBLOCKADD As String = "明細行ブロック追加"
    ''選択ブロック上へ移動
    Public Const ADV_EDIT_CMNU_SBLOCKUP As String = "選択ブロック上へ移動"
    ''選択ブロック下へ移動
    Public Const ADV_EDIT_CMNU_SBLOCKDOWN As String = "選択ブロック下へ移動"
    ''選択ブロック削除
    Public Const ADV_EDIT_CMNU_SBLOCKDEL As String = "選択ブロック削除"

    ''行追加
    Public Const ADV_EDIT_CMNU_LINEADD As String = "行追加"
    ''選択行上へ移動
    Public Const ADV_EDIT_CMNU_SLINEUP As String = "選択行上へ移動"
    ''選択行下へ移動
    Public Const ADV_EDIT_CMNU_SLINEDOWN As String = "選択行下へ移動"
    ''選択行削除
    Public Const ADV_EDIT_CMNU_SLINEDEL As String = "選択行削除"

    ''テキストボックス追加
    Public Const ADV_EDIT_CMNU_CTEXTADD As String = "テキストボックス追加"
    ''日付テキストボックス追加
    Public Const ADV_EDIT_CMNU_CDTEXTADD As String = "日付テキストボックス追加"
    ''テキストエリア追加
    Public Const ADV_EDIT_CMNU_CTEXTAADD As String = "テキストエリア追加"
    ''ラジオボタン追加
    Public Const ADV_EDIT_CMNU_CRADIOADD As String = "ラジオボタン追加"
    ''チェックボックス追加
    Public Const ADV_EDIT_CMNU_CCHECKADD As String = "チェックボックス追加"
    ''ドロップダウンリスト追加
    Public Const ADV_EDIT_CMNU_CDROPADD As String = "ドロップダウンリスト追加"
    ''採番追加
    Public Const ADV_EDIT_CMNU_CNUMADD As String = "採番追加"
    ''計算コントロール追加
    Public Const ADV_EDIT_CMNU_CCALCADD As String = "計算コントロール追加"
    ''乗換案内コントロール追加
    Public Const ADV_EDIT_CMNU_CROUTEADD As String = "乗換案内コントロール追加"
    ''マスタ参照追加
    Public Const ADV_EDIT_CMNU_CMASTERADD As String = "マスタ参照追加"
    ''関連申請コントロール追加
    Public Const ADV_EDIT_CMNU_CREFERENCEADD As String = "関連申請コントロール追加"

    ''コントロール削除
    Public Const ADV_EDIT_CMNU_CTRLDEL As String = "コントロール削除"

    ''プロパティ
    Public Const ADV_EDIT_CMNU_PROPERTY As String = "プロパティ"
#End Region

#Region "テキスト選択定数"
    ''　　NOTES：未選択状態
    Public Const ADV_TEXTNOTES_READY As String = "　機能アイコンからコマンドを選択してください..."
    ''　　NOTES：ブロックの上限を超える追加操作をした状態
    Public Const ADV_TEXTNOTES_MAX As String = "これ以上のブロック／行追加はできません"
    ''　　NOTES：コントロールを操作するときにコントロールが選択されていない場合
    Public Const ADV_TEXTNOTES_NOCTRL As String = "　コントロールを選択した状態で実施してください。"
    ''　　NOTES：プロパティの操作するとき、選択されたものにプロパティが無い。
    Public Const ADV_TEXTNOTES_NOPROP As String = "　選択したブロックにはプロパティがありません。"
    ''　　NOTES：選択状態でなくボタンを押した。
    Public Const ADV_TEXTNOTES_NOSELECT As String = "　対象を選択した状態で実施してください。"

    ''　　NOTES：ブロックがひとつしかないのに上へが押された
    Public Const ADV_TEXTNOTES_BUP As String = "　先頭ブロックは上へ移動できません。"
    ''　　NOTES：ブロックが選択されていない状態で上へが押された
    Public Const ADV_TEXTNOTES_BUPSELECT As String = "　ブロック移動（上）はブロックを選択した状態で実施してください。"
    ''　　NOTES：ブロックがひとつしかないのに下へが押された
    Public Const ADV_TEXTNOTES_BDOWN As String = "　末尾ブロックは下へ移動できません。"
    ''　　NOTES：ブロックが選択されていない状態で下へが押された
    Public Const ADV_TEXTNOTES_BDOWNSELECT As String = "　ブロック移動（下）はブロックを選択した状態で実施してください。"
    ''　　NOTES：ブロックが選択されていない状態で削除が押された
    Public Const ADV_TEXTNOTES_BDELSELECT As String = "　ブロック削除はブロックを選択した状態で実施してください。"
    ''　　NOTES：ブロックが選択されていない状態で追加が押された
    Public Const ADV_TEXTNOTES_LADDSELECT As String = "　行追加は行ブロックを選択した状態で実施してください。"

    ''　　NOTES：最上行が選択された状態で上が押された
    Public Const ADV_TEXTNOTES_LUP As String = "　先頭行は移動できません。"
    ''　　NOTES：行が選択されていない状態で上が押された
    Public Const ADV_TEXTNOTES_LUPSELECT As String = "　行移動（上）は行を選択した状態で実施してください。"
    ''　　NOTES：最下行が選択された状態で下が押された
    Public Const ADV_TEXTNOTES_LDOWN As String = "　最終行は下へ移動できません。"
    ''　　NOTES：行が選択されていない状態で下が押された
    Public Const ADV_TEXTNOTES_LDOWNSELECT As String = "　行移動（下）は行を選択した状態で実施してください。"
    ''　　NOTES：最後の一行だけあるときに削除が押された
    Public Const ADV_TEXTNOTES_LDEL As String = "　最後の１行は削除できません。ブロック削除を実施してください。"
    ''　　NOTES：行が選択されていない状態で削除が押された
    Public Const ADV_TEXTNOTES_LDELSELECT As String = "　行削除は行を選択した状態で実施してください。"
    ''　　NOTES：テキストボックスを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_TXTBOX As String = "　テキストボックスは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：日付テキストボックスを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_DTXT As String = "　日付テキストボックスは１項目に２つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：テキストエリアを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_ATXT As String = "　テキストエリアは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：ラジオボタンを追加しようとしたがもうすでに上限まで配置されている
    Public Const ADV_TEXTNOTES_RADIO As String = "　ラジオボタンは１項目に２０個までです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：チェックボックスを追加しようとしたがもうすでに上限まで配置されている
    Public Const ADV_TEXTNOTES_CHECK As String = "　チェックボックスは１項目に２０個までです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：ドロップダウンリストを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_DROP As String = "　ドロップダウンリストは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    Public Const ADV_TEXTNOTES_JNUM As String = "　採番は１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：計算コントロールを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_CTRL As String = "　計算コントロールは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：乗り換え案内コントロールを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_ROUTE As String = "　乗換案内コントロールは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''明細行ブロックに乗換案内コントロールを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_DETAILROUTE As String = "　乗換案内コントロールは明細行ブロックにつき１つまでです。"
    ''マスタ参照追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_MASTER As String = "　マスタ参照コントロールは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"
    ''　　NOTES：関連申請コントロールを追加しようとしたがもうすでに配置されている
    Public Const ADV_TEXTNOTES_REFERENCE As String = "　関連申請コントロールは１項目に１つまでです。また、１項目に異なるコントロールを配置することはできません。"

    ''　　NOTES：コントロールが追加または貼付選択された状態の是正
    Public Const ADV_TEXTNOTES_CTRLADD As String = "　コントロールの追加は行を選択した状態で実施してください。"

    ''　　NOTES：コントロールが選択されていない状態で削除が押された
    Public Const ADV_TEXTNOTES_CTRLDEL As String = "　コントロールの削除はコントロールを選択した状態で実施してください。"

    ''選択文字列定数
    Public Const ADV_TEXTSTAT_SELECT As String = "　選択状態 ： "
    ''' <summary>
    ''' Status-bar texts naming what is selected; ADV_TEXTSTAT_SELECT above is the label that
    ''' precedes them, and NOSELECT covers the empty selection.
    ''' </summary>
    Public Const ADV_TEXTSTAT_NOSELECT As String = "未選択"
    Public Const ADV_TEXTSTAT_BLSELECT As String = "行ブロック選択"
    Public Const ADV_TEXTSTAT_BASELECT As String = "ラベルブロック選択"
    Public Const ADV_TEXTSTAT_BDSELECT As String = "明細行ブロック選択"
    Public Const ADV_TEXTSTAT_LDSELECT As String = "列選択"
    Public Const ADV_TEXTSTAT_LLSELECT As String = "行選択"
    Public Const ADV_TEXTSTAT_CTEXTSELECT As String = "テキストボックス選択"
    Public Const ADV_TEXTSTAT_CDTEXTSELECT As String = "日付テキストボックス選択"
    Public Const ADV_TEXTSTAT_CTEXTASELECT As String = "テキストエリア選択"
    Public Const ADV_TEXTSTAT_CRADIOSELECT As String = "ラジオボタン選択"
    Public Const ADV_TEXTSTAT_CCHECKSELECT As String = "チェックボックス選択"
    Public Const ADV_TEXTSTAT_CDROPSELECT As String = "ドロップダウンリスト選択"
    Public Const ADV_TEXTSTAT_CNUMSELECT As String = "採番選択"
    Public Const ADV_TEXTSTAT_CCTRLSELECT As String = "計算コントロール選択"
    Public Const ADV_TEXTSTAT_CROUTESELECT As String = "乗換案内コントロール選択"
    Public Const ADV_TEXTSTAT_CMASTERSELECT As String = "マスタ参照コントロール選択"
    Public Const ADV_TEXTSTAT_CPREFERENCESELECT As String = "関連申請コントロール選択"

    ''　　NOTES：明細行ブロックの上限を超える追加操作をした状態
    Public ReadOnly Property ADV_TEXTNOTES_DETAIL As String
        Get
            ' Written as a read-only property rather than a Const because the limit comes from
            ' clsDefinition.ADVINTDETAILMAX and String.Format cannot run in a constant; the text
            ' is rebuilt on each read.
            Return String.Format("　明細行ブロックは１つのフォームにつき{0}ブロックまでです。", clsDefinition.ADVINTDETAILMAX)
        End Get
    End Property

#End Region

#Region "処理中メッセージ文言"
    ''　　起動エラー系
    Public Const ADV_ERR_DOUBLE_START As String = "多重起動は出来ません。"
    Public Const ADV_ERR_START As String = "起動時にエラーが発生しました。"
    ''　　サイズ変更処理
    Public Const ADV_ERR_PSIZECHANGE As String = "サイズ変更処理中にエラーが発生しました。"

    ''　　コントロールプロパティ
    Public Const ADV_ERR_PROPERTY As String = "プロパティ編集時にエラーが発生しました。"
    ''　　コントロール操作
    Public Const ADV_ERR_CTRLEDIT As String = "コントロール操作時にエラーが発生しました。"

    ''　　ブロック追加処理
    Public Const ADV_ERR_BLOCKADD As String = "行ブロック追加時にエラーが発生しました。"
    ''　　明細行ブロック追加処理
    Public Const ADV_ERR_DETAILBLOCKADD As String = "明細行ブロック追加時にエラーが発生しました。"
    ''　　ラベルブロック追加処理
    Public Const ADV_ERR_LABELADD As String = "ラベルブロック追加時にエラーが発生しました。"
    ''　　ブロックを上へ移動処理
    Public Const ADV_ERR_BLOCKUP As String = "ブロックを上へ移動時にエラーが発生しました。"
    ''　　ブロックを下へ移動処理
    Public Const ADV_ERR_BLOCKDOWN As String = "ブロックを下へ移動時にエラーが発生しました。"
    ''　　ブロックの削除処理
    Public Const ADV_ERR_BLOCKDEL As String = "ブロックの削除時にエラーが発生しました。"

    ''　　行追加処理
    Public Const ADV_ERR_LINEADD As String = "行追加時にエラーが発生しました。"
    ''　　行を上へ移動処理
    Public Const ADV_ERR_LINEUP As String = "行を上へ移動時にエラーが発生しました。"
    ''　　行を下へ移動処理
    Public Const ADV_ERR_LINEDOWN As String = "行を下へ移動時にエラーが発生しました。"
    ''　　行を削除処理
    Public Const ADV_ERR_LINEDEL As String = "行を削除時にエラーが発生しました。"

    ''　　コントロールを追加処理
    Public Const ADV_ERR_CTRLADD As String = "コントロールを追加時にエラーが発生しました。"
    ''　　コントロールを削除処理
    Public Const ADV_ERR_CTRLDEL As String = "コントロールを削除時にエラーが発生しました。"

    ''　　フォームの作成処理
    Public Const ADV_ERR_CREATEABORT As String = "フォーム作成処理を中止しました。"
    ''' <summary>
    ''' CREATEABORT, CREATEERR and CREATE cover the three outcomes of form creation: stopped, failed
    ''' and completed.
    ''' </summary>
    Public Const ADV_ERR_CREATEERR As String = "フォーム作成処理実行中にエラーが発生しました。"
    Public Const ADV_ERR_CREATE As String = "フォームの登録を完了しました。"


    ''　　アンドゥー系処理
    Public Const ADV_ERR_UNDO As String = "元に戻す処理中にエラーが発生しました。"
    Public Const ADV_ERR_REDO As String = "やり直す処理中にエラーが発生しました。"

    ''　　クリップボード操作系処理
    Public Const ADV_ERR_COPY As String = "コピー処理中にエラーが発生しました。"
    Public Const ADV_ERR_CUT As String = "切り取り処理中にエラーが発生しました。"
    Public Const ADV_ERR_PASTE As String = "貼り付け処理中にエラーが発生しました。"

    ''　　コントロール削除処理
    Public Const ADV_ERR_DEL As String = "選択したコントロールを削除時にエラーが発生しました。"

    ''　　個別設定系
    Public Const ADV_ERR_STYLE As String = "スタイル設定中にエラーが発生しました。"
    Public Const ADV_ERR_JOBNO As String = "採番設定中にエラーが発生しました。"
    Public Const ADV_ERR_OPTION As String = "オプション設定中にエラーが発生しました。"

    ''　　終了時の処理
    Public Const ADV_ERR_SAVECONF As String = "編集中のフォームを保存しますか？"

    ''　　レイアウトファイル保存系
    Public Const ADV_ERR_LOADAFR As String = "レイアウトファイルの読込時にエラーが発生しました。"
    Public Const ADV_ERR_SAVEAFR As String = "レイアウトファイルの保存時にエラーが発生しました。"

    ''　　新規作成処理時にエラーが発生しました。
    Public Const ADV_ERR_RENEW As String = "新規作成処理時にエラーが発生しました。"

    ''　　終了処理前処理でエラーが発生しました。
    Public Const ADV_ERR_PREEND As String = "終了前処理でエラーが発生しました。"

    ''　　終了処理時にエラーが発生しました。
    Public Const ADV_ERR_END As String = "終了処理時にエラーが発生しました。"

    ''　　ファイル読込時にエラーが発生しました。
    Public Const ADV_ERR_LOAD As String = "ファイル読込時にエラーが発生しました。"
    ''' <summary>
    ''' Fixed texts for history saving, hash-file deletion and database connection failures; unlike
    ''' the next four, they take no format argument.
    ''' </summary>
    Public Const ADV_ERR_HISTXMLLOAD As String = "登録情報のデータベース保存に失敗しました"
    Public Const ADV_ERR_HASHFILEDEL As String = "ハッシュファイルの削除に失敗しました"
    Public Const ADV_ERR_STARTDB As String = "データベースの接続中にエラーが発生しました"
    ''' <summary>
    ''' Contains a {0} placeholder, so callers pass this through String.Format with the failing
    ''' detail, for example a file name.
    ''' </summary>
    Public Const ADV_ERR_UPDEDITLOAD As String = "選択したフォームの登録情報ファイルへのアクセスに失敗しました。：{0}"
    ''' <summary>
    ''' These three messages put the {0} detail on its own line after a line feed, so String.Format
    ''' with an error message yields a heading line and the detail below it.
    ''' </summary>
    Public Const ADV_ERR_DELLAYOUT As String = "レイアウト情報の削除に失敗しました：" & vbLf & "{0}"
    Public Const ADV_ERR_DELREGIST As String = "登録情報履歴の削除に失敗しました：" & vbLf & "{0}"
    Public Const ADV_ERR_DELFORM As String = "フォーム情報の削除に失敗しました：" & vbLf & "{0}"
    ''' <summary>
    ''' A single fixed message with no placeholder for the differing version.
    ''' </summary>
    Public Const ADV_ERR_VERSION As String = "インストールされているバージョン情報が異なります"

    ''' <summary>
    ''' Ends with two carriage-return line feeds, so text appended to it begins after a blank line.
    ''' </summary>
    Public Const ADV_ERR_OTHER As String = "アプリケーションエラーが発生しました。" & vbCrLf & vbCrLf

    ''' <summary>
    ''' A single quote is the character named here; mTabooCheck further down rejects a wider set
    ''' that includes it.
    ''' </summary>
    Public Const ADV_ERR_DISABLE_CHAR As String = "使用出来ない文字が含まれています。" & vbCrLf & "'(シングルクォーテーション)は指定できません。"

    ''' <summary>
    ''' Repeats the limit of ADV_EDIT_REFERENCECTRL_FORM_MAX as fixed text.
    ''' </summary>
    Public Const ADV_ERR_REFERENCE_FORM_MAX As String = "　関連申請コントロールは1フォームに5つまでです。"

#End Region
    ''' <summary>
    ''' A mutable field that holds the folder of the layout file being edited; it starts empty until
    ''' set elsewhere.
    ''' </summary>
    Public ADV_EDIT_AFR_PATH As String = ""        '編集中のレイアウトファイル格納フォルダ'

    '　DM連携_認証エラーメッセージ定数
    Public Const ADV_ERR_DM_WRONG_URL As String = "入力されたURLに接続できませんでした"
    ''' <summary>
    ''' WRONG_USER and WRONG_PWD carry the same text, so the user sees one message whether the user
    ''' name or the password was wrong.
    ''' </summary>
    Public Const ADV_ERR_DM_WRONG_USER As String = "ユーザー名又はパスワードが間違っています"
    Public Const ADV_ERR_DM_LOCKOUT_USER As String = "指定したユーザーはロックアウトされているため、使用できません"
    Public Const ADV_ERR_DM_RETIRED_USER As String = "指定したユーザーは休職者のため、使用できません"
    Public Const ADV_ERR_DM_WRONG_PWD As String = "ユーザー名又はパスワードが間違っています"
    Public Const ADV_ERR_DM_EXPIRED_PWD As String = "指定したユーザーのパスワード有効期限がきれているため、使用できません"
    Public Const ADV_ERR_DM_GENERAL As String = "ユーザー名又はパスワードが間違っているか、使用できないユーザーである可能性があります"
#Region "Enum　定数定義"

    '　Enum定数（データ判定用）
    '　Long型判定用
    Public Const WFS_INT_TYPE_EQUAL As Short = 0
    ''' <summary>
    ''' Comparison codes 0–2 for numeric conditions and 3–4 for check-box conditions; each code has
    ''' the display text at the same position among the WFS_STR_TYPE_* constants below.
    ''' </summary>
    Public Const WFS_INT_TYPE_UPPER As Short = 1
    Public Const WFS_INT_TYPE_LOWER As Short = 2
    '　チェックボックス判定用
    Public Const WFS_INT_TYPE_CHECKED As Short = 3
    Public Const WFS_INT_TYPE_NOCHECK As Short = 4
    '　String型判定用
    '　Long型判定用
    Public Const WFS_STR_TYPE_EQUAL As String = "等しい"
    Public Const WFS_STR_TYPE_UPPER As String = "以上"
    Public Const WFS_STR_TYPE_LOWER As String = "以下"
    '　チェックボックス判定用
    Public Const WFS_STR_TYPE_CHECKED As String = "チェックされている"
    Public Const WFS_STR_TYPE_NOCHECK As String = "チェックされていない"

    ''' <summary>
    ''' APRVL is 0 and SKIP is 1; these are the stored codes for the two choices.
    ''' </summary>
    Public Const WFS_INT_TYPE_APRVL As Short = 0

    Public Const WFS_INT_TYPE_SKIP As Short = 1

    ''' <summary>
    ''' Same values as the pintEditMode field above: 0 for a new form and 1 for an update.
    ''' </summary>
    Public Const WFS_INT_MODE_NEW As Integer = 0
    Public Const WFS_INT_MODE_UPD As Integer = 1

#End Region

#Region "項目設定　定数"
    Public Const ADV_EDIT_OPT_TITLE As String = "項目設定"
    Public Const ADV_EDIT_OPT_FUNC As String = "機能設定"
    Public Const ADV_EDIT_OPT_ATTACH As String = "添付ファイル設定"
    Public Const ADV_EDIT_OPT_VFLINK As String = "DM連携設定"
#End Region

#Region "DM連携用ファイル定数"
    ''' <summary>
    ''' Table names used for the DM linkage data, grouped with the names, ids and lengths of the two
    ''' added items below.
    ''' </summary>
    Public Const AVF_EDIT_DBT_MAINDATA As String = "AVF_LINK_MAIN_DATA"
    Public Const AVF_EDIT_DBT_FOLDERDATA As String = "AVF_LINK_FOLDER_DATA"
    Public Const AVF_EDIT_DBT_ATTRDATA As String = "AVF_LINK_ATTRIBUTE_DATA"
    Public Const AVF_EDIT_DBT_ENVIR As String = "AVF_LINK_ENV_DATA"
    Public Const AVF_EDIT_DBT_IPADDRDATA As String = "AVF_LINK_IPADDRESS_DATA"

    '　追加項目名
    Public Const AVF_EDIT_NAME_VFFOLDER As String = "DM連携:フォルダ名"
    Public Const AVF_EDIT_NAME_VFTITLE As String = "DM連携:タイトル"
    '　追加項目ID
    Public Const AVF_EDIT_CTRL_VFFOLDER As String = "txtVFFolder"
    Public Const AVF_EDIT_CTRL_VFTITLE As String = "txtVFTitle"

    ''' <summary>
    ''' The keys are negative, -10 for the folder item and -11 for the title item.
    ''' </summary>
    Public Const AVF_EDIT_KEY_VFFOLDER As Integer = -10
    Public Const AVF_EDIT_KEY_VFTITLE As Integer = -11

    ''' <summary>
    ''' Both added items share a maximum length of 128.
    ''' </summary>
    Public Const AVF_EDIT_LENGTH_VFFOLDER As Integer = 128
    Public Const AVF_EDIT_LENGTH_VFTITLE As Integer = 128

#End Region

#Region "履歴ファイル定数"
    ''' <summary>
    ''' The history table and its column names; the five names must match the actual database
    ''' schema.
    ''' </summary>
    Public Const ADV_STR_DBT_EDIT_HIST As String = "EDITOR_HISTORY_DATA"
    Public Const ADV_STR_DBI_EDIT_HIST_NUM As String = "EDITOR_HISTORY_FormNo"
    Public Const ADV_STR_DBI_EDIT_HIST_TABLE As String = "EDITOR_HISTORY_Table"
    Public Const ADV_STR_DBI_EDIT_HIST_ASPX As String = "EDITOR_HISTORY_FileName"
    Public Const ADV_STR_DBI_EDIT_HIST_DATE As String = "EDITOR_HISTORY_RegDate"

    '    登録情報ファイル情報
    Public Const ADV_STR_DBT_EDIT_REGT As String = "EDITOR_LAYOUT_REGIST"
    ''' <summary>
    ''' The registration table and its column names, used together with the save-source codes below.
    ''' </summary>
    Public Const ADV_STR_DBI_EDIT_REGT_NUM As String = "EDITOR_REGIST_FormNum"
    Public Const ADV_STR_DBI_EDIT_REGT_REG As String = "EDITOR_REGIST_Regain"
    Public Const ADV_STR_DBI_EDIT_REGT_LAYO As String = "EDITOR_REGIST_LayoutFile"

    '  登録，更新時のセーブ元
    Public Const ADV_INT_REGT_SAVE_DBEDIT As Integer = 0    ' 更新（DB）
    Public Const ADV_INT_REGT_SAVE_DBREG As Integer = 1     ' 登録（DB）
    Public Const ADV_INT_REGT_SAVE_FILE As Integer = 2      ' 上書き保存（ファイル）

#End Region
    ''' <summary>
    ''' Display names of the control types, returned by mGetControlTypeName; declared as fields, so
    ''' changing one at run time changes what that function returns.
    ''' </summary>
    Public ADV_STR_CTRL_NAME_TEXTBOX As String = "テキストボックス"
    Public ADV_STR_CTRL_NAME_TEXTAREA As String = "テキストエリア"
    Public ADV_STR_CTRL_NAME_DDL As String = "ドロップダウンリスト"
    Public ADV_STR_CTRL_NAME_DATE As String = "日付"
    Public ADV_STR_CTRL_NAME_CHECKBOX As String = "チェックボックス"
    Public ADV_STR_CTRL_NAME_RADIO As String = "ラジオボタン"
    Public ADV_STR_CTRL_NAME_CALC As String = "計算"
    Public ADV_STR_CTRL_NAME_LABEL As String = "ラベル"
    Public ADV_STR_CTRL_NAME_JOBNO As String = "採番"
    Public ADV_STR_CTRL_NAME_ROUTE As String = "乗換案内"
    Public ADV_STR_CTRL_NAME_MASTERREFER As String = "マスタ参照"
    Public ADV_STR_CTRL_NAME_DETAILCALC As String = "小計"
    Public ADV_STR_CTRL_NAME_DETAILSUM As String = "合計"
    Public ADV_STR_CTRL_REFERENCE As String = "関連申請"
    ''' <summary>
    ''' The reference table is named with this suffix, in the same manner as ADV_EDIT_TBL_JOBNO for
    ''' the numbering table.
    ''' </summary>
    Public Const ADV_EDIT_TABLE_REFERENCE As String = "_LINK"
    Public Const ADV_EDIT_TABLE_REFERENCE_ZERO As String = "3"
    ''' <summary>
    ''' A plain Integer constant of 1000, the same value as ADV_INT_MAX_TXTAREA below.
    ''' </summary>
    Public Const ADV_EDIT_TABLE_MAX_LENGTH As Integer = 1000

    ''' <summary>
    ''' Input value type codes: 0 string, 1 number, 2 date, with the trailing comments naming each.
    ''' </summary>
    Public Const ADV_INT_TYPE_STR As Short = 0                    '入力値のタイプ　文字列
    Public Const ADV_INT_TYPE_NUM As Short = 1                    '　　　　　　　　数値
    Public Const ADV_INT_TYPE_DAT As Short = 2                    '　　　　　　　　日付
    ''' <summary>
    ''' Default maximum input lengths by kind: 100 for normal input, 1000 for a text area and 10 for
    ''' a date.
    ''' </summary>
    Public Const ADV_INT_MAX_NORMAL As Short = 100                'Normal入力のMaxLength
    Public Const ADV_INT_MAX_TXTAREA As Short = 1000               'テキストエリアのMaxLength
    Public Const ADV_INT_MAX_DATE As Short = 10                   '日付のMaxLength
    ''' <summary>
    ''' Lower-case type names kept as constants beside the numeric type codes above.
    ''' </summary>
    Public Const ADV_STR_TYPE_CHAR As String = "char"
    Public Const ADV_STR_TYPE_INT As String = "int"
    Public Const ADV_STR_TYPE_DEC As String = "float"

    ''' <summary>
    ''' Begins with a backslash so it can be appended to a folder path that has no trailing
    ''' separator, such as the result of mGetAppPath.
    ''' </summary>
    Public Const ADV_STR_CNT_FILE As String = "\AdvEdit.cnt"  'アドフロー編集に関わるカウントファイル
    '番号採番をルートコントロールで行う
    Public Const ADV_STR_DEF_ROUTE As String = "99999999999999999999"
    Public Const ADV_STR_DEF_FOLDER As String = "AdvForm" 'アドフォルダ

    ''' <summary>
    ''' Counters for numbering new line, label and detail titles; each starts at 1 and is shared
    ''' across the editor.
    ''' </summary>
    Public pshtLineTitleNum As Short = 1 'item00001
    Public pshtLabelTitleNum As Short = 1 'ラベル001
    Public pshtDetailTitleNum As Short = 1
    ''' <summary>
    ''' A shared flag that starts False and is read and set by other parts of the editor.
    ''' </summary>
    Public pblnPasteCheckFlg As Boolean = False

    Public paintStyleColorMake() As Integer = {51, 102, 153, 204, 13056, 13107, 13158, 13209, 13260, 26112, 26163, 26214, 26265, _
                                                           26316, 39168, 39219}

#Region "要素追加時コントロールID"
    ''' <summary>
    ''' Command ids 1 to 23 in the same order as the context-menu texts above; they are fields, not
    ''' constants, so they cannot be used as Select Case labels that require constants, though they
    ''' can be compared at run time.
    ''' </summary>
    Public ADV_EDITID_TBOX_LINEBADD As Short = 1        ''NOTES： 行ブロック追加
    Public ADV_EDITID_TBOX_LABELBADD As Short = 2        ''NOTES： ラベルブロック追加
    Public ADV_EDITID_TBOX_DETAILBADD As Short = 3      ''NOTES： 明細行ブロック追加
    Public ADV_EDITID_TBOX_LBUP As Short = 4            ''NOTES： 選択ブロック上へ移動
    Public ADV_EDITID_TBOX_LBDOWN As Short = 5          ''NOTES： 選択ブロック下へ移動
    Public ADV_EDITID_TBOX_LBDEL As Short = 6           ''NOTES： 選択ブロック削除
    Public ADV_EDITID_TBOX_LLADD As Short = 7           ''NOTES： 行追加
    Public ADV_EDITID_TBOX_LLUP As Short = 8            ''NOTES： 選択行上へ移動
    Public ADV_EDITID_TBOX_LLDOWN As Short = 9          ''NOTES： 選択行下へ移動
    Public ADV_EDITID_TBOX_LLDEL As Short = 10          ''NOTES： 選択行削除
    Public ADV_EDITID_TBOX_LCDEL As Short = 11          ''NOTES： コントロール削除
    Public ADV_EDITID_TBOX_PROPERTY As Short = 12       ''NOTES： プロパティ
    Public ADV_EDITID_TBOX_CTEXT As Short = 13          ''NOTES： テキストボックス追加
    Public ADV_EDITID_TBOX_CDTEXT As Short = 14         ''NOTES： 日付テキストボックス追加
    Public ADV_EDITID_TBOX_CAREA As Short = 15          ''NOTES： テキストエリア追加
    Public ADV_EDITID_TBOX_CRADIO As Short = 16         ''NOTES： ラジオボタン追加
    Public ADV_EDITID_TBOX_CCHECK As Short = 17         ''NOTES：チェックボックス追加
    Public ADV_EDITID_TBOX_CDROP As Short = 18          ''NOTES：ドロップダウンリスト追加
    Public ADV_EDITID_TBOX_CNUM As Short = 19           ''NOTES：採番追加
    Public ADV_EDITID_TBOX_CCALC As Short = 20          ''NOTES：計算コントロール追加
    Public ADV_EDITID_TBOX_CROUTE As Short = 21         ''NOTES：乗換案内コントロール追加
    Public ADV_EDITID_TBOX_CMASTER As Short = 22        ''NOTES：マスタ参照追加
    Public ADV_EDITID_TBOX_CREFERNCE As Short = 23        ''NOTES：関連申請コントロール追加

#End Region

    '　チェックボックス
    Public ADV_EDIT_RADIO_MAX As Integer = 3
    'チェックボックス及びラジオボタン項目内の最大数
    Public ADV_EDIT_ITEM_RADIO_MAX As Integer = 20

#Region "メッセージ表示"
    ''' <summary>
    ''' Shows a warning box with the editor's short title and OK only; nothing is logged.
    ''' </summary>
    Public Sub basWfs_CommonErrMsg(ByVal strMes As String)
        MsgBox(strMes, MsgBoxStyle.Exclamation, WFS_STR_TITLE_SHORT)
    End Sub

    ''' <summary>
    ''' Shows the warning, then appends a timestamped block holding the message and detail to
    ''' Error.log in the executable's folder, then writes a binary copy of pobjAdvForm to its own
    ''' file, so a failure leaves both a text record and the form being edited.
    ''' </summary>
    Public Sub basWfs_CommonErrMsgLog(ByVal strMes As String, ByVal strDetail As String)
        Dim objFileInfo As FileInfo
        Dim objWriter As StreamWriter
        Dim sbMessage As StringBuilder
        Try
            ' Disposal errors from the message box are swallowed so logging still goes ahead when
            ' the owning window is already gone.
            MsgBox(strMes, MsgBoxStyle.Exclamation, WFS_STR_TITLE_SHORT)
        Catch ex As ObjectDisposedException
        End Try
        sbMessage = New StringBuilder
        sbMessage.Append("■エラーが発生しました。■")
        sbMessage.Append(" (")
        sbMessage.Append(DateTime.Now)
        sbMessage.Append(")")
        sbMessage.Append(vbCrLf)
        sbMessage.Append(strMes)
        sbMessage.Append(vbCrLf)
        sbMessage.Append("詳細：")
        sbMessage.Append(vbCrLf)
        sbMessage.Append(strDetail)
        sbMessage.Append(vbCrLf)
        sbMessage.Append(vbCrLf)
        ' The log path comes from mGetAppPath, which has no trailing separator, hence the leading
        ' backslash.
        objFileInfo = New FileInfo(mGetAppPath() & "\Error.log")
        ' AppendText creates Error.log when it does not exist and otherwise writes after the
        ' existing text; a failure here is not caught and reaches the caller.
        objWriter = objFileInfo.AppendText()
        objWriter.WriteLine(sbMessage.ToString())
        ' Closing the writer flushes the text and releases the file before the snapshot is
        ' written.
        objWriter.Close()
        objFileInfo = Nothing
        objWriter = Nothing
        Try
            ' The file name is Now.ToString() with slashes, colons and spaces removed, then
            ' ErrorAfr.log appended, so its format follows the current culture; any failure of the
            ' snapshot, including pobjAdvForm being Nothing, is ignored.
            clsSerializer.SerializeBinary(Of clsForm)(pobjAdvForm, mGetAppPath() & "\" & Now.ToString().Replace("/", "").Replace(":", "").Replace(" ", "") & "ErrorAfr.log")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks a Yes/No question with Yes as the default button and returns the MsgBoxResult as a
    ''' Short: 6 for Yes, 7 for No.
    ''' </summary>
    Public Function basWfs_YesNoMsg(ByVal strMes As String) As Short
        Dim shtResult As Short = CShort(MsgBox(strMes, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxSetForeground, WFS_STR_TITLE_SHORT))
        Return shtResult
    End Function

    ''' <summary>
    ''' Same as basWfs_YesNoMsg but DefaultButton2 makes No the default, so pressing Enter answers
    ''' No (7).
    ''' </summary>
    Public Function basWfs_YesNoMsgDefaultNo(ByVal strMes As String) As Short
        Dim shtResult As Short = CShort(MsgBox(strMes, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.MsgBoxSetForeground, WFS_STR_TITLE_SHORT))
        Return shtResult
    End Function

    ''' <summary>
    ''' Adds Cancel; the Short result is 6 for Yes, 7 for No and 2 for Cancel or closing the box.
    ''' </summary>
    Public Function basWfs_YesNoCancelMsg(ByVal strMes As String) As Short
        Dim shtResult As Short = CShort(MsgBox(strMes, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxSetForeground, WFS_STR_TITLE_SHORT))
        Return shtResult
    End Function

    ''' <summary>
    ''' Shows an information box with only OK and no return value.
    ''' </summary>
    Public Sub basWfs_OKMsg(ByVal strMes As String)
        MsgBox(strMes, MsgBoxStyle.Information, WFS_STR_TITLE_SHORT)
    End Sub

    ''' <summary>
    ''' A Yes/No question with the information icon and no foreground flag; Yes (6) is the default.
    ''' </summary>
    Public Function basWfs_YESNOInfoMsg(ByVal strMes As String) As Short
        Dim shtResult As Short = CShort(MsgBox(strMes, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, WFS_STR_TITLE_SHORT))
        Return shtResult
    End Function

    ''' <summary>
    ''' Same as basWfs_YESNOInfoMsg but No (7) is the default button.
    ''' </summary>
    Public Function basWfs_NOYESInfoMsg(ByVal strMes As String) As Short
        Return CShort(MsgBox(strMes, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, WFS_STR_TITLE_SHORT))
    End Function
#End Region

#Region "文字列チェック"
    'カンマのみで構成されているか
    Public Function mCheckCommaOnly(ByVal vstrString As String) As Boolean
        ' Returns True only when the trimmed text is non-blank, contains a comma and every piece
        ' between commas is blank; for example ", ," and "," give True, while "a," and an empty
        ' string give False.
        Dim astrItems() As String
        Dim blnResult As Boolean = True
        ' The blank and no-comma cases are rejected here, so a string of spaces alone never counts
        ' as comma-only.
        If Not vstrString.Trim() = "" And InStr(vstrString, ",") > 0 Then
            astrItems = Split(vstrString.Trim(), ",")
            Dim i As Short
            For i = 0 To UBound(astrItems)
                If astrItems(i).Trim() <> "" Then
                    blnResult = False
                    Exit For
                End If
            Next
        Else
            blnResult = False
        End If
        Return blnResult
    End Function

    '実行ファイルのフォルダパス
    Public Function mGetAppPath() As String
        ' The location is that of this assembly, and GetDirectoryName strips the file name,
        ' leaving a folder path with no trailing separator.
        Dim strPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        strPath = IO.Path.GetDirectoryName(strPath)
        Return strPath
    End Function

    'バイト数の取得
    Public Function mLenB(ByVal vstrText As String) As Integer
        ' Counts width as the code page sees it: a character whose Asc value lies from 0 to 255
        ' adds 1 and any other value adds 2, so "aあ" gives 1 + 2 = 3.
        Dim intCode As Integer
        Dim i As Integer
        Dim intLen As Integer = Len(vstrText)
        Dim intByte As Integer = 0
        For i = 1 To intLen
            intCode = Asc(Mid(vstrText, i, 1))
            If intCode >= 0 And intCode < 256 Then
                intByte += 1
            Else
                intByte += 2
            End If
        Next
        Return intByte
    End Function

    '指定バイト数までの文字列の取得
    Public Function mLeftB(ByVal vstrText As String, ByVal vintLength As Integer) As Object
        ' Builds the longest leading part of the text that fits in vintLength bytes and stops at
        ' the first character that would go over, so a two-byte character is never cut in half;
        ' for example "abあc" with a limit of 3 counts 1, 2, then 4, and returns "ab". The result
        ' is a String returned through an Object return type.
        Dim intCode As Integer
        Dim intByte As Integer
        Dim i As Integer
        Dim intLen As Integer = Len(vstrText)
        i = 1
        Dim strResult As String = ""
        intByte = 0
        For i = 1 To intLen
            intCode = Asc(Mid(vstrText, i, 1))
            If intCode >= 0 And intCode <= 256 Then
                intByte += 1
            Else
                intByte += 2
            End If
            ' The check comes after adding the current character's width, so a character is kept
            ' only when the running total including it stays within the limit.
            If intByte > vintLength Then
                Exit For
            End If
            strResult &= Mid(vstrText, i, 1)
        Next
        Return strResult
    End Function

    '全角文字が含まれていなければTrue
    Public Function mWideCheck(ByVal vstrText As String) As Boolean
        ' Returns True when no character has an Asc value outside 0–255, that is, when the text is
        ' entirely single-byte; an empty string also gives True.
        Dim intCode As Integer
        Dim i As Integer
        Dim intLen As Integer = Len(vstrText)
        Dim intHalf As Integer = 0
        Dim intWide As Integer = 0
        Dim blnResult As Boolean
        For i = 1 To intLen
            intCode = Asc(Mid(vstrText, i, 1))
            If intCode >= 0 And intCode < 256 Then
                If Not intCode = 32 And Not intCode = 10 And Not intCode = 13 Then
                    intHalf += 1
                End If
            Else
                intWide += 1
            End If
        Next
        If intWide > 0 Then
            blnResult = False
        Else
            blnResult = True
        End If
        Return blnResult
    End Function

    '使用禁止文字のチェック
    Public Function mTabooCheck(ByVal vstrText As String, ByRef rstrMsg As String) As Boolean
        ' Rejects text that, after trimming, contains any of ' \ / : * ? " < > | or a comma,
        ' putting the fixed explanation into rstrMsg and returning False; otherwise rstrMsg is
        ' left untouched and the result is True.
        If InStr(vstrText.Trim(), "'") > 0 Or InStr(vstrText.Trim(), "\") > 0 Or InStr(vstrText.Trim(), "/") > 0 Or _
           InStr(vstrText.Trim(), ":") > 0 Or InStr(vstrText.Trim(), "*") > 0 Or InStr(vstrText.Trim(), "?") > 0 Or _
           InStr(vstrText.Trim(), """") > 0 Or InStr(vstrText.Trim(), "<") > 0 Or InStr(vstrText.Trim(), ">") > 0 Or _
           InStr(vstrText.Trim(), "|") > 0 Or InStr(vstrText.Trim(), ",") Then
            rstrMsg = "項目名、初期値に次の文字は使えません" & vbLf & vbLf & " '  \  /  :  *  ?  ""  <  >  | ,"
            Return False
        End If
        Return True
    End Function

    'タグ文字のチェック
    Public Function mTagCheck(ByVal vstrText As String, ByRef rstrMsg As String) As Boolean
        ' A narrower check than mTabooCheck: only the angle brackets are refused, with its own
        ' message for prefix and suffix text.
        If InStr(vstrText.Trim(), "<") > 0 Or InStr(vstrText.Trim(), ">") > 0 Then
            rstrMsg = "接頭語、接尾語に次の文字は使えません <  >"
            Return False
        End If
        Return True
    End Function

    '先頭が0でない数字のみか
    Public Function mIsDigit(ByVal Value As String) As Boolean
        ' Accepts only a non-empty run of ASCII digits whose first digit is not 0, so "105" gives
        ' True while "0", "012", "-5" and "" give False.
        Dim i As Long
        If Len(Value) = 0 Then
            Return False
        Else
            For i = 1 To Len(Value)
                If i = 1 AndAlso Mid(Value, CInt(i), 1) = "0" Then
                    Return False
                End If
                If Not Mid(Value, CInt(i), 1) Like "[0-9]" Then
                    Return False
                End If
            Next
            Return True
        End If
    End Function

    '数字のみか
    Public Function mIsDecimalDigit(ByVal Value As String) As Boolean
        ' Like mIsDigit but leading zeros are allowed, so "007" and "0" give True; signs, decimal
        ' points and the empty string give False.
        Dim i As Long
        If Len(Value) = 0 Then
            Return False
        Else
            For i = 1 To Len(Value)
                If Not Mid(Value, CInt(i), 1) Like "[0-9]" Then
                    Return False
                End If
            Next
            Return True
        End If
    End Function

    '指定文字列の文字数
    Public Function mGetStrigCount(ByVal vstrValue As String, ByVal vstrFind As String) As Long
        ' Returns how many characters were removed by deleting every occurrence of vstrFind,
        ' measured on trimmed lengths; for "a,b,c" and "," it is 5 − 3 = 2. With a longer search
        ' string the result counts characters, not occurrences, so "abab" searched for "ab" gives
        ' 4.
        Dim lngLength As Long = vstrValue.Trim().Length
        Dim lngCount As Long
        Dim strReplaced As String = Replace(vstrValue, vstrFind, "")
        lngCount = lngLength - strReplaced.Trim().Length
        Return lngCount
    End Function
#End Region

#Region "データベース参照"
    'フォーム番号の存在チェック
    Public Function mCheckFormExist(ByVal vstrFormNum As String, ByRef rstrError As String) As Boolean
        ' Returns True when FORM_MST holds a row with this form number. When the reader cannot be
        ' opened, the result is False and rstrError receives the error text from AdvDataAccess; on
        ' an exception rstrError carries the exception message.
        Dim blnResult As Boolean
        Dim objReader As IDataReader = Nothing
        Dim strErr As String = Nothing
        Dim objDataAccess As New AdvDataAccess
        Try
            ' The number is trimmed and each single quote doubled before it is placed inside the
            ' quoted SQL literal.
            Dim strSql As String = "select FORM_FormNum from FORM_MST where FORM_FormNum = '" & Replace(vstrFormNum.Trim(), "'", "''") & "'"
            blnResult = objDataAccess.AdvDataReaderOpen(AdvCommonDefine.ADV_STR_DBCONNECT, strSql, strErr, 0, -1)
            If blnResult Then
                objDataAccess.AdvDataReaderGet(objReader)
                blnResult = objReader.Read()
                objDataAccess.AdvDataReaderClose()
                ' Exit Try skips the rstrError assignment below, so a successful query leaves
                ' rstrError as the caller passed it.
                Exit Try
            End If
            rstrError = strErr
        Catch ex As Exception
            rstrError = "フォーム番号の読み込みに失敗しました：" & ex.Message
        End Try
        Return blnResult
    End Function

    'テーブルの存在チェック（-1：なし　0：データなし　1：データあり）
    Public Function mCheckDBTableExist(ByVal vstrTableName As String, ByRef rstrError As String) As Short
        ' Returns -1 when the table cannot be read, 0 when it exists but has no rows, and 1 when
        ' it has at least one row. Only the first row is fetched, so the cost does not grow with
        ' table size on the reading side.
        Dim blnResult As Boolean
        Dim objDataAccess As New AdvDataAccess
        Dim objReader As IDataReader = Nothing
        Dim shtResult As Short = -1
        Dim strErr As String = Nothing
        ' A name containing a quote, semicolon, double quote, space, hyphen or parenthesis is
        ' refused before any SQL is built, returning -1 without setting rstrError.
        If vstrTableName IsNot Nothing AndAlso vstrTableName.Trim().IndexOfAny(New Char() {"'"c, ";"c, """"c, " "c, "-"c, "("c, ")"c}) >= 0 Then
            Return shtResult
        End If
        Try
            Dim strSql As String = "select * from " & vstrTableName
            ' When the open fails, shtResult stays -1 and rstrError is not set; only an exception
            ' fills it.
            blnResult = objDataAccess.AdvDataReaderOpen(AdvCommonDefine.ADV_STR_DBCONNECT, strSql, strErr, 0, -1)
            If blnResult Then
                shtResult = 0
                objDataAccess.AdvDataReaderGet(objReader)
                blnResult = objReader.Read()
                If blnResult Then
                    shtResult = 1
                End If
                objDataAccess.AdvDataReaderClose()
            End If
        Catch ex As Exception
            rstrError = "テーブル情報の取得に失敗しました：" & ex.Message
        End Try
        Return shtResult
    End Function

    '他フォームでのテーブル使用チェック（-1：エラー　0：未使用　1：使用中）
    Public Function mCheckDBTableUsed(ByVal vstrTableName As String, ByVal vstrMyFormNo As String, ByRef rstrError As String) As Short
        ' Reports whether any other form lists this table: 1 in use, 0 not in use, -1 when
        ' FORM_MST could not be read. The form whose number is vstrMyFormNo is excluded, so a form
        ' does not count as using its own table.
        Dim objReader As IDataReader = Nothing
        Dim strErr As String = Nothing
        Dim astrTables() As String
        Dim blnResult As Boolean
        Dim objDataAccess As New AdvDataAccess
        Dim i As Short
        Dim shtResult As Short
        Dim strSql As String
        Dim strTable As String
        Dim strTarget As String = vstrTableName.ToUpper()
        shtResult = -1
        Dim strTables As String
        Try
            strSql = "select FORM_TableName from FORM_MST where FORM_FormNum <> '" & Replace(vstrMyFormNo, "'", "''") & "'"
            blnResult = objDataAccess.AdvDataReaderOpen(AdvCommonDefine.ADV_STR_DBCONNECT, strSql, strErr, 0, -1)
            If blnResult Then
                shtResult = 0
                objDataAccess.AdvDataReaderGet(objReader)
                While objReader.Read()
                    If Not IsDBNull(objReader("FORM_TableName")) Then
                        strTables = Trim(CStr(objReader("FORM_TableName")))
                        ' FORM_TableName holds a comma-separated list; each entry is upper-cased
                        ' and compared exactly, without trimming, against the upper-cased target,
                        ' so the match ignores case.
                        astrTables = Split(strTables, ",")
                        For i = 0 To UBound(astrTables)
                            strTable = astrTables(i).ToUpper()
                            If strTarget = strTable Then
                                shtResult = 1
                                Exit For
                            End If
                        Next
                    End If
                    ' Stops reading at the first form that uses the table, since one match settles
                    ' the answer.
                    If shtResult = 1 Then
                        Exit While
                    End If
                End While
                objDataAccess.AdvDataReaderClose()
                Exit Try
            End If
            ' Reached only when the reader could not be opened; on success Exit Try above skips
            ' this line.
            rstrError = "フォーム情報の取得に失敗しました"
        Catch ex As Exception
            rstrError = "フォーム情報の取得に失敗しました：" & ex.Message
        End Try
        Return shtResult
    End Function

    'ASPXファイル名の使用チェック
    Public Function mCheckUseFileName(ByVal vstrFileName As String, ByRef rstrError As String) As Boolean
        ' Returns True when any form already uses this file name as either its approval or its
        ' entry page; failures give False with the reason in rstrError.
        Dim blnResult As Boolean
        Dim objReader As IDataReader = Nothing
        Dim strErr As String = Nothing
        Dim objDataAccess As New AdvDataAccess
        Dim strSql As String
        Try
            strSql = "select FORM_FormNum from FORM_MST where FORM_ApprovalASP = '" & Replace(vstrFileName.Trim(), "'", "''") & "' or FORM_EntryASP = '" & Replace(vstrFileName.Trim(), "'", "''") & "'"
            blnResult = objDataAccess.AdvDataReaderOpen(AdvCommonDefine.ADV_STR_DBCONNECT, strSql, strErr, 0, -1)
            If blnResult Then
                objDataAccess.AdvDataReaderGet(objReader)
                blnResult = objReader.Read()
                objDataAccess.AdvDataReaderClose()
                Exit Try
            End If
            rstrError = strErr
        Catch ex As Exception
            rstrError = "ASPXファイル情報の読み込みに失敗しました：" & ex.Message
        End Try
        Return blnResult
    End Function

    'ルート名の取得
    Public Function mGetRouteName(ByVal vstrRouteNum As String, ByRef rstrError As String) As String
        ' Returns the trimmed name for the route number, or an empty string when no row matches or
        ' the query fails; the two cases are told apart only by rstrError.
        Dim objReader As IDataReader = Nothing
        Dim strErr As String = Nothing
        Dim blnResult As Boolean
        Dim objDataAccess As New AdvDataAccess
        Dim strRouteName As String = ""
        Try
            Dim strSql As String = "select ROUTE_RouteName from ROUTE_MST where ROUTE_RouteNum = '" & Replace(vstrRouteNum.Trim(), "'", "''") & "'"
            blnResult = objDataAccess.AdvDataReaderOpen(AdvCommonDefine.ADV_STR_DBCONNECT, strSql, strErr, 0, -1)
            If blnResult Then
                objDataAccess.AdvDataReaderGet(objReader)
                blnResult = objReader.Read()
                If blnResult Then
                    strRouteName = Trim(CStr(objReader("ROUTE_RouteName")))
                End If
                objDataAccess.AdvDataReaderClose()
                Exit Try
            End If
            rstrError = strErr
        Catch ex As Exception
            rstrError = "ルート情報の読み込みに失敗しました：" & ex.Message
        End Try
        Return strRouteName
    End Function
#End Region

    'IEのインストールパスの取得
    Public Function mGetIEPath(ByRef rstrIEInstallPath As String) As Boolean
        ' Reads the default value of the App Paths entry for IEXPLORE.EXE under HKEY_LOCAL_MACHINE
        ' and returns True only when it is non-empty. When the key is missing, OpenSubKey returns
        ' Nothing and the following GetValue fails, so the caller receives the fixed exception
        ' below rather than False.
        Dim blnResult As Boolean = False
        Try
            Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\\Microsoft\Windows\CurrentVersion\App Paths\IEXPLORE.EXE", False)
            rstrIEInstallPath = CStr(objKey.GetValue(""))
            If rstrIEInstallPath <> "" Then
                blnResult = True
            End If
        Catch ex As Exception
            ' The original exception is replaced, so its type and message do not reach the caller;
            ' only this fixed text does.
            Throw New Exception("IEのインストール情報の取得に失敗しました")
        End Try
        Return blnResult
    End Function
End Module
