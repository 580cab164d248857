' Draws and hit-tests a check box that repeats once per detail row. mInit sets the size, the type
' code 5 and the row count. pChkContains and pChkPoint test a point against the stacked row
' rectangles, pPaint draws a bitmap and a label in each row, and pGetLayout measures the width one
' row needs. Each row rectangle starts at pshtX and pshtY from the base class and steps down by
' pshtHeight plus 4, so pshtLineNum and pshtHeight together set the whole footprint. Font face,
' size, decoration and color come from the form style in pobjAdvForm.
Option Strict Off
Option Explicit On

'詳細明細用チェックボックスコントロールクラス
Imports AdvFormEditor.Entity.Control
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Text

Namespace View.Control

    <Serializable()> Public Class clsAdvDetailCheckBoxCtrl
        Inherits clsAdvDetailCtrlBase

        ''' <summary>
        ''' All fields keep their defaults here, so pshtLineNum is 0 until mInit runs and no rows
        ''' are hit-tested or painted before that.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' コントロールの初期化処理
        ''' </summary>
        ''' <remarks></remarks>
        Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

            'コントロール幅
            Me.pshtWidth = vshtWidth
            ' Only the size is stored, because pshtX and pshtY are derived from the parent detail
            ' line and vshtX and vshtY are not kept; the row count is then taken from
            ' mGetDetailRowCount.
            Me.pshtHeight = vshtHeight

            'コントロールの内容　「チェックボックス」
            Me.pshtType = 5

            'コントロールの属性　「任意」
            Me.pshtKind = 3

            ' 明細行数分の繰り返し枠を作成する
            pshtLineNum = Me.mGetDetailRowCount

        End Sub

        ''' <summary>
        '''  座標がコントロールの範囲内にあるか？
        ''' </summary>
        ''' <remarks></remarks>
        Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean

            ' Each row rectangle is tried in order and True is returned at the first hit; with
            ' pshtLineNum 0 the loop never runs and the result stays False. Example: pshtY 100 and
            ' pshtHeight 20 put row 2 at Y 124, covering 124 to 143, because Rectangle.Contains
            ' excludes the bottom and right edges.
            Dim objCtrlX As Rectangle

            ' 明細行数分の繰り返し範囲をチェックする
            For i As Integer = 1 To pshtLineNum Step 1

                objCtrlX.X = pshtX
                ' Row i sits (pshtHeight + 4) * (i - 1) below the first row, which leaves a 4
                ' pixel gap; pChkPoint and pPaint use the same pitch, so change all three
                ' together.
                objCtrlX.Y = pshtY + (pshtHeight + 4) * (i - 1)
                objCtrlX.Width = pshtWidth
                objCtrlX.Height = pshtHeight
                pChkContains = objCtrlX.Contains(vintX, vintY)
                '範囲内だったらループ終了
                If pChkContains = True Then
                    Exit For
                End If
            Next i

        End Function


        '指定した座標がコントロールのどの要素にあるか調べる
        '0 - Not Found
        '3 - ボディー
        '4 - 明細行
        Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short

            ' The result is 4 for a point in any row, 3 for a point in the body, and 0 otherwise.
            Dim objCtrlX As Rectangle

            pChkPoint = 0

            ' 明細行数分の繰り返し範囲をチェックする
            For i As Integer = 1 To pshtLineNum Step 1

                objCtrlX.X = pshtX
                objCtrlX.Y = pshtY + (pshtHeight + 4) * (i - 1)
                objCtrlX.Width = pshtWidth
                objCtrlX.Height = pshtHeight

                If objCtrlX.Contains(vintX, vintY) = True Then
                    pChkPoint = 4      'コントロール繰り返し領域
                    Exit Function
                End If
            Next i

            ' The body test is reached only when no row matched; with pshtLineNum 0 it is the only
            ' test.
            If pChkPoint = 0 Then

                objCtrlX.X = pshtX
                objCtrlX.Y = pshtY
                objCtrlX.Width = pshtWidth
                objCtrlX.Height = pshtHeight

                If objCtrlX.Contains(vintX, vintY) = True Then
                    pChkPoint = 3                'コントロールボディー
                End If

            End If


        End Function

        'コントロールを描画
        Overrides Sub pPaint(ByVal vArgs As PaintEventArgs, ByRef robjCtrl As clsCtrlBase)

            ' robjCtrl must be a clsCtrlCheck, or the CType below throws. The font, brush and
            ' format are built once, shared by every row, and disposed after the loop.
            Dim objCtrlInfo As clsCtrlCheck
            Dim objItemX As Rectangle
            Dim FontX As Font
            Dim objStrFmt As StringFormat
            Dim intBr As Integer
            Dim intBg As Integer
            Dim intBb As Integer
            Dim brush As SolidBrush
            Dim fsStyle As FontStyle
            Dim intGapX As Short
            Dim intGapY As Short
            Dim objItemRCode As RectangleF
            Dim objSzX As SizeF
            Dim intCnt As Integer


            '表示オブジェクト初期化
            objCtrlInfo = CType(robjCtrl, clsCtrlCheck)

            '縦・横の位置調整
            intGapX = 1
            ' With these gaps the bitmap is drawn at pshtX + 2 and 3 pixels below each row's top,
            ' and the label starts at pshtX + 16, past the 13 pixel box.
            intGapY = 13

            Dim objAsm As System.Reflection.Assembly = _
                  System.Reflection.Assembly.GetExecutingAssembly()

            Dim strFileName As String
            ' pblnInitial picks the checked or the unchecked bitmap, so every row shows the same
            ' initial state.
            If objCtrlInfo.pblnInitial = True Then
                strFileName = "AdvEdit_CheckOn.bmp"
            Else
                strFileName = "AdvEdit_CheckOff.bmp"
            End If

            ' チェックボックスのリソースを取得
            Dim objOptStrm As System.IO.Stream = objAsm.GetManifestResourceStream("AdvFormEditor." + strFileName)

            'フォント設定
            Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    fsStyle = FontStyle.Bold
                Case "underline"
                    fsStyle = FontStyle.Underline
                Case "italic"
                    fsStyle = FontStyle.Italic
                Case "normal"
                    fsStyle = FontStyle.Regular
                Case Else
                    fsStyle = FontStyle.Regular
            End Select

            ' A style value of 指定なし falls back to ＭＳ Ｐゴシック at size 12. The size text is converted
            ' to Single, so a non-numeric size throws. GraphicsUnit.Pixel makes the size a pixel
            ' height.
            FontX = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                                CType(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString, Single), _
                                fsStyle, _
                                GraphicsUnit.Pixel)

            objStrFmt = New StringFormat()
            objStrFmt.Alignment = StringAlignment.Near
            objStrFmt.LineAlignment = StringAlignment.Center
            '文字色
            intBr = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
            intBg = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
            intBb = CLng("&H" & pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))
            brush = New SolidBrush(Color.FromArgb(intBr, intBg, intBb))

            '詳細対応 指定された明細行を繰り返す

            For intCnt = 1 To pshtLineNum

                ' チェックボックスの描画
                Using objChkImg As System.Drawing.Image = System.Drawing.Image.FromStream(objOptStrm)
                    vArgs.Graphics.DrawImage(objChkImg, _
                        Me.pshtX + intGapX * 2, _
                        Me.pshtY + intGapX * 3 + (pshtHeight + 4) * (intCnt - 1))
                End Using

                'コントロールの見出し表示
                objItemX.X = CType(Me.pshtX + intGapY + intGapX * 3, Short)
                objItemX.Y = Me.pshtY
                ' The label box is the control width less 15 and the row height less 1; for
                ' example, 120 by 20 gives 105 by 19.
                objItemX.Width = pshtWidth - intGapY - intGapX * 2
                objItemX.Height = pshtHeight - intGapX
                '表示対象オブジェクト定義
                objItemRCode.X = objItemX.X
                objItemRCode.Y = objItemX.Y + (pshtHeight + 4) * (intCnt - 1)
                objItemRCode.Width = objItemX.Width
                objItemRCode.Height = objItemX.Height

                'ラベル指定
                vArgs.Graphics.DrawString(objCtrlInfo.pstrPreFixBack, FontX, brush, objItemRCode, objStrFmt)
                objSzX = vArgs.Graphics.MeasureString(objCtrlInfo.pstrPreFixBack, FontX)
                ' Each pass overwrites pshtWidth with 24 plus the measured label width plus 1, so
                ' the hit tests use this width after a paint. For example, a 40 pixel label sets
                ' it to 65.
                pshtWidth = 24 + objSzX.Width + 1
            Next
            If objOptStrm IsNot Nothing Then
                objOptStrm.Dispose()
            End If
            brush.Dispose()
            objStrFmt.Dispose()
            FontX.Dispose()

        End Sub

        'コントロールのコピーを作成
        Overrides Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
            ' Copies the size, name, type, kind and row count. objFrom must be a
            ' clsAdvDetailCtrlBase, or the CType throws. The position is not copied because it
            ' comes from the parent line.
            Dim objWork As clsAdvDetailCtrlBase = CType(objFrom, clsAdvDetailCtrlBase)
            pshtWidth = objWork.pshtWidth
            pshtHeight = objWork.pshtHeight
            pstrName = objWork.pstrName
            pshtType = objWork.pshtType
            pshtKind = objWork.pshtKind

            '詳細対応 WIDTH以外の属性もコピー
            pshtLineNum = objWork.pshtLineNum
            objWork = Nothing
        End Sub


        'コントロールの座標を返す(フォームのレイアウト取得用)
        'rshtWidth		:[OUT]コントロールの幅
        'robjCtrl		:[IN]コントロールオブジェクト
        Overrides Sub pGetLayout(ByRef formGraphics As Drawing.Graphics, ByRef rshtWidth As System.Int16, ByRef robjCtrl As clsCtrlBase)

            ' Returns in rshtWidth the width one row needs, without drawing: 13 plus 1 for the
            ' box, plus the label width plus 1 when there is a label, plus 8. For example, a 40
            ' pixel label gives 14 + 41 + 8 = 63, and an empty label gives 22.
            Dim objCtrlInfo As clsCtrlCheck
            Dim FontX As Font
            Dim fsStyle As FontStyle
            Dim intGapX As Short
            Dim intGapY As Short
            Dim shtW As Short
            Dim objSzX As SizeF

            '表示オブジェクト初期化
            objCtrlInfo = CType(robjCtrl, clsCtrlCheck)

            shtW = 0

            '縦・横の位置調整
            intGapX = 1
            intGapY = 13

            'フォント設定
            Select Case pobjAdvForm.pobjStyle.pstrCtrlFontDecoration
                Case "bold"
                    fsStyle = FontStyle.Bold
                Case "underline"
                    fsStyle = FontStyle.Underline
                Case "italic"
                    fsStyle = FontStyle.Italic
                Case "normal"
                    fsStyle = FontStyle.Regular
                Case Else
                    fsStyle = FontStyle.Regular
            End Select
            FontX = New Font(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                                CType(IIf(pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString, Single), _
                                fsStyle, _
                                GraphicsUnit.Pixel)

            ' チェックボックスのサイズを計算する
            shtW = shtW + intGapY
            shtW = shtW + intGapX

            ' 見出しのサイズを計算する
            If Not (objCtrlInfo.pstrPreFixBack = "") Then
                objSzX = formGraphics.MeasureString(objCtrlInfo.pstrPreFixBack, FontX)
                shtW = CType(shtW + objSzX.Width + intGapX, Short)
            End If


            '後始末
            FontX.Dispose()

            rshtWidth = CType(shtW + intGapX * 8, Short)

        End Sub

        ''' <summary>
        ''' With an empty body this returns 0, the default for Short.
        ''' </summary>
        Public Overrides Function pGetHeight(ByRef robjCtrl As clsCtrlBase) As Short

        End Function

        ''' <summary>
        ''' Shadows hides the base pSetLayout instead of overriding it, so only calls made through a
        ''' clsAdvDetailCheckBoxCtrl reference reach this version, which keeps the width and ignores
        ''' the position and height.
        ''' </summary>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)

            Me.pshtWidth = vshtWidth

        End Sub


    End Class
End Namespace
