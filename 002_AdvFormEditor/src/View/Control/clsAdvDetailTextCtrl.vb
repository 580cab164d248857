' Describes one detail (repeated-row) text input control for the form designer, meaning an input
' box on each row with optional text before and after it. Rows sit below pshtY at intervals of
' pshtHeight plus 4 pixels, and hit testing and painting share that formula. pGetLayout works out
' the preferred width either from an explicit width or from the maximum length, and pSetLayout
' stores the width chosen later. Font, alignment and color come from the style on pobjAdvForm.
Option Explicit On 
Option Strict On

Namespace View.Control

	''' <summary>
	''' テキストコントロール管理クラス
	''' </summary>
	<Serializable()> _
	Public Class clsAdvDetailTextCtrl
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
			pshtType = 1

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
			' Stops at the first row containing the point; the left and top edges count as inside,
			' the right and bottom do not, so the 4-pixel gaps between rows are misses.
			Dim i As Integer
			Dim blnRet As Boolean
			Dim rect As New Rectangle()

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

			pChkContains = blnRet
		End Function

		''' <summary>
		''' 座標がコントロールのどの位置にあるか判定
		''' </summary>
		Overrides Public Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short

			' Returns 4 on a hit in any row, else 3 when the first-row rectangle holds the point,
			' else 0.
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

			Dim objCtrlText As Entity.Control.clsCtrlTextBox
			' robjCtrl must be a clsCtrlTextBox, or CType throws InvalidCastException.
			objCtrlText = CType(robjCtrl, Entity.Control.clsCtrlTextBox)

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

			' Face and size come from the style, and "指定なし" selects the fixed default face or 12
			' pixels; a non-numeric size makes CSng throw.
			fontfix = New Font(CStr(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック")).ToString _
			 , CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString) _
			 , fontstyle _
			 , GraphicsUnit.Pixel)

			' This alignment places the prefix texts within their measured boxes; unknown values
			' center them.
			Dim sfleft As New StringFormat()
			Select Case pobjAdvForm.pobjStyle.pstrCtrlAlign
				Case "right"
					sfleft.Alignment = StringAlignment.Far
				Case "center"
					sfleft.Alignment = StringAlignment.Center
				Case "left"
					sfleft.Alignment = StringAlignment.Near
				Case Else
					sfleft.Alignment = StringAlignment.Center
			End Select
			sfleft.LineAlignment = StringAlignment.Center

			Dim red As Integer
			Dim green As Integer
			Dim blue As Integer

			' Reads three hex pairs after the first character, e.g. "#0080FF" gives 0, 128, 255;
			' shorter strings throw ArgumentOutOfRangeException.
			red = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
			green = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
			blue = CInt("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))

			Dim br As New SolidBrush(Color.FromArgb(red, green, blue))

			'Borderの作成
			Dim rect As Rectangle
			Dim myPen As Pen
			Dim rectBack As RectangleF

			Const sngBorderStyle As Short = 1


			'Borderの設定
			myPen = New Pen(SystemColors.Highlight, sngBorderStyle)
			Dim wb As New SolidBrush(SystemColors.Window)
			Dim sngBtnWidth As Integer, sngBtnBackWidth As Integer
			Dim intCnt As Integer


			sngBtnWidth = 0
			sngBtnBackWidth = 0

			Dim sizeBtnText As SizeF
			Dim sizeBtnBackText As SizeF

			' Each row is laid out from left to right as the front prefix, the input box, and then
			' the back prefix, with the row's Y shifted by (pshtHeight + 4) per row.
			For intCnt = 1 To Me.pshtLineNum

				'描画領域の計算
				If objCtrlText.pstrPreFixFore <> "" Then
					'テキストOBJの頭にテキストBOXがある場合
					sizeBtnText = vArgs.Graphics.MeasureString(objCtrlText.pstrPreFixFore, fontfix)
					' Prefix width is the measured text plus 1; it stays at 0 when there is no
					' front prefix, so the box starts at pshtX.
					sngBtnWidth = CInt(sizeBtnText.Width + 1)

					rectBack.X = Me.pshtX
					rectBack.Y = Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1)
					rectBack.Width = sngBtnWidth
					rectBack.Height = CShort(Me.pshtHeight - sngBorderStyle)
					vArgs.Graphics.DrawString(objCtrlText.pstrPreFixFore, fontfix, br, rectBack, sfleft)
				End If

				If objCtrlText.pstrPreFixBack <> "" Then
					'テキストOBJの後ろにテキストBOXがある場合
					sizeBtnBackText = vArgs.Graphics.MeasureString(objCtrlText.pstrPreFixBack, fontfix)
					sngBtnBackWidth = CInt(sizeBtnBackText.Width + 1)
				End If

				rect.X = Me.pshtX + sngBtnWidth
				rect.Y = Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1)
				' The box fills the rest of the width; e.g. width 250, front 30, back 20 gives 249
				' - 30 - 20 = 199.
				rect.Width = CInt(Me.pshtWidth - sngBorderStyle) - sngBtnWidth - sngBtnBackWidth
				rect.Height = CInt(Me.pshtHeight - sngBorderStyle)
				vArgs.Graphics.FillRectangle(wb, rect)

				vArgs.Graphics.DrawRectangle(myPen, rect)

				rect.Y = CShort(Me.pshtY + pshtHeight)

				Dim rectBackBox As RectangleF
				If objCtrlText.pstrPreFixBack <> "" Then
					'テキストBOXの後ろにテキストOBJがある場合
					rectBackBox.X = Me.pshtX + sngBtnWidth + rect.Width + sngBorderStyle
					rectBackBox.Y = Me.pshtY + (Me.pshtHeight + (4)) * (intCnt - 1)
					rectBackBox.Width = sngBtnBackWidth
					rectBackBox.Height = CShort(Me.pshtHeight - sngBorderStyle)
					vArgs.Graphics.DrawString(objCtrlText.pstrPreFixBack, fontfix, br, rectBackBox, sfleft)
				End If
			Next


			' All drawing objects are created on each paint, so they are released here to avoid
			' leaking GDI handles.
			br.Dispose()
			sfleft.Dispose()
			fontfix.Dispose()
			wb.Dispose()
			myPen.Dispose()

		End Sub

		''' <summary>
		''' 自コントロールをコピーする
		''' </summary>
		''' <param name="objFrom">コピー元</param>
		''' <remarks>コピー元には[Me]を指定すること</remarks>
		Public Overrides Sub pCopy(ByRef objFrom As Control.clsAdvCtrlBase)

			' Copies size, name, type, kind and row count from objFrom, but not the position; a
			' non-detail control makes CType throw.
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
		''' オリジナルコントロールのlayout取得
		''' </summary>
		Public Overrides Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtInputWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)
			Dim objCtrlText As Entity.Control.clsCtrlTextBox
			objCtrlText = CType(robjCtrl, Entity.Control.clsCtrlTextBox)

			Dim shtInputWidth As Short = 0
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

			fontfix = New Font(CStr(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック")).ToString _
			 , CSng(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString) _
			 , fontstyle _
			 , GraphicsUnit.Pixel)

			' An explicit width takes priority; otherwise the width is estimated from the maximum
			' input length.
			If objCtrlText.pblnWidth = True Then
				'入力幅指定時は、指定値
				shtInputWidth = CShort(objCtrlText.pintCtrlWidth)
			Else
				' At 10 pixels per character, a maximum length of 20 gives 200, and a value over
				' 3276 overflows Short and throws.
				shtInputWidth = CShort(objCtrlText.pintMaxLength * 10)	'10ドット/文字
			End If

			If objCtrlText.pstrPreFixFore <> "" Then
				sizeBtnText = formGraphics.MeasureString(objCtrlText.pstrPreFixFore, fontfix)
				shtInputWidth = CShort(shtInputWidth + sizeBtnText.Width + shtBorderWidth)
			End If

			If objCtrlText.pstrPreFixBack <> "" Then
				sizeBtnText = formGraphics.MeasureString(objCtrlText.pstrPreFixBack, fontfix)
				shtInputWidth = CShort(shtInputWidth + sizeBtnText.Width + shtBorderWidth)
			End If

			fontfix.Dispose()

			' Example: 200 input plus front 24 (so 225) plus back 15 (so 241), then 8 for borders
			' gives 249.
			rshtInputWidth = CShort(shtInputWidth + (shtBorderWidth * 8))

		End Sub
		Public Overrides Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
		End Function


		''' <summary>
		''' コントロールサイズ再設定
		''' </summary>
		Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

			' Only the width is kept; position and height arguments are ignored.
			pshtWidth = vshtWidth

		End Sub

	End Class

End Namespace
