' Draws and hit-tests a detail-area radio group that repeats on each detail row, with each option
' drawn as an on or off icon followed by its label. Hit-testing uses the same stacked row
' rectangles, with a 4-pixel gap, as the other detail controls, and the row count comes from mInit
' or pCopy. pPaint places the options left to right, advancing by each label's measured width.
' pGetLayout sums the same widths so its result matches the painted span. Both read font and
' colour from the shared basAdvEditCommon.pobjAdvForm.pobjStyle and take options from a
' clsCtrlRadioGroup.
Option Strict Off
Option Explicit On

Imports FENDADEX.EV.AF.Template
Imports AdvFormEditor.Entity
Imports AdvFormEditor.Entity.Control
Imports System.Drawing
Namespace View.Control
	<Serializable()> Public Class clsAdvDetailRadioButtonCtrl
		Inherits clsAdvDetailCtrlBase
		
        Public Sub New()
			MyBase.New()
		End Sub
        ''' <summary>
        ''' The position arguments are ignored and the row count comes from the inherited
        ''' mGetDetailRowCount. A count of 0 means no row is drawn or hit.
        ''' </summary>
        Public Overrides Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Me.pshtWidth = vshtWidth
            Me.pshtHeight = vshtHeight
            Me.pshtType = 6
            Me.pshtKind = 3

            Me.pshtLineNum = mGetDetailRowCount()
        End Sub
        ''' <summary>
        ''' Returns True if the point lies in any row rectangle. Right and bottom edges are
        ''' excluded, and the result is False when there are no rows.
        ''' </summary>
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            Dim intLoop As Integer
            Dim blnResult As Boolean

            Dim pobjRect As Rectangle

            For intLoop = 1 To Me.pshtLineNum
                pobjRect.X = pshtX '長方形の開始座標（左上角（X座標）)
                pobjRect.Y = pshtY + (pshtHeight + 4) * (intLoop - 1) '長方形の開始座標（左上角（Y座標）)
                pobjRect.Width = pshtWidth '長方形の幅
                pobjRect.Height = pshtHeight '長方形の高さ（高さ）

                blnResult = pobjRect.Contains(vintX, vintY) '長方形の領域に指定されたポイントが含まれているか

                If blnResult = True Then
                    Exit For
                End If
            Next

            pChkContains = blnResult
        End Function
        ''' <summary>
        ''' Returns enmResizePoint.ctrlRect for any row hit. The fallback check tests the first
        ''' row's rectangle again, so borderRect can result only when no row loop ran.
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
        ''' Throws InvalidCastException when robjCtrl is not a clsCtrlRadioGroup. The selected
        ''' option, pshtInitial, gets the on icon, and all other options get the off icon.
        ''' </summary>
        Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs, ByRef robjCtrl As clsCtrlBase)
            Dim pobjCtrl As clsCtrlRadioGroup
            Dim Number As Short
            Dim pobjFontStyle As FontStyle

            pobjCtrl = robjCtrl

            Dim drawFont As Font
            Dim drawFormat As StringFormat
            Dim drawBrush As SolidBrush

            Dim pobjRect As Rectangle

            Dim drawIcon As Icon
            Dim drawIconOff As Icon
            Dim imgIcon As System.IO.Stream
            Dim imgIconOff As System.IO.Stream

            Dim pobjPointsBack As Rectangle

            Dim lngfrontColor As Integer
            Dim lngbackColor As Integer
            Dim lngleftColor As Integer
            Dim intLoop As Integer

            Dim pobjPrefixSize As SizeF

            Dim pobjPointsBackPosition As RectangleF

            'アイコンサイズ縦横
            Dim intIconSize As Short = 16
            Dim intRadioMax As Short
            Dim pshtIconGaps As Short
            Dim pshtIconGap As Short

            ' Options are read from index 1 to Length - 1, so element 0 of pobjRadio is never
            ' drawn. An array of length 1 draws no options.
            intRadioMax = CShort(pobjCtrl.pobjRadio.Length - 1)
            pshtIconGap = 1
            pshtIconGaps = 80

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

            ' The style's size is used unless it is "指定なし", in which case 12 is used. Unknown
            ' decorations fall back to Regular.
            drawFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
            CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), pobjFontStyle, GraphicsUnit.Pixel)

            drawFormat = New StringFormat
            '水平方向のテキストの配置を指定
            drawFormat.Alignment = StringAlignment.Near
            '垂直方向のテキストの配置を指定
            drawFormat.LineAlignment = StringAlignment.Center

            ' Each hex pair after the first character becomes red, green and blue in turn. For
            ' example, "#FF0000" gives 255, 0 and 0 (red). Shorter strings make Substring throw.
            lngfrontColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(1, 2))
            lngbackColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(3, 2))
            lngleftColor = CLng("&H" & basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontColor.Substring(5, 2))

            '文字を描画するためのブラシを作成
            drawBrush = New SolidBrush(Color.FromArgb(lngfrontColor, lngbackColor, lngleftColor))


            Dim assembly As System.Reflection.Assembly
            ' Both icons are embedded resources of this assembly. If a name does not match,
            ' GetManifestResourceStream returns Nothing and the Icon constructor fails.
            assembly = System.Reflection.Assembly.GetExecutingAssembly
            imgIcon = assembly.GetManifestResourceStream("AdvFormEditor.AdvEdit_RadioOn.ico")
            imgIconOff = assembly.GetManifestResourceStream("AdvFormEditor.AdvEdit_RadioOff.ico")
            drawIcon = New Icon(imgIcon)
            drawIconOff = New Icon(imgIconOff)


            '明細行数分ループ
            For intLoop = 1 To Me.pshtLineNum
                'アイコン位置を設定
                pobjRect.X = pshtX + pshtIconGap
                ' The icon is drawn 4 pixels below the row top and 1 pixel in from pshtX. Each row
                ' restarts at pshtX because X is reset at the start of every row.
                pobjRect.Y = pshtY + pshtIconGap * 4 + (pshtHeight + 4) * (intLoop - 1)
                pobjRect.Width = intIconSize
                pobjRect.Height = intIconSize

                '項目名領域を設定
                pobjPointsBack.X = pobjRect.X + pobjRect.Width + pshtIconGap
                pobjPointsBack.Y = pshtY + (pshtHeight + 4) * (intLoop - 1)
                pobjPointsBack.Width = pshtWidth
                pobjPointsBack.Height = pshtHeight - pshtIconGap

                '項目名位置を設定
                pobjPointsBackPosition.X = pobjPointsBack.X
                ' The label text sits 3 pixels below the row top and starts 1 pixel after the
                ' 16-pixel icon.
                pobjPointsBackPosition.Y = pobjPointsBack.Y + pshtIconGap * 3
                pobjPointsBackPosition.Width = pobjPointsBack.Width
                pobjPointsBackPosition.Height = pobjPointsBack.Height

                'ラジオボタン項目数分ループ
                'Number = 項目インデックス
                For Number = 1 To intRadioMax
                    '初期表示項目であればオン状態のアイコンを描画
                    If pobjCtrl.pshtInitial = Number Then

                        ' When pshtInitial matches no index from 1 to intRadioMax (for example 0),
                        ' every option is drawn off.
                        vArgs.Graphics.DrawIcon(drawIcon, pobjRect.X, pobjRect.Y)

                    Else

                        vArgs.Graphics.DrawIcon(drawIconOff, pobjRect.X, pobjRect.Y)

                    End If

                    'ヒント 印字後項目名を表示
                    vArgs.Graphics.DrawString(pobjCtrl.pobjRadio(Number).pstrPreFixBack, drawFont, drawBrush, pobjPointsBackPosition, drawFormat)
                    '項目名幅を取得
                    pobjPrefixSize = vArgs.Graphics.MeasureString(pobjCtrl.pobjRadio(Number).pstrPreFixBack, drawFont)

                    '印字項目名幅を取得(全角を半角幅の領域を作成)
                    pshtIconGaps = CShort(pobjPrefixSize.Width + pobjRect.Width + (pshtIconGap * 12))
                    '次の項目の位置を設定
                    pobjRect.X = pobjRect.X + pshtIconGaps
                    ' All three rectangles move right by the same step: label width + 16 + 12. For
                    ' example, a 40-pixel label puts the next option 68 pixels further right.
                    pobjPointsBack.X = pobjPointsBack.X + pshtIconGaps
                    pobjPointsBackPosition.X = pobjPointsBackPosition.X + pshtIconGaps
                Next
            Next

            ' The streams are disposed after the icons built from them.
            drawBrush.Dispose()
            drawFormat.Dispose()
            drawFont.Dispose()
            drawIcon.Dispose()
            drawIconOff.Dispose()
            imgIcon.Dispose()
            imgIconOff.Dispose()

        End Sub
        ''' <summary>
        ''' Copies size, name, type, kind and row count but not position. objFrom must be a
        ''' clsAdvDetailCtrlBase.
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
        ''' Returns in rshtWidth the width of one row of options. Each option counts icon 16 + 1,
        ''' its label + 1 when the label is non-empty, and 10 more, the same per-option step pPaint
        ''' advances by.
        ''' </summary>
        Public Overrides Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As clsCtrlBase)
            '見た目サイズ取得

            Dim pobjCtrl As clsCtrlRadioGroup
            Dim shtIconSize As Short


            Dim pintRadioCount As Short
            Dim pintRadioLoop As Short

            Dim pobjFont As Font
            Dim pobjFontStyle As FontStyle
            '項目間空白占有幅(項目間０．５文字分：全半角混在文字の標準で指定)
            Dim pintLength As Short

            ' This local hides the inherited pshtWidth, so only rshtWidth carries the result out.
            Dim pshtWidth As Short

            pobjCtrl = robjCtrl

            pintLength = 1
            shtIconSize = 16
            pintRadioCount = CShort(pobjCtrl.pobjRadio.Length - 1)
            pshtWidth = 0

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

            pobjFont = New Font(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontFace, "ＭＳ Ｐゴシック").ToString, _
                CSng(IIf(basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize <> "指定なし", basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlFontSize, "12").ToString), pobjFontStyle, GraphicsUnit.Pixel)

            ' Like pPaint, the loop starts at index 1, so element 0 is not measured.
            For pintRadioLoop = 1 To CInt(pintRadioCount)
                'チェックボックス幅の計測
                pshtWidth = CShort(pshtWidth + shtIconSize + pintLength)
                '印字後項目名が設定されていれば
                If pobjCtrl.pobjRadio(pintRadioLoop).pstrPreFixBack <> "" Then
                    '項目名幅を作成
                    '項目名幅の計測
                    Dim pobjFontSize As SizeF

                    pobjFontSize = formGraphics.MeasureString(pobjCtrl.pobjRadio(pintRadioLoop).pstrPreFixBack, pobjFont)
                    ' CShort rounds the running total to whole pixels after each label.
                    pshtWidth = CShort(pshtWidth + pobjFontSize.Width + pintLength)
                End If

            Next

            pobjFont.Dispose()
            ' For example, with labels 40 and 30 wide: (17 + 41) + (17 + 31) = 106, plus 10 * 2
            ' gives 126. That equals pPaint's advances of 68 + 58.
            rshtWidth = CShort(pshtWidth + (pintLength * 10 * pintRadioCount))
        End Sub
        Public Overrides Function pGetHeight(ByRef robjCtrl As clsCtrlBase) As Short
        End Function
        ''' <summary>
        ''' Shadows means a base-typed call skips this version. Only the width is stored.
        ''' </summary>
        Public Shadows Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            '各属性値セット
            Me.pshtWidth = vshtWidth

        End Sub
    End Class
End Namespace
