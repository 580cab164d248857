' Draws and measures a date-entry control on the form designer canvas. It shows an optional prefix
' label, a 100-pixel edit box outlined in the highlight colour, a 48-pixel bevelled button
' captioned 参照, and an optional suffix label. Its position comes from the parent multi-line item's
' input origin, so pobjParentControl.pobjParentItem must be set, and must be a
' clsAdvMultiLineItemCtrl, before any coordinate, hit test or paint is used. pPaint and pGetLayout
' both measure the labels with the form's control font and overwrite pshtWidth. pChkContains tests
' against whatever width the last of these calls, or mInit, pSetLayout or pCopy, left behind.
Option Explicit On

Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms.Design


Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.View.Item
Namespace View.Control
''' <summary>
''' 日付入力コントロール
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class clsAdvDateTextCtrl
    Inherits clsAdvCtrlBase

    '---------------------------------------------------------------------------
    '   X座標（ラベルのみ用）
    '---------------------------------------------------------------------------
    Public Overrides ReadOnly Property pshtX() As Short
        Get
            ' The left edge depends on which slot of the parent item this control fills. A number
            ' other than 1 or 2 falls through the Select with no Return, so the property yields 0.
            Select Case MyBase.pintControlNumber
                Case 1
                    Return CType(Me.pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2
                Case 2
                    ' The second slot sits after the preceding control: 2 pixels of inset, plus a
                    ' 5-pixel gap, plus that control's width. The width is read from the parent
                    ' item's control collection at index pintControlNumber - 1. Example: input X
                    ' 40 and a neighbour 186 wide give 40 + 2 + 5 + 186 = 233.
                    Return CType(Me.pobjParentControl.pobjParentItem, clsAdvMultiLineItemCtrl).pshtInputX + 2 + 5 + Me.pobjParentControl.pobjParentItem.pobjCtrl(MyBase.pintControlNumber - 1).pobjCtrl.pshtWidth
            End Select
        End Get
    End Property

    '---------------------------------------------------------------------------
    '   Y座標（ラベルのみ用）
    '---------------------------------------------------------------------------
    Public Overrides ReadOnly Property pshtY() As Short
        Get
            ' Both slots share one row, inset 2 pixels below the parent item's input Y.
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
        pshtWidth = 100
        ' The width argument is ignored: the control starts 160 wide, 100 for the edit box plus 60
        ' covering the button and gaps. Only the height is taken from the caller, and the X and Y
        ' arguments are unused because the position properties derive from the parent item.
        pshtWidth = pshtWidth + 12 + 48
        pshtHeight = vshtHeight

        '-----------------------------------------------------------------------
        '   固定項目
        '-----------------------------------------------------------------------
        pshtType = 4                              ' データ型
        ' Type 4 and kind 3 are fixed here and carried across to other instances by pCopy.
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
    Public Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean

        ' The hit box uses the current pshtWidth, which pPaint and pGetLayout rewrite to include
        ' the label widths, so the result can change after a paint. Rectangle.Contains treats the
        ' right and bottom edges as outside: with X 42 and width 160, x = 201 hits but x = 202
        ' misses.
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
        Return objRect.Contains(vintX, vintY)   ' 枠内にある場合には、Trueを返却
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

        ' robjCtrl must hold a clsCtrlDate, or this cast throws before anything is drawn. Only its
        ' prefix and suffix strings are read.
        Dim objDrp As clsCtrlDate = CType(robjCtrl, clsCtrlDate)

        Dim objPen1, objPen2, objPen3, objPen4 As System.Drawing.Pen      ' カーソル選択枠用のペン
        Dim objRectMain, objRectButton As Rectangle                         ' 枠オブジェクト
        Dim objRect As New RectangleF
        Dim objBrushFrame As SolidBrush
        Dim objBrushBody As SolidBrush                                      ' 筆
        Dim objStrFormat As StringFormat                                    ' 文字フォーマット
        Dim objFont As System.Drawing.Font                                        ' フォントオブジェクト
        Dim shtPreFixFore As Integer = 0
        Dim shtPreFixBack As Integer = 0
        Dim shtSize As Short
        Dim shtWidth As Short = 100
        Dim shtMarginX As Short = 1               ' 余白設定
        Dim sctStrSize As SizeF
        Dim objStrSize As SizeF

        ' 48 is the button width, and shtSize / 8 = 6 later supplies the gap between the edit box
        ' and the button.
        shtSize = 48
        objPen1 = New Pen(SystemColors.Highlight, shtMarginX)  ' 青色実線（選択時枠）
        objPen2 = New Pen(SystemColors.ControlLightLight, shtMarginX)  ' 淡灰色実線
        objPen3 = New Pen(SystemColors.ControlDark, shtMarginX)  ' 濃灰色実線
        objPen4 = New Pen(SystemColors.ControlDarkDark, shtMarginX)  ' 濃灰色実線
        objBrushFrame = New SolidBrush(SystemColors.Window)


        Dim shtGreen As Integer
        Dim shtRed As Integer
        Dim shtBlue As Integer

        '-----------------------------------------------------------------------
        '   フォントの設定
        '-----------------------------------------------------------------------
        Dim objStyle As FontStyle
        ' The style's decoration string maps to one font style. Any value other than bold,
        ' underline and italic gives Regular.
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

        ' The 指定なし marker means nothing was chosen, so a fixed default face and a size of 12 are
        ' used. Otherwise the configured size string is converted to Single, which throws if it is
        ' not numeric. GraphicsUnit.Pixel makes the size a pixel height.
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

        Dim objStyleNormal As FontStyle
        objStyleNormal = FontStyle.Regular

        Dim objFontNormal As New Font( _
                FontFamily.GenericSerif, 12, objStyleNormal, _
                GraphicsUnit.Pixel)
        Dim objStrFormatNormal As New StringFormat
        objStrFormatNormal.Alignment = StringAlignment.Center
        objStrFormatNormal.LineAlignment = StringAlignment.Center
        objStrFormat.Alignment = StringAlignment.Center
        objStrFormat.LineAlignment = StringAlignment.Center

        ' The colour string must be at least 7 characters long. Its first character is skipped and
        ' the hex pairs at offsets 1, 3 and 5 are read. The pair at offset 1 lands in shtGreen but
        ' is passed first, so it becomes the red argument of FromArgb: a value such as #FF8000
        ' yields red 255, green 128, blue 0.
        shtGreen = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2), Long)
        shtRed = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2), Long)
        shtBlue = CType("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2), Long)
        objBrushBody = New SolidBrush(Color.FromArgb(shtGreen, shtRed, shtBlue))

        Dim shtTopS As Integer
        Dim shtLeftS As Integer

        '前固定文字列
        If Not objDrp.pstrPreFixFore = "" Then

            ' The prefix width is its measured text width plus 1, rounded to a whole pixel on
            ' assignment, so 23.4 becomes 24. The text is centred in a box of exactly that width
            ' starting at pshtX, and the edit box is shifted right by the same amount.
            sctStrSize = vArgs.Graphics.MeasureString(objDrp.pstrPreFixFore, objFont)
            shtPreFixFore = sctStrSize.Width + 1

            objRect.X = CType(pshtX, Single)
            objRect.Y = CType(pshtY, Single)
            objRect.Width = CType(shtPreFixFore, Single)
            objRect.Height = CType(pshtHeight - shtMarginX, Single)
            objStrFormat.Alignment = StringAlignment.Center

            ' 文字列
            vArgs.Graphics.DrawString(objDrp.pstrPreFixFore, _
                                        objFont, objBrushBody, _
                                        objRect, objStrFormat)

        End If

        ' The suffix is only measured here. It is drawn after the button, once its X can be
        ' computed from the box and button widths.
        If Not objDrp.pstrPreFixBack = "" Then

            objStrSize = vArgs.Graphics.MeasureString(objDrp.pstrPreFixBack, objFont)
            shtPreFixBack = objStrSize.Width + 1

        End If


        ' Painting rewrites the stored width so the hit test covers prefix, box, button and
        ' suffix. The value is 160 plus both label widths, e.g. 160 + 24 + 0 = 184.
        pshtWidth = 160 + shtPreFixFore + shtPreFixBack

        '-----------------------------------------------------------------------
        '   枠オブジェクトの設定
        '-----------------------------------------------------------------------
        ' メイン編集部分
        objRectMain.X = pshtX + shtPreFixFore        ' 左上Ｘ座標
        ' The box is one pixel shorter than the control because DrawRectangle's 1-pixel outline
        ' extends one pixel past Width and Height. This keeps the outline inside pshtHeight.
        objRectMain.Y = pshtY                      ' 左上Ｙ座標
        objRectMain.Width = shtWidth                   ' 幅
        objRectMain.Height = pshtHeight - shtMarginX           ' 高さ

        ' ボタン部分
        objRectButton.X = objRectMain.X + objRectMain.Width + (shtSize / 8)
        ' The button starts 100 + 6 = 106 pixels right of the edit box's left edge and shares its
        ' top and height.
        objRectButton.Y = pshtY
        objRectButton.Width = shtSize
        objRectButton.Height = pshtHeight - shtMarginX

        '-----------------------------------------------------------------------
        '   枠の描画
        '-----------------------------------------------------------------------
        vArgs.Graphics.FillRectangle(objBrushFrame, objRectMain)
        ' The outline is drawn after the window-colour fill, so the fill cannot cover it.
        vArgs.Graphics.DrawRectangle(objPen1, objRectMain)

        ' The button face is filled with the system control colour first, so the bevel lines drawn
        ' next sit on top of it.
        Dim brushBk As New SolidBrush(SystemColors.Control)

        ' 枠を背景色で塗りつぶし
        vArgs.Graphics.FillRectangle(brushBk, objRectButton)

        ' ボタン部分を光らせる
        vArgs.Graphics.DrawLine(objPen2, objRectButton.X, objRectButton.Y, _
            objRectButton.X + objRectButton.Width, objRectButton.Y)
        ' The top and left edges get the light pen, and the bottom and right edges one pixel in
        ' get the dark pen, which gives a raised look.
        vArgs.Graphics.DrawLine(objPen2, objRectButton.X, objRectButton.Y, _
            objRectButton.X, objRectButton.Y + objRectButton.Height)
        ' ボタン部右下
        vArgs.Graphics.DrawLine(objPen3, objRectButton.X + shtMarginX, _
                objRectButton.Y + objRectButton.Height - shtMarginX, _
                    objRectButton.X + objRectButton.Width - shtMarginX, _
                    objRectButton.Y + objRectButton.Height - shtMarginX)
        ' ボタン部左上
        vArgs.Graphics.DrawLine(objPen3, objRectButton.X + objRectButton.Width - shtMarginX, _
                objRectButton.Y + shtMarginX, _
                    objRectButton.X + objRectButton.Width - shtMarginX, _
                    objRectButton.Y + objRectButton.Height - shtMarginX)
        ' ボタンの周りを囲う
        vArgs.Graphics.DrawLine(objPen4, objRectButton.X, _
        objRectButton.Y + objRectButton.Height, objRectButton.X + objRectButton.Width, _
        objRectButton.Y + objRectButton.Height)

        ' The outermost bottom and right edges use the darkest pen along the rectangle's far side,
        ' outside the inner dark lines.
        vArgs.Graphics.DrawLine(objPen4, objRectButton.X + objRectButton.Width, _
        objRectButton.Y, objRectButton.X + objRectButton.Width, _
        objRectButton.Y + objRectButton.Height)

        ' 参照文字の描画

        objRect.X = objRectButton.X
        ' The caption rectangle reuses objRect, overwriting the prefix geometry, which is no
        ' longer needed.
        objRect.Y = objRectButton.Y
        objRect.Width = objRectButton.Width
        objRect.Height = objRectButton.Height

        ' This brush is released at the end of the Using block.
        Using objBrushText As New SolidBrush(SystemColors.ControlText)
            ' The caption has its own 12-pixel serif font and centred format, so the form's
            ' control font settings never change it.
            vArgs.Graphics.DrawString("参照", objFontNormal, objBrushText, objRect, objStrFormatNormal)
        End Using

        '後固定文字列
        If Not objDrp.pstrPreFixBack = "" Then

            ' The suffix starts at pshtX + prefix + 100 + 48 + 6, which is 154 pixels past the
            ' prefix and exactly at the button's right edge.
            objRect.X = pshtX + shtPreFixFore + (objRectMain.Width + objRectButton.Width) + (shtSize / 8)
            objRect.Y = pshtY
            objRect.Width = shtPreFixBack
            objRect.Height = pshtHeight - shtMarginX
            objStrFormat.Alignment = StringAlignment.Center

            ' 文字列
            vArgs.Graphics.DrawString(objDrp.pstrPreFixBack, _
                                        objFont, objBrushBody, _
                                        objRect, objStrFormat)

        End If


        ' リソースの解放
        objStrFormat.Dispose()
        ' All pens, brushes, fonts and formats created in this method are disposed here. The
        ' caption brush was already released by its Using block.
        objFont.Dispose()
        objFontNormal.Dispose()
        objStrFormatNormal.Dispose()
        brushBk.Dispose()
        objBrushFrame.Dispose()
        objPen1.Dispose()
        objPen2.Dispose()
        objPen3.Dispose()
        objPen4.Dispose()
        objBrushBody.Dispose()

    End Sub

#End Region

	'//-->2016/04/19 upd 値コピーが列数分繰り返し行われないようにする
#Region " オブジェクト情報のコピー "

	''' <summary>
	''' Copies size, name, type and kind from another control. Position is not copied because pshtX
	''' and pshtY derive from the parent item. objFrom is ByRef but never reassigned, and clearing
	''' objParent only drops the local reference.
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
        ' Measures the same parts as pPaint without drawing, for print layout. The cast requires a
        ' clsCtrlDate.
        Dim objDrp As clsCtrlDate = CType(robjCtrl, clsCtrlDate)

        Dim shtWidth As Short = 0                   ' 幅のサイズ
        Dim objFont As System.Drawing.Font          ' フォントオブジェクト
        Dim upFntFam As String                      ' 文字の滑らかさ
        Dim shtMarginX As Short = 1               ' 余白設定
        Dim shtStrWidth As Integer                  ' 文字列の幅
        Dim shtPreFixFore As Integer = 0
        Dim shtPreFixBack As Integer = 0

        '-----------------------------------------------------------------------
        '   フォントの設定
        '-----------------------------------------------------------------------
        Dim objStyle As FontStyle
        ' The font is built exactly as in pPaint, so measured widths match the painted ones.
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

        '前固定文字列
        If Not objDrp.pstrPreFixFore = "" Then

            Dim objStrSize As SizeF
            objStrSize = formGraphics.MeasureString(objDrp.pstrPreFixFore, objFont)
            ' The prefix adds its measured width plus 1, the same amount pPaint reserves.
            shtPreFixFore = objStrSize.Width + shtMarginX
            shtWidth = shtWidth + shtPreFixFore

        End If

        ' The fixed part is 100 for the edit box, 48 for the button and 12 for the gaps, 160 in
        ' all.
        shtWidth = (shtWidth + 100 + 48) + 12

        If Not objDrp.pstrPreFixBack = "" Then

            Dim objStrSize As SizeF
            objStrSize = formGraphics.MeasureString(objDrp.pstrPreFixBack, objFont)
            ' After the suffix is added, the caller receives the total plus 8 pixels of margin,
            ' while pshtWidth becomes 160 + prefix + suffix + 2. Example: prefix 24 and no suffix
            ' give shtWidth 184, rshtWidth 192 and pshtWidth 186.
            shtPreFixBack = objStrSize.Width + shtMarginX
            shtWidth = shtWidth + shtPreFixBack

        End If

        '-----------------------------------------------------------------------
        '   リソースの開放
        '-----------------------------------------------------------------------
        objFont.Dispose()

        '-----------------------------------------------------------------------
        '   戻り値セット
        '-----------------------------------------------------------------------
        rshtWidth = shtWidth + (shtMarginX * 8)           ' 余白
        ' 以上
        Me.pshtWidth = 160 + shtPreFixFore + shtPreFixBack + (shtMarginX * 2)

    End Sub

    Public Function pGetHeight(ByRef robjCtrl As clsCtrlBase) As Short

        ' The argument is unused. The height returned is whatever mInit, pCopy or a caller last
        ' stored.
        Return pshtHeight

    End Function

    Public Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

        ' Only the width is stored. Position comes from the parent item, and the height is left
        ' unchanged.
        pshtWidth = vshtWidth

    End Sub

#End Region
    '<--ADD 2008.09.17


End Class
End Namespace
