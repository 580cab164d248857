' Implements an editor block that stacks a variable number of multi-line rows
' (clsAdvMultiLineCtrl) in the inherited pobjCtrl array. Slot 0 holds a dummy line and the real
' rows live at indices 1 to pshtCtrlCnt, so that count must always equal the array's upper bound.
' mInit or mReset builds the rows 27 pixels apart, and pPaint draws the frame and then each row.
' The hit tests write the selected line or rectangle into the shared
' basAdvEditCommon.pobjAdvSelect. AddLine, AddLineObject, DelLine and MoveLine edit the rows and
' report height changes through ByRef arguments, and pLayout works out column widths across all
' rows and pushes them back into each row.
Imports AdvFormEditor.Entity
Imports AdvFormEditor.View.Line
Imports AdvFormEditor.View.Item

Namespace View.Block
    <System.Serializable()> _
    <System.Xml.Serialization.XmlRootAttribute("clsAdvBlockMultiLine")> _
Public Class clsAdvBlockMultiLine
    Inherits clsAdvBlockBase

#Region " 定数定義 "

#End Region

#Region " メンバー変数宣言 "

    ''' <summary>
    ''' コントロール数
    ''' </summary>
    Dim _pshtCtrlCnt As Short

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' コントロール数
    ''' </summary>
    <System.Xml.Serialization.XmlElement("pshtCtrlCnt")> _
    Public Property pshtCtrlCnt() As Short
        Get
            ' The row count is also the upper bound of pobjCtrl, because slot 0 holds the dummy
            ' line. Setting it does not resize the array, so every caller here follows the
            ' assignment with its own ReDim Preserve.
            Return _pshtCtrlCnt
        End Get
        Set(ByVal Value As Short)
            _pshtCtrlCnt = Value
        End Set
    End Property

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " 初期化処理 "

    ''' <summary>
    ''' 初期化
    ''' </summary>
    Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short, ByVal vshtLine As Short)
        ' Each row is 26 pixels high with a 1-pixel gap, so rows are 27 apart. They are inset 2
        ' pixels from the block on the left and top and are 4 pixels narrower. For example, with
        ' vshtY = 100, row 3 starts at 100 + 2 + 27 * 2 = 156.
        Dim shtCntC As Short

        pshtX = vshtX
        pshtY = vshtY
        pshtWidth = vshtWidth
        pshtHeight = vshtHeight
        pshtCtrlCnt = vshtLine

        ' The array is resized before AddDummyLine runs, so AddDummyLine finds an existing array
        ' and only fills slot 0 if it is empty.
        ReDim Preserve pobjCtrl(_pshtCtrlCnt)

        'ダミーライン追加
        AddDummyLine()

        ' Any existing rows at indices 1 and above are replaced. pshtLineTitleNum is not reset
        ' here, so it grows by one for every row built.
        For shtCntC = 1 To _pshtCtrlCnt
            pobjCtrl(shtCntC) = New clsAdvMultiLineCtrl
            ' New rows start with a title width of 150 and a single item.
            CType(pobjCtrl(shtCntC), clsAdvMultiLineCtrl).mInit(CType(vshtX + 2, Short), CType(vshtY + 2 + 27 * (shtCntC - 1), Short), CType(vshtWidth - 4, Short), 26, 150, 1)
            '行タイトル数を設定
            pshtLineTitleNum += 1
        Next shtCntC

        '種別　ステータス
        pshtType = 4
        pshtKind = 1
    End Sub

#End Region

#Region " 描画 "

    ''' <summary>
    ''' ブロックを描画します。
    ''' </summary>
    ''' <param name="vArgs">描画オブジェクト</param>
    Public Overrides Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)

        Dim objPenL As Pen
        Dim objPenD As Pen
        Dim shtWidth As Short = 1
        Dim rect As Rectangle
        Dim objBrush As SolidBrush
        Dim shtR As Integer
        Dim shtG As Integer
        Dim shtB As Integer
        Dim shtCntC As Short

        ' The dark pen draws the outline, and the light pen then redraws the top and left edges
        ' over it.
        objPenL = New Pen(SystemColors.Control, CType(shtWidth, Single))
        objPenD = New Pen(SystemColors.ControlDark, CType(shtWidth, Single))
        ' The input colour string is read as a leading character followed by three two-digit hex
        ' pairs. For example, "#FF8000" gives R=255, G=128, B=0. A shorter string makes Substring
        ' throw.
        shtR = CInt(CLng("&H" + basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(1, 2)))
        shtG = CInt(CLng("&H" + basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(3, 2)))
        shtB = CInt(CLng("&H" + basAdvEditCommon.pobjAdvForm.pobjStyle.pstrCtrlInputColor.Substring(5, 2)))
        objBrush = New System.Drawing.SolidBrush(Color.FromArgb(shtR, shtG, shtB))

        '枠
        '位置
        rect.X = CType(Me.pshtX, Integer)
        rect.Y = CType(Me.pshtY, Integer)
        ' The rectangle is shrunk by the pen width so that the 1-pixel outline stays inside the
        ' block's own area.
        rect.Height = Me.pshtHeight - shtWidth
        rect.Width = Me.pshtWidth - shtWidth

        '枠作成
        vArgs.Graphics.FillRectangle(objBrush, rect)
        vArgs.Graphics.DrawRectangle(objPenD, rect)
        ' These light lines are drawn after DrawRectangle, so they overwrite the dark left and top
        ' edges.
        vArgs.Graphics.DrawLine(objPenL, rect.X, rect.Y, rect.X, rect.Y + rect.Height - shtWidth)
        vArgs.Graphics.DrawLine(objPenL, rect.X, rect.Y, rect.X + rect.Width - shtWidth, rect.Y)

        ' The frame's brush and pens are released before the rows paint, because the rows do not
        ' use them.
        objBrush.Dispose()
        objPenL.Dispose()
        objPenD.Dispose()

        ' Rows are painted after the frame so they appear on top of it. Slot 0, the dummy line, is
        ' never painted.
        For shtCntC = 1 To _pshtCtrlCnt
            pobjCtrl(shtCntC).pPaint(vArgs)
        Next shtCntC

    End Sub

#End Region

#Region " マウス座標範囲判定 "

    ''' <summary>
    ''' フォーカスがこのコントロール範囲にあるかを判定
    ''' </summary>
    Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        ' A hit on a row selects that row's line number. If the point lies left of the title
        ' threshold, the loop exits without a match and falls through to the whole-block test.
        pChkContains = False

        Dim shtCntL As Short
        Dim objAdvMultiLineItemCtrl As clsAdvMultiLineItemCtrl
        Dim rect As New Rectangle            'コントロール範囲を保持する変数

        If pshtCtrlCnt > 0 Then
            ' The title threshold always comes from the first item of row 1, whichever row was
            ' hit.
            For shtCntL = 1 To pshtCtrlCnt
                '各コントロール範囲内のマウス座標かどうかを判定
                If pobjCtrl(shtCntL).pChkContains(vintX, vintY) = True Then
                    'アイテムタイトル枠のマウス座標かどうかを判定
                    objAdvMultiLineItemCtrl = CType(pobjCtrl(1).pobjCtrl(1), clsAdvMultiLineItemCtrl)
                    ' The division is floating point. With pshtTitleWidth = 150 the threshold is
                    ' 152 / 2 + 5 = 81. The raw vintX is compared, not an offset from pshtX.
                    If vintX < ((objAdvMultiLineItemCtrl.pshtTitleWidth + 2) / 2) + 5 Then
                        Exit For
                    End If
                    'コントロール選択情報をクラス内変数に設定
                    basAdvEditCommon.pobjAdvSelect.pshtSelectLine = shtCntL
                    'マウス座標がコントロール範囲内なら終了
                    pChkContains = True
                    Exit For
                End If
            Next shtCntL
        End If

        If pChkContains = False Then
            'コントロール選択情報をクラス内変数に設定
            basAdvEditCommon.pobjAdvSelect.pshtSelectLine = 0

            '各コントロール範囲を設定
            rect.X = CType(pshtX, Integer)
            rect.Y = CType(pshtY, Integer)
            rect.Width = CType(pshtWidth, Integer)
            rect.Height = CType(pshtHeight, Integer)

            ' This test uses the full pshtWidth and pshtHeight, one pixel larger than the painted
            ' frame.
            pChkContains = rect.Contains(vintX, vintY)
            If pChkContains = True Then
                'マウス座標がコントロール範囲内ならコントロール範囲をクラス内変数に設定して終了
                basAdvEditCommon.pobjAdvSelect.prcSelectRect = rect
            End If
        End If
    End Function

    ''' <summary>
    ''' マウス座標から範囲判定
    ''' </summary>
    Public Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
        ' Returns the first row's nonzero code when the point lies outside the title zone, 2 for
        ' any other point inside the block, and 0 otherwise.
        Dim shtReturn As Short = 0
        Dim shtCntL As Short
        Dim objAdvMultiLineItemCtrl As clsAdvMultiLineItemCtrl
        Dim rect As New Rectangle

        If pshtCtrlCnt > 0 Then
            For shtCntL = 1 To pshtCtrlCnt

                ' The first row that reports a nonzero code stops the search, even when the point
                ' later turns out to be in the title zone.
                shtReturn = pobjCtrl(shtCntL).pChkPoint(vintX, vintY)
                If shtReturn > 0 Then
                    'アイテムタイトル枠のマウス座標かどうかを判定
                    objAdvMultiLineItemCtrl = CType(pobjCtrl(1).pobjCtrl(1), clsAdvMultiLineItemCtrl)
                    ' A hit in the title zone is cleared to 0, so the block-level test below can
                    ' still return 2.
                    If vintX < ((objAdvMultiLineItemCtrl.pshtTitleWidth + 2) / 2) + 5 Then
                        shtReturn = 0
                        Exit For
                    End If
                    Exit For
                End If
            Next shtCntL
        End If

        ' This is reached both when no row matched and when a row match was cleared by the
        ' title-zone check.
        If shtReturn = 0 Then
            '各コントロール範囲を設定
            rect.X = CType(pshtX, Integer)
            rect.Y = CType(pshtY, Integer)
            rect.Width = CType(pshtWidth, Integer)
            rect.Height = CType(pshtHeight, Integer)

            If rect.Contains(vintX, vintY) Then
                shtReturn = 2
            End If
        End If

        pChkPoint = shtReturn
    End Function

#End Region


#Region " ライン追加処理 "

    ''' <summary>
    ''' ダミーラインを追加します。
    ''' </summary>
    Private Sub AddDummyLine()
        ' Guarantees slot 0 exists and is filled, so that pobjCtrl(pshtCtrlCnt - 1) is valid when
        ' the first real row is added.
        If pobjCtrl Is Nothing Then
            ReDim pobjCtrl(0)
            pobjCtrl(0) = New clsAdvMultiLineCtrl
        Else
            If pobjCtrl(0) Is Nothing Then
                pobjCtrl(0) = New clsAdvMultiLineCtrl
            End If
        End If
    End Sub

    ''' <summary>
    ''' ラインを追加します。
    ''' </summary>
    Public Overrides Function AddLine(ByRef shtRise As Short) As Boolean
        ' Returns False and leaves everything unchanged once 100 rows exist. On success it returns
        ' True and sets shtRise to 27 so the caller can shift whatever lies below.
        AddLine = False

        Dim objAdvMultiLineItemCtrl As clsAdvMultiLineItemCtrl

        '追加処理
        '各ブロックにラインを追加

        '最初ラインバー追加する(＆ダミーライン)
        Call AddDummyLine()

        If pshtCtrlCnt < 100 Then

            pshtCtrlCnt = CType(pshtCtrlCnt + 1, Short)
            ReDim Preserve pobjCtrl(pshtCtrlCnt)

            ' The new row keeps the previous row's X and starts 1 pixel below its bottom edge. For
            ' example, previous Y 102 and height 26 give Y 129. Its title width is copied from the
            ' first item of row 1, plus 2.
            pobjCtrl(pshtCtrlCnt) = New clsAdvMultiLineCtrl
            objAdvMultiLineItemCtrl = CType(pobjCtrl(1).pobjCtrl(1), clsAdvMultiLineItemCtrl)
            CType(pobjCtrl(pshtCtrlCnt), clsAdvMultiLineCtrl).mInit(pobjCtrl(pshtCtrlCnt - 1).pshtX, CType(pobjCtrl(pshtCtrlCnt - 1).pshtY + pobjCtrl(pshtCtrlCnt - 1).pshtHeight + 1, Short), CType(pshtWidth - 4, Short), 26, CType(objAdvMultiLineItemCtrl.pshtTitleWidth + 2, Short), 1)
            ' The block grows by a fixed 27 pixels (a 26-pixel row plus a 1-pixel gap), matching
            ' shtRise.
            pshtHeight = CType(pshtHeight + 26 + 1, Short)

            shtRise = 27

            '行タイトル数を設定
            pshtLineTitleNum += 1

            AddLine = True
        End If

    End Function

    ''' <summary>
    ''' インスタンスを指定してラインを追加します。
    ''' </summary>
    Public Overloads Overrides Function AddLineObject(ByRef robjLine As clsAdvMultiLineCtrl, ByRef shtRise As Short) As Boolean
        ' Same cap, growth and shtRise as AddLine, but the row's content comes from robjLine
        ' instead of from mInit.
        AddLineObject = False

        'ライン追加処理
        '各ブロックにラインを追加

        '最初ラインバー追加する(＆ダミーライン)
        AddDummyLine()

        If pshtCtrlCnt < 100 Then

            pshtCtrlCnt = CType(pshtCtrlCnt + 1, Short)
            ReDim Preserve pobjCtrl(pshtCtrlCnt)

            'インスタンス化は常に行う　基の情報破壊の為
            pobjCtrl(pshtCtrlCnt) = New clsAdvMultiLineCtrl
            ' A new instance is always created and filled with pCopy, so the stored row is a
            ' separate object and robjLine itself is not placed into the array.
            pobjCtrl(pshtCtrlCnt).pCopy(robjLine)
            pshtHeight = CType(pshtHeight + 26 + 1, Short)

            shtRise = 27

            '行タイトル数を設定
            pshtLineTitleNum += 1

            AddLineObject = True
        End If

    End Function

#End Region

#Region " ライン削除処理 "

    ''' <summary>
    ''' ラインを削除します。
    ''' </summary>
    ''' <param name="vshtLineCnt">ライン位置</param>
    Public Overrides Function DelLine(ByVal vshtLineCnt As Short, ByRef shtLoss As Short) As Boolean
        ' The last remaining row is never deleted. shtLoss is set only on success and equals the
        ' removed row's height plus its 1-pixel gap.
        DelLine = False

        '削除処理
        '各ブロックのラインを削除
        If pshtCtrlCnt > 1 Then
            '縦幅ライン(最後は残す)
            shtLoss = CType(pobjCtrl(vshtLineCnt).pshtHeight + 1, Short)
            ' Only the block height shrinks here. The Y coordinates of the rows that shift up are
            ' not changed in this method.
            pshtHeight = CType(pshtHeight - shtLoss, Short)

            Dim shtCntL As Short

            ' Each following row is pCopy'd into the slot before it. For example, deleting row 2
            ' of 4 copies 3 into 2 and 4 into 3, then clears slot 4.
            If pshtCtrlCnt > vshtLineCnt Then
                For shtCntL = vshtLineCnt To CType(pshtCtrlCnt - 1, Short)
                    pobjCtrl(shtCntL).pCopy(pobjCtrl(shtCntL + 1))
                Next shtCntL
                pobjCtrl(pshtCtrlCnt) = Nothing
            Else
                pobjCtrl(vshtLineCnt) = Nothing
            End If
            ' The count drops before the ReDim, so the array's upper bound still matches it.
            pshtCtrlCnt = CType(pshtCtrlCnt - 1, Short)

            ReDim Preserve pobjCtrl(pshtCtrlCnt)

            DelLine = True

        End If

    End Function

#End Region

#Region " 移動処理 "

    ''' <summary>
    ''' ラインを移動します。
    ''' </summary>
    ''' <param name="vshtFromLineCnt">ライン位置</param>
    ''' <param name="vshtToLineCnt">ライン位置</param>
    Public Function MoveLine(ByVal vshtFromLineCnt As Short, ByVal vshtToLineCnt As Short) As Boolean
        ' Returns False when the two positions are equal or either one is not positive. The upper
        ' bound is not checked.
        MoveLine = False

        '処理
        '各ブロックのラインを移動
        If vshtFromLineCnt <> vshtToLineCnt And 0 < vshtToLineCnt And 0 < vshtFromLineCnt Then
            ' The moving row is saved into a separate instance before the shifting loops overwrite
            ' its slot.
            Dim objAdvMultiLineCtrl As New clsAdvMultiLineCtrl

            objAdvMultiLineCtrl.pCopy(pobjCtrl(vshtFromLineCnt))

            Dim shtCntL As Short
            Dim shtFrom As Short
            Dim shtMoveX As Short
            Dim shtFromCnt As Integer

            ' Moving up shifts the rows between the two positions down one slot. For example,
            ' moving 4 to 2 copies 3 into 4, then 2 into 3, and finally puts the saved row into 2.
            If vshtFromLineCnt > vshtToLineCnt Then
                'UP
                'Y座標移動量を計算
                shtMoveX = CType(pobjCtrl(vshtToLineCnt).pshtY - pobjCtrl(vshtFromLineCnt).pshtY, Short)

                shtFrom = CType(pobjCtrl(vshtFromLineCnt).pshtHeight + 1, Short)
                For shtCntL = CType(vshtFromLineCnt - 1, Short) To vshtToLineCnt Step -1
                    pobjCtrl(shtCntL + 1).pCopy(pobjCtrl(shtCntL))
                Next shtCntL

            ElseIf vshtFromLineCnt < vshtToLineCnt Then
                'Down
                'Y座標移動量を計算
                shtMoveX = CType(pobjCtrl(vshtToLineCnt).pshtY - pobjCtrl(vshtFromLineCnt).pshtY - (pobjCtrl(vshtFromLineCnt).pshtHeight - pobjCtrl(vshtToLineCnt).pshtHeight), Short)

                shtFromCnt = -1 * pobjCtrl(vshtFromLineCnt).pshtHeight - 1
                ' Moving down shifts the in-between rows up one slot. For example, moving 2 to 4
                ' copies 3 into 2 and 4 into 3 before the saved row goes into 4.
                For shtCntL = CType(vshtFromLineCnt + 1, Short) To vshtToLineCnt
                    pobjCtrl(shtCntL - 1).pCopy(pobjCtrl(shtCntL))
                Next shtCntL
            End If

            '空いた場所に格納
            pobjCtrl(vshtToLineCnt).pCopy(objAdvMultiLineCtrl)
            ' Positions stay as pCopy leaves them, and the block height is unchanged, because the
            ' row count is the same.
            objAdvMultiLineCtrl = Nothing

            MoveLine = True
        End If
    End Function

#End Region

#Region " レイアウト処理 "

    ''' <summary>
    ''' ブロックサイズを再設定する(大きさのみ)
    ''' </summary>
    Public Overrides Function pLayout(ByRef formGraphics As System.Drawing.Graphics, ByVal vshtTitle() As Short, ByVal vshtInput() As Short, ByVal vshtSize As Short, ByRef rshtWidth As Short, ByRef rshtHeight As Short) As Boolean
        pLayout = False

        Dim shtCntL As Short
        Dim shtHeight As Short
        Dim shtWidth As Short
        Dim shtItemA() As Short
        Dim shtItemB() As Short
        Dim shtItemC() As Short
        Dim shtItemD(,) As Short
        Dim shtMultiLineNum As Short = 0
        Dim shtItemWidth As Short
        Dim shtLineWidth As Short = 0
        Dim shtMultiLineWidth As Short = 0
        Dim shtCntI As Short
        Dim shtMultiLineQNum As Short

        shtMultiLineWidth = 0

        ' shtItemC holds the widest title per item column and is seeded from vshtTitle.
        ' shtItemD(n, i) holds the widest control width for item i among rows that have n items.
        ' shtItemA and shtItemB are scratch arrays for one row.
        ReDim shtItemA(clsDefinition.ADVMULTILINEITEMMAX)
        ReDim shtItemB(clsDefinition.ADVMULTILINEITEMMAX)
        ReDim shtItemC(clsDefinition.ADVMULTILINEITEMMAX)
        ReDim shtItemD(clsDefinition.ADVMULTILINEITEMMAX, clsDefinition.ADVMULTILINEITEMMAX)

        For shtCntI = 1 To CType(clsDefinition.ADVMULTILINEITEMMAX, Short)
            shtItemA(shtCntI) = 0
            shtItemB(shtCntI) = 0
            shtItemC(shtCntI) = vshtTitle(shtCntI)
            For shtCntL = 1 To CType(clsDefinition.ADVMULTILINEITEMMAX, Short)
                shtItemD(shtCntI, shtCntL) = 0
            Next shtCntL
        Next shtCntI

        'タイトル幅・各コントロールの幅の最大値を設定
        For shtCntL = 1 To _pshtCtrlCnt
            With CType(pobjCtrl(shtCntL), clsAdvMultiLineCtrl)
                ' pGetLayout fills the scratch arrays for this row, and they are zeroed again
                ' after each column so the next row starts clean.
                .pGetLayout(formGraphics, shtItemA, shtItemB)
                For shtCntI = 1 To .pshtCtrlCnt
                    If shtItemA(shtCntI) > shtItemC(shtCntI) Then
                        shtItemC(shtCntI) = shtItemA(shtCntI)
                    End If
                    ' Control widths are grouped by the row's item count, so two-item rows and
                    ' three-item rows keep separate maxima per column.
                    If shtItemB(shtCntI) > shtItemD(.pshtCtrlCnt, shtCntI) Then
                        shtItemD(.pshtCtrlCnt, shtCntI) = shtItemB(shtCntI)
                    End If
                    shtItemA(shtCntI) = 0
                    shtItemB(shtCntI) = 0
                Next shtCntI

                ' shtMultiLineNum ends as the largest item count found in any row.
                If shtMultiLineNum < .pshtCtrlCnt Then
                    shtMultiLineNum = .pshtCtrlCnt
                End If
            End With
        Next shtCntL

        'チェックサムバリデーションチェック　長さを合わせる
        If shtMultiLineNum = 3 Then
            ' When the widest row has three items, the first control width of two-item rows and
            ' three-item rows is set to the larger of the two. This happens only if the two-item
            ' value is nonzero.
            If shtItemD(2, 1) <> 0 Then
                If shtItemD(2, 1) > shtItemD(3, 1) Then
                    shtItemD(3, 1) = shtItemD(2, 1)
                Else
                    shtItemD(2, 1) = shtItemD(3, 1)
                End If
            End If
        End If

        '各ブロックの幅算出
        For shtCntL = 1 To _pshtCtrlCnt
            ' The line width is the widest row's sum of title and control widths, with vshtSize as
            ' the minimum.
            shtMultiLineWidth = 0
            With CType(pobjCtrl(shtCntL), clsAdvMultiLineCtrl)
                For shtCntI = 1 To .pshtCtrlCnt
                    shtMultiLineWidth += shtItemC(shtCntI) + shtItemD(.pshtCtrlCnt, shtCntI)
                Next shtCntI
                If shtLineWidth < shtMultiLineWidth Then
                    shtLineWidth = shtMultiLineWidth
                End If
            End With
        Next shtCntL
        '最小値を設定
        If shtLineWidth < vshtSize Then
            shtLineWidth = vshtSize
        End If

        'チェックボックス・ラジオボタンは最大幅にしない
        If (shtMultiLineNum = 2) And (shtItemD(2, 1) = 1) Then
            ' When two-item rows have width 1 in both columns, the remaining space is split. For
            ' example, with line width 400 and titles 80 and 80, column 1 gets (400 - 160) / 2 =
            ' 120 and column 2 gets 400 - 280 = 120. Otherwise column 1 is fixed at 110.
            If (shtItemD(2, 2) = 1) Then
                '両方が固定幅なら
                shtItemD(2, 1) = CType((shtLineWidth - (shtItemC(1) + shtItemC(2))) / 2, Short)
                shtItemD(2, 2) = CType((shtLineWidth - (shtItemC(1) + shtItemC(2) + shtItemD(2, 1))), Short)
            Else
                shtItemD(2, 1) = 110
            End If
        ElseIf shtMultiLineNum > 2 Then
            ' With more than two items, each column's widths of 0 or 1 in groups 2 and above
            ' become 110. Every group, group 1 included, then takes that column's maximum, so all
            ' columns line up vertically.
            For shtCntL = 1 To shtMultiLineNum
                shtMultiLineWidth = 0
                For shtCntI = 2 To shtMultiLineNum
                    If (shtItemD(shtCntI, shtCntL) = 1) Or (shtItemD(shtCntI, shtCntL) = 0) Then
                        shtItemD(shtCntI, shtCntL) = 110
                    End If
                    If shtMultiLineWidth < shtItemD(shtCntI, shtCntL) Then
                        shtMultiLineWidth = shtItemD(shtCntI, shtCntL)
                    End If
                Next shtCntI
                For shtCntI = 1 To shtMultiLineNum
                    shtItemD(shtCntI, shtCntL) = CType(shtMultiLineWidth, Short)
                Next shtCntI
            Next shtCntL
        End If

        '各ブロックの幅算出
        For shtCntL = 1 To _pshtCtrlCnt
            ' The line width is recomputed, because the adjustments above may have widened some
            ' groups.
            shtMultiLineWidth = 0
            With CType(pobjCtrl(shtCntL), clsAdvMultiLineCtrl)
                For shtCntI = 1 To .pshtCtrlCnt
                    shtMultiLineWidth += shtItemC(shtCntI) + shtItemD(.pshtCtrlCnt, shtCntI)
                Next shtCntI
                If shtLineWidth < shtMultiLineWidth Then
                    shtLineWidth = shtMultiLineWidth
                End If
            End With
        Next shtCntL
        '最小値を設定
        If shtLineWidth < vshtSize Then
            shtLineWidth = vshtSize
        End If

        '1行目の幅調整
        shtItemWidth = CType(shtItemC(1) + shtItemD(1, 1), Short)
        If shtItemWidth < shtLineWidth Then
            shtItemD(1, 1) = CType(shtLineWidth - shtItemC(1), Short)
        End If

        '2行目以降の行の幅の調整
        For shtCntL = 2 To CType(clsDefinition.ADVMULTILINEITEMMAX, Short)
            ' For each group of L items, a row narrower than the line has its last control
            ' widened. For example, with line width 500 and titles 80, 80 and control 110, the
            ' last control becomes 500 - 270 = 230.
            shtItemWidth = 0
            For shtCntI = 1 To shtCntL
                shtItemWidth += CType(shtItemC(shtCntI) + shtItemD(shtCntL, shtCntI), Short)
            Next shtCntI
            '幅が足りない際は調整
            If shtItemWidth < shtLineWidth Then
                '最終項目の幅を調整
                shtMultiLineQNum = 0
                shtItemD(shtCntL, shtCntL) = 0
                For shtCntI = 1 To shtCntL
                    shtMultiLineQNum = CType(shtMultiLineQNum + shtItemC(shtCntI) + shtItemD(shtCntL, shtCntI), Short)
                Next shtCntI
                shtItemD(shtCntL, shtCntL) = CType(shtLineWidth - shtMultiLineQNum, Short)
            End If
        Next shtCntL

        'rshtWidthの返却処理
        pLayout = True
        ' rshtWidth returns the change in width, so the caller can move neighbouring blocks. The
        ' block width then takes the new line width.
        rshtWidth = CType(shtLineWidth - Me.pshtWidth, Short)
        Me.pshtWidth = shtLineWidth

        Dim objAdvMultiLineCtrl As clsAdvMultiLineCtrl
        Dim shtX As Short
        Dim shtY As Short

        'パラメータ移動量をもとに移動座標値を得る
        shtX = CType(Me.pshtX + 2, Short)
        shtY = CType(Me.pshtY + 2, Short)

        '位置移動(y)を行う
        For shtCntL = 1 To _pshtCtrlCnt
            ' Each row receives the shared column tables and then applies them to its own items. A
            ' 1-pixel gap is added after each row.
            objAdvMultiLineCtrl = CType(pobjCtrl(shtCntL), clsAdvMultiLineCtrl)
            '枠座標とラインタイトル幅を行う
            objAdvMultiLineCtrl.pSetLayout(formGraphics, shtX, shtY, shtItemC, shtItemD, shtMultiLineNum, shtLineWidth)
            shtY = CType(shtY + 1, Short)
        Next shtCntL

        'pLayoutの移動量計算しrshtHeightに返却する

        shtHeight = CType(shtY + 1 - Me.pshtY, Short)
        If shtHeight <> Me.pshtHeight Then
            pLayout = True
            rshtHeight = CType(shtHeight - Me.pshtHeight, Short)
        End If
    End Function

#End Region

#Region " マルチラインを戻す "

    ''' <summary>
    ''' マルチラインを戻す
    ''' </summary>
    Public Sub mReset(ByVal vshtLine As Short)
        Dim shtCntC As Short

        ' Rebuilds the rows from the entity data in pobjEntLine. Each row's item count is taken
        ' from the matching entity line, and every entity control is then re-added to the
        ' corresponding view item.
        Dim objMultiLine As Entity.Line.clsMultiLineCtrl
        Dim objItem As Entity.Item.clsMultiLine

        '親要素を無効
        mResetParentEntBlock()

        ' The entity parent link is reset first. The array is then resized and slot 0 is filled,
        ' in the same order as mInit.
        pshtCtrlCnt = vshtLine

        ReDim Preserve pobjCtrl(_pshtCtrlCnt)

        'ダミー追加
        AddDummyLine()

        For shtCntC = 1 To pshtCtrlCnt
            pobjCtrl(shtCntC) = New clsAdvMultiLineCtrl
            ' Entity item collections have a placeholder at index 0, so Count - 1 is the number of
            ' real items.
            CType(pobjCtrl(shtCntC), clsAdvMultiLineCtrl).mInit(CType(pshtX + 2, Short), CType(pshtY + 2 + 27 * (shtCntC - 1), Short), CType(pshtWidth - 4, Short), 26, 150, CType(pobjEntLine.pobjLine(shtCntC).pobjItem.Count - 1, Short))
            '行タイトル数を設定
            pshtLineTitleNum += 1
        Next shtCntC

        '種別　ステータス
        pshtType = 4
        pshtKind = 1

        Dim shtCntL As Integer
        Dim shtCntI As Integer
        Dim shtCntCT As Integer
        Dim objCtrlEnt As Entity.Control.clsControl
        Dim objAdvMultiLineItemCtrl As clsAdvMultiLineItemCtrl

        ' Entity lines, items and controls are all walked from index 1. This mirrors the dummy
        ' slot 0 on the view side, so entity indices map one-to-one onto pobjCtrl and its items.
        For shtCntL = 1 To pobjEntLine.pobjLine.Count - 1

            objMultiLine = CType(pobjEntLine.pobjLine(shtCntL), Entity.Line.clsMultiLineCtrl)

            If objMultiLine IsNot Nothing Then
                For shtCntI = 1 To objMultiLine.pobjItem.Count - 1
                    objItem = CType(objMultiLine.pobjItem(shtCntI), Entity.Item.clsMultiLine)

                    If objItem IsNot Nothing Then

                        For shtCntCT = 1 To objItem.pobjControl.Count - 1

                            objCtrlEnt = objItem.pobjControl(shtCntCT)
                            objAdvMultiLineItemCtrl = CType(pobjCtrl(shtCntL).pobjCtrl(shtCntI), clsAdvMultiLineItemCtrl)
                            ' Only the control's type is passed on, always with a second argument
                            ' of 0, so no other entity control data reaches the view here.
                            objAdvMultiLineItemCtrl.AddCtrl(CShort(objCtrlEnt.pshtType), 0)

                        Next shtCntCT

                    End If

                Next shtCntI

            End If

        Next shtCntL

    End Sub

#End Region

End Class
End Namespace
