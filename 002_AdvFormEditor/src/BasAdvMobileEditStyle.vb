''' <summary>
''' Supplies the pieces for mobile form stylesheets as string constants. These cover menu titles for
''' each style target, CSS selectors with a leading dot in base, print and read variants, and the
''' allowed border, alignment, decoration and font values. Property names end in a colon so a value
''' can be appended directly: STYLE_TD_FONT_COLOR followed by red forms color:red. Font sizes are
''' bare numbers (12, 16, 10) with no unit. STYLE_FONT_NONE is display text meaning no choice, not a
''' CSS value.
''' </summary>
Module basAdvMobileEditStyle

    '全般
    '-------------------------------------------------
    Public Const STYLE_CONFIG_GENERAL As String = "全般"                             '全般設定タイトル(コンボメニュー)
    Public Const STYLE_CONFIG_LINEBLOCK As String = "行ブロック／明細行ブロック"    'ブロックタイプ別設定タイトル(コンボメニュー)
    Public Const STYLE_CONFIG_TDTITLEMUST As String = "タイトルラベル(必須項目)"    'tdタイトル(必須)設定タイトル(コンボメニュー)
    Public Const STYLE_CONFIG_TDTITLEOPT As String = "タイトルラベル(任意項目)"     'tdタイトル(任意)設定タイトル(コンボメニュー)
    Public Const STYLE_CONFIG_TDINPUT As String = "入力セル"                         'td入力部設定タイトル(コンボメニュー)
    Public Const STYLE_CONFIG_LABEL As String = "ラベル"                             'ラベル設定タイトル(コンボメニュー)

    Public Const STYLE_TITLE_BODY As String = ".BodyBg"                             '全般　背景、文字色設定基本スタイル
    Public Const STYLE_TITLE_BODY_PRINT As String = ".BodyBgPrint"                  '全般　背景、文字色設定印刷スタイル
    Public Const STYLE_BODY_BGCOLOR As String = "background-color:"                 '全般　背景色設定

    Public Const STYLE_TITLE_LINEBLOCK As String = ".LineBlock"                         '行ブロック／明細行ブロック　基本スタイル
    Public Const STYLE_TITLE_LINEBLOCK_PRINT As String = ".LineBlockPrint"              '行ブロック／明細行ブロック　印刷用スタイル
    Public Const STYLE_BLOCK_BORDER As String = "border:"                               '枠線(border:) 

    Public Const STYLE_TITLE_TD_MUST As String = ".tdTitleMust"                  'tdタイトル(必須) 基本スタイル
    Public Const STYLE_TITLE_TD_MUST_PRINT As String = ".tdTitleMustPrint"       'tdタイトル(必須) 印刷スタイル
    Public Const STYLE_TITLE_TD_OPT As String = ".tdTitleOpt"                    'tdタイトル(任意) 基本スタイル
    Public Const STYLE_TITLE_TD_OPT_PRINT As String = ".tdTitleOptPrint"         'tdタイトル(任意) 印刷スタイル
    Public Const STYLE_TITLE_TD_MUST_READ As String = ".tdTitleMustRead"         'tdタイトル(必須) 参照スタイル
    Public Const STYLE_TITLE_TD_OPT_READ As String = ".tdTitleOptRead"           'tdタイトル(任意) 参照スタイル
    Public Const STYLE_TITLE_TD_NORMAL As String = ".tdNormal"                   'tdタイトル入力セル 基本スタイル
    Public Const STYLE_TITLE_TD_NORMAL_PRINT As String = ".tdNormalPrint"        'tdタイトル入力セル 印刷スタイル
    Public Const STYLE_TITLE_TD_LABEL As String = ".tdLabel"                     'tdラベル 基本スタイル
    Public Const STYLE_TITLE_TD_LABEL_PRINT As String = ".tdLabelPrint"          'tdラベル 印刷スタイル

    Public Const STYLE_TD_BGCOLOR As String = "background-color:"                     'background-color
    Public Const STYLE_TD_FONT_SIZE As String = "font-size:"                          'フォントサイズ
    Public Const STYLE_TD_FONT_COLOR As String = "color:"                             'フォント色
    Public Const STYLE_TD_FONT_DECORATION_BOLD As String = "font-weight:"            '文字スタイル(太字)
    Public Const STYLE_TD_FONT_DECORATION_ITALIC As String = "font-style:"           '文字スタイル(斜体)
    Public Const STYLE_TD_FONT_DECORATION_UNDERLINE As String = "text-decoration:"   '文字スタイル(下線)
    Public Const STYLE_TD_FONT_FACE As String = "font-family:"                        'フォント種類
    Public Const STYLE_TD_ALIGN As String = "text-align:"                             '水平位置


    '------------------------------------------------------
    '枠構成値
    '------------------------------------------------------
    '非表示
    Public Const STYLE_TD_FONT_DECORATION_NONE As String = "none"
    Public Const STYLE_BORDER_NONE As String = "none"
    '実線
    Public Const STYLE_BORDER_SOLID As String = "solid"
    '二重線
    Public Const STYLE_BORDER_DOUBLE As String = "double"
    '破線
    Public Const STYLE_BORDER_DASHED As String = "dashed"
    '点線
    Public Const STYLE_BORDER_DOTTED As String = "dotted"
    '堀迂線
    Public Const STYLE_BORDER_GROOVE As String = "groove"
    '出波線
    Public Const STYLE_BORDER_RIDGE As String = "ridge"
    '凹な線
    Public Const STYLE_BORDER_INSET As String = "inset"
    '出っ張った線
    Public Const STYLE_BORDER_OUTSET As String = "outset"
    Public Const STYLE_BORDER_THIN As String = "thin"
    Public Const STYLE_BORDER_MEDIUM As String = "medium"
    Public Const STYLE_BORDER_THICK As String = "thick"


    '-----------------------------------------------------------------
    'フォントスタイル関連定数
    '-----------------------------------------------------------------
    '指定なし
    Public Const STYLE_FONT_NONE As String = "指定なし"
    'フォントサイズ
    Public Const STYLE_FONTSIZE_MEDIUM As String = "12"
    '大
    Public Const STYLE_FONTSIZE_LARGE As String = "16"
    '小
    Public Const STYLE_FONTSIZE_SMALL As String = "10"
    '位置
    Public Const STYLE_ALIGN_RIGHT As String = "right"
    Public Const STYLE_ALIGN_CENTER As String = "center"
    Public Const STYLE_ALIGN_LEFT As String = "left"
    '太字
    Public Const STYLE_FONTDECO_BOLD As String = "bold"
    '下線
    Public Const STYLE_FONTDECO_UNDERLINE As String = "underline"
    '斜体
    Public Const STYLE_FONTDECO_ITALIC As String = "italic"
    Public Const STYLE_FONTDECO_NORMAL As String = "normal"
    'フォントフェイス
    Public Const STYLE_FONTFACE_INIT As String = "ＭＳ Ｐゴシック"

End Module
