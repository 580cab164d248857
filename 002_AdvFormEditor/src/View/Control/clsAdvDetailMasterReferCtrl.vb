' Draws and hit-tests a detail-area control that, on each detail row, shows an input box, a refer
' button and a fixed "クリア" button, with optional text before and after them. Every row uses the
' same rectangle, and the rows are stacked downward with a 4-pixel gap, so pshtLineNum (set by
' mInit or pCopy) decides how many rows are drawn and hit-tested. pGetLayout measures the same
' pieces that pPaint draws, using the same button-width rule, to report the width the control
' needs. Both read font, colour and alignment from the shared
' basAdvEditCommon.pobjAdvForm.pobjStyle and take their captions from a clsCtrlMasterRefer passed
' in by the caller.
Option Strict Off
Option Explicit On

Imports FENDADEX.EV.AF.Template
Imports AdvFormEditor.Entity
Imports AdvFormEditor.Entity.Control
Imports System.Drawing
Namespace View.Control
	''' <summary>
	''' The class declares no fields of its own; position, size, type, kind and row count all live
	''' in the inherited clsAdvDetailCtrlBase members.
	''' </summary>
	<Serializable()> Public Class clsAdvDetailMasterReferCtrl
		Inherits clsAdvDetailCtrlBase
		
        Public Sub New()
			MyBase.New()
		End Sub
        ''' <summary>
        ''' The position arguments are ignored here, so pshtX and pshtY keep whatever values they
        ''' already had. Only the size, the type and kind codes, and the row count are set.
        ''' </summary>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Me.pshtWidth = vshtWidth
            Me.pshtHeight = vshtHeight
            Me.pshtType = 11
            Me.pshtKind = 3

            ' The row count comes from the inherited mGetDetailRowCount. A value of 0 leaves
            ' nothing to draw or hit.
            Me.pshtLineNum = mGetDetailRowCount()
        End Sub
        ''' <summary>
        ''' Returns True as soon as the point falls inside any row's rectangle. With pshtLineNum of
        ''' 0 the loop does not run and the result stays False.
        ''' </summary>
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            Dim intLoop As Integer
            Dim blnResult As Boolean

            Dim pobjRect As Rectangle

            For intLoop = 1 To Me.pshtLineNum
                pobjRect.X = pshtX '長方形の開始座標（左上角（X座標）)
                ' Row i starts at pshtY + (pshtHeight + 4) * (i - 1). For example, with pshtY 10
                ' and pshtHeight 20, row 3 starts at 10 + 24 * 2 = 58, and the 4-pixel gaps
                ' between rows are not hit.
                pobjRect.Y = pshtY + (pshtHeight + 4) * (intLoop - 1) '長方形の開始座標（左上角（Y座標）)
                pobjRect.Width = pshtWidth '長方形の幅
                pobjRect.Height = pshtHeight '長方形の高さ（高さ）

                ' Rectangle.Contains includes the left and top edges but not the right and bottom
                ' ones, so a point at exactly pshtX + pshtWidth misses.
                blnResult = pobjRect.Contains(vintX, vintY) '長方形の領域に指定されたポイントが含まれているか

                If blnResult = True Then
                    Exit For
                End If
            Next

            pChkContains = blnResult
        End Function
        ''' <summary>
        ''' Returns enmResizePoint.ctrlRect for a hit on any row. Otherwise it returns
        ''' enmResizePoint.borderRect or 0 from the check below, which the caller compares against
        ''' enmResizePoint values.
        ''' </summary>
        Public Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
            Dim pobjRect As Rectangle
            Dim shtWork As Short
            Dim intLoop As Integer

            shtWork = 0
            For intLoop = 1 To Me.pshtLineNum
                pobjRect.X = pshtX '長方形の開始座標（左上角（X座標）)
                pobjRect.Y = pshtY + (pshtHeight + 4) * (intLoop - 1) '長方形の開始座標（左上角（Y座標）)
                pobjRect.Width = pshtWidth '長方形の幅
                pobjRect.Height = pshtHeight '長方形の高さ（高さ）

                If pobjRect.Contains(vintX, vintY) = True Then
                    pChkPoint = enmResizePoint.ctrlRect
                    Exit Function
                End If
            Next

            ' Reached only when no row matched. The rectangle tested here is the same as row 1's,
            ' so it can yield borderRect only when the row loop did not run.
            If shtWork = 0 Then
                pobjRect.X = pshtX '長方形の開始座標（左上角（X座標）)
                pobjRect.Y = pshtY '長方形の開始座標（左上角（Y座標）)
                pobjRect.Width = pshtWidth '長方形の幅
                pobjRect.Height = pshtHeight '長方形の高さ（高さ）

                If pobjRect.Contains(vintX, vintY) = True Then
                    shtWork = enmResizePoint.borderRect
                End If
            End If

            pChkPoint = shtWork
        End Function
        ''' <summary>
        ''' Draws every row onto vArgs.Graphics at the control's stored position. Prefix text uses
        ''' the style's font and colour, while button captions use a fixed 12-pixel generic serif
        ''' font in the system control-text colour.
        ''' </summary>
        Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As clsCtrlBase)
            Dim pobjCtrl As clsCtrlMasterRefer
            Dim pobjFontStyle As FontStyle

            ' With Option Strict Off this is a runtime cast; a robjCtrl that is not a
            ' clsCtrlMasterRefer throws InvalidCastException here.
            pobjCtrl = robjCtrl
            Const FONT_SIZE As Short = 12

            Dim drawFontBase As Font
            Dim drawFont As Font
            Dim drawFormat As StringFormat
            Dim drawBrushBase As SolidBrush

            drawBrushBase = New SolidBrush(SystemColors.GrayText)

            Dim pobjPenHighLight As Pen
            Dim pobjPenShadow As Pen
            Dim pobjPenBackShadow As Pen
            Dim pobjPenLiteLight As Pen


            Dim pobjRect As Rectangle
            Dim pobjRectButton As Rectangle

            Dim pobjBrush As SolidBrush
            Dim p_shtPenWidth As Short


            Dim pobjBackBrush As SolidBrush
            Dim pobjBrushButton As SolidBrush

            Dim pobjPoints As RectangleF

            Dim lngfrontColor As Integer
            Dim lngbackColor As Integer
            Dim lngleftColor As Integer
            Dim intLoop As Integer

            Dim pobjPrefixSize As SizeF

            Dim shtPrefixFrontWidth As Integer

            Dim pobjPointsPrefixFrontBack As RectangleF
            Dim shtReferButtonWidth As Short
            Dim shtClearButtonWidth As Short
            Dim pobjSizeButton As SizeF
            Dim pobjClearSizeButton As SizeF


            Dim shtPrefixBackWidth As Integer


            p_shtPenWidth = 1
            pobjPenHighLight = New Pen(SystemColors.Highlight, p_shtPenWidth)

            pobjBackBrush = New SolidBrush(SystemColors.Window)

            shtPrefixFrontWidth = 0

            shtPrefixBackWidth = 0

            pobjPenLiteLight = New Pen(SystemColors.ControlLightLight, p_shtPenWidth)
            pobjPenShadow = New Pen(SystemColors.ControlDark, p_shtPenWidth)
            pobjPenBackShadow = New Pen(SystemColors.ControlDarkDark, p_shtPenWidth)


            Dim pobjPointsPrefixFrontSize As RectangleF

            ' 書式設定
            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                ' Only one decoration applies at a time. Any value other than the listed ones,
                ' including an empty string, falls back to Regular.
                Case "bold"
                    pobjFontStyle = FontStyle.Bold
                Case "underline"
                    pobjFontStyle = FontStyle.Underline
                Case "italic"
                    pobjFontStyle = FontStyle.Italic
                Case "normal"
                    pobjFontStyle = FontStyle.Regular
                Case Else
                    pobjFontStyle = FontStyle.Regular
            End Select

            '基本フォント
            drawFontBase = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
            CSng("12"), pobjFontStyle, GraphicsUnit.Pixel)

            ' The prefix font built above uses the style's face, or a fixed fallback face when the
            ' face is "指定なし". Its size is always 12 pixels, whatever the style's size setting.
            drawFormat = New StringFormat

            ' The button font matches the one pGetLayout measures with, so painted button widths
            ' agree with the reported layout width.
            drawFont = New Font(FontFamily.GenericSerif, _
                FONT_SIZE, pobjFontStyle, GraphicsUnit.Pixel)
            Dim myStringFormat As New StringFormat
            With myStringFormat
                .Alignment = StringAlignment.Center
                .LineAlignment = StringAlignment.Center
            End With
            '水平方向の配置
            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlAlign
                ' This alignment applies only to the before and after prefix text. An unknown
                ' value centres it.
                Case "right"
                    drawFormat.Alignment = StringAlignment.Far
                Case "center"
                    drawFormat.Alignment = StringAlignment.Center
                Case "left"
                    drawFormat.Alignment = StringAlignment.Near
                Case Else
                    drawFormat.Alignment = StringAlignment.Center
            End Select
            '文字揃え
            drawFormat.LineAlignment = StringAlignment.Center


            ' The colour string is read as a leading character followed by three two-digit hex
            ' pairs used as red, green and blue. For example, "#1A2B3C" gives 26, 43 and 60. A
            ' string shorter than 7 characters makes Substring throw, and non-hex digits make CLng
            ' throw.
            lngfrontColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
            lngbackColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
            lngleftColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))

            ' ブラシの色を入力項目のフォントの色にする
            pobjBrush = New SolidBrush(Color.FromArgb(lngfrontColor, lngbackColor, lngleftColor))

            '参照ボタンのサイズを取得
            pobjSizeButton = vArgs.Graphics.MeasureString(pobjCtrl.pstrReferButton, drawFont)
            ' Each button is its caption's measured width plus 6 pixels of padding, the same rule
            ' pGetLayout uses.
            shtReferButtonWidth = CShort(pobjSizeButton.Width + 6)

            'クリアボタンのサイズを取得
            pobjClearSizeButton = vArgs.Graphics.MeasureString("クリア", drawFont)
            shtClearButtonWidth = CShort(pobjClearSizeButton.Width + 6)

            '明細行数分ループ
            For intLoop = 1 To Me.pshtLineNum

                '印字接頭語前が設定されている場合
                If pobjCtrl.pstrPreFixFore <> "" Then
                    '印字前項目名サイズを計測
                    pobjPrefixSize = vArgs.Graphics.MeasureString(pobjCtrl.pstrPreFixFore, drawFontBase)
                    '印字項目名幅を取得(全角を半角幅の領域を作成)
                    shtPrefixFrontWidth = pobjPrefixSize.Width + 1

                    '印字前項目名位置を設定
                    pobjPointsPrefixFrontBack.X = pshtX
                    ' The prefix box shares the row's top and is one pen width shorter than the
                    ' row, matching the input box height.
                    pobjPointsPrefixFrontBack.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                    pobjPointsPrefixFrontBack.Width = shtPrefixFrontWidth
                    pobjPointsPrefixFrontBack.Height = pshtHeight - p_shtPenWidth
                    '印字前項目名前を描画
                    vArgs.Graphics.DrawString(pobjCtrl.pstrPreFixFore, drawFontBase, pobjBrush, pobjPointsPrefixFrontBack, drawFormat)

                End If

                'ヒント 印字接頭語後が設定されている場合
                If pobjCtrl.pstrPreFixBack <> "" Then
                    '印字後項目名サイズを計測
                    pobjPrefixSize = vArgs.Graphics.MeasureString(pobjCtrl.pstrPreFixBack, drawFontBase)
                    '印字項目名幅を取得(全角を半角幅の領域を作成)
                    shtPrefixBackWidth = pobjPrefixSize.Width + 1
                End If

                '項入力項目位置を設定
                pobjRect.X = pshtX + shtPrefixFrontWidth
                ' The input box starts right after the before-prefix width, which stays 0 when no
                ' before-prefix is set.
                pobjRect.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                ' The input box takes whatever width is left after the pen, both prefixes, both
                ' buttons and two 6-pixel gaps. For example, 300 - 1 - 30 - 0 - 40 - 36 - 12 =
                ' 181; a control narrower than its parts gives a negative width.
                pobjRect.Width = pshtWidth - p_shtPenWidth - shtPrefixFrontWidth - shtPrefixBackWidth - shtReferButtonWidth - shtClearButtonWidth - 6 - 6
                pobjRect.Height = pshtHeight - p_shtPenWidth

                ' The refer button sits 6 pixels to the right of the input box's right edge.
                pobjRectButton.X = pobjRect.X + pobjRect.Width + 6
                pobjRectButton.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                pobjRectButton.Width = shtReferButtonWidth
                pobjRectButton.Height = pshtHeight - p_shtPenWidth

                '入力項目を白で塗りつぶす
                vArgs.Graphics.FillRectangle(pobjBackBrush, pobjRect)

                '入力項目の枠を描画
                vArgs.Graphics.DrawRectangle(pobjPenHighLight, pobjRect)

                ' ボタンを描画
                ' 枠色でボタンを塗りつぶす
                pobjBrushButton = New SolidBrush(SystemColors.Control)
                ' back color
                vArgs.Graphics.FillRectangle(pobjBrushButton, pobjRectButton)
                ' The button brushes are created and disposed per button inside the loop. The pens
                ' and fonts are shared across all rows and disposed only at the end.
                pobjBrushButton.Dispose()

                ' The two light lines run along the top and left edges. With the dark lines below,
                ' they give the button a raised bevel.
                vArgs.Graphics.DrawLine(pobjPenLiteLight, pobjRectButton.X, pobjRectButton.Y, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y)
                vArgs.Graphics.DrawLine(pobjPenLiteLight, pobjRectButton.X, pobjRectButton.Y, pobjRectButton.X, pobjRectButton.Y + pobjRectButton.Height)
                ' The inner shadow lines are drawn one pen width inside the bottom and right
                ' edges.
                vArgs.Graphics.DrawLine(pobjPenShadow, pobjRectButton.X + p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth)
                vArgs.Graphics.DrawLine(pobjPenShadow, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + p_shtPenWidth, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth)
                ' The darkest lines run along the outer bottom and right edges at the full width
                ' and height.
                vArgs.Graphics.DrawLine(pobjPenBackShadow, pobjRectButton.X, pobjRectButton.Y + pobjRectButton.Height, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y + pobjRectButton.Height)
                vArgs.Graphics.DrawLine(pobjPenBackShadow, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y + pobjRectButton.Height)

                ' DrawString with a layout box needs a RectangleF, so the button bounds are copied
                ' over field by field.
                pobjPoints.X = pobjRectButton.X
                pobjPoints.Y = pobjRectButton.Y
                pobjPoints.Width = pobjRectButton.Width
                pobjPoints.Height = pobjRectButton.Height
                ' フォントの色を黒にする
                vArgs.Graphics.DrawString(pobjCtrl.pstrReferButton, drawFont, SystemBrushes.ControlText, pobjPoints, myStringFormat)


                ' The clear button follows the refer button with the same 6-pixel gap and the same
                ' bevel drawing.
                pobjRectButton.X = pobjRectButton.X + pobjRectButton.Width + 6
                pobjRectButton.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                pobjRectButton.Width = shtClearButtonWidth
                pobjRectButton.Height = pshtHeight - p_shtPenWidth

                pobjBrushButton = New SolidBrush(SystemColors.Control)
                vArgs.Graphics.FillRectangle(pobjBrushButton, pobjRectButton)
                pobjBrushButton.Dispose()

                vArgs.Graphics.DrawLine(pobjPenLiteLight, pobjRectButton.X, pobjRectButton.Y, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y)
                vArgs.Graphics.DrawLine(pobjPenLiteLight, pobjRectButton.X, pobjRectButton.Y, pobjRectButton.X, pobjRectButton.Y + pobjRectButton.Height)
                vArgs.Graphics.DrawLine(pobjPenShadow, pobjRectButton.X + p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth)
                vArgs.Graphics.DrawLine(pobjPenShadow, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + p_shtPenWidth, pobjRectButton.X + pobjRectButton.Width - p_shtPenWidth, pobjRectButton.Y + pobjRectButton.Height - p_shtPenWidth)
                vArgs.Graphics.DrawLine(pobjPenBackShadow, pobjRectButton.X, pobjRectButton.Y + pobjRectButton.Height, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y + pobjRectButton.Height)
                vArgs.Graphics.DrawLine(pobjPenBackShadow, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y, pobjRectButton.X + pobjRectButton.Width, pobjRectButton.Y + pobjRectButton.Height)

                pobjPoints.X = pobjRectButton.X
                pobjPoints.Y = pobjRectButton.Y
                pobjPoints.Width = pobjRectButton.Width
                pobjPoints.Height = pobjRectButton.Height
                ' フォントの色を黒にする
                vArgs.Graphics.DrawString("クリア", drawFont, SystemBrushes.ControlText, pobjPoints, myStringFormat)

                pobjRect.Y = pshtY + pshtHeight

                ' 印字後項目名が設定されていれば
                If pobjCtrl.pstrPreFixBack <> "" Then
                    ' The after-prefix text starts one pen width past the clear button's right
                    ' edge, using the width measured earlier in this row.
                    pobjPointsPrefixFrontSize.X = pobjRectButton.X + pobjRectButton.Width + p_shtPenWidth
                    pobjPointsPrefixFrontSize.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                    pobjPointsPrefixFrontSize.Width = shtPrefixBackWidth
                    pobjPointsPrefixFrontSize.Height = pshtHeight - p_shtPenWidth
                    vArgs.Graphics.DrawString(pobjCtrl.pstrPreFixBack, drawFontBase, pobjBrush, pobjPointsPrefixFrontSize, drawFormat)
                End If
            Next

            ' リソースの開放漏れを修正
            pobjBrush.Dispose()
            ' All pens, brushes, fonts and formats created in this call are released here.
            drawBrushBase.Dispose()
            drawFormat.Dispose()
            drawFontBase.Dispose()
            pobjBackBrush.Dispose()
            pobjPenHighLight.Dispose()

            drawFont.Dispose()
            myStringFormat.Dispose()
            ' リソースの開放漏れを修正
            pobjPenLiteLight.Dispose()
            pobjPenShadow.Dispose()
            pobjPenBackShadow.Dispose()

        End Sub
        ''' <summary>
        ''' Copies size, name, type, kind and row count from objFrom, but not its position. objFrom
        ''' must be a clsAdvDetailCtrlBase or the runtime cast throws.
        ''' </summary>
        Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
            Dim objDetailCtrlBase As clsAdvDetailCtrlBase

            objDetailCtrlBase = objFrom

            pshtWidth = objDetailCtrlBase.pshtWidth
            pshtHeight = objDetailCtrlBase.pshtHeight
            pstrName = objDetailCtrlBase.pstrName
            pshtType = objDetailCtrlBase.pshtType
            pshtKind = objDetailCtrlBase.pshtKind
            pshtLineNum = objDetailCtrlBase.pshtLineNum

            objDetailCtrlBase = Nothing
        End Sub
        ''' <summary>
        ''' Returns through rshtWidth the total width needed for one row. The total is the
        ''' before-prefix, the control's pintCtrlWidth, both padded buttons with their 6-pixel gaps,
        ''' the after-prefix, and 8 spare pixels.
        ''' </summary>
        Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As clsCtrlBase)
            Dim pobjCtrl As clsCtrlMasterRefer
            Const FONT_SIZE As Short = 12
            Dim pobjFont As Font
            Dim pobjButtonFont As Font
            Dim pobjFontStyle As FontStyle

            '項目間空白占有幅(項目間０．５文字分：全半角混在文字の標準で指定)
            Dim pintLength As Short

            ' This local hides the inherited pshtWidth, so the member is not changed here; the
            ' result leaves only through rshtWidth.
            Dim pshtWidth As Short

            pobjCtrl = robjCtrl

            pshtWidth = 0
            ' pintLength adds 1 pixel after each prefix, and 8 times that value is added once at
            ' the end.
            pintLength = 1

            Dim pobjFontSize As SizeF

            ' 書式設定
            Select Case basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    pobjFontStyle = FontStyle.Bold
                Case "underline"
                    pobjFontStyle = FontStyle.Underline
                Case "italic"
                    pobjFontStyle = FontStyle.Italic
                Case "normal"
                    pobjFontStyle = FontStyle.Regular
                Case Else
                    pobjFontStyle = FontStyle.Regular
            End Select

            ' Unlike the prefix font in pPaint, this font takes the style's size unless it is
            ' "指定なし", in which case 12 is used. A non-numeric size makes CSng throw.
            pobjFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString) _
                , pobjFontStyle, GraphicsUnit.Pixel)

            '印字前項目名が設定されていれば
            If pobjCtrl.pstrPreFixFore <> "" Then
                '項目名幅を作成
                '項目名幅の計測
                pobjFontSize = formGraphics.MeasureString(pobjCtrl.pstrPreFixFore, pobjFont)
                ' CShort rounds the fractional measured width to the nearest whole pixel, with
                ' halves going to the even value.
                pshtWidth = CShort(pshtWidth + pobjFontSize.Width + pintLength)
            End If

            pobjButtonFont = New Font(FontFamily.GenericSerif, _
                FONT_SIZE, pobjFontStyle, GraphicsUnit.Pixel)

            '参照ボタン幅の計測
            pobjFontSize = formGraphics.MeasureString(pobjCtrl.pstrReferButton, pobjButtonFont)
            Dim shtButtonWidth As Short
            shtButtonWidth = CShort(pobjFontSize.Width + 6)

            ' The input box width comes from the control's own pintCtrlWidth rather than from the
            ' stored pshtWidth.
            pshtWidth = pshtWidth + pobjCtrl.pintCtrlWidth + 6 + shtButtonWidth
            pobjButtonFont.Dispose()

            ' The button font was disposed above, so an identical one is built again to measure
            ' the clear caption.
            pobjButtonFont = New Font(FontFamily.GenericSerif, _
                FONT_SIZE, pobjFontStyle, GraphicsUnit.Pixel)

            pobjFontSize = formGraphics.MeasureString("クリア", pobjButtonFont)
            shtButtonWidth = CShort(pobjFontSize.Width + 6)

            ' This adds the 6-pixel gap before the clear button plus that button's padded width.
            pshtWidth = pshtWidth + 6 + shtButtonWidth

            '印字後項目名が設定されていれば
            If pobjCtrl.pstrPreFixBack <> "" Then
                '項目名幅を作成
                '項目名幅の計測
                pobjFontSize = formGraphics.MeasureString(pobjCtrl.pstrPreFixBack, pobjFont)
                pshtWidth = CShort(pshtWidth + pobjFontSize.Width + pintLength)
            End If

            pobjFont.Dispose()
            pobjButtonFont.Dispose()
            ' For example, with a 30-pixel before-prefix (31 with pintLength), pintCtrlWidth 100,
            ' a 40-pixel refer button, a 36-pixel clear button and no after-prefix: 31 + 100 + 6 +
            ' 40 + 6 + 36 = 219, plus 8 gives 227.
            rshtWidth = CShort(pshtWidth + (pintLength * 8))
        End Sub
        Public Overrides Function pGetHeight(ByRef robjCtrl As clsCtrlBase) As Short
        End Function
        ''' <summary>
        ''' Shadows hides the base method, so a call through a base-typed reference runs the base
        ''' version instead. This one stores only the width.
        ''' </summary>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            '各属性値セット
            Me.pshtWidth = vshtWidth

        End Sub
    End Class
End Namespace
