' Draws and measures a dropdown control on the form designer canvas. It shows an optional prefix
' label, a white box outlined in the highlight colour whose width follows the longest choice, a
' square dropdown image loaded from an embedded bitmap, and an optional suffix. The position is
' the parent multi-line item's input origin plus 2, so the parent chain must be set first. pPaint
' and pGetLayout each recompute pshtWidth from the current font and the choice list in pstrValue,
' and pChkContains tests against that stored width.
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Xml.Serialization


Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.View.Item
''' <summary>
''' ドロップダウンコントロール
''' </summary>
''' <remarks></remarks>
Namespace View.Control
<Serializable(), XmlRoot("clsAdvDropDownCtrl")> _
Public Class clsAdvDropDownCtrl
	Inherits clsAdvCtrlBase

	'---------------------------------------------------------------------------
	'   X座標（ラベルのみ用）
	'---------------------------------------------------------------------------
	Public Overrides ReadOnly Property pshtX() As Short
		Get
			' The position ignores pintControlNumber, so every instance sits at the same point of
			' its parent item.
			Return CType(Me.pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2
		End Get
	End Property

	'---------------------------------------------------------------------------
	'   Y座標（ラベルのみ用）
	'---------------------------------------------------------------------------
	Public Overrides ReadOnly Property pshtY() As Short
		Get
			Return CType(Me.pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputY + 2
		End Get
	End Property

#Region " 初期化メソッド "

	'''************************************************************************
	''' <summary>
	'''     初期化処理
	''' </summary>
	''' <param name="vshtX">コントロール左上Ｘ座標（pixel）</param>
	''' <param name="vshtY">コントロール左上Ｙ座標（pixel）</param>
	''' <param name="vshtWidth">コントロール幅（pixel）</param>
	''' <param name="vshtHeight">コントロール高さ（pixel）</param>
	''' <remarks>
	''' </remarks>
	'''************************************************************************
	Public Overloads Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

		'-----------------------------------------------------------------------
		'   設定値を退避
		'-----------------------------------------------------------------------
		' クラスレベル変数に保存
		'   他でも使用するため
		Me.pshtWidth = vshtWidth
		' Width and height are kept from the caller. The X and Y arguments are unused because the
		' position derives from the parent item.
		Me.pshtHeight = vshtHeight

		'-----------------------------------------------------------------------
		'   固定項目
		'-----------------------------------------------------------------------
		pshtType = 3                              ' データ型
		' Type 3 and kind 3 are fixed here and carried across by pCopy.
		pshtKind = 3                              ' エディットコントロール

		' 以上
	End Sub

#End Region

#Region " コントロールの範囲内にあるか？"

	'''************************************************************************
	''' <summary>
	'''     コントロールの範囲内にあるか？
	'''     <para>引数で渡された座標がコントロール枠内にあれば True、
	'''     範囲外なら Falseを返します。</para>
	''' </summary>
	''' <param name="vintX">チェックしたいＸ座標（pixel) </param>
	''' <param name="vintY">チェックしたいＹ座標（pixel) </param>
	''' <remarks>
	'''     引数で渡された座標が、コントロール枠内にあるかどうかを
	''' 　　チェックします。
	''' </remarks>
	''' <history>
	''' </history>
	''' <returns>True or False</returns>
	'''************************************************************************
	Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean

		' The test uses the pshtWidth left by the last paint, layout, pSetLayout or pCopy. Right
		' and bottom edges count as outside, so with X 42 and width 98 the last hit column is 139.
		Dim bolRtn As Boolean           ' 戻り値
		Dim objRect As New Rectangle            ' 枠を表すオブジェクト

		'-----------------------------------------------------------------------
		'   オブジェクトの生成
		'-----------------------------------------------------------------------
		objRect.X = pshtX                           ' 左上Ｘ座標
		objRect.Y = pshtY                           ' 左上Ｙ座標
		objRect.Width = pshtWidth                   ' 幅
		objRect.Height = pshtHeight                 ' 高さ

		'-----------------------------------------------------------------------
		'   コントロールの範囲内にあるか？
		'-----------------------------------------------------------------------
		bolRtn = objRect.Contains(vintX, vintY)   ' 枠内にある場合には、Trueを返却

		'-----------------------------------------------------------------------
		'   戻り値の設定
		'-----------------------------------------------------------------------
		Return bolRtn

		' 以上

	End Function


#End Region


#Region " 描画命令"

	'''************************************************************************
	''' <summary>
	'''     描画命令
	''' </summary>
	''' <param name="vArgs">描画命令</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	'''************************************************************************
	Public Overrides Sub pPaint(ByVal vArgs As PaintEventArgs, ByRef robjCtrl As clsCtrlBase)

		' robjCtrl must hold a clsCtrlDrop, or this cast throws. Its prefix, suffix and pstrValue
		' choice list drive the layout.
		Dim objDrp As clsCtrlDrop = CType(robjCtrl, clsCtrlDrop)

		Dim objPen1 As Pen = Nothing      ' カーソル選択枠用のペン
		Dim objRectMain, objRectButton As Rectangle   ' 枠オブジェクト
		Dim objRect As RectangleF
		Dim objBrushFrame As SolidBrush
		Dim objBrushBody As SolidBrush         ' 筆
		Dim objStrFormat As StringFormat ' 文字フォーマット
		Dim objFont As System.Drawing.Font            ' フォントオブジェクト
		Dim shtStrWidth As Short = 1      ' 枠線の太さ
		Dim shtPreFixFore As Integer = 0
		Dim shtPreFixBack As Integer = 0
		' This 280 is always overwritten by one of the width branches below before use.
		Dim shtWidth As Integer = 280
		Dim objStrSize, sctStrSize As SizeF
		Dim shtI, shtMaxLgh, shtMaxSize As Short
		Dim shtGreen As Integer
		Dim shtRed As Integer
		Dim shtBlue As Integer

		objPen1 = New Pen(SystemColors.Highlight, shtStrWidth)
		objBrushFrame = New SolidBrush(Color.White)

		'-----------------------------------------------------------------------
		'   フォントの設定
		'-----------------------------------------------------------------------
		Dim objStyle As FontStyle
		' The font is built from the form style exactly as in pGetLayout, so painted and measured
		' widths agree. An unknown decoration gives Regular, and the 指定なし marker selects the
		' default face and size 12.
		Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
			Case "bold"
				objStyle = FontStyle.Bold
			Case "underline"
				objStyle = FontStyle.Underline
			Case "italic"
				objStyle = FontStyle.Italic
			Case "normal"
				objStyle = FontStyle.Regular
			Case Else
				objStyle = FontStyle.Regular
		End Select

		objFont = New System.Drawing.Font( _
				IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
						pobjAdvForm.pobjStyle.pstrCtrlFontFace, _
						"ＭＳ Ｐゴシック"). _
						ToString( _
				), _
				CType(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
						pobjAdvForm.pobjStyle.pstrCtrlFontSize, _
						"12").ToString, Single), _
				objStyle, _
				GraphicsUnit.Pixel _
		)

		objStrFormat = New StringFormat
		objStrFormat.Alignment = StringAlignment.Center
		objStrFormat.LineAlignment = StringAlignment.Center


		' The colour string needs at least 7 characters. The hex pair at offset 1 is passed first
		' to FromArgb and so becomes red; offsets 3 and 5 give green and blue.
		shtGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2), Long)
		shtRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2), Long)
		shtBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2), Long)
		objBrushBody = New SolidBrush(Color.FromArgb(shtGreen, shtRed, shtBlue))


		'前固定文字列
		If Not objDrp.pstrPreFixFore = "" Then

			sctStrSize = vArgs.Graphics.MeasureString(objDrp.pstrPreFixFore, objFont)
			' The prefix width is its measured text width plus the 1-pixel border, rounded to a
			' whole pixel. The prefix is centred in a box of that width, and the dropdown box is
			' shifted right by the same amount.
			shtPreFixFore = sctStrSize.Width + shtStrWidth

			objRect.X = CType(pshtX, Single)
			objRect.Y = CType(pshtY, Single)
			objRect.Width = CType(shtPreFixFore, Single)
			objRect.Height = CType(pshtHeight - shtStrWidth, Single)
			objStrFormat.Alignment = StringAlignment.Center

			' 文字列
			vArgs.Graphics.DrawString(objDrp.pstrPreFixFore, _
										objFont, objBrushBody, _
										objRect, objStrFormat)

		End If

		' The suffix is measured now but drawn last, at the box's right edge.
		If Not objDrp.pstrPreFixBack = "" Then

			objStrSize = vArgs.Graphics.MeasureString(objDrp.pstrPreFixBack, objFont)
			shtPreFixBack = objStrSize.Width + shtStrWidth

		End If

		' With no choice list the box takes the 50-pixel minimum. An empty list goes to the other
		' branch, measures nothing, and also ends at 50 unless pshtHeight exceeds 54.
		If objDrp.pstrValue Is Nothing Then
			shtWidth = 50
		Else
			sctStrSize = Nothing
			shtMaxSize = 0
			' The loop finds the widest choice, and each measured width is rounded into a Short.
			For shtI = 0 To objDrp.pstrValue.Length - 1
				sctStrSize = vArgs.Graphics.MeasureString(objDrp.pstrValue(shtI), objFont)
				If shtMaxSize < sctStrSize.Width Then
					shtMaxSize = sctStrSize.Width
				End If
			Next
			' The box fits the widest text plus room for the square button, whose side is
			' pshtHeight - 4, and is then raised to at least 50. Example: widest choice 81 and
			' height 20 give 81 + 20 - 4 = 97.
			shtWidth = shtMaxSize + pshtHeight - (shtStrWidth * 4)
			If shtWidth < 50 Then
				shtWidth = 50
			End If
		End If


		'-----------------------------------------------------------------------
		'   枠オブジェクトの設定
		'-----------------------------------------------------------------------
		' メイン編集部分
		objRectMain.X = pshtX + shtPreFixFore        ' 左上Ｘ座標
		objRectMain.Y = pshtY                      ' 左上Ｙ座標
		objRectMain.Width = shtWidth                   ' 幅
		objRectMain.Height = pshtHeight - shtStrWidth           ' 高さ

		'-----------------------------------------------------------------------
		'   枠の描画
		'-----------------------------------------------------------------------
		vArgs.Graphics.FillRectangle(objBrushFrame, objRectMain)
		' The outline is drawn after the white fill so it stays visible.
		vArgs.Graphics.DrawRectangle(objPen1, objRectMain)

		'-----------------------------------------------------------------------
		'   枠オブジェクトの設定
		'-----------------------------------------------------------------------
		' ボタン部分
		objRectButton.X = objRectMain.X + objRectMain.Width - (pshtHeight - (shtStrWidth * 3))
		' The button is a square of side pshtHeight - 4, inset 2 pixels from the top and ending
		' one pixel inside the box's right edge. Example: height 20 and a box at X 60 with width
		' 97 put it at X 60 + 97 - 17 = 140, size 16.
		objRectButton.Y = pshtY + (shtStrWidth * 2)
		objRectButton.Width = pshtHeight - (shtStrWidth * 4)
		objRectButton.Height = pshtHeight - (shtStrWidth * 4)

		'-----------------------------------------------------------------------
		'   ボタンの描画
		'-----------------------------------------------------------------------
		Dim objAssem As Assembly = System.Reflection.Assembly.GetExecutingAssembly
		' The bitmap is read from the assembly's embedded resources on every paint. If the
		' resource name does not match, GetManifestResourceStream returns Nothing and loading the
		' image fails.
		Dim objStr As Stream = objAssem.GetManifestResourceStream("AdvFormEditor.AdvDropDown.bmp")
		Dim objImg As Image = Image.FromStream(objStr)

		' The image is scaled into the button rectangle, and the image and stream are disposed
		' immediately afterwards.
		vArgs.Graphics.DrawImage(objImg, objRectButton)
		objImg.Dispose()
		objStr.Dispose()

		'後固定文字列
		If Not objDrp.pstrPreFixBack = "" Then

			' The suffix starts right at the box's right edge with no gap, because the button lies
			' inside the box.
			objRect.X = pshtX + shtPreFixFore + objRectMain.Width
			objRect.Y = pshtY
			objRect.Width = shtPreFixBack
			objRect.Height = pshtHeight - shtStrWidth
			objStrFormat.Alignment = StringAlignment.Center

			' 文字列
			vArgs.Graphics.DrawString(objDrp.pstrPreFixBack, _
										objFont, objBrushBody, _
										objRect, objStrFormat)

		End If

		' The stored width covers the box, both labels and 1 border pixel. Example: 97 + 0 + 0 + 1
		' = 98.
		Me.pshtWidth = shtWidth + shtPreFixFore + shtPreFixBack + shtStrWidth

		'-----------------------------------------------------------------------
		'   フォントの設定（開放）
		'-----------------------------------------------------------------------
		objStrFormat.Dispose()
		objFont.Dispose()
		objBrushFrame.Dispose()
		' ペンの削除
		objPen1.Dispose()
		objBrushBody.Dispose()

	End Sub

#End Region

	'//-->2016/04/19 upd 値コピーが列数分繰り返し行われないようにする
#Region " オブジェクト情報のコピー "

	''' <summary>
	''' Copies size, name, type and kind only. The position stays derived from the parent item, and
	''' clearing objParent drops just the local reference.
	''' </summary>
	Public Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
		Dim objParent As clsAdvCtrlBase

		' コピー元
		objParent = objFrom

		' 幅、高さの設定
		Me.pshtWidth = objParent.pshtWidth
		Me.pshtHeight = objParent.pshtHeight

		' 名称をコピー
		Me.pstrName = objParent.pstrName

		' データ型、種別をコピー
		Me.pshtType = objParent.pshtType
		Me.pshtKind = objParent.pshtKind

		' 開放処理
		objParent = Nothing

	End Sub
#End Region
	'<--2016/04/19 upd 値コピーが列数分繰り返し行われないようにする

	'//-->ADD 2008.09.17
#Region " 印字時に使用されるレイアウト調整 "

	'''************************************************************************
	''' <summary>
	'''   印字時に使用されるレイアウト調整 
	''' </summary>
	''' <param name="formGraphics">表示オブジェクト</param>
	''' <param name="rshtWidth">参照渡しされた幅</param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' </history>
	'''************************************************************************
	Public Overrides Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As clsCtrlBase)

		' Measures the same parts as pPaint for print layout without drawing. The cast requires a
		' clsCtrlDrop.
		Dim objDrp As clsCtrlDrop = CType(robjCtrl, clsCtrlDrop)

		Dim shtWidth As Short = 0                   ' 幅のサイズ
		Dim objFont As System.Drawing.Font          ' フォントオブジェクト
		Dim upFntFam As String                      ' 文字の滑らかさ
		Dim shtStrWidth As Short = 1                ' 枠線の太さ
		Dim shtStrSize As Short                     ' 文字列の幅
		Dim shtPreFixFore As Integer = 0
		Dim shtPreFixBack As Integer = 0
		Dim shtMaxSize As Short
		Dim sctStrSize As SizeF
		Dim shtStrI, shtStrMaxLgh As Short
		Dim shtPreStrSize As SizeF

		' This 280 is always replaced by one of the branches below.
		shtStrSize = 280
		'-----------------------------------------------------------------------
		'   フォントの設定
		'-----------------------------------------------------------------------
		Dim objStyle As FontStyle
		Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
			Case "bold"
				objStyle = FontStyle.Bold
			Case "underline"
				objStyle = FontStyle.Underline
			Case "italic"
				objStyle = FontStyle.Italic
			Case "normal"
				objStyle = FontStyle.Regular
			Case Else
				objStyle = FontStyle.Regular
		End Select

		' The font is built the same way as in pPaint so measured widths match.
		objFont = New System.Drawing.Font( _
				IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", _
						pobjAdvForm.pobjStyle.pstrCtrlFontFace, _
						"ＭＳ Ｐゴシック"). _
						ToString( _
				), _
				CType(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", _
						pobjAdvForm.pobjStyle.pstrCtrlFontSize, _
						"12").ToString, Single), _
				objStyle, _
				GraphicsUnit.Pixel _
		)

		'前固定文字列
		If Not objDrp.pstrPreFixFore = "" Then

			Dim objStrSize As SizeF
			objStrSize = formGraphics.MeasureString(objDrp.pstrPreFixFore, objFont)
			' The prefix adds its measured width plus 1 to the running total.
			shtPreFixFore = objStrSize.Width + shtStrWidth
			shtWidth = shtWidth + shtPreFixFore

		End If

		If objDrp.pstrValue Is Nothing Then
			' Here the minimum applies to the text part alone. 50 - pshtHeight + 3 is chosen so
			' that adding 1 for the border and pshtHeight - 4 for the button gives exactly 50,
			' matching pPaint's minimum box. Example: height 20 gives a text minimum of 33, and 33
			' + 1 + 16 = 50.
			shtStrSize = 50 - pshtHeight + (shtStrWidth * 3)
		Else
			sctStrSize = Nothing
			shtMaxSize = 0
			' The widest choice is found as in pPaint. An empty list leaves 0, which the minimum
			' check below then raises.
			For shtStrI = 0 To objDrp.pstrValue.Length - 1
				shtPreStrSize = formGraphics.MeasureString(objDrp.pstrValue(shtStrI), objFont)
				If shtMaxSize < shtPreStrSize.Width Then
					shtMaxSize = shtPreStrSize.Width
				End If
			Next
			shtStrSize = shtMaxSize
			If shtStrSize < (50 - pshtHeight + (shtStrWidth * 3)) Then
				shtStrSize = 50 - pshtHeight + (shtStrWidth * 3)
			End If
		End If

		' Adds the text width, 1 border pixel and the button side pshtHeight - 4 to the prefix.
		' Example: no prefix, widest choice 81 and height 20 give 0 + 81 + 1 + 16 = 98.
		shtWidth = shtWidth + shtStrSize + shtStrWidth + pshtHeight - (shtStrWidth * 4)

		If Not objDrp.pstrPreFixBack = "" Then

			Dim objStrSize As SizeF
			objStrSize = formGraphics.MeasureString(objDrp.pstrPreFixBack, objFont)
			' The suffix adds its measured width plus 1.
			shtPreFixBack = objStrSize.Width + shtStrWidth
			shtWidth = shtWidth + shtPreFixBack

		End If

		'-----------------------------------------------------------------------
		'   リソースの開放
		'-----------------------------------------------------------------------
		objFont.Dispose()

		'-----------------------------------------------------------------------
		'   戻り値セット
		'-----------------------------------------------------------------------
		rshtWidth = shtWidth + (shtStrWidth * 6)

		' The caller gets the total plus 6 pixels of margin, and pshtWidth keeps the total plus 1.
		' Continuing the example, these are 104 and 99, one more than pPaint stores for the same
		' input.
		Me.pshtWidth = shtWidth + shtStrWidth

	End Sub


	Public Overrides Function pGetHeight(ByRef robjCtrl As clsCtrlBase) As Short

		' The argument is unused, and the stored height is returned.
		Return pshtHeight

	End Function

	Public Overrides Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

		' Only the width is stored. The position derives from the parent item, and the height
		' stays as it was.
		pshtWidth = vshtWidth

	End Sub

#End Region
	'<--ADD 2008.09.17

End Class
End Namespace
