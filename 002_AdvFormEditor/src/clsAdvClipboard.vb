' Copies the editor's current selection to the clipboard, checks whether the clipboard contents
' can be pasted, and performs the paste, all against the shared state in basAdvEditCommon
' (selection, form entity, block layout, undo buffer and form controller). mSetClipboard builds a
' clsAdvClipboardData holding a kind code (block, multi-line row or control), a copied view object
' and an entity. It passes that object to pSetClipboard, which stores it under the private
' "AdvFormEditorObject" format. mCheckClipboard reads that format back and decides from the kind
' and the current selection whether a paste would be accepted, with a limit of five reference
' controls on the form. mPasteClipboard reads the same format and takes an undo snapshot. It
' inserts the view into the layout and, only if that succeeds, adds the entity through the
' controller, then shifts and relays out the blocks by the height the insertion added.
Imports AdvFormEditor.View.Control
Imports AdvFormEditor.View.Line
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.View.Block
Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Controller
Imports AdvFormEditor.View.Item


'------------------------------------------------------------------------------
'   Base Name       : clsAdvClipboard
'   Summary         : クリップボードクラス
'   Class Module    : clsAdvClipboard.vb
'------------------------------------------------------------------------------
Public Class clsAdvClipboard

    '==========================================================================
    '   Method Name : public sub mSetClipboard()
    '   Summary     : クリップボードにコピーする
    '   Argument    : [in] なし
    '   Return      : なし
    '   Caution     : なし
    '   Note        : なし
    '==========================================================================
    Public Sub mSetClipboard()

        ' Nothing is copied unless a selection is active. The branches are tried in the order
        ' control, then row, then block, so a selected control wins even when its row and block
        ' indexes are also set.
        If basAdvEditCommon.pobjAdvSelect.pblnSelect = True Then

            Dim objEdit As New clsAdvClipboardData
            Dim shtBlock As Short
            Dim shtLine As Short
            Dim shtLineItem As Short
            Dim shtCtrl As Short
            ' The selection indexes are cached in Short locals. A value of 0 in pshtSelectCtrl or
            ' pshtSelectLine means that level is not selected, and the branch tests below rely on
            ' that.
            shtBlock = basAdvEditCommon.pobjAdvSelect.pshtSelctBlock
            shtLine = basAdvEditCommon.pobjAdvSelect.pshtSelectLine
            shtLineItem = basAdvEditCommon.pobjAdvSelect.pshtSelectLineItem
            shtCtrl = basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl

            ' For a control copy the kind is CtrlKind, and a new, empty view object of the
            ' matching class is created so that pCopy can fill it from the selected control in the
            ' layout.
            If basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl <> CShort(0) Then
                'コントロールコピー
                objEdit.pshtKind = basAdvEditCommon.enumEditKind.CtrlKind
                Dim objAdvCtrl As clsAdvCtrlBase
                ' Maps each listed control type to its own view class. A DummyControl, or any type
                ' not listed, leaves the method before pSetClipboard is reached, so whatever was
                ' on the clipboard stays there.
                Select Case basAdvEditCommon.pobjAdvSelect.pshtSelectCtrlType
                    Case basAdvEditCommon.enumControlType.TextBoxControl
                        objAdvCtrl = New clsAdvTextCtrl

                    Case basAdvEditCommon.enumControlType.TextAreaControl
                        objAdvCtrl = New clsAdvTextAreaCtrl

                    Case basAdvEditCommon.enumControlType.DropDownListControl
                        objAdvCtrl = New clsAdvDropDownCtrl

                    Case basAdvEditCommon.enumControlType.DateControl
                        objAdvCtrl = New clsAdvDateTextCtrl

                    Case basAdvEditCommon.enumControlType.CheckBoxControl
                        objAdvCtrl = New clsAdvCheckBoxCtrl

                    Case basAdvEditCommon.enumControlType.RadioButtonControl
                        objAdvCtrl = New clsAdvRadioButtonCtrl

                    Case basAdvEditCommon.enumControlType.CalcControl
                        objAdvCtrl = New clsAdvCalcTextCtrl

                    Case basAdvEditCommon.enumControlType.JobNoControl
                        objAdvCtrl = New clsAdvJobNumCtrl

                    Case basAdvEditCommon.enumControlType.RouteControl
                        objAdvCtrl = New clsAdvRouteFinderCtrl
                    Case basAdvEditCommon.enumControlType.MasterReferControl
                        objAdvCtrl = New clsAdvMasterReferCtrl
                    Case basAdvEditCommon.enumControlType.ReferenceControl
                        objAdvCtrl = New clsAdvReferenceCtrl
                    Case basAdvEditCommon.enumControlType.DummyControl
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select

                ' In a multi-line block the view is addressed by block, row, item and control
                ' index in the layout, and the entity is taken through Clone.
                If basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
                    'Entity作成
                    Dim lngMulti As clsBlockMultiLine = DirectCast(basAdvEditCommon.pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
                    'View作成
                    objAdvCtrl.pCopy(basAdvEditCommon.pobjAdvBlockLayout. _
                                                   pobjBlock(shtBlock).pobjBlock.pobjCtrl(shtLine). _
                                                   pobjCtrl(shtLineItem). _
                                                   pobjCtrl(shtCtrl).pobjCtrl)

                    ' The entity array is read one slot above the view index: view control n maps
                    ' to pobjControl(n + 1). For example, selecting view control 1 copies entity
                    ' control 2.
                    objEdit.pobjEntity = lngMulti.pobjLine(shtLine).pobjItem(shtLineItem).pobjControl(shtCtrl + 1).Clone()
                ElseIf basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.DetailBlock Then
                    ' For a detail block the layout path always uses item 1 instead of
                    ' pshtSelectLineItem. The entity is read from the column at the same control
                    ' index as the view, with no +1 offset and no Clone call.
                    Dim lngBlock As clsBlockDetail = DirectCast(basAdvEditCommon.pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockDetail)
                    'View作成
                    objAdvCtrl.pCopy(basAdvEditCommon.pobjAdvBlockLayout. _
                                                   pobjBlock(shtBlock).pobjBlock.pobjCtrl(shtLine). _
                                                   pobjCtrl(1). _
                                                   pobjCtrl(shtCtrl).pobjCtrl)

                    objEdit.pobjEntity = lngBlock.pobjColumn(shtLine).pobjColumn.pobjControl(shtCtrl).pobjCtrl
                End If
                ' The view is attached after the block-type branch so that both block types share
                ' one pSetClipboard call.
                objEdit.pobjView = objAdvCtrl
                pSetClipboard(objEdit)

            ElseIf basAdvEditCommon.pobjAdvSelect.pshtSelectLine <> CShort(0) Then
                ' Row copy is handled only for multi-line blocks. With a row selected in any other
                ' block type, the method ends and the clipboard is left unchanged.
                If basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock Then

                    Dim objMultiLine As clsBlockMultiLine = DirectCast(basAdvEditCommon.pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)

                    Dim objAdvLine As New clsAdvMultiLineCtrl
                    objEdit.pshtKind = basAdvEditCommon.enumEditKind.MultiLineKind
                    objAdvLine.pCopy(basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlock).pobjBlock.pobjCtrl(shtLine))
                    ' The row entity is cloned with the generic Clone(Of clsMultiLineCtrl), and
                    ' mPasteClipboard later casts it back to clsMultiLineCtrl when it adds the
                    ' row.
                    objEdit.pobjEntity = objMultiLine.pobjLine(shtLine).Clone(Of clsMultiLineCtrl)()
                    objEdit.pobjView = objAdvLine

                    pSetClipboard(objEdit)
                End If

            Else
                'ブロックコピー(多段の場合の複数行選択を含む)
                Dim objAdvBlock As New clsAdvBlockCtrl
                ' Block copy runs when neither a control nor a row is selected. The view is copied
                ' from the layout block, and the entity is a Clone of the form's block wrapper,
                ' which both mCheckClipboard and mPasteClipboard cast to clsBlockCtrl.
                objEdit.pshtKind = basAdvEditCommon.enumEditKind.BlockKind
                objAdvBlock.pCopy( _
                                  basAdvEditCommon.pobjAdvBlockLayout. _
                                  pobjBlock(basAdvEditCommon.pobjAdvSelect.pshtSelctBlock))

                objEdit.pobjView = objAdvBlock
                objEdit.pobjEntity = basAdvEditCommon.pobjAdvForm.pobjBlock(shtBlock).Clone()

                pSetClipboard(objEdit)

            End If

        End If

    End Sub

    '==========================================================================
    '   Method Name : private sub pSetClipboard(ByRef robjEdit As Object)
    '   Summary     : クリップボードのセット
    '   Argument    : [in] Data
    '   Return      :  void
    '   Caution     : なし
    '   Note        : なし
    '==========================================================================
    Private Sub pSetClipboard(ByRef robjEdit As Object)
        ' DataFormats.GetFormat registers the name the first time it is used and returns the same
        ' format afterwards, so copy, check and paste all agree on one identifier.
        Dim format As DataFormats.Format = DataFormats.GetFormat("AdvFormEditorObject")
        ' The whole clsAdvClipboardData is stored, so readers get back one object that carries
        ' pshtKind, pobjView and pobjEntity together.
        Dim d As DataObject = New DataObject(format.Name, robjEdit)
        ' SetDataObject with a single argument places data that is not kept on the clipboard after
        ' the application exits.
        Clipboard.SetDataObject(d)
    End Sub

    '==========================================================================
    '   Method Name : public function mCheckClipboard() as object
    '   Summary     : クリップボードのチェック
    '   Argument    : Void
    '   Return      : True:貼付可能 False:貼付不可
    '   Caution     : なし
    '   Note        : なし
    '==========================================================================
    Public Function mCheckClipboard() As Object

        ' Returns a boxed Boolean. It is True only when the clipboard holds editor data of a kind
        ' the current selection can accept, and the paste would keep the form within
        ' INT_MAX_BUTTON_COUNT reference controls.
        Dim format As DataFormats.Format = DataFormats.GetFormat("AdvFormEditorObject")
        Dim iData As IDataObject = Clipboard.GetDataObject()
        ' Starts from the number of reference controls already on the form. Each branch then adds
        ' the reference controls found in the clipboard item and compares the total with the
        ' limit, so 4 on the form plus 2 in the item gives 6 and fails.
        Dim intCurrentCount As Integer = clsMethod.GetControl( _
                                             basAdvEditCommon.pobjAdvForm.GetControls(False), _
                                             basAdvEditCommon.enumControlType.ReferenceControl).Count()
        Const INT_MAX_BUTTON_COUNT As Integer = 5

        ' When the private format is absent, the function falls through to the final False.
        If iData.GetDataPresent(format.Name) Then
            Try
                Dim objClip As Object
                objClip = iData.GetData(format.Name)
                If objClip IsNot Nothing Then

                    ' objClip is declared as Object, so pshtKind and the other members below are
                    ' resolved late-bound. A missing member or a failed cast throws, and the Catch
                    ' answers False.
                    Select Case objClip.pshtKind
                        ' A block is pastable only when no control and no row is selected. With
                        ' either one selected, the case drops out to Return False.
                        Case basAdvEditCommon.enumEditKind.BlockKind
                            'ブロックの同時複数貼付のチェックを追加対応 IT000406
                            If basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl = 0 And basAdvEditCommon.pobjAdvSelect.pshtSelectLine = 0 Then

                                ' Detail blocks skip the reference-control count, and the result
                                ' of clsMethod.DetailCountCheck alone becomes the answer.
                                If DirectCast(DirectCast(objClip, clsAdvClipboardData).pobjEntity, clsBlockCtrl).penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                                    If clsMethod.DetailCountCheck Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                End If

                                ' The count runs over a Clone of the clipboard entity. A block
                                ' whose pobjLine is Nothing goes straight to True.
                                Dim blockClone As clsBlockCtrl = objClip.pobjEntity.Clone()
                                If blockClone.pobjBlock.pobjLine IsNot Nothing Then
                                    For intBlockCount As Integer = 0 To UBound(blockClone.pobjBlock.pobjLine)
                                        ' Item loops start at 1, so slot 0 of each row's item
                                        ' array is never inspected, while controls are scanned
                                        ' from index 0. Items of type DummyLine are skipped
                                        ' entirely.
                                        For intItemCount As Integer = 1 To UBound(blockClone.pobjBlock.pobjLine(intBlockCount).pobjItem)
                                            If blockClone.pobjBlock.pobjLine(intBlockCount).pobjItem(intItemCount).penumType = clsDefinition.enumLineType.DummyLine Then
                                                Continue For
                                            End If
                                            For intCtrlCount As Integer = 0 To UBound(blockClone.pobjBlock.pobjLine(intBlockCount).pobjItem(intItemCount).pobjControl)
                                                If blockClone.pobjBlock.pobjLine(intBlockCount).pobjItem(intItemCount).pobjControl(intCtrlCount).pshtType = basAdvEditCommon.enumControlType.ReferenceControl Then
                                                    intCurrentCount += 1
                                                End If
                                            Next
                                        Next
                                    Next
                                    ' For example, 3 reference controls on the form plus 3 in the
                                    ' block gives 6, which exceeds 5 and refuses the paste. 3 plus
                                    ' 2 gives 5, which is allowed.
                                    If intCurrentCount > INT_MAX_BUTTON_COUNT Then
                                        Return False
                                    End If
                                End If

                                Return True
                            End If
                        Case basAdvEditCommon.enumEditKind.MultiLineKind
                            ' A row needs a selected multi-line block with no control selected.
                            ' Unlike a block, it may be pasted whether or not a row is selected.
                            If basAdvEditCommon.pobjAdvSelect.pshtSelctBlock <> 0 And _
                               basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock And _
                               basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl = 0 Then

                                ' Applies the same reference-control count as for blocks, over the
                                ' row's items from index 1, here without skipping dummy items.
                                Dim lineClone As clsMultiLineCtrl = objClip.pobjEntity.Clone(Of clsMultiLineCtrl)()
                                For intItemCount As Integer = 1 To UBound(lineClone.pobjItem)
                                    For intCtrlCount As Integer = 0 To UBound(lineClone.pobjItem(intItemCount).pobjControl)
                                        If lineClone.pobjItem(intItemCount).pobjControl(intCtrlCount).pshtType = basAdvEditCommon.enumControlType.ReferenceControl Then
                                            intCurrentCount += 1
                                        End If
                                    Next
                                Next
                                If intCurrentCount > INT_MAX_BUTTON_COUNT Then
                                    Return False
                                Else
                                    Return True
                                End If
                            End If
                        Case basAdvEditCommon.enumEditKind.CtrlKind
                            ' A control needs both a block and a row selected. Only multi-line
                            ' blocks are handled, so for a detail block the case ends at the final
                            ' Return False.
                            If basAdvEditCommon.pobjAdvSelect.pshtSelctBlock <> 0 And _
                               basAdvEditCommon.pobjAdvSelect.pshtSelectLine <> 0 Then

                                Dim intSelectItemCnt As Short = 0
                                Dim intCopyCtrlKind As Short = 0
                                Dim intOutCount As Short

                                Dim intSelectBlock As Short = basAdvEditCommon.pobjAdvSelect.pshtSelctBlock
                                Dim intSelectLine As Short = basAdvEditCommon.pobjAdvSelect.pshtSelectLine
                                Dim intSelectItem As Short = basAdvEditCommon.pobjAdvSelect.pshtSelectLineItem

                                If basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock Then

                                    If intSelectBlock > 0 And intSelectLine > 0 And intSelectItem > 0 Then

                                        ' pshtCtrlCnt is the number of controls the selected
                                        ' item's view already holds. It stays 0 when the block,
                                        ' row or item index is 0.
                                        intSelectItemCnt = DirectCast( _
                                                           basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(intSelectBlock). _
                                                           pobjBlock.pobjCtrl(intSelectLine).pobjCtrl(intSelectItem), _
                                                           clsAdvMultiLineItemCtrl).pshtCtrlCnt

                                        ' For an occupied item, the type of its last control (the
                                        ' index equal to the count) is recorded, because a paste
                                        ' into an occupied item is judged against that type.
                                        If intSelectItemCnt > 0 Then

                                            '同一コントロール種別を判定
                                            intCopyCtrlKind = _
                                                basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(intSelectBlock). _
                                                            pobjBlock.pobjCtrl(intSelectLine). _
                                                            pobjCtrl(intSelectItem). _
                                                            pobjCtrl(intSelectItemCnt).pobjCtrl.pshtType

                                        End If

                                    End If
                                    '単独ペーストチェック

                                    If intSelectItemCnt = 0 Then
                                        ' An empty item accepts any single control, limited only
                                        ' by the reference-control count. For example, a reference
                                        ' control pasted onto a form that already has 5 makes 6
                                        ' and is refused.
                                        Dim cloneCtrl As Object = objClip.pobjEntity.Clone()
                                        If cloneCtrl.pshtType = basAdvEditCommon.enumControlType.ReferenceControl Then
                                            intCurrentCount += 1
                                            If intCurrentCount > INT_MAX_BUTTON_COUNT Then
                                                Return False
                                            End If
                                        End If
                                        Return True
                                    End If

                                    ' intOutCount receives the control type of the copied view
                                    ' object.
                                    intOutCount = objClip.pobjView.pshtType

                                    ' An occupied item accepts only a matching control. A date
                                    ' control is accepted when the item holds exactly one date
                                    ' control. A radio button is accepted when the last control is
                                    ' a radio button and fewer than 20 controls are present, so 19
                                    ' radios accept another and 20 do not. Every other combination
                                    ' returns False.
                                    If intOutCount = basAdvEditCommon.enumControlType.DateControl And _
                                       intCopyCtrlKind = basAdvEditCommon.enumControlType.DateControl And _
                                       intSelectItemCnt = 1 Then
                                        Return True
                                    ElseIf intOutCount = basAdvEditCommon.enumControlType.RadioButtonControl And _
                                           intCopyCtrlKind = basAdvEditCommon.enumControlType.RadioButtonControl And _
                                           intSelectItemCnt < 20 Then
                                        Return True
                                    End If

                                    Return False
                                End If

                            End If

                    End Select

                    Return False

                End If
            Catch ex As Exception
                ' Any exception raised while reading or inspecting the clipboard object is treated
                ' as not pastable.
                Return False
            End Try
        End If
        Return False

    End Function

    '==========================================================================
    '   Method Name : public function mPasteClipboard(byval vobjGraphics as drawing.graphics) as boolean
    '   Summary     : クリップボードのペースト
    '   Argument    : [in] グラフィックス
    '   Return      : True:ペースト成功 False:ペースト失敗
    '   Caution     : なし
    '   Note        : なし
    '==========================================================================
    Public Function mPasteClipboard(ByVal vobjGraphics As System.Drawing.Graphics) As Boolean
        ' Performs the paste for each clipboard kind. It returns True only when a view insertion
        ' succeeded, and vobjGraphics is passed to the layout routines that recompute positions.
        Dim format As DataFormats.Format = DataFormats.GetFormat("AdvFormEditorObject")
        Dim iData As IDataObject = Clipboard.GetDataObject()

        Dim intShow As Boolean = False
        Dim intCurrentCount As Integer = clsMethod.GetControl( _
                                             basAdvEditCommon.pobjAdvForm.GetControls(False), _
                                             basAdvEditCommon.enumControlType.ReferenceControl).Count()
        Const INT_MAX_BUTTON_COUNT As Integer = 5

        Dim objEntity As Object

        If iData.GetDataPresent(format.Name) Then
            objEntity = iData.GetData(format.Name)
            ' pblnPasteCheckFlg is raised here and lowered again before returning, so any code
            ' reading this shared flag sees True while the insertion runs.
            basAdvEditCommon.pblnPasteCheckFlg = True

            '汎用編集データの状態に応じて切り替え
            Select Case objEntity.pshtKind

                ' Blocks are pasted only when no control and no row is selected, matching
                ' mCheckClipboard. The entity is added through the controller only after
                ' AddBlockObject accepts the view, so the layout and the form entity change
                ' together.
                Case basAdvEditCommon.enumEditKind.BlockKind           'ブロックの場合
                    'コントロールが未選択の場合に処理を行う
                    If basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl = 0 And basAdvEditCommon.pobjAdvSelect.pshtSelectLine = 0 Then

                        'ブロックコピー(多段の場合の複数行選択を含む)
                        'ブロックコピーを行う条件だが、
                        'ブロック未選択と多段ブロック選択の場合にブロックコピーが実行される

                        '未選択または、多段選択でコントロールと行が選択されていない場合はブロックコピーとして処理
                        If basAdvEditCommon.pobjAdvSelect.pshtSelctBlock = 0 Then

                            'ブロック未選択

                            'Undoバッファの更新
                            basAdvEditCommon.pobjAdvUndo.mSetUndo()

                            'ブロックを追加する
                            Dim blnAddFlg As Boolean
                            ' The undo snapshot is taken before the insertion. If AddBlockObject
                            ' refuses the view, the form has not changed and mUndoClear is called.
                            blnAddFlg = basAdvEditCommon.pobjAdvBlockLayout.AddBlockObject(objEntity.pobjView)
                            ' After the entity is added, the new block is the last one, so the
                            ' layout is recomputed from index pobjBlock.Length - 1. With 4 blocks
                            ' in the array, that is index 3.
                            If blnAddFlg = True Then

                                'Entity追加
                                basAdvEditCommon.pobjFormController.AddBlockObj(DirectCast(objEntity.pobjEntity, clsBlockCtrl))

                                'ブロックの移動処理
                                basAdvEditCommon.pobjAdvBlockLayout.mReSetLayoutBlock( _
                               vobjGraphics, (basAdvEditCommon.pobjAdvForm.pobjBlock.Length - 1))

                                intShow = True
                            Else
                                basAdvEditCommon.pobjAdvUndo.mUndoClear()
                            End If
                        Else

                            'Undoバッファの更新
                            basAdvEditCommon.pobjAdvUndo.mSetUndo()

                            Dim blnAddFlg As Boolean
                            ' With a block already selected the same insertion runs, but no
                            ' relayout is requested. Instead, pSelectCls clears the selection
                            ' after success.
                            blnAddFlg = basAdvEditCommon.pobjAdvBlockLayout.AddBlockObject(objEntity.pobjView)
                            If blnAddFlg = True Then

                                'Entity追加
                                basAdvEditCommon.pobjFormController.AddBlockObj(DirectCast(objEntity.pobjEntity, clsBlockCtrl))

                                basAdvEditCommon.pobjAdvSelect.pSelectCls()
                                intShow = True
                            Else
                                basAdvEditCommon.pobjAdvUndo.mUndoClear()
                            End If
                        End If
                    End If

                ' A row goes into the selected multi-line block when no control is selected.
                ' shtHeight starts at 0, is handed to AddLineObject, and is afterwards used as the
                ' height the new row added.
                Case basAdvEditCommon.enumEditKind.MultiLineKind
                    '多段行の場合の貼付判断を追加
                    'プロパティに複数行を選択中の場合の情報を追加する必要あり
                    If basAdvEditCommon.pobjAdvSelect.pshtSelctBlock <> 0 And _
                        basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock And _
                        basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl = 0 Then
                        Dim shtHeight As Short

                        If basAdvEditCommon.pobjAdvSelect.pshtSelectLine = 0 Then
                            '貼付行が未選択の場合
                            '更新の為Undo登録
                            basAdvEditCommon.pobjAdvUndo.mSetUndo()

                            '行オブジェクトを追加する
                            If basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(basAdvEditCommon.pobjAdvSelect.pshtSelctBlock). _
                               pobjBlock.AddLineObject(objEntity.pobjView, shtHeight) = True Then

                                basAdvEditCommon.pobjFormController.AddMultiLineObj(DirectCast(objEntity.pobjEntity, AdvFormEditor.Entity.Line.clsMultiLineCtrl))

                                '行オブジェクトの拡張分後ろのブロック調整
                                Dim shtBlockCount As Short
                                ' Every block after the selected one moves down by shtHeight, both
                                ' its rectangle through pSetRect and its pshtSetYPosition. With
                                ' block 2 selected, 5 blocks and a 24-unit row, blocks 3 to 5 each
                                ' drop 24. If the selected block is the last one, the loop body
                                ' never runs.
                                For shtBlockCount = basAdvEditCommon.pobjAdvSelect.pshtSelctBlock + 1 To basAdvEditCommon.pobjAdvBlockLayout. _
                                    pshtBlockCount Step 1
                                    'Module位置変更
                                    basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount).pobjBlock.pSetRect(0, shtHeight)
                                    basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount). _
                                                       pshtSetYPosition = basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount). _
                                                       pshtSetYPosition + shtHeight
                                Next shtBlockCount
                                'メモリーリセット
                                basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(basAdvEditCommon.pobjAdvSelect.pshtSelctBlock). _
                                    mResetMemory()

                                ' The memory reset and relayout run while pshtSelctBlock still
                                ' names the target block, before pSelectCls clears the selection.
                                basAdvEditCommon.pobjAdvBlockLayout.mReSetLayoutBlock( _
                                                       vobjGraphics, basAdvEditCommon.pobjAdvSelect.pshtSelctBlock)
                                basAdvEditCommon.pobjAdvSelect.pSelectCls()
                                intShow = True
                            Else
                                basAdvEditCommon.pobjAdvUndo.mUndoClear()
                            End If
                        Else
                            '貼付行が選択されている場合
                            '更新の為Undo登録
                            basAdvEditCommon.pobjAdvUndo.mSetUndo()

                            '行オブジェクトを追加する
                            If basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(basAdvEditCommon.pobjAdvSelect.pshtSelctBlock). _
                               pobjBlock.AddLineObject(objEntity.pobjView, shtHeight) = True Then

                                'Entityに追加
                                If shtHeight <> 0 Then

                                    '行オブジェクトの拡張分後ろのブロック調整
                                    Dim shtBlockCount As Short
                                    ' With a row selected, later blocks are shifted only when the
                                    ' row added height, and the entity is added after the shift.
                                    ' The selection is kept, unlike in the case with no row
                                    ' selected.
                                    For shtBlockCount = basAdvEditCommon.pobjAdvSelect.pshtSelctBlock + 1 To basAdvEditCommon.pobjAdvBlockLayout. _
                                        pshtBlockCount Step 1
                                        'Module位置変更
                                        basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount).pobjBlock.pSetRect(0, shtHeight)
                                        basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount). _
                                                           pshtSetYPosition = basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(shtBlockCount). _
                                                           pshtSetYPosition + shtHeight
                                    Next shtBlockCount

                                End If
                                basAdvEditCommon.pobjFormController.AddMultiLineObj(DirectCast(objEntity.pobjEntity, AdvFormEditor.Entity.Line.clsMultiLineCtrl))

                                'メモリーリセット
                                basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(basAdvEditCommon.pobjAdvSelect.pshtSelctBlock). _
                                    mResetMemory()
                                basAdvEditCommon.pobjAdvBlockLayout.mReSetLayoutBlock( _
                                                           vobjGraphics, basAdvEditCommon.pobjAdvSelect.pshtSelctBlock)

                                intShow = True
                            Else
                                '挿入失敗の場合
                                basAdvEditCommon.pobjAdvUndo.mUndoClear()
                            End If
                        End If
                    End If

                Case basAdvEditCommon.enumEditKind.CtrlKind

                    If basAdvEditCommon.pobjAdvSelect.pshtSelctBlock <> 0 And _
                       basAdvEditCommon.pobjAdvSelect.pshtSelectLine <> 0 Then
                        Dim shtHeight As Short

                        Dim intSelectBlock As Short = basAdvEditCommon.pobjAdvSelect.pshtSelctBlock
                        Dim intSelectLine As Short = basAdvEditCommon.pobjAdvSelect.pshtSelectLine
                        Dim intSelectItem As Short = basAdvEditCommon.pobjAdvSelect.pshtSelectLineItem

                        If basAdvEditCommon.pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock Then

                            If basAdvEditCommon.pobjAdvSelect.pshtSelectCtrl = 0 Then
                                Dim lngMulti As clsBlockMultiLine = DirectCast(basAdvEditCommon.pobjAdvForm.pobjBlock(intSelectBlock).pobjBlock, clsBlockMultiLine)

                                '更新の為Undo登録
                                basAdvEditCommon.pobjAdvUndo.mSetUndo()

                                ' AddCtrlObject reports in shtHeight how much the item grew. When
                                ' that is non-zero, ChangeBlock resizes the block, and the redraw
                                ' and selection rectangles grow by the same amount so the
                                ' highlight still covers the enlarged item.
                                If DirectCast(basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(intSelectBlock).pobjBlock. _
                                    pobjCtrl(intSelectLine).pobjCtrl(intSelectItem), clsAdvMultiLineItemCtrl). _
                                    AddCtrlObject(objEntity.pobjView, shtHeight) Then
                                    '行オブジェクトの拡張分後ろのブロック調整

                                    If shtHeight <> 0 Then

                                        basAdvEditCommon.pobjAdvBlockLayout.ChangeBlock( _
                                                        intSelectBlock, shtHeight)
                                        'データを選択した状態に設定する
                                        basAdvEditCommon.pobjAdvSelect.prcReDrawRect.Height += shtHeight
                                        basAdvEditCommon.pobjAdvSelect.prcSelectRect.Height += shtHeight

                                    End If

                                    ' A pasted radio button has pblnCarriageReturn turned off when
                                    ' the item's entity control array has an upper bound below 2.
                                    ' This check runs before AddMultiLineCtrlObj adds the new
                                    ' control, and the lower-case member names still resolve
                                    ' because Visual Basic is case-insensitive.
                                    If (objEntity.pobjentity.pshtType = basAdvEditCommon.enumControlType.RadioButtonControl) And (UBound(lngMulti.pobjLine(intSelectLine).pobjItem(intSelectItem).pobjControl) < 2) Then
                                        '複数配置の場合の改行ON/OFF
                                        objEntity.pobjentity.pobjCtrl.pblnCarriageReturn = False
                                    End If

                                    ' The entity is added only after the view insertion succeeded.
                                    ' On failure, mUndoClear is called and intShow stays False.
                                    basAdvEditCommon.pobjFormController.AddMultiLineCtrlObj(DirectCast(objEntity.pobjEntity, AdvFormEditor.Entity.Control.clsControl))

                                    intShow = True
                                Else
                                    basAdvEditCommon.pobjAdvUndo.mUndoClear()
                                End If

                            Else
                                '更新の為Undo登録
                                basAdvEditCommon.pobjAdvUndo.mSetUndo()

                                ' With a control selected the same append runs, but after
                                ' ChangeBlock every later block is also moved down explicitly, and
                                ' the radio-button carriage-return change is not applied.
                                If DirectCast(basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(intSelectBlock).pobjBlock. _
                                    pobjCtrl(intSelectLine).pobjCtrl(intSelectItem), clsAdvMultiLineItemCtrl). _
                                    AddCtrlObject(objEntity.pobjView, shtHeight) Then
                                    '行オブジェクトの拡張分後ろのブロック調整

                                    If shtHeight <> 0 Then

                                        basAdvEditCommon.pobjAdvBlockLayout.ChangeBlock( _
                                                        intSelectBlock, shtHeight)
                                        'データを選択した状態に設定する
                                        basAdvEditCommon.pobjAdvSelect.prcReDrawRect.Height += shtHeight
                                        basAdvEditCommon.pobjAdvSelect.prcSelectRect.Height += shtHeight
                                        ' For example, with block 1 selected and the item grown by
                                        ' 18, blocks 2 through pshtBlockCount each get pSetRect(0,
                                        ' 18) and have 18 added to pshtSetYPosition.
                                        For i As Short = intSelectBlock + 1 To basAdvEditCommon.pobjAdvBlockLayout. _
                                        pshtBlockCount Step 1
                                            'Module位置変更
                                            basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(i).pobjBlock.pSetRect(0, shtHeight)
                                            basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(i). _
                                                               pshtSetYPosition = basAdvEditCommon.pobjAdvBlockLayout.pobjBlock(i). _
                                                               pshtSetYPosition + shtHeight
                                        Next

                                    End If

                                    basAdvEditCommon.pobjFormController.AddMultiLineCtrlObj(DirectCast(objEntity.pobjEntity, AdvFormEditor.Entity.Control.clsControl))

                                    intShow = True
                                Else
                                    basAdvEditCommon.pobjAdvUndo.mUndoClear()
                                End If
                            End If
                        End If
                    End If
            End Select
        End If
        ' The flag is lowered on every path that reaches here, including when the format is absent
        ' or no case matched. intShow is True only after a successful insertion.
        basAdvEditCommon.pblnPasteCheckFlg = False
        Return intShow

    End Function

End Class
