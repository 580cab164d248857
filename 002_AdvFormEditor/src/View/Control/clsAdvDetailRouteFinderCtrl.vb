' Describes one detail (repeated-row) route-finder control for the form designer, meaning a push
' button with an input box beside it on each row, plus optional text before and after the box.
' Rows are stacked downward from pshtY, and each row is pshtHeight tall with a 4-pixel gap between
' rows. Hit testing and painting both use that row formula. pGetLayout measures the preferred
' total width from the entity's button caption and prefix texts, and pSetLayout later stores a
' width. Font, alignment and color come from the shared style on pobjAdvForm, so that style must
' be set before painting or measuring.
Option Explicit On 
Option Strict On

Namespace View.Control
	''' <summary>
	''' 明細コントロール(RouteFinder)管理クラス
	''' </summary>
	<Serializable()> _
	Public Class clsAdvDetailRouteFinderCtrl
		Inherits AdvFormEditor.View.Control.clsAdvDetailCtrlBase

		''' <summary>
		''' 初期処理
		''' </summary>
		''' <param name="vshtX">コントロールのX座標</param>
		''' <param name="vshtY">コントロールのY座標</param>
		''' <param name="vshtWidth">コントロールのWidth</param>
		''' <param name="vshtHeight">コントロールのHeight</param>
		Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

			'表示幅
			pshtWidth = vshtWidth

			'表示高さ
			pshtHeight = vshtHeight

			'種類
			pshtType = 10

			'区分
			pshtKind = 3

			'デフォルト行数
			pshtLineNum = CShort(Me.mGetDetailRowCount())

		End Sub

		''' <summary>
		''' 領域にマウスが含まれるかを判定する
		''' </summary>
		''' <param name="vintX">指定するポイントのX座標</param>
		''' <param name="vintY">指定するポイントのY座標</param>
		Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
			' Tests each row rectangle in turn and stops at the first one holding the point;
			' Rectangle.Contains includes the left and top edges but not the right and bottom
			' ones, so the 4-pixel gaps between rows never count as a hit.
			Dim i As Integer
			Dim blnRet As Boolean
			Dim rect As New Rectangle()

			' Row i starts (pshtHeight + 4) * (i - 1) below pshtY; with pshtY 10 and pshtHeight
			' 20, row 3 starts at Y 58.
			For i = 1 To Me.pshtLineNum
				rect.X = Me.pshtX
				rect.Y = Me.pshtY + (Me.pshtHeight + (4)) * (i - 1)
				rect.Width = Me.pshtWidth
				rect.Height = Me.pshtHeight
				blnRet = rect.Contains(vintX, vintY)
				If blnRet = True Then
					Exit For
				End If
			Next

			' When pshtLineNum is zero or less, the loop never runs and the result stays False.
			pChkContains = blnRet
		End Function

		''' <summary>
		''' 座標がコントロールのどの位置にあるか判定
		''' </summary>
		Overrides Public Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short

			' Returns 4 as soon as any row contains the point; otherwise it tests the first row's
			' rectangle and returns 3 on a hit, else 0.
			Dim rect As New Rectangle()
			Dim intCnt As Integer, intRet As Short

			intRet = 0
			For intCnt = 1 To Me.pshtLineNum
				rect.X = Me.pshtX
				rect.Y = Me.pshtY + (Me.pshtHeight + 4) * (intCnt - 1)
				rect.Width = Me.pshtWidth
				rect.Height = Me.pshtHeight

				If rect.Contains(vintX, vintY) = True Then
					pChkPoint = 4
					Exit Function
				End If
			Next

			If intRet = 0 Then
				rect.X = Me.pshtX
				rect.Y = Me.pshtY
				rect.Width = Me.pshtWidth
				rect.Height = Me.pshtHeight
				If rect.Contains(vintX, vintY) = True Then
					intRet = 3
				End If
			End If

			pChkPoint = intRet

		End Function

		''' <summary>
		''' 描画
		''' </summary>
		''' <param name="vArgs">描画領域の取得</param>
		''' <param name="robjCtrl">屬性内容取得</param>
		Overrides Public Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)

			' robjCtrl must be a clsCtrlRouteFinder, otherwise CType throws InvalidCastException.
			Dim objCtrlRouteFinder As Entity.Control.clsCtrlRouteFinder
			objCtrlRouteFinder = CType(robjCtrl, Entity.Control.clsCtrlRouteFinder)

			Dim grayBrush As New SolidBrush(SystemColors.GrayText)

			Dim StrFrmt As New StringFormat()
			Dim fontstyle As FontStyle
			Dim font As Font
			' Any decoration value other than the four known strings falls back to regular style.
			Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
				Case "bold"
					fontstyle = FontStyle.Bold
				Case "underline"
					fontstyle = FontStyle.Underline
				Case "italic"
					fontstyle = FontStyle.Italic
				Case "normal"
					fontstyle = FontStyle.Regular
				Case Else
					fontstyle = FontStyle.Regular
			End Select

			' The face falls back to a fixed default when the style holds "指定なし"; the size here is
			' always 12 pixels, whatever size the style sets.
			font = New Font(CStr(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック")).ToString _
			 , CSng("12") _
			 , fontstyle _
			 , GraphicsUnit.Pixel)

			Dim sfCenter As New StringFormat()

			Dim fontBtn As Font
			' The button caption uses the generic serif family at 12 pixels, and pGetLayout
			' measures it with the same font so the two widths agree.
			fontBtn = New Font(System.Drawing.FontFamily.GenericSerif, 12, fontstyle, GraphicsUnit.Pixel)
			StrFrmt.Alignment = StringAlignment.Center
			StrFrmt.LineAlignment = StringAlignment.Center

			' Alignment applies to the prefix texts only; unknown values center them, and the
			' button caption is always centered through StrFrmt.
			Select Case pobjAdvForm.pobjStyle.pstrCtrlAlign
				Case "right"
					sfCenter.Alignment = StringAlignment.Far
				Case "center"
					sfCenter.Alignment = StringAlignment.Center
				Case "left"
					sfCenter.Alignment = StringAlignment.Near
				Case Else
					sfCenter.Alignment = StringAlignment.Center
			End Select
			sfCenter.LineAlignment = StringAlignment.Center

			Dim red As Integer
			Dim green As Integer
			Dim blue As Integer

			' The color string is read as a leading character followed by three two-digit hex
			' pairs, e.g. "#FF8000" gives 255, 128, 0; a string shorter than 7 characters throws
			' ArgumentOutOfRangeException.
			red = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
			green = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
			blue = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))

			Dim br As New SolidBrush(Color.FromArgb(red, green, blue))

			'Borderの作成
			Dim myPen As Pen
			Dim objHScrBorder As Pen
			Dim objLtBdrBorder As Pen
			Dim objDkBdrBorder As Pen
			Dim objDkDBdrBorder As Pen

			' The 1-pixel border width is also taken off each row's height so the bottom edge
			' stays inside the row.
			Const sngBorderStyle As Short = 1

			'Borderの設定
			objHScrBorder = New Pen(SystemColors.Highlight, sngBorderStyle)
			Dim wb As New SolidBrush(SystemColors.Window)
			Dim intBtnWidth As Integer, intBtnBackWidth As Integer
			Dim intCnt As Integer
			Dim shtBtnWidth As Short

			intBtnWidth = 0
			intBtnBackWidth = 0

			'ハイライト
			objLtBdrBorder = New Pen(SystemColors.ControlLightLight, sngBorderStyle)
			'シャドー
			objDkBdrBorder = New Pen(SystemColors.ControlDark, sngBorderStyle)
			'フレーム
			objDkDBdrBorder = New Pen(SystemColors.ControlDarkDark, sngBorderStyle)

			Dim sngBtnWidth As Single
			Dim shtBtnTextWidth As Short = 100

			Dim rectF As RectangleF
			Dim rect As Rectangle
			Dim rectText As Rectangle

			Dim sizeBtnText As SizeF

			sizeBtnText = vArgs.Graphics.MeasureString(objCtrlRouteFinder.pstrButton, fontBtn)
			' Button width is the measured caption plus 6 pixels of padding, and it is the same
			' for every row.
			shtBtnWidth = CShort(sizeBtnText.Width + 6)

			' Each row is laid out from left to right: the button, a 6-pixel gap, the front
			' prefix, the input box, and then the back prefix.
			For intCnt = 1 To Me.pshtLineNum
				'行毎に処理
				rect.X = CInt(Me.pshtX)
				rect.Y = CInt(Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1))

				rect.Width = CInt(shtBtnWidth)
				rect.Height = CInt(Me.pshtHeight - sngBorderStyle)

				If objCtrlRouteFinder.pstrPreFixFore <> "" Then
					sizeBtnText = vArgs.Graphics.MeasureString(objCtrlRouteFinder.pstrPreFixFore, font)
					intBtnWidth = CInt(sizeBtnText.Width + 1)

					Dim rectPreFix As RectangleF
					' The front prefix starts 6 pixels right of the button and is as wide as its
					' measured text plus 1.
					rectPreFix.X = CInt(rect.X + rect.Width + 6)
					rectPreFix.Y = CInt(Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1))

					rectPreFix.Width = CInt(intBtnWidth)
					rectPreFix.Height = CInt(Me.pshtHeight - sngBorderStyle)

					vArgs.Graphics.DrawString(objCtrlRouteFinder.pstrPreFixFore, font, br, rectPreFix, sfCenter)
				End If

				If objCtrlRouteFinder.pstrPreFixBack <> "" Then
					Dim sizeBtnText1 As SizeF

					sizeBtnText1 = vArgs.Graphics.MeasureString(objCtrlRouteFinder.pstrPreFixBack, font)
					intBtnBackWidth = CInt(sizeBtnText1.Width + 1)
				End If

				rectText.X = rect.X + rect.Width + intBtnWidth + 6
				rectText.Y = Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1)
				' The box takes what remains of the control width; e.g. width 300, button 40,
				' front 20, back 30 gives 299 - 20 - 30 - 40 - 6 = 203.
				rectText.Width = CInt(Me.pshtWidth - sngBorderStyle) - intBtnWidth - intBtnBackWidth - shtBtnWidth - 6
				rectText.Height = CInt(Me.pshtHeight - sngBorderStyle)
				vArgs.Graphics.FillRectangle(wb, rectText)

				vArgs.Graphics.DrawRectangle(objHScrBorder, rectText)


				' The button face is filled first and its bevel lines are drawn over it, so the
				' edges stay visible.
				Dim buttonbrush As New SolidBrush(SystemColors.Control)

				vArgs.Graphics.FillRectangle(buttonbrush, rect)
				buttonbrush.Dispose()
				'ハイライト
				vArgs.Graphics.DrawLine(objLtBdrBorder, rect.X, rect.Y, rect.X + rect.Width, rect.Y)

				'シャドー
				vArgs.Graphics.DrawLine(objLtBdrBorder, rect.X, rect.Y, rect.X, rect.Y + rect.Height)

				'フレーム
				vArgs.Graphics.DrawLine(objDkBdrBorder, rect.X + sngBorderStyle, rect.Y + rect.Height - sngBorderStyle, rect.X + rect.Width - sngBorderStyle, rect.Y + rect.Height - sngBorderStyle)

				vArgs.Graphics.DrawLine(objDkBdrBorder, rect.X + rect.Width - sngBorderStyle, rect.Y + sngBorderStyle, rect.X + rect.Width - sngBorderStyle, rect.Y + rect.Height - sngBorderStyle)

				' Dark frame lines along the bottom and right edges finish the raised 3D look.
				vArgs.Graphics.DrawLine(objDkDBdrBorder, rect.X, rect.Y + rect.Height, rect.X + rect.Width, rect.Y + rect.Height)

				vArgs.Graphics.DrawLine(objDkDBdrBorder, rect.X + rect.Width, rect.Y, rect.X + rect.Width, rect.Y + rect.Height)

				rectF.X = rect.X
				rectF.Y = rect.Y
				rectF.Width = rect.Width
				rectF.Height = rect.Height

				Using captionBrush As New SolidBrush(SystemColors.ControlText)
					vArgs.Graphics.DrawString(objCtrlRouteFinder.pstrButton, fontBtn, captionBrush, rectF, StrFrmt)
				End Using

				rectText.Y = CShort(Me.pshtY + pshtHeight)

				Dim rect1 As RectangleF
				If objCtrlRouteFinder.pstrPreFixBack <> "" Then
					' The back prefix sits 1 pixel right of the input box's right edge.
					rect1.X = rectText.X + rectText.Width + sngBorderStyle
					rect1.Y = CSng(Me.pshtY + (Me.pshtHeight + 4) * (intCnt - 1))
					rect1.Width = intBtnBackWidth
					rect1.Height = CShort(Me.pshtHeight - sngBorderStyle)
					vArgs.Graphics.DrawString(objCtrlRouteFinder.pstrPreFixBack, font, br, rect1, sfCenter)

				End If

			Next

			' Every brush, pen, font and format created above is released here; they are created
			' on each paint call, so leaving them undisposed would leak GDI handles.
			br.Dispose()
			grayBrush.Dispose()
			sfCenter.Dispose()
			font.Dispose()
			wb.Dispose()
			objHScrBorder.Dispose()
			fontBtn.Dispose()
			StrFrmt.Dispose()
			objLtBdrBorder.Dispose()
			objDkBdrBorder.Dispose()
			objDkDBdrBorder.Dispose()

		End Sub

		''' <summary>
		''' 自コントロールをコピーする
		''' </summary>
		''' <param name="objFrom">コピー元</param>
		''' <remarks>コピー元には[Me]を指定すること</remarks>
		Public Shadows Sub pCopy(ByRef objFrom As Control.clsAdvCtrlBase)

			' Copies size, name, type, kind and row count from objFrom, but not the position;
			' objFrom must derive from clsAdvDetailCtrlBase or CType throws.
			Dim objCtrlDetail As clsAdvDetailCtrlBase

			objCtrlDetail = CType(objFrom, clsAdvDetailCtrlBase)

			Me.pshtWidth = objCtrlDetail.pshtWidth
			Me.pshtHeight = objCtrlDetail.pshtHeight

			Me.pstrName = objCtrlDetail.pstrName
			Me.pshtType = objCtrlDetail.pshtType
			Me.pshtKind = objCtrlDetail.pshtKind
			Me.pshtLineNum = objCtrlDetail.pshtLineNum

			objCtrlDetail = Nothing

		End Sub
		''' <summary>
		'''ボタンサイズ取得
		''' </summary>
		Public Overrides Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
			'ボタンサイズ
			Dim objCtrlRouteFinder As Entity.Control.clsCtrlRouteFinder
			' Width is the front prefix, a fixed 100-pixel input area, a 6-pixel gap, the button,
			' the back prefix, and then 8 extra pixels.
			objCtrlRouteFinder = CType(robjCtrl, Entity.Control.clsCtrlRouteFinder)

			Dim shtBtnWidth As Short
			Const shtBtnTextWidth As Short = 100
			Dim shtBorderWidth As Short = 1
			Dim sizeBtnText As SizeF

			Dim fontstyle As FontStyle
			Dim fontfix As Font
			Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
				Case "bold"
					fontstyle = FontStyle.Bold
				Case "underline"
					fontstyle = FontStyle.Underline
				Case "italic"
					fontstyle = FontStyle.Italic
				Case "normal"
					fontstyle = FontStyle.Regular
				Case Else
					fontstyle = FontStyle.Regular
			End Select

			' Unlike pPaint, measurement uses the configured font size, and "指定なし" maps to 12; a
			' size string that isn't numeric makes CSng throw.
			fontfix = New Font(CStr(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック")).ToString _
			 , CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString) _
			 , fontstyle _
			 , GraphicsUnit.Pixel)

			shtBtnWidth = 0


			If objCtrlRouteFinder.pstrPreFixFore <> "" Then
				sizeBtnText = formGraphics.MeasureString(objCtrlRouteFinder.pstrPreFixFore, fontfix)
				shtBtnWidth = CShort(shtBtnWidth + sizeBtnText.Width + shtBorderWidth)
			End If


			Dim font As Font

			font = New Font(System.Drawing.FontFamily.GenericSerif, 12, fontstyle, GraphicsUnit.Pixel)
			Dim oSizeBtn As SizeF = formGraphics.MeasureString(objCtrlRouteFinder.pstrButton, font)
			Dim sngBtnWidth As Short
			sngBtnWidth = CShort(oSizeBtn.Width + 6)
			font.Dispose()

			' This is Short arithmetic, so a sum above 32767 throws OverflowException; CShort
			' conversions of measured widths round to the nearest whole number.
			shtBtnWidth = shtBtnWidth + shtBtnTextWidth + 6S + sngBtnWidth


			If objCtrlRouteFinder.pstrPreFixBack <> "" Then
				sizeBtnText = formGraphics.MeasureString(objCtrlRouteFinder.pstrPreFixBack, fontfix)
				shtBtnWidth = CShort(shtBtnWidth + sizeBtnText.Width + shtBorderWidth)
			End If

			fontfix.Dispose()

			' Example: front 20 becomes 21, button 34 becomes 40, so 21 + 100 + 6 + 40 = 167; back
			' 30 adds 31 for 198; the 8-pixel border allowance then gives 206.
			rshtWidth = CShort(shtBtnWidth + (shtBorderWidth * 8))

		End Sub
		Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short

		End Function

		''' <summary>
		''' コントロールサイズ再設定
		''' </summary>
		Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

			' Only the width is stored; position and height arguments are ignored.
			pshtWidth = vshtWidth

		End Sub

	End Class
End Namespace
