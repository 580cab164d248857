' Draws, hit-tests and sizes a master-reference control inside a multi-line item. From left to
' right it lays out an optional leading text, a white input box as wide as the entity's
' pintCtrlWidth, a refer button captioned from the entity, a clear button, and an optional
' trailing text. Position is read from the parent control's parent item on each access, so no X or
' Y is stored here. pPaint and pGetLayout both read font face, size and decoration from the shared
' form style in basAdvEditCommon.pobjAdvForm and measure the same strings, so spacing changed in
' one should be matched in the other. pGetLayout also writes pshtWidth, which pChkContains uses
' for hit testing.
Option Strict Off
Option Explicit On

Imports AdvFormEditor.Entity.Control


Namespace View.Control
    ''' <summary>
    ''' マスタ参照コントロール
    ''' </summary>
    <Serializable()> Public Class clsAdvMasterReferCtrl
        Inherits clsAdvCtrlBase

#Region "商品区分部品配置座標"

        ''' <summary>
        ''' 親コントロールのX座標を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns>親コントロールのX座標</returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtX() As Short
            Get
                Dim objMLineItem As Item.clsAdvMultiLineItemCtrl

                ' As in the numbering control, the parent item is converted at run time to
                ' clsAdvMultiLineItemCtrl and must be that type.
                objMLineItem = pobjParentControl.pobjParentItem

                ' A 2 px inset from the item's input X; for example, 100 becomes 102.
                Return objMLineItem.pshtInputX + 2
            End Get
        End Property

        ''' <summary>
        ''' 親コントロールのY座標を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns>親コントロールのY座標</returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property pshtY() As Short
            Get
                Dim objMLineItem As Item.clsAdvMultiLineItemCtrl

                objMLineItem = pobjParentControl.pobjParentItem

                Return objMLineItem.pshtInputY + 2
            End Get
        End Property

#End Region

        ''' <summary>
        ''' 初期化処理を行います。
        ''' </summary>
        ''' <param name="vshtX">コントロールのX座標</param>
        ''' <param name="vshtY">コントロールのY座標</param>
        ''' <param name="vshtWidth">コントロールの幅</param>
        ''' <param name="vshtHeight">コントロールの高さ</param>
        ''' <remarks></remarks>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            ' Position arguments are ignored because pshtX and pshtY derive it from the parent
            ' item.
            pshtWidth = vshtWidth
            pshtHeight = vshtHeight
            ' Fixed type and kind codes for this control, copied along by pCopy.
            pshtType = 11
            pshtKind = 3
        End Sub

        ''' <summary>
        ''' 座標がコントロール内に入っているかどうか確認します。
        ''' </summary>
        ''' <param name="vintX">確認する座標のX値</param>
        ''' <param name="vintY">確認する座標のY値</param>
        ''' <returns>True:コントロール座標内</returns>
        ''' <remarks></remarks>
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            Dim rctCtrl As System.Drawing.Rectangle

            ' The hit area uses pshtWidth, which reflects the last pGetLayout or pSetLayout call
            ' rather than the drawn parts directly.
            rctCtrl.X = pshtX
            rctCtrl.Y = pshtY
            rctCtrl.Width = pshtWidth
            rctCtrl.Height = pshtHeight

            ' Right and bottom edges are excluded by Rectangle.Contains.
            Return rctCtrl.Contains(vintX, vintY)
        End Function

        ''' <summary>
        ''' コントロールを描画します。
        ''' </summary>
        ''' <param name="vArgs">描画用イベントアーギュメント</param>
        ''' <param name="robjCtrl">商品区分Entityクラス</param>
        ''' <remarks></remarks>
        Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)
            Dim objCtrlMasterRefer As clsCtrlMasterRefer
            Dim objFmtText As System.Drawing.StringFormat
            Dim objFont As System.Drawing.Font
            Dim objFontBTN As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle
            Dim objBrushFore As System.Drawing.SolidBrush
            Dim objFmtBtn As System.Drawing.StringFormat
            ' Single pen width used for every outline and bevel offset; each drawn rectangle is
            ' shorter than pshtHeight by this amount.
            Dim shtPenWidthFour As Short = 1
            Dim shtButtonWidth As Short = 48
            Dim objPenHilight As Pen
            Dim objPenLight As Pen
            Dim objPenDark As Pen
            Dim objPenDarkDark As Pen
            Dim objBrushBack As System.Drawing.SolidBrush
            Dim ctrlRar As System.Drawing.Rectangle
            Dim rtf As System.Drawing.RectangleF
            Dim rbg As Integer
            Dim crf As Integer
            Dim cfb As Integer
            Dim sizeText As System.Drawing.SizeF
            Dim sizeButton As System.Drawing.SizeF
            Dim sizeSerial As System.Drawing.SizeF


            ' Four system-colour pens: the highlight pen outlines the input box, and the other
            ' three form the two-tone button bevels.
            objPenHilight = New Pen(System.Drawing.SystemColors.Highlight, CType(shtPenWidthFour, Single))
            objPenLight = New Pen(System.Drawing.SystemColors.ControlLightLight, CType(shtPenWidthFour, Single))
            objPenDark = New Pen(System.Drawing.SystemColors.ControlDark, CType(shtPenWidthFour, Single))
            objPenDarkDark = New Pen(System.Drawing.SystemColors.ControlDarkDark, CType(shtPenWidthFour, Single))

            objBrushBack =
                New System.Drawing.SolidBrush(System.Drawing.SystemColors.Window)

            Dim shtPrefixWidthFore As Integer = 0
            Dim shtPrefixWidthBack As Integer = 0

            ' robjCtrl must be a clsCtrlMasterRefer. With Option Strict Off the assignment
            ' converts at run time and fails for any other type.
            objCtrlMasterRefer = robjCtrl

            ' The input box width comes from the entity, not from pshtWidth.
            Dim intTextWdth As Integer = objCtrlMasterRefer.pintCtrlWidth

            '装飾タイプ
            Dim strDecoration As String = basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration

            ' The decoration strings bold, underline and italic map to font styles; normal and any
            ' other value, including empty, give Regular.
            If strDecoration = "bold" Then
                objFontStyle = System.Drawing.FontStyle.Bold
            ElseIf strDecoration = "underline" Then
                objFontStyle = System.Drawing.FontStyle.Underline
            ElseIf strDecoration = "italic" Then
                objFontStyle = System.Drawing.FontStyle.Italic
            ElseIf strDecoration = "normal" Then
                objFontStyle = System.Drawing.FontStyle.Regular
            Else
                objFontStyle = System.Drawing.FontStyle.Regular
            End If

            ' Face and size come from the form style unless either is 指定なし, in which case a fixed
            ' fallback face and 12 px are used. CSng throws if the size string is not numeric.
            objFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし",
                                   basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString,
                               CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし",
                                        basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString),
                               objFontStyle,
                               System.Drawing.GraphicsUnit.Pixel)

            objFmtText = New StringFormat

            objFontStyle = System.Drawing.FontStyle.Regular
            ' Button captions use a 12 px regular generic serif font, independent of the form
            ' style and decoration.
            objFontBTN = New Drawing.Font(FontFamily.GenericSerif, 12, objFontStyle, GraphicsUnit.Pixel)

            objFmtBtn = New StringFormat

            ' Both formats centre text horizontally and vertically within their rectangles.
            objFmtText.Alignment = StringAlignment.Center
            objFmtText.LineAlignment = StringAlignment.Center

            objFmtBtn.Alignment = StringAlignment.Center
            objFmtBtn.LineAlignment = StringAlignment.Center

            '色分解用
            rbg = CInt(CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2)))
            ' pstrCtrlFontColor must be shaped like #RRGGBB. The line above reads characters 1-2
            ' as red, this line reads 3-4 as green, and the next reads 5-6 as blue; for example,
            ' #336699 gives 51, 102, 153. A shorter string or non-hex characters make the parse
            ' throw.
            crf = CInt(CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2)))
            cfb = CInt(CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2)))
            '表面文字色
            objBrushFore = New SolidBrush(Color.FromArgb(rbg, crf, cfb))

            '前要素部品がある場合、
            If objCtrlMasterRefer.pstrPreFixFore <> "" Then
                '文字幅を得るための座標計算
                sizeText = vArgs.Graphics.MeasureString(objCtrlMasterRefer.pstrPreFixFore, objFont)
                '文字幅が出ている
                shtPrefixWidthFore = CInt(sizeText.Width + 1)

                'テキストSTART

                rtf.X = pshtX
                ' The leading text rectangle starts at pshtX and is the measured width plus 1,
                ' rounded by CInt; for example, a measured 29.3 gives 30. Its height matches the
                ' input box so the centred text lines up with it.
                rtf.Y = pshtY
                ' The same width is added as the left offset of the input box below, so the text
                ' and box never overlap.
                rtf.Width = shtPrefixWidthFore
                rtf.Height = CShort(pshtHeight - shtPenWidthFour)

                '文字幅のRECT
                objFmtText.Alignment = StringAlignment.Center

                vArgs.Graphics.DrawString(objCtrlMasterRefer.pstrPreFixFore,
                                           objFont, objBrushFore, rtf,
                                           objFmtText)

                'テキストEND
            End If
            ' The trailing text is only measured here. It is drawn last, after the clear button,
            ' because its X is the clear button's right edge.
            If objCtrlMasterRefer.pstrPreFixBack <> "" Then
                '文字幅を得るための座標計算
                sizeSerial = vArgs.Graphics.MeasureString(objCtrlMasterRefer.pstrPreFixBack, objFont)
                '文字幅が出ている
                shtPrefixWidthBack = CInt(sizeSerial.Width + 1)

            End If

            '背面白色矩形
            Dim rct As System.Drawing.Rectangle

            ' The input box begins right after the leading text; for example, pshtX 102 plus 30
            ' gives 132. It is exactly pintCtrlWidth wide.
            rct.X = pshtX + shtPrefixWidthFore
            rct.Y = pshtY
            rct.Width = intTextWdth
            rct.Height = CShort(pshtHeight - shtPenWidthFour)

            vArgs.Graphics.FillRectangle(objBrushBack, rct)
            ' Filled with the window colour, then outlined with the highlight pen.
            vArgs.Graphics.DrawRectangle(objPenHilight, rct)

            'ボタン背景色 Control
            Dim objBrushButtonBack As System.Drawing.SolidBrush
            objBrushButtonBack = New SolidBrush(System.Drawing.SystemColors.Control)

            sizeButton = vArgs.Graphics.MeasureString(objCtrlMasterRefer.pstrReferButton, objFontBTN)
            ' The refer button is its caption width plus 6 px of padding, and the next line places
            ' it 6 px to the right of the input box. With box X 132, width 150 and a caption of
            ' 40, the button spans X 288 to 334.
            shtButtonWidth = CShort(sizeButton.Width + 6)

            '先頭明⇒↑および↓
            ctrlRar.X = rct.X + rct.Width + 6
            ctrlRar.Y = pshtY
            ctrlRar.Width = shtButtonWidth
            ctrlRar.Height = CShort(pshtHeight - shtPenWidthFour)
            vArgs.Graphics.FillRectangle(objBrushButtonBack, ctrlRar)
            ' Raised bevel: light lines on the top and left edges, dark lines one pen width inside
            ' the bottom and right, then darker lines on the outer bottom and right edges.
            vArgs.Graphics.DrawLine(objPenLight, ctrlRar.X, ctrlRar.Y, ctrlRar.X + ctrlRar.Width, ctrlRar.Y)
            vArgs.Graphics.DrawLine(objPenLight, ctrlRar.X, ctrlRar.Y, ctrlRar.X, ctrlRar.Y + ctrlRar.Height)
            vArgs.Graphics.DrawLine(objPenDark, ctrlRar.X + shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour,
                                                ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour)
            vArgs.Graphics.DrawLine(objPenDark, ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + shtPenWidthFour,
                                                ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour)
            '終端暗⇒↑および↓
            vArgs.Graphics.DrawLine(objPenDarkDark, ctrlRar.X, ctrlRar.Y + ctrlRar.Height, ctrlRar.X + ctrlRar.Width, ctrlRar.Y + ctrlRar.Height)
            vArgs.Graphics.DrawLine(objPenDarkDark, ctrlRar.X + ctrlRar.Width, ctrlRar.Y, ctrlRar.X + ctrlRar.Width, ctrlRar.Y + ctrlRar.Height)

            rtf.X = ctrlRar.X
            rtf.Y = ctrlRar.Y
            rtf.Width = ctrlRar.Width
            rtf.Height = ctrlRar.Height
            ' The caption is centred in the button using the system control-text brush, so it
            ' ignores the style's font colour.
            vArgs.Graphics.DrawString(
                objCtrlMasterRefer.pstrReferButton,
                objFontBTN,
                System.Drawing.SystemBrushes.ControlText,
                rtf,
                objFmtBtn)

            'ボタン背景色 Control
            objBrushButtonBack.Dispose()
            ' A new brush of the same colour is created for the second button, after the first one
            ' was disposed above; this one is released at the end of the method.
            objBrushButtonBack = New SolidBrush(System.Drawing.SystemColors.Control)

            sizeButton = vArgs.Graphics.MeasureString("クリア", objFontBTN)
            ' The clear button uses the same padding and sits 6 px past the refer button's right
            ' edge. Continuing the example, it starts at X 340.
            shtButtonWidth = CShort(sizeButton.Width + 6)

            '先頭明⇒↑および↓
            ctrlRar.X = ctrlRar.X + ctrlRar.Width + 6
            ' Same top and height as the refer button so both buttons align.
            ctrlRar.Y = pshtY
            ctrlRar.Width = shtButtonWidth
            ctrlRar.Height = CShort(pshtHeight - shtPenWidthFour)
            vArgs.Graphics.FillRectangle(objBrushButtonBack, ctrlRar)
            vArgs.Graphics.DrawLine(objPenLight, ctrlRar.X, ctrlRar.Y, ctrlRar.X + ctrlRar.Width, ctrlRar.Y)
            vArgs.Graphics.DrawLine(objPenLight, ctrlRar.X, ctrlRar.Y, ctrlRar.X, ctrlRar.Y + ctrlRar.Height)
            vArgs.Graphics.DrawLine(objPenDark, ctrlRar.X + shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour,
                                                ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour)
            vArgs.Graphics.DrawLine(objPenDark, ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + shtPenWidthFour,
                                                ctrlRar.X + ctrlRar.Width - shtPenWidthFour, ctrlRar.Y + ctrlRar.Height - shtPenWidthFour)
            '終端暗⇒↑および↓
            vArgs.Graphics.DrawLine(objPenDarkDark, ctrlRar.X, ctrlRar.Y + ctrlRar.Height, ctrlRar.X + ctrlRar.Width, ctrlRar.Y + ctrlRar.Height)
            vArgs.Graphics.DrawLine(objPenDarkDark, ctrlRar.X + ctrlRar.Width, ctrlRar.Y, ctrlRar.X + ctrlRar.Width, ctrlRar.Y + ctrlRar.Height)

            rtf.X = ctrlRar.X
            rtf.Y = ctrlRar.Y
            rtf.Width = ctrlRar.Width
            rtf.Height = ctrlRar.Height
            vArgs.Graphics.DrawString(
                "クリア",
                objFontBTN,
                System.Drawing.SystemBrushes.ControlText,
                rtf,
                objFmtBtn)

            '後ろ要素部品がある場合、
            If objCtrlMasterRefer.pstrPreFixBack <> "" Then

                ' The trailing text starts exactly at the clear button's right edge with no gap,
                ' using the width measured earlier.
                rtf.X = ctrlRar.X + ctrlRar.Width
                rtf.Y = pshtY
                rtf.Width = shtPrefixWidthBack
                rtf.Height = CShort(pshtHeight - shtPenWidthFour)

                '文字幅のRECT
                objFmtText.Alignment = StringAlignment.Center

                vArgs.Graphics.DrawString(objCtrlMasterRefer.pstrPreFixBack,
                                           objFont, objBrushFore, rtf,
                                           objFmtText)

            End If

            ' Fonts, formats, brushes and pens created in this method are released here. The
            ' system brush used for captions is not created here and is not disposed.
            objFmtText.Dispose()
            objFont.Dispose()
            objFontBTN.Dispose()
            objFmtBtn.Dispose()

            objBrushButtonBack.Dispose()
            objBrushBack.Dispose()
            objBrushFore.Dispose()
            objPenHilight.Dispose()
            objPenLight.Dispose()
            objPenDark.Dispose()
            objPenDarkDark.Dispose()
            objPenHilight.Dispose()
        End Sub

        ''' <summary>
        ''' レイアウト計算用メソッドです。
        ''' </summary>
        ''' <param name="vshtX">コントロールのX座標</param>
        ''' <param name="vshtY">コントロールのY座標</param>
        ''' <remarks>GUIレイヤで設定できないもの</remarks>
        Public Sub pSetRect(ByVal vshtX As Short, ByVal vshtY As Short)
        End Sub

        ''' <summary>
        ''' objFromの値を自身にコピーします。
        ''' </summary>
        ''' <param name="objFrom">コピー元</param>
        ''' <remarks></remarks>
        Public Overloads Sub pCopy(ByRef objFrom As clsAdvMasterReferCtrl)
            With objFrom
                pshtWidth = .pshtWidth
                pshtHeight = .pshtHeight
                pstrName = .pstrName

                pshtType = .pshtType
                pshtKind = .pshtKind
            End With
        End Sub

#Region " レイアウト計算用 メソッド定義 "

        ''' <summary>
        ''' レイアウト計算用メソッドです。
        ''' </summary>
        ''' <param name="formGraphics">使用するグラフィック</param>
        ''' <param name="rshtWidth">（戻り値）コントロールの幅</param>
        ''' <param name="robjCtrl">商品区分Entityクラス</param>
        ''' <remarks></remarks>
        Public Overrides Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
            Dim objFont As System.Drawing.Font
            Dim objFontFore As System.Drawing.Font
            Dim objFontStyle As System.Drawing.FontStyle

            Dim objCtrlMasterRefer As clsCtrlMasterRefer
            Dim shtButtonWidth As Short
            '左余白
            Dim shtMargin As Short = 0
            '前部品幅
            Dim shtPreFixWidthFore As Short = 1
            '表面前要素幅
            Dim shtActualPrefixWidthFore As Integer = 0
            '裏面後要素幅
            Dim shtActualPrefixWidthBack As Integer = 0
            Dim sizeText As System.Drawing.SizeF

            ' The same run-time conversion to clsCtrlMasterRefer as in pPaint.
            objCtrlMasterRefer = robjCtrl

            '装飾タイプ
            Dim strDecoration As String = basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontDecoration

            ' Same decoration mapping as pPaint, so the measured text matches the drawn text.
            If strDecoration = "bold" Then
                objFontStyle = System.Drawing.FontStyle.Bold
            ElseIf strDecoration = "underline" Then
                objFontStyle = System.Drawing.FontStyle.Underline
            ElseIf strDecoration = "italic" Then
                objFontStyle = System.Drawing.FontStyle.Italic
            ElseIf strDecoration = "normal" Then
                objFontStyle = System.Drawing.FontStyle.Regular
            Else
                objFontStyle = System.Drawing.FontStyle.Regular
            End If

            ' The font is built the same way as in pPaint so that measured prefix widths match
            ' what is drawn.
            objFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし",
                                   basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString,
                               CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし",
                                        basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString),
                               objFontStyle,
                               System.Drawing.GraphicsUnit.Pixel)

            '前要素部品がある場合、
            If objCtrlMasterRefer.pstrPreFixFore <> "" Then
                '文字幅を得るための座標計算
                sizeText = formGraphics.MeasureString(objCtrlMasterRefer.pstrPreFixFore, objFont)
                '文字幅が出ている
                shtActualPrefixWidthFore = CInt(sizeText.Width + shtPreFixWidthFore)
                '文字表示考慮
                shtMargin = CShort(shtMargin + shtActualPrefixWidthFore)
            End If

            '前要素部品考慮無し ボタン幅を得るための座標計算
            objFontFore = New Drawing.Font(FontFamily.GenericSerif, 12, objFontStyle, GraphicsUnit.Pixel)
            ' The refer button caption is measured with a 12 px serif font in the decoration style
            ' and padded by 6, as in pPaint.
            sizeText = formGraphics.MeasureString(objCtrlMasterRefer.pstrReferButton, objFontFore)

            shtButtonWidth = CShort(sizeText.Width + 6)

            ' Running total: leading text, input box, refer button and 3 px. CShort rounds the
            ' Double sum, but every term here is a whole number.
            shtMargin = CShort(shtMargin + objCtrlMasterRefer.pintCtrlWidth + shtButtonWidth + 3.0)

            objFontFore.Dispose()
            '前要素部品考慮無し ボタン幅を得るための座標計算
            objFontFore = New Drawing.Font(FontFamily.GenericSerif, 12, objFontStyle, GraphicsUnit.Pixel)
            ' The clear caption is measured the same way. shtButtonWidth now holds the clear
            ' button's width, and that is the value the pshtWidth formula uses.
            sizeText = formGraphics.MeasureString("クリア", objFontFore)

            shtButtonWidth = CShort(sizeText.Width + 6)

            ' Adds the clear button and another 3 px; a trailing text, if present, is added next
            ' using the same +1 rule as the leading one.
            shtMargin = CShort(shtMargin + shtButtonWidth + 3.0)

            '後要素部品がある場合、
            If objCtrlMasterRefer.pstrPreFixBack <> "" Then
                '文字幅を得るための座標計算
                sizeText = formGraphics.MeasureString(objCtrlMasterRefer.pstrPreFixBack, objFont)
                '文字幅が出ている
                shtActualPrefixWidthBack = CInt(sizeText.Width + shtPreFixWidthFore)
                '文字表示考慮
                shtMargin = CShort(shtMargin + shtActualPrefixWidthBack)
            End If

            ' After disposal, rshtWidth adds a fixed 1 * 8 + 6 = 14 to the total. pshtWidth adds
            ' pintCtrlWidth, 1.5, the clear button width, both prefix widths and 2. With prefix
            ' 30, box 150, refer button 46, clear button 40 and no trailing text, the total is 272
            ' and rshtWidth is 286. pshtWidth is 223.5, which CType to Short rounds to the even
            ' 224.
            objFont.Dispose()
            objFontFore.Dispose()

            '要素はずさず算出
            rshtWidth = CShort((shtMargin + (shtPreFixWidthFore * (2 + 4 + 2)) + 6))
            '要素はずし算出
            pshtWidth = CType(objCtrlMasterRefer.pintCtrlWidth + 1.5 + shtButtonWidth + shtActualPrefixWidthFore + shtActualPrefixWidthBack + (shtPreFixWidthFore * (2)), Short)
        End Sub

        ''' <summary>
        ''' （補助）適当な値の高さを返します。
        ''' </summary>
        ''' <param name="robjCtrl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function pGetHeight(ByRef robjCtrl As clsCtrlMasterRefer) As Short
            ' Returns the stored height; the entity argument is not read.
            pGetHeight = pshtHeight
        End Function

        ''' <summary>
        ''' 大きさを設定します。
        ''' </summary>
        ''' <param name="vshtX">コントロールのX座標</param>
        ''' <param name="vshtY">コントロールのY座標</param>
        ''' <param name="vshtWidth">コントロールの幅</param>
        ''' <param name="vshtHeight">コントロールの高さ</param>
        ''' <remarks></remarks>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            ' Only the width is stored, and the other arguments are ignored. Because of Shadows,
            ' calls made through a clsAdvCtrlBase reference reach the base pSetLayout instead.
            pshtWidth = vshtWidth
        End Sub

#End Region

    End Class
End Namespace
