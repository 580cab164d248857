' Models one line of an advanced form layout on the view side, plus the multi-line variant that
' holds a row of item controls. Items live in pobjCtrl, where slot 0 is a placeholder and the real
' items sit at indices 1 through pshtCtrlCnt. A line finds its parent block, its index in that
' block and its matching entity line by scanning the shared pobjAdvBlockLayout and pobjAdvForm
' arrays for itself by reference, and caches each result until mResetMemory clears it. Hit testing
' through pChkContains stores the hit item in the shared pobjAdvSelect, and AddCtrl later reads
' that value to choose the item that receives a new control.
Imports System.Drawing
Imports System.Windows.Forms
Imports AdvFormEditor.View.Item
Imports System.Xml.Serialization
Imports AdvFormEditor.View.Block
Imports AdvFormEditor.Logic.FormCommon

Namespace View.Line
    ''' <summary>明細行基本クラス</summary>
    <Serializable(), _
        XmlInclude(GetType(clsAdvDetailBlockLine)), _
        XmlInclude(GetType(clsAdvBlockDummy)), _
        XmlInclude(GetType(clsAdvBlockMultiLine)), _
        XmlInclude(GetType(clsAdvBlockLabel)) _
    > _
    Public MustInherit Class clsAdvLineCtrlBase

#Region " 変数定義 "

        Public Property pstrName As String           '行名称
        Public Property pshtType As Short            '行スタイル(１：MultiLine、２：詳細)
        Public Property pshtKind As Short            '行種類(１：タイトル行、２：通常行)
        Private _pshtX As Short                      'ｘ座標(左上起点)
        Private _pshtY As Short                      'ｙ座標(左上起点)
        Public Property pshtWidth As Short           '幅
        Public Property pshtHeight As Short          '高さ
        Private _pshtCtrlCnt As Short                'コントロール数
        ''' <summary>
        ''' Listing each concrete item type lets XmlSerializer write and read every array element
        ''' under its own runtime type instead of only the base type.
        ''' </summary>
        <XmlArrayItem(GetType(clsAdvMultiLineItemCtrl)), _
            XmlArrayItem(GetType(clsAdvItemCtrlBase)), _
            XmlArrayItem(GetType(clsAdvItemCtrlDummy)), _
            XmlArrayItem(GetType(clsAdvDetailLineItemCtrl))> _
        Public Property pobjCtrl As clsAdvItemCtrlBase()  'コントロール
        ''' <summary>
        ''' Caches that are filled on first use by the properties below and emptied by mResetMemory.
        ''' A cached value is not refreshed on its own when the line moves to another block or
        ''' index.
        ''' </summary>
        Private _pobjEntLine As Entity.Line.clsLineCtrlBase '対応する行クラス
        Private _pobjParentBlock As clsAdvBlockCtrl
        Private _pintLineNumber As Integer?
#End Region

#Region " プロパティ定義 "
        ''' <summary>コントロール数</summary>
        Public ReadOnly Property pshtCtrlCnt() As Short
            Get
                ' With no item array the count is 0, so every loop of the form 1 To pshtCtrlCnt is
                ' skipped.
                If pobjCtrl Is Nothing Then
                    Return 0
                End If
                ' Slot 0 is not counted. An array ReDim'd to upper bound 3 has 4 slots and reports
                ' 3 items.
                Return CShort(pobjCtrl.Count - 1)
            End Get
        End Property
        ''' <summary>自身を含むBlockコントロールクラス</summary>
        Public ReadOnly Property pobjParentBlock() As clsAdvBlockCtrl
            Get
                ' The parent is looked up only on the first read and reused afterwards, so a line
                ' that was moved needs mResetMemory before this value is current again.
                If _pobjParentBlock Is Nothing Then
                    _pobjParentBlock = GetParentBlock()
                End If
                Return _pobjParentBlock
            End Get
        End Property
        ''' <summary>自身の行番号</summary>
        Public ReadOnly Property pintLineNumber() As Integer
            Get
                ' An empty nullable means the index has not been looked up yet. The value cached
                ' here is the position found by GetParentLineNumber.
                If _pintLineNumber Is Nothing Then
                    _pintLineNumber = GetParentLineNumber()
                End If
                Return CInt(_pintLineNumber)
            End Get
        End Property
        ''' <summary>対応する行クラス</summary>
        Public ReadOnly Property pobjEntLine() As Entity.Line.clsLineCtrlBase
            Get
                ' The entity line is found through the same block scan and is then cached. If no
                ' block contains this line, the lookup returns Nothing, which is not cached, so
                ' the next read scans again.
                If _pobjEntLine Is Nothing Then
                    _pobjEntLine = GetEntityLine()
                End If
                Return _pobjEntLine
            End Get
        End Property
#End Region

#Region " 抽象プロパティ "
        Public MustOverride Property pshtX() As Short
        Public MustOverride ReadOnly Property pshtY() As Short
        Public MustOverride Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        Public MustOverride Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
        Public MustOverride Sub pPaint(ByVal vArgs As PaintEventArgs)
        Public MustOverride Sub pCopy(ByRef objFrom As clsAdvLineCtrlBase)
        Public MustOverride Function AddCtrl(ByVal vshtCtrlType As Short, ByRef rshtSize As Short) As Boolean
#End Region

#Region " 公開メソッド "
        ''' <summary>メモリ上の行データを初期化します。</summary>
        Public Sub mResetMemory()
            ' Clearing all three caches forces parent block, line number and entity line to be
            ' looked up again on their next read. Lines that were copied or moved between blocks
            ' need this reset.
            _pobjEntLine = Nothing
            _pobjParentBlock = Nothing
            _pintLineNumber = Nothing
            If pobjCtrl IsNot Nothing Then
                ' The reset also reaches each item, so item-level caches are rebuilt together with
                ' the line's caches.
                For Each objCtrl As clsAdvItemCtrlBase In pobjCtrl
                    If objCtrl IsNot Nothing Then
                        objCtrl.mResetMemory()
                    End If
                Next
            End If
        End Sub
#End Region

#Region " 共通メソッド "
        Public Sub mAddDummyItem()
            If _pobjCtrl Is Nothing Then
                _pobjCtrl(0) = Nothing
            Else
                If _pobjCtrl(0) Is Nothing Then
                    _pobjCtrl(0) = Nothing
                End If
            End If
        End Sub

#End Region

#Region " プライベートメソッド "
        ''' <summary>親のブロック番号を取得します。</summary>
        Public Function GetParentBlockNumber() As Integer?
            ' The scan starts at block index 1, so slot 0 of the layout's block array is never
            ' checked. The line is matched by reference with Is, not by equal contents.
            For intNum As Integer = 1 To pobjAdvBlockLayout.pobjBlock.Length - 1
                If pobjAdvBlockLayout.pobjBlock(intNum) IsNot Nothing Then
                    If pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock IsNot Nothing Then
                        If pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock.pobjCtrl IsNot Nothing Then
                            If (From objLine As clsAdvLineCtrlBase In pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock.pobjCtrl Where objLine Is Me).Any Then
                                Return intNum
                            End If
                        End If
                    End If
                End If
            Next
            ' Returns an empty nullable when no block holds this line, and GetParentBlock then
            ' yields Nothing.
            Return Nothing
        End Function
        ''' <summary>親の行コントロールのコレクション番号を取得します。</summary>
        Public Function GetParentLineNumber() As Integer?
            ' Unlike the other two lookups, For Each also visits slot 0 of the block array.
            For Each objBlock As clsAdvBlockCtrl In basAdvEditCommon.pobjAdvBlockLayout.pobjBlock
                If objBlock IsNot Nothing AndAlso objBlock.pobjBlock.pobjCtrl IsNot Nothing Then
                    If (From objLine As clsAdvLineCtrlBase In objBlock.pobjBlock.pobjCtrl Where objLine Is Me).Any Then
                        ' The result is the raw array index in the block's line array. Because
                        ' slot 0 is a placeholder there too, the first real line gets index 1,
                        ' which pshtY treats as the top line.
                        Return Array.IndexOf(objBlock.pobjBlock.pobjCtrl, Me)
                    End If
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>自行に対応するエンティティ行コントロールクラスを取得します。</summary>
        Public Function GetEntityLine() As Entity.Line.clsLineCtrlBase
            For intNum As Integer = 1 To pobjAdvBlockLayout.pobjBlock.Length - 1
                If pobjAdvBlockLayout.pobjBlock(intNum) IsNot Nothing Then
                    If pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock.pobjCtrl IsNot Nothing Then
                        If (From objLine As clsAdvLineCtrlBase In pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock.pobjCtrl Where objLine Is Me).Any Then
                            ' The entity form's block array and each block's pobjLine array are
                            ' read with the same indices as the view layout, so both structures
                            ' must stay index-aligned.
                            Return pobjAdvForm.pobjBlock(intNum).pobjBlock.pobjLine(Array.IndexOf(pobjAdvBlockLayout.pobjBlock(intNum).pobjBlock.pobjCtrl, Me))
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>自行を含むBlockコントロールクラスを取得します。</summary>
        Public Function GetParentBlock() As clsAdvBlockCtrl
            Dim num As Integer? = GetParentBlockNumber()
            If num IsNot Nothing Then
                ' Converts the found block number back into the block object from the same layout
                ' array that was scanned.
                Return pobjAdvBlockLayout.pobjBlock(CInt(num))
            End If
            Return Nothing
        End Function
#End Region

    End Class

    ''' <summary>
    ''' A multi-line line splits its width across up to ADVMULTILINEITEMMAX items placed side by
    ''' side. Its position is not stored but computed from its parent block and from the line above
    ''' it, and its height comes from its tallest item.
    ''' </summary>
    <Serializable(),
    XmlRoot("clsAdvMultiLineCtrl")> _
    Public Class clsAdvMultiLineCtrl
        Inherits clsAdvLineCtrlBase

#Region " プロパティ "
        Public Overrides Property pshtX() As Short
            Get
                ' X is always 2 to the right of the parent block's X. Any attempt to set it
                ' throws.
                Return CShort(pobjParentBlock.pobjBlock.pshtX + 2)
            End Get
            Set(ByVal Value As Short)
                Throw New Exception("描画エラー")
            End Set
        End Property
        Public Overrides ReadOnly Property pshtY() As Short
            Get
                If pintLineNumber = 1 Then
                    Return CShort(pobjParentBlock.pobjBlock.pshtY + 2)
                Else
                    Dim objLine As clsAdvMultiLineCtrl = DirectCast(pobjParentBlock.pobjBlock.pobjCtrl(pintLineNumber - 1), clsAdvMultiLineCtrl)
                    Return CShort(objLine.pshtY + DirectCast(pobjParentBlock.pobjBlock.pobjCtrl(pintLineNumber - 1), clsAdvMultiLineCtrl).pintLineMaxHeight + 1)
                End If
            End Get
        End Property
        ''' <summary>行内アイテムの最大高さ</summary>
        Public ReadOnly Property pintLineMaxHeight() As Integer
            Get
                ' Nothing entries, such as an empty slot 0, are filtered out before the heights
                ' are compared. Max then needs at least one remaining item, because Max over an
                ' empty sequence throws.
                Dim objItems = From objItem As clsAdvMultiLineItemCtrl In pobjCtrl Where objItem IsNot Nothing
                Return objItems.ToArray.Max(Function(order) order.pshtHeight)
            End Get
        End Property
#End Region

#Region " 抽象関数 "
        Public Overrides Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean

            Dim blnFind As Boolean = False

            ' The shared selection is cleared before testing, so a miss leaves no item selected,
            ' and AddCtrl then does nothing.
            pobjAdvSelect.pshtSelectLineItem = 0

            If Me.pshtCtrlCnt > 0 Then
                For i As Integer = 1 To Me.pshtCtrlCnt
                    Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl)
                    With objItem
                        ' The first item that contains the point wins, and its index is stored for
                        ' later use by AddCtrl.
                        If .pChkContains(vintX, vintY) = True Then
                            pobjAdvSelect.pshtSelectLineItem = CShort(i)
                            blnFind = True
                            Exit For
                        End If
                    End With
                Next
            End If

            Return blnFind

        End Function

        Public Overrides Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short

            Dim intItemCnt As Short = 0

            If Me.pshtCtrlCnt > 0 Then
                For i As Integer = 1 To Me.pshtCtrlCnt
                    Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl)
                    With objItem
                        ' Each item reports a Short code, where 0 means no hit. The loop stops at
                        ' the first item with a non-zero code and returns that code.
                        intItemCnt = .pChkPoint(vintX, vintY)
                        If intItemCnt <> 0 Then
                            Exit For
                        End If
                    End With
                Next
            End If

            Return intItemCnt

        End Function

        Public Overrides Sub pPaint(ByVal vArgs As PaintEventArgs)

            ' Items are painted in index order from 1, so where items overlap, later items draw
            ' over earlier ones.
            For i As Integer = 1 To pshtCtrlCnt
                With DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl)
                    .pPaint(vArgs)
                End With
            Next

        End Sub

        Public Overrides Sub pCopy(ByRef objFrom As clsAdvLineCtrlBase)

            ' Only name, style, kind and size are copied. X and Y are not copied because this
            ' class derives them from its own block and line index.
            With objFrom
                Me.pstrName = .pstrName
                Me.pshtType = .pshtType
                Me.pshtKind = .pshtKind
                Me.pshtWidth = .pshtWidth
                Me.pshtHeight = .pshtHeight
                ' The item array is taken through clsSerializer.CopyObject and is not shared by
                ' reference.
                Me.pobjCtrl = clsSerializer.CopyObject(objFrom.pobjCtrl)
                For i As Integer = 0 To UBound(Me.pobjCtrl)
                    If Me.pobjCtrl(i) IsNot Nothing Then
                        ' The copied items may carry cached lookups from the source line, so each
                        ' one is reset and recomputes them for its new position.
                        Me.pobjCtrl(i).mResetMemory()
                    End If
                Next
            End With

        End Sub

#End Region

#Region " 初期化/アイテム追加／削除／移動 "

        ''' <summary>
        ''' Sets up a fresh row of vshtItemCnt equal-width items starting at (vshtX, vshtY).
        ''' </summary>
        Public Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short, ByVal vshtTitleSize As Short, ByVal vshtItemCnt As Short)

            '初期設定
            Dim shtItemWidth As Short = vshtWidth
            Dim shtX As Short = vshtX
            Me.pshtWidth = vshtWidth
            Me.pshtHeight = vshtHeight

            ' Upper bound vshtItemCnt gives vshtItemCnt + 1 slots, so pshtCtrlCnt equals
            ' vshtItemCnt and slot 0 stays the placeholder.
            ReDim Preserve pobjCtrl(vshtItemCnt)
            mAddDummyItem()

            'アイテムの幅
            If vshtItemCnt > 1 Then
                ' The width is split evenly, and the Double result is rounded back to Short. For
                ' example, 300 across 3 items gives 100 each, while 301 across 2 gives 150.5,
                ' which rounds to 150.
                shtItemWidth = CType(vshtWidth / vshtItemCnt, Short)
            End If

            'アイテムの設定
            For i As Short = 1 To pshtCtrlCnt
                Dim objItem As New clsAdvMultiLineItemCtrl
                objItem.mInit(shtX, vshtY, shtItemWidth, vshtHeight, vshtTitleSize)
                Me.pobjCtrl(i) = objItem
                ' Each item starts where the previous one ended, so with a width of 300, 3 items
                ' and vshtX 10, the items start at X 10, 110 and 210.
                shtX += shtItemWidth
            Next

            pshtType = 1 'MultiLine
            pshtKind = 2 '通常行

        End Sub

        '--------------------------------------------------------------
        'アイテム追加
        '--------------------------------------------------------------
        Public Function AddItem() As Boolean

            Dim blnRtn As Boolean = False
            Dim shtOldWidth As Short  '幅の余り
            Dim shtItemWidth2 As Short   '調整後の幅
            Dim shtItemX2 As Short  'X座標の補正

            ' Adds nothing and returns False once the line already holds the maximum number of
            ' items.
            If pshtCtrlCnt < clsDefinition.ADVMULTILINEITEMMAX Then

                'アイテム用領域の拡張
                ReDim Preserve pobjCtrl(pshtCtrlCnt + 1)

                'アイテムの幅設定
                If pshtCtrlCnt > 1 Then

                    ' pshtCtrlCnt already includes the new slot at this point. For example,
                    ' growing from 2 to 3 items with a line width of 300 gives a width of 100.
                    shtItemWidth2 = CType(pshtWidth / pshtCtrlCnt, Short)
                    Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(Me.pobjCtrl(1), clsAdvMultiLineItemCtrl)
                    ' The new item goes right of where count − 1 items of the new width would end,
                    ' starting from item 1's X. With item 1 at 10, that is 10 + 100 × 2 = 210.
                    shtItemX2 = CType(objItem.pshtX + shtItemWidth2 * (pshtCtrlCnt - 1), Short)
                    shtOldWidth = CType((objItem.pshtWidth - shtItemWidth2) * -1, Short)

                End If

                'アイテム追加
                Dim objNewItem As New clsAdvMultiLineItemCtrl
                ' When the line had no items before, width and X stay 0. The new item always gets
                ' height 26 and title size 150 and fills the last slot.
                objNewItem.mInit(shtItemX2, pshtY, shtItemWidth2, 26, 150)
                Me.pobjCtrl(pshtCtrlCnt) = objNewItem

                blnRtn = True

            End If

            Return blnRtn

        End Function

        '--------------------------------------------------------------
        'アイテム削除
        '--------------------------------------------------------------
        Public Function DelItem(ByVal vshtItemCnt As Short) As Boolean

            Dim blnRtn As Boolean = False

            ' A line always keeps at least one item, so deleting the only item returns False.
            If pshtCtrlCnt > 1 Then 'アイテムは複数

                If pshtCtrlCnt > vshtItemCnt Then '削除アイテムは配列の途中にある

                    'アイテムデータ移動
                    For i As Integer = vshtItemCnt To pshtCtrlCnt - 1
                        ' Each later item's contents are copied down one slot with pCopy, so the
                        ' item objects stay in their slots and only their data moves. Deleting
                        ' item 2 of 4 copies 3 into 2 and 4 into 3.
                        Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(Me.pobjCtrl(i), clsAdvMultiLineItemCtrl)
                        With objItem
                            .pCopy(pobjCtrl(i + 1))
                        End With
                    Next
                    ' The last slot now holds a duplicate of its neighbour and is cleared before
                    ' the array is shrunk.
                    pobjCtrl(pshtCtrlCnt) = Nothing

                Else '削除アイテムは配列の末尾にある

                    pobjCtrl(vshtItemCnt) = Nothing

                End If

                ' Shrinking by one slot drops the last entry, so pshtCtrlCnt falls by one.
                ReDim Preserve pobjCtrl(pshtCtrlCnt - 1)
                blnRtn = True

            End If

            Return blnRtn

        End Function

#End Region

#Region " 描画 "
        '--------------------------------------------------------------
        '座標のアイテムを移動する
        '--------------------------------------------------------------
        Public Function MoveItem(ByVal vshtFromItemCnt As Short, _
                                 ByVal vshtToItemCnt As Short) As Boolean

            Dim blnRtn As Boolean = False

            ' Indices must differ and both be 1 or greater. Slot 0 can never take part in a move.
            If vshtFromItemCnt <> vshtToItemCnt And _
                    0 < vshtToItemCnt And 0 < vshtFromItemCnt Then


                Dim objTempItem As New clsAdvMultiLineItemCtrl
                ' The moving item's data is saved first, because the shifting loop overwrites its
                ' slot.
                objTempItem.pCopy(pobjCtrl(vshtFromItemCnt))

                Dim objFromItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(vshtFromItemCnt), clsAdvMultiLineItemCtrl)
                Dim objToItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(vshtToItemCnt), clsAdvMultiLineItemCtrl)

                If vshtFromItemCnt > vshtToItemCnt Then
                    Dim shtToFromDiff As Short = CType(objToItem.pshtX - objFromItem.pshtX, Short)
                    Dim shtItemWidth2 As Short = CType(objFromItem.pshtWidth + 1, Short)
                    Dim objTmpItem2 As clsAdvMultiLineItemCtrl
                    ' Moving from 4 to 2 copies 3 into 4 and then 2 into 3, working backwards so
                    ' no data is overwritten before it is copied.
                    For i As Short = vshtFromItemCnt - 1 To vshtToItemCnt Step -1
                        objTmpItem2 = DirectCast(pobjCtrl(i + 1), clsAdvMultiLineItemCtrl) '上をひとつずらす
                        objTmpItem2.pCopy(pobjCtrl(i))
                    Next
                ElseIf vshtFromItemCnt < vshtToItemCnt Then
                    Dim shtToFromDiff As Short = CType(DirectCast(pobjCtrl(vshtToItemCnt), clsAdvMultiLineItemCtrl).pshtX _
                                - DirectCast(pobjCtrl(vshtFromItemCnt), clsAdvMultiLineItemCtrl).pshtX _
                                - (DirectCast(pobjCtrl(vshtFromItemCnt), clsAdvMultiLineItemCtrl).pshtWidth _
                                        - DirectCast(pobjCtrl(vshtToItemCnt), clsAdvMultiLineItemCtrl).pshtWidth), Short)
                    Dim shtItemWidth2 As Integer = objFromItem.pshtWidth * -1 - 1
                    Dim objTmpItem2 As clsAdvMultiLineItemCtrl
                    ' Moving from 2 to 4 copies 3 into 2 and then 4 into 3, working forwards for
                    ' the same reason.
                    For i As Short = vshtFromItemCnt + 1 To vshtToItemCnt
                        objTmpItem2 = DirectCast(pobjCtrl(i - 1), clsAdvMultiLineItemCtrl) '下をひとつずらす
                        objTmpItem2.pCopy(pobjCtrl(i))
                    Next
                End If

                Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(Me.pobjCtrl(vshtToItemCnt), clsAdvMultiLineItemCtrl)
                ' The saved data lands in the target slot, which completes the rotation of the
                ' range.
                objItem.pCopy(objTempItem)
                objTempItem = Nothing

                blnRtn = True

            End If

            Return blnRtn

        End Function

        Public Sub pGetLayout(ByRef formGraphics As Graphics, ByRef rshtTitle() As Short, ByRef rshtInput() As Short)

            For i As Integer = 1 To pshtCtrlCnt
                ' Each item fills its own entries in the caller's arrays at index i, so both
                ' arrays need an upper bound of at least pshtCtrlCnt.
                DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl).pGetLayout(formGraphics, rshtTitle(i), rshtInput(i))
            Next

        End Sub

        Public Sub pSetLayout(ByRef formGraphics As Graphics, _
                              ByVal vshtX As Short, _
                              ByRef rshtY As Short, _
                              ByVal vshtTitleMax() As Short, ByVal vshtInputMax(,) As Short, ByVal vshtItemMax As Short, ByVal vshtSizeMax As Short)

            ' The row height starts at 26 and only grows, so items shorter than 26 still get a
            ' 26-high row.
            Dim shtHeight As Short = 0 '行高さ
            Dim shtOldHeight As Short = 26 '行高さ
            Dim shtTitleWidth As Short = 0 'タイトルの幅
            Dim shtOtherWidth As Short = 0 'その他の幅
            Dim shtStartX As Short = vshtX '開始X座標
            Dim blnTaget As Boolean = False

            '最大行高さを求める
            For i As Integer = 1 To pshtCtrlCnt
                Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl)
                shtHeight = objItem.pGetHeight(formGraphics)
                If shtOldHeight < shtHeight Then
                    shtOldHeight = shtHeight
                End If
            Next
            ' The row's stored height is the tallest item's height, with 26 as the minimum.
            pshtHeight = shtOldHeight

            '全てのコントロールのレイアウトを更新する
            For i As Integer = 1 To pshtCtrlCnt

                'コントロールの最大件数を取得する
                Dim shtLineItemMax As Short = vshtItemMax

                ' When the line holds more than the maximum number of items, blnTaget is never
                ' set, and no item is laid out.
                If pshtCtrlCnt >= 1 And pshtCtrlCnt <= clsDefinition.ADVMULTILINEITEMMAX Then

                    If pshtCtrlCnt = 1 Then
                        blnTaget = True
                        shtStartX = vshtX
                        shtTitleWidth = vshtTitleMax(1)
                        ' A single item gets title width vshtTitleMax(1) and a width of
                        ' vshtSizeMax − 4.
                        shtOtherWidth = CType(vshtSizeMax - 4, Short)
                    ElseIf pshtCtrlCnt <= clsDefinition.ADVMULTILINEITEMMAX Then
                        blnTaget = True
                        If i = 1 Then
                            shtStartX = vshtX
                            ' Column widths come from column i of the maximum title widths and
                            ' from row vshtItemMax of the maximum input widths.
                            shtOtherWidth = (vshtTitleMax(i) + vshtInputMax(vshtItemMax, i)) - 1
                        ElseIf i = pshtCtrlCnt Then
                            shtStartX = vshtX
                            Dim shtWork As Short = 0
                            For t As Integer = 1 To pshtCtrlCnt - 1
                                ' The last item starts after the sum of all earlier columns and
                                ' takes the rest of vshtSizeMax. With vshtX 0, titles of 50,
                                ' inputs of 100, 3 items and a size of 500, it starts at 300 − 2 =
                                ' 298 and gets 500 − 303 = 197.
                                shtStartX = shtStartX + vshtTitleMax(t) + vshtInputMax(vshtItemMax, t)
                                shtWork = shtWork + vshtTitleMax(t) + vshtInputMax(vshtItemMax, t)
                            Next
                            shtWork = shtWork + 3
                            shtStartX = shtStartX - 2
                            shtOtherWidth = CType(vshtSizeMax - shtWork, Short)
                        Else
                            shtStartX = vshtX
                            For t As Integer = 1 To i - 1
                                ' A middle item starts 1 left of the sum of the earlier columns.
                                ' In the same example, item 2 starts at 149 with width 149, and
                                ' item 1 starts at 0 with width 149.
                                shtStartX = shtStartX + vshtTitleMax(t) + vshtInputMax(vshtItemMax, t)
                            Next
                            shtStartX = shtStartX - 1
                            shtOtherWidth = (vshtTitleMax(i) + vshtInputMax(vshtItemMax, i)) - 1
                        End If
                        shtTitleWidth = vshtTitleMax(i)
                    End If

                End If

                If blnTaget Then
                    Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(i), clsAdvMultiLineItemCtrl)
                    ' Every item in the row gets the same Y and the row's full height, so the
                    ' items line up vertically.
                    objItem.pSetLayout(shtStartX, rshtY, shtTitleWidth, shtOtherWidth, shtOldHeight)
                End If

            Next

            ' Advances the caller's Y by the row height, so the next line's layout starts directly
            ' below this one.
            rshtY += shtOldHeight

        End Sub
#End Region

#Region " コントロール追加 "

        Public Overrides Function AddCtrl(ByVal vshtCtrlType As Short, ByRef rshtSize As Short) As Boolean

            Dim blnRtn As Boolean = False
            ' The target item is the one stored by the last pChkContains hit. If that value is 0
            ' or beyond the current item count, no control is added and the result is False.
            Dim shtItemCnt As Short = pobjAdvSelect.pshtSelectLineItem

            If shtItemCnt > 0 And shtItemCnt <= pshtCtrlCnt Then

                Dim objItem As clsAdvMultiLineItemCtrl = DirectCast(pobjCtrl(shtItemCnt), clsAdvMultiLineItemCtrl)
                ' The call is delegated to the selected item, and rshtSize is passed through by
                ' reference, so the item can report a size back to the caller.
                blnRtn = objItem.AddCtrl(vshtCtrlType, rshtSize)

            End If

            Return blnRtn

        End Function

#End Region

    End Class

End Namespace
