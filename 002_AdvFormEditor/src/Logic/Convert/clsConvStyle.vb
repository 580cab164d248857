' Turns the style entity given to the constructor into CSS text that MakeStyleSheet writes to the
' caller's ByRef string. Rules are appended in a fixed order: screen classes first (.BodyBg,
' .LineBlock, the four title-cell classes, .tdNormal, .tdLabel), then a matching "Print" class for
' each. The print classes take font size, decoration, face and alignment from the entity but use
' fixed background and text colors. Font size and font family are left out whenever the entity
' holds the sentinel "指定なし". A single decoration value picks one of text-decoration, font-weight
' or font-style.
Option Strict On

Imports System.Text
Imports AdvFormEditor.Entity.Base

Namespace Logic.Convert

    ''' <summary>
    ''' 形態ドキュメントに適用するスタイルシートの定義処理
    ''' </summary>
    Public Class clsConvStyle

        '======================
        ' メンバー変数
        '======================
        ' 形態エンティティクラス
        Dim objStyle As clsStyle

        '======================
        ' 各種定数定義
        '======================
        '----------------------
        ' 形態スタイルシート作成用定数
        ' （ユニット）
        '----------------------
        ''' <summary>フォントサイズユニット(固定pixel)</summary>
        Const ADV_EDITOR_STYLE_FONTSIZE_UNIT As String = "px"

#Region "メソッド"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="vobjStyle">スタイルクラス</param>
        Public Sub New(ByVal vobjStyle As clsStyle)
            ' No values are cached here; MakeStyleSheet reads the entity's properties each time it
            ' runs, so the sheet reflects the entity as it is at call time.
            objStyle = vobjStyle
        End Sub

        ''' <summary>
        ''' 形態スタイルシート作成
        ''' </summary>
        Public Sub MakeStyleSheet(ByRef rstrStyleSheet As String)
            ' A fresh buffer per call means rstrStyleSheet is always replaced by a complete sheet,
            ' never appended to a previous result.
            Dim vobjBuf As New StringBuilder

            ' 作成するスタイルシート
            With objStyle
                ' @charset is emitted first because CSS only honours it at the very start of a
                ' sheet; every appended line ends in CrLf, and the empty appends give blank lines
                ' between rules.
                vobjBuf.Append("@charset 'UTF-8';" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 全体の背景色 */" + ControlChars.CrLf)
                vobjBuf.Append(".BodyBg" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                ' Entity values are spliced in verbatim with no checking or escaping; for example,
                ' a pstrGenBgColor of "#F0F0F0" gives the line "background-color:#F0F0F0;",
                ' indented by the tab inside the literal.
                vobjBuf.Append("	background-color:" + .pstrGenBgColor + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* ブロックの枠線設定 */" + ControlChars.CrLf)
                vobjBuf.Append(".LineBlock" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                ' The border shorthand is built as kind, color, thickness separated by spaces; if
                ' the three properties returned "solid", "#000000" and "1px", the line would read
                ' "border:solid #000000 1px;".
                vobjBuf.Append("	border:" + .pstrBloBorderKind(True) + " " + .pstrBloBorderColor + " " + .pstrBloBorderThickness(True) + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 必須項目のTD(入力時) */" + ControlChars.CrLf)
                vobjBuf.Append(".tdTitleMust" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrCtrlMustInputColor + ";" + ControlChars.CrLf)
                ' The sentinel "指定なし" omits font-size entirely, leaving the browser's inherited
                ' size. Any other value gets "px" appended, so "12" becomes "font-size:12px;" and
                ' the stored value must be a bare number ("12px" would give "12pxpx").
                If .pstrCtrlMustFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlMustFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	color:" + .pstrCtrlMustFontColor + ";" + ControlChars.CrLf)

                ' The decoration string selects one of three outputs: "underline" becomes
                ' text-decoration:underline; "bold" becomes font-weight:bold; "italic" becomes
                ' font-style:italic. Because only one value is held, bold and italic cannot be
                ' combined, and any other value, including an empty string, yields
                ' text-decoration:none alone.
                If (.pstrCtrlMustFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "bold") Then
                    ' Every branch except underline writes text-decoration:none, so each generated
                    ' class always declares text-decoration explicitly instead of relying on what
                    ' surrounds the cell.
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                ' The same "指定なし" sentinel suppresses font-family; any other face name is written
                ' exactly as stored, without quotes or a fallback family.
                If .pstrCtrlMustFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlMustFontFace + ";" + ControlChars.CrLf)
                End If

                ' text-align is written unconditionally; an empty pstrCtrlMustAlign produces
                ' "text-align:;", which CSS parsers discard as invalid.
                vobjBuf.Append("	text-align:" + .pstrCtrlMustAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 任意項目のTD(入力時) */" + ControlChars.CrLf)
                ' Same shape as .tdTitleMust, but every value comes from the Opt-prefixed
                ' properties, so required and optional title cells can be styled independently.
                vobjBuf.Append(".tdTitleOpt" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrCtrlOptInputColor + ";" + ControlChars.CrLf)
                If .pstrCtrlOptFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlOptFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:" + .pstrCtrlOptFontColor + ";" + ControlChars.CrLf)

                If (.pstrCtrlOptFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlOptFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlOptFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlOptAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 必須項目のTD(参照時) */" + ControlChars.CrLf)
                ' The read-time class differs from .tdTitleMust only in its background
                ' (pstrCtrlMustReadColor); size, color, decoration, face and alignment reuse the
                ' input-time Must properties, so editing those changes both classes together.
                vobjBuf.Append(".tdTitleMustRead" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrCtrlMustReadColor + ";" + ControlChars.CrLf)
                If .pstrCtrlMustFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlMustFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	color:" + .pstrCtrlMustFontColor + ";" + ControlChars.CrLf)

                If (.pstrCtrlMustFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlMustFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlMustFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlMustAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 任意項目のTD(参照時) */" + ControlChars.CrLf)
                ' Likewise only the background (pstrCtrlOptReadColor) separates this class from
                ' .tdTitleOpt; all font settings are shared with it.
                vobjBuf.Append(".tdTitleOptRead" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrCtrlOptReadColor + ";" + ControlChars.CrLf)
                If .pstrCtrlOptFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlOptFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:" + .pstrCtrlOptFontColor + ";" + ControlChars.CrLf)

                If (.pstrCtrlOptFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlOptFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlOptFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlOptAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 入力域のTD */" + ControlChars.CrLf)
                ' The input-area cell uses the plain pstrCtrl* properties, which are separate from
                ' both the Must and the Opt sets.
                vobjBuf.Append(".tdNormal" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrCtrlInputColor + ";" + ControlChars.CrLf)
                If .pstrCtrlFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:" + .pstrCtrlFontColor + ";" + ControlChars.CrLf)

                If (.pstrCtrlFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* ラベルブロック */" + ControlChars.CrLf)
                ' The label block is driven by its own pstrLbl* set, with the same sentinel and
                ' decoration rules as the cells above.
                vobjBuf.Append(".tdLabel" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:" + .pstrLblBgColor + ";" + ControlChars.CrLf)
                If .pstrLblFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrLblFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:" + .pstrLblFontColor + ";" + ControlChars.CrLf)

                If (.pstrLblFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrLblFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrLblFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrLblFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrLblFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrLblAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)

                '--------------------------------------------------

                ' 印刷用の設定

                vobjBuf.Append("/* 全体の背景色（印刷用） */" + ControlChars.CrLf)
                ' From here each print class mirrors a screen class of the same base name, but
                ' background and text colors are hard-coded instead of read from the entity; the
                ' body background is always white.
                vobjBuf.Append(".BodyBgPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                vobjBuf.Append("	background-color:#FFFFFF;" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)

                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* ブロックの枠線設定 */" + ControlChars.CrLf)
                vobjBuf.Append(".LineBlockPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)
                ' The print border is built from exactly the same three entity values as
                ' .LineBlock, so the border looks the same on screen and in print.
                vobjBuf.Append("	border:" + .pstrBloBorderKind(True) + " " + .pstrBloBorderColor + " " + .pstrBloBorderThickness(True) + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 必須項目のTD(入力時) */" + ControlChars.CrLf)
                vobjBuf.Append(".tdTitleMustPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)

                ' Required and optional title cells both get the fixed gray #DCDCDC in print, so
                ' on paper they can be told apart only by the font settings copied from the
                ' entity.
                vobjBuf.Append("	background-color:#DCDCDC;" + ControlChars.CrLf)
                If .pstrCtrlMustFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlMustFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                ' The text color is fixed black regardless of pstrCtrlMustFontColor; only size,
                ' decoration, face and alignment follow the entity.
                vobjBuf.Append("	color:#000000;" + ControlChars.CrLf)

                If (.pstrCtrlMustFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlMustFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlMustFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlMustFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlMustFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlMustAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 任意項目のTD(入力時) */" + ControlChars.CrLf)
                vobjBuf.Append(".tdTitleOptPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)

                ' Same fixed gray and, below, fixed black as .tdTitleMustPrint; the remaining
                ' declarations come from the Opt properties.
                vobjBuf.Append("	background-color:#DCDCDC;" + ControlChars.CrLf)
                If .pstrCtrlOptFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlOptFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:#000000;" + ControlChars.CrLf)

                If (.pstrCtrlOptFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlOptFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlOptFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlOptFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlOptFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlOptAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* 入力域のTD */" + ControlChars.CrLf)
                vobjBuf.Append(".tdNormalPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)

                ' Input-area cells print on white with black text, while font size, decoration,
                ' face and alignment still follow the pstrCtrl* settings.
                vobjBuf.Append("	background-color:#FFFFFF;" + ControlChars.CrLf)
                If .pstrCtrlFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrCtrlFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:#000000;" + ControlChars.CrLf)

                If (.pstrCtrlFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrCtrlFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrCtrlFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrCtrlFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrCtrlFontFace + ";" + ControlChars.CrLf)
                End If

                vobjBuf.Append("	text-align:" + .pstrCtrlAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)
                vobjBuf.Append("/* ラベルブロック */" + ControlChars.CrLf)
                vobjBuf.Append(".tdLabelPrint" + ControlChars.CrLf)
                vobjBuf.Append("{" + ControlChars.CrLf)

                ' Labels also print on white with black text; the rest comes from the pstrLbl*
                ' properties as in .tdLabel.
                vobjBuf.Append("	background-color:#FFFFFF;" + ControlChars.CrLf)
                If .pstrLblFontSize <> "指定なし" Then
                    vobjBuf.Append("	font-size:" + .pstrLblFontSize + ADV_EDITOR_STYLE_FONTSIZE_UNIT + ";" + ControlChars.CrLf)
                End If
                vobjBuf.Append("	color:#000000;" + ControlChars.CrLf)

                If (.pstrLblFontDecoration = "underline") Then
                    vobjBuf.Append("	text-decoration:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrLblFontDecoration = "bold") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-weight:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                ElseIf (.pstrLblFontDecoration = "italic") Then
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                    vobjBuf.Append("	font-style:" + .pstrLblFontDecoration + ";" + ControlChars.CrLf)
                Else
                    vobjBuf.Append("	text-decoration:none;" + ControlChars.CrLf)
                End If

                If .pstrLblFontFace <> "指定なし" Then
                    vobjBuf.Append("	font-family:" + .pstrLblFontFace + ";" + ControlChars.CrLf)
                End If

                ' Label alignment is the last declaration of the last class; the blank line
                ' appended after the closing brace ends the sheet with a trailing CrLf.
                vobjBuf.Append("	text-align:" + .pstrLblAlign + ";" + ControlChars.CrLf)
                vobjBuf.Append("}" + ControlChars.CrLf)
                vobjBuf.Append("" + ControlChars.CrLf)

            End With

            ' OUTPUT
            rstrStyleSheet = vobjBuf.ToString()

        End Sub

#End Region

    End Class

End Namespace
