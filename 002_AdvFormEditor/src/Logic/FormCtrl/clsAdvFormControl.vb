' Edits the form being designed, in place. It adds, removes, reorders and pastes blocks,
' multi-line lines, items and controls, and hands out titles and key IDs for new or pasted
' controls. Methods work on shared state rather than on parameters: pobjAdvForm holds the block
' tree and the title and key counters, pobjAdvSelect gives the selected block, line, item and
' control indexes, and pobjAdvBlockLayout carries the expand count and the per-block layout
' objects. The block, line and control arrays keep a placeholder in slot 0, so real entries run
' from index 1 and most loops start there. Each mutating method ends by calling SetLayoutBlock,
' and those that move or remove blocks or lines first reset the layout of the affected blocks with
' the caller's Graphics.
Imports System.Windows.Forms
Imports AdvFormEditor.Logic.FormCommon
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Line
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.View.Block

Namespace Logic.FormCtrl
''' <summary>
''' Holds no editing state of its own. Most methods read the current selection from pobjAdvSelect,
''' so it must point at the entry being edited before the call.
''' </summary>
Public Class clsAdvFormControl

    Private objSerializer As New clsSerializer

    ''' <summary>
    ''' Copies the read/write setting of the selected detail column or multi-line item into every
    ''' control under it, and returns that setting. Controls are walked from index 1, so the
    ''' placeholder in slot 0 keeps its own value. For any block type other than detail or
    ''' multi-line, nothing is copied and the function returns Nothing.
    ''' </summary>
    Public Function SetRW() As String
        Dim idx As Integer
        Dim objDetail As clsBlockDetail
        Dim objColumn As clsColumn
        Dim objLine As clsBlockMultiLine
        Dim objMulti As clsMultiLine
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        ' For a detail block the selected line index picks a column. For a multi-line block the
        ' line and item indexes together pick the item.
        If pobjAdvForm.pobjBlock(shtBlock).penumBlockType = clsDefinition.enumBlockType.DetailBlock Then

            objDetail = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockDetail)
            objColumn = CType(objDetail.pobjColumn(shtLine).pobjColumn, clsColumn)
            For idx = 1 To UBound(objColumn.pobjControl) Step 1
                objColumn.pobjControl(idx).pobjCtrl.pstrRW = objColumn.pstrRight
            Next
            SetRW = objColumn.pstrRight

        ElseIf pobjAdvForm.pobjBlock(shtBlock).penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then

            objLine = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
            objMulti = CType(objLine.pobjLine(shtLine).pobjItem(shtItem), clsMultiLine)
            For idx = 1 To UBound(objMulti.pobjControl) Step 1
                objMulti.pobjControl(idx).pobjCtrl.pstrRW = objMulti.pstrRight
            Next
            SetRW = objMulti.pstrRight

        End If
    End Function

    ''' <summary>
    ''' Returns the title of the selected detail column or multi-line item. It returns an empty
    ''' string when the selected block index is 0, the placeholder slot.
    ''' </summary>
    Public Function GetLineTitle() As String
        Dim ShtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        Dim objDetail As clsBlockDetail
        Dim objLine As clsBlockMultiLine
        ShtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        If ShtBlock = 0 Then
            GetLineTitle = ""
        ElseIf pobjAdvForm.pobjBlock(ShtBlock).penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
            objDetail = CType(pobjAdvForm.pobjBlock(ShtBlock).pobjBlock, clsBlockDetail)
            GetLineTitle = objDetail.pobjColumn(shtLine).pobjColumn.pstrTitle
        ElseIf pobjAdvForm.pobjBlock(ShtBlock).penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
            objLine = CType(pobjAdvForm.pobjBlock(ShtBlock).pobjBlock, clsBlockMultiLine)
            GetLineTitle = objLine.pobjLine(shtLine).pobjItem(shtItem).pstrTitle
        End If

    End Function

    ''' <summary>
    ''' Returns the length of the selected column's or item's control array. The length counts the
    ''' placeholder in slot 0, so three real controls at indexes 1 to 3 give 4. Returns 0 when the
    ''' selected block index is 0.
    ''' </summary>
    Public Function GetLineCtrlLength() As Integer
        Dim ShtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        Dim objDetail As clsBlockDetail
        Dim objLine As clsBlockMultiLine
        ShtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        If ShtBlock = 0 Then
            GetLineCtrlLength = 0
        ElseIf pobjAdvForm.pobjBlock(ShtBlock).penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
            objDetail = CType(pobjAdvForm.pobjBlock(ShtBlock).pobjBlock, clsBlockDetail)
            GetLineCtrlLength = objDetail.pobjColumn(shtLine).pobjColumn.pobjControl.Length
        ElseIf pobjAdvForm.pobjBlock(ShtBlock).penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
            objLine = CType(pobjAdvForm.pobjBlock(ShtBlock).pobjBlock, clsBlockMultiLine)
            GetLineCtrlLength = objLine.pobjLine(shtLine).pobjItem(shtItem).pobjControl.Length
        End If

    End Function

    ''' <summary>
    ''' Produces a title for a new or pasted control. With no label name and a non-dummy type, it
    ''' generates "コピー" plus the form's copy counter, advancing the counter once per candidate until
    ''' clsMethod.CheckCtrlTitle accepts the title. A dummy type always gets "Dummy", even when a
    ''' label name is passed; otherwise the label name is returned unchanged.
    ''' </summary>
    Public Function MakeCtrlTitle(ByVal vshtType As Short, Optional ByVal vstrLabelName As String = "") As String
        Dim objFormCtrl As New clsAdvFormControl
        Dim blnFlg As Boolean
        blnFlg = False
        If vstrLabelName = "" And vshtType <> enumControlType.DummyControl Then

            ' The return variable starts as Nothing, which VB compares equal to "", so the first
            ' pass always builds a candidate. Example: with the counter at 3, "コピー3" is tried and
            ' the counter becomes 4; if that title is rejected, "コピー4" is tried and the counter
            ' becomes 5. Because Or evaluates both sides, CheckCtrlTitle is also called on the
            ' empty first value.
            While Not blnFlg
                If MakeCtrlTitle = "" Or Not clsMethod.CheckCtrlTitle(MakeCtrlTitle) Then
                    MakeCtrlTitle = "コピー" & pobjAdvForm.pintControlCopyCnt.ToString
                    pobjAdvForm.pintControlCopyCnt = pobjAdvForm.pintControlCopyCnt + 1
                Else
                    blnFlg = True
                End If
            End While
        ElseIf vshtType = enumControlType.DummyControl Then

            MakeCtrlTitle = "Dummy"
        Else

            MakeCtrlTitle = vstrLabelName

        End If

    End Function

    ''' <summary>
    ''' Produces a title for a new line item without any uniqueness check. It increments
    ''' pintControlIDCnt first and then uses the new value, so a counter of 5 yields "項目6" and
    ''' leaves 6 behind. A dummy type yields "Dummy", and a given label name is returned as is.
    ''' </summary>
    Public Function MakeLineTitle(ByVal vshtType As Short, Optional ByVal vstrLabelName As String = "") As String
        Dim objFormCtrl As New clsAdvFormControl
        Dim blnFlg As Boolean
        Dim strTitle As String = ""
        Dim blnIsLabeName As Boolean = True
        blnFlg = False
        If vstrLabelName = "" And vshtType <> enumControlType.DummyControl Then
            pobjAdvForm.pintControlIDCnt = pobjAdvForm.pintControlIDCnt + 1
            strTitle = "項目" & pobjAdvForm.pintControlIDCnt.ToString
        ElseIf vshtType = enumControlType.DummyControl Then
            strTitle = "Dummy"
        Else
            strTitle = vstrLabelName
        End If
        Return strTitle
    End Function

    Public Sub AddBlock(ByVal vshtBlockType As Short)
        ' 新しいブロックの名前付け（GetNewBlockName）が既存ブロックを数えるので、配列を先に用意する
        If pobjAdvForm.pobjBlock Is Nothing Then ReDim pobjAdvForm.pobjBlock(0)
        ' The new block starts as a fresh clsBlockCtrl of the requested type. AddBlockObj appends
        ' it and updates the expand count.
        AddBlockObj(New clsBlockCtrl(vshtBlockType, 0))
    End Sub

    ''' <summary>ブロック（新規、または貼り付けるブロック）をフォームの末尾に追加します。</summary>
    Public Sub AddBlockObj(ByVal vobjBlock As clsBlockCtrl)

        Dim pintBlock As Integer
        ' BlockCount returns the index of the slot to append. Example: blocks at indexes 0 to 3
        ' give 4, and the ReDim below grows the array to 0 to 4.
        BlockCount(pobjAdvForm, pintBlock)
        ReDim Preserve pobjAdvForm.pobjBlock(pintBlock)
        ' SetLayoutBlock walks every entry, slot 0 included, and reads its type, so this slot must
        ' not stay Nothing.
        If pobjAdvForm.pobjBlock(0) Is Nothing Then pobjAdvForm.pobjBlock(0) = New clsBlockCtrl(clsDefinition.enumBlockType.DummyBlock, 0)
        pobjAdvForm.pobjBlock(pintBlock) = vobjBlock
        ' The expand count grows by one for a label block, and by the number of real lines for a
        ' multi-line block (line array length minus the slot-0 placeholder). A multi-line block
        ' with lines at 0 to 3 adds 3. Detail blocks leave the count unchanged, and DeleteBlock
        ' subtracts the same amounts.
        If pobjAdvForm.pobjBlock(pintBlock).penumBlockType = clsDefinition.enumBlockType.LabelBlock Then
            pobjAdvBlockLayout.pshtExpandCount = pobjAdvBlockLayout.pshtExpandCount + 1
        ElseIf pobjAdvForm.pobjBlock(pintBlock).penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
            Dim objBlock As clsBlockMultiLine
            objBlock = CType(pobjAdvForm.pobjBlock(pintBlock).pobjBlock, clsBlockMultiLine)
            pobjAdvBlockLayout.pshtExpandCount = pobjAdvBlockLayout.pshtExpandCount + (objBlock.pobjLine.Length - 1)
        End If
        SetLayoutBlock()

    End Sub

    ''' <summary>
    ''' Removes the block at vshtBlockNum by rebuilding the form. A clone of pobjAdvForm gets an
    ''' empty block array and a new dummy in slot 0. Every other block is copied across, with those
    ''' after the removed one shifted down by one. The clone then replaces pobjAdvForm, and
    ''' pobjAdvBlockLayout is switched to the clone's layout.
    ''' </summary>
    Public Sub DeleteBlock(ByVal vshtBlockNum As Short, ByVal vobjGraphics As Drawing.Graphics)

        Dim idx As Short
        Dim objBlock As New clsForm
        Dim blnFlg As Boolean
        Dim pintExpand As Integer
        Dim objMulti As clsBlockMultiLine
        blnFlg = False
        objBlock = pobjAdvForm.Clone
        objBlock.pobjBlock = Nothing
        ' The new expand count is worked out before the swap and undoes what AddBlockObj added for
        ' this block type. After the swap, pobjAdvBlockLayout points at the clone's layout, which
        ' then receives the value.
        If pobjAdvForm.pobjBlock(vshtBlockNum).penumBlockType = clsDefinition.enumBlockType.LabelBlock Then
            pintExpand = pobjAdvBlockLayout.pshtExpandCount - 1

        ElseIf pobjAdvForm.pobjBlock(vshtBlockNum).penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
            objMulti = CType(pobjAdvForm.pobjBlock(vshtBlockNum).pobjBlock, clsBlockMultiLine)
            pintExpand = pobjAdvBlockLayout.pshtExpandCount - (objMulti.pobjLine.Length - 1)

        ElseIf pobjAdvForm.pobjBlock(vshtBlockNum).penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
            pintExpand = pobjAdvBlockLayout.pshtExpandCount

        End If
        With objBlock
            ReDim Preserve .pobjBlock(0)
            objBlock.pobjBlock(0) = New clsBlockCtrl(clsDefinition.enumBlockType.DummyBlock, 0)
            ' blnFlg turns true at the removed index, so every later block lands at idx - 1.
            ' Example: removing block 2 from blocks 1 to 4 leaves old blocks 1, 3 and 4 at indexes
            ' 1, 2 and 3. Each copied block's layout is reset for the index it lands on.
            For idx = 1 To CType(UBound(pobjAdvForm.pobjBlock), Short)
                If Not blnFlg And idx = vshtBlockNum Then
                    blnFlg = True
                ElseIf Not blnFlg Then
                    ReDim Preserve .pobjBlock(idx)
                    objBlock.pobjBlock(idx) = pobjAdvForm.pobjBlock(idx)
                    pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, idx)
                ElseIf blnFlg Then
                    ReDim Preserve .pobjBlock(idx - 1)
                    objBlock.pobjBlock(idx - 1) = pobjAdvForm.pobjBlock(idx)
                    pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, idx - 1)
                End If
            Next idx
        End With
        ' Order matters here: the layout reference is taken from the new form before the saved
        ' expand count is written to it.
        pobjAdvForm = objBlock
        pobjAdvBlockLayout = objBlock.pobjBlockLayout
        pobjAdvBlockLayout.pshtExpandCount = CType(pintExpand, Short)

        SetLayoutBlock()

    End Sub

    ''' <summary>
    ''' Swaps the selected block with the one above it, using clones of both. pobjAdvSelect is not
    ''' changed. The selected index must be at least 2, since at 1 the dummy in slot 0 would be
    ''' swapped into the first real position.
    ''' </summary>
    Public Sub BlockUp(ByVal vobjGraphics As Drawing.Graphics)
        Dim pintBlock As Short
        Dim objForm0 As New clsBlockCtrl
        Dim objForm1 As New clsBlockCtrl

        pintBlock = pobjAdvSelect.pshtSelctBlock
        objForm0 = pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock).Clone
        objForm1 = pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock - 1).Clone
        pobjAdvForm.pobjBlock(pintBlock) = objForm1
        pobjAdvForm.pobjBlock(pintBlock - 1) = objForm0
        ' Both swapped positions have their layout reset, then SetLayoutBlock refreshes all
        ' blocks.
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, pintBlock)
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, pintBlock - 1)
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Swaps the selected block with the one below it, using clones of both, and leaves the
    ''' selection as it was. The selected index must be below the array's upper bound, or the index
    ''' one past it is out of range.
    ''' </summary>
    Public Sub BlockDown(ByVal vobjGraphics As Drawing.Graphics)
        Dim pintBlock As Short
        Dim objForm0 As New clsBlockCtrl
        Dim objForm1 As New clsBlockCtrl

        pintBlock = pobjAdvSelect.pshtSelctBlock
        objForm0 = pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock).Clone
        objForm1 = pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock + 1).Clone
        pobjAdvForm.pobjBlock(pintBlock) = objForm1
        pobjAdvForm.pobjBlock(pintBlock + 1) = objForm0
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, pintBlock)
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, pintBlock + 1)
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Appends a new line to the selected multi-line block; other block types get no line.
    ''' LineCount gives the next index, which is the array length, or 1 when the array is Nothing.
    ''' </summary>
    Public Sub AddLine(ByVal vshtLineType As Short)

        Dim shtblock As Short
        Dim strLine As String = ""
        Dim lngLine As Integer
        Dim blnFirst As Boolean = True
        Dim objLine As clsBlockMultiLine
        shtblock = pobjAdvSelect.pshtSelctBlock

        LineCount(pobjAdvForm.pobjBlock(shtblock), lngLine)

        Select Case pobjAdvForm.pobjBlock(shtblock).penumBlockType


            Case clsDefinition.enumBlockType.MultiLineBlock

                objLine = CType(pobjAdvForm.pobjBlock(shtblock).pobjBlock, clsBlockMultiLine)
                ' objLine and the With target are the same block object, so the ReDim through the
                ' With and the assignments through objLine act on one array.
                With CType(pobjAdvForm.pobjBlock(shtblock).pobjBlock, clsBlockMultiLine)
                    ReDim Preserve .pobjLine(lngLine)
                    If objLine.pobjLine(0) Is Nothing Then objLine.pobjLine(lngLine) = New clsMultiLineCtrl
                    ' The title uses pintControlIDCnt before incrementing it, whereas
                    ' MakeLineTitle increments first. With the counter at 5, this line is named
                    ' "項目5" and the counter moves to 6.
                    strLine = "項目" & pobjAdvForm.pintControlIDCnt.ToString
                    objLine.pobjLine(lngLine) = New clsMultiLineCtrl(strLine, CType(vshtLineType, clsDefinition.enumLineType), 1)
                    pobjAdvForm.pintControlIDCnt = pobjAdvForm.pintControlIDCnt + 1
                End With
        End Select

        ' One is added per line, the same per-line amount that AddBlockObj and DeleteBlock count
        ' for multi-line blocks.
        pobjAdvBlockLayout.pshtExpandCount = pobjAdvBlockLayout.pshtExpandCount + 1
        SetLayoutBlock()

    End Sub

    ''' <summary>
    ''' Pastes a copy of vobjLine as the new last line of the selected multi-line block. Cloning
    ''' keeps the caller's line unshared. Each control in the copy is checked first, so controls
    ''' whose titles or key IDs the clsMethod checks reject are given new ones.
    ''' </summary>
    Public Sub AddMultiLineObj(ByVal vobjLine As clsMultiLineCtrl)
        Dim idx, idx2, msgRet As Integer
        Dim objLine As clsMultiLineCtrl
        Dim shtBlock As Short
        Dim objJobNo As clsCtrlJobNo
        Dim objRef As clsCtrlReference
        shtBlock = pobjAdvSelect.pshtSelctBlock
        objLine = vobjLine.Clone(Of clsMultiLineCtrl)()
        ' msgRet receives the index the pasted line will occupy.
        LineCount(pobjAdvForm.pobjBlock(shtBlock), msgRet)
        ' Items are walked from 1, but controls from 0, so each item's slot-0 control is checked
        ' too. Dummy controls are skipped.
        For idx = 1 To UBound(objLine.pobjItem)
            For idx2 = 0 To UBound(objLine.pobjItem(idx).pobjControl)
                If objLine.pobjItem(idx).pobjControl(idx2).pshtType <> enumControlType.DummyControl Then
                    If Not clsMethod.CheckCtrlTitle(objLine.pobjItem(idx).pobjControl(idx2).pobjCtrl.pstrTitle) Then
                        ' Label controls keep their pasted title even when the title check fails.
                        If objLine.pobjItem(idx).pobjControl(idx2).pshtType <> enumControlType.LabelControl Then
                            objLine.pobjItem(idx).pobjControl(idx2).pobjCtrl.pstrTitle = MakeCtrlTitle(objLine.pobjItem(idx).pobjControl(idx2).pshtType)
                        End If
                    End If
                    ' A control with a rejected key ID is treated as new: its memory is reset and
                    ' its DB column names are cleared. It then takes pintCtrlKeyCount as its key
                    ' before the counter is incremented, so with the counter at 12 the key becomes
                    ' "12" and the counter 13.
                    If Not clsMethod.mCheckCtrlID(objLine.pobjItem(idx).pobjControl(idx2).pstrCtrlKeyID) Then
                        objLine.pobjItem(idx).pobjControl(idx2).mResetMemory()
                        objLine.pobjItem(idx).pobjControl(idx2).pstrDBColumnName = ""
                        objLine.pobjItem(idx).pobjControl(idx2).pstrDBSubColumnName = ""
                        objLine.pobjItem(idx).pobjControl(idx2).pstrCtrlKeyID = pobjAdvForm.pintCtrlKeyCount.ToString

                        pobjAdvForm.pintCtrlKeyCount = pobjAdvForm.pintCtrlKeyCount + 1

                        ' Type-specific settings are reset as well. A job-number control's
                        ' conversion flag is turned off, and a reference control's table index
                        ' goes back to 0.
                        If objLine.pobjItem(idx).pobjControl(idx2).pshtType = enumControlType.JobNoControl Then
                            objJobNo = CType(objLine.pobjItem(idx).pobjControl(idx2).pobjCtrl, clsCtrlJobNo)
                            objJobNo.pblnConvertFlag = False
                        ElseIf objLine.pobjItem(idx).pobjControl(idx2).pshtType = enumControlType.ReferenceControl Then
                            objRef = CType(objLine.pobjItem(idx).pobjControl(idx2).pobjCtrl, clsCtrlReference)
                            objRef.pintTableIndex = 0
                        End If

                    End If
                End If
            Next

        Next

        Select Case pobjAdvForm.pobjBlock(shtBlock).penumBlockType


            Case clsDefinition.enumBlockType.MultiLineBlock

                With CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
                    ReDim Preserve .pobjLine(msgRet)
                    .pobjLine(msgRet) = objLine
                End With

        End Select
        pobjAdvBlockLayout.pshtExpandCount = pobjAdvBlockLayout.pshtExpandCount + 1
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Removes the selected line from the selected block by rebuilding a clone of the block. The
    ''' clone's line array starts with a new "ダミー" dummy line in slot 0, and the other lines are
    ''' copied in with later ones shifted down by one. The clone is then put back at the block's
    ''' index. Only the MultiLine case of vshtLineType is handled.
    ''' </summary>
    Public Sub DeleteLine(ByVal vshtLineType As Short, ByVal vobjGraphics As Drawing.Graphics)

        Dim idx As Short
        Dim objForm As New clsBlockCtrl
        Dim objLine, objBkLine As clsBlockMultiLine
        Dim blnFlg As Boolean = False
        Dim shtblock As Short
        Dim shtLine As Short
        shtblock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        objForm = pobjAdvForm.pobjBlock(shtblock).Clone
        objBkLine = CType(pobjAdvForm.pobjBlock(shtblock).pobjBlock, clsBlockMultiLine)
        objLine = CType(objForm.pobjBlock, clsBlockMultiLine)
        objLine.pobjLine = Nothing
        Select Case vshtLineType

            Case clsDefinition.enumLineType.MultiLine
                With CType(objForm.pobjBlock, clsBlockMultiLine)
                    ReDim Preserve .pobjLine(0)
                    objLine.pobjLine(0) = New clsMultiLineCtrl("ダミー", clsDefinition.enumLineType.DummyLine, 1)

                    For idx = 1 To CType(UBound(objBkLine.pobjLine), Short)

                        If Not blnFlg And idx = shtLine Then
                            blnFlg = True
                        ElseIf Not blnFlg Then
                            ReDim Preserve .pobjLine(idx)
                            objLine.pobjLine(idx) = objBkLine.pobjLine(idx)
                        ElseIf blnFlg Then
                            ReDim Preserve .pobjLine(idx - 1)
                            objLine.pobjLine(idx - 1) = objBkLine.pobjLine(idx)
                        End If

                    Next idx

                End With


        End Select

        pobjAdvForm.pobjBlock(shtblock) = objForm
        ' Undoes the single count added by AddLine or AddMultiLineObj. Only this block's layout is
        ' reset, since no block changes position.
        pobjAdvBlockLayout.pshtExpandCount = pobjAdvBlockLayout.pshtExpandCount - 1
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, shtblock)
        SetLayoutBlock()

    End Sub

    ''' <summary>
    ''' Swaps the selected line with the one above it, using clones; only the MultiLine case is
    ''' handled. The selected line must be 2 or more so the slot-0 dummy line is not moved. The
    ''' selection itself is not updated.
    ''' </summary>
    Public Sub LineUp(ByVal vshtLineType As Short, ByVal vobjGraphics As Drawing.Graphics)
        Dim shtBlock As Short
        Dim shtLine As Short

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine

        Select Case vshtLineType


            Case clsDefinition.enumLineType.MultiLine
                Dim objLine0 As New clsMultiLineCtrl
                Dim objLine1 As New clsMultiLineCtrl
                Dim objline As clsBlockMultiLine

                objline = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
                objLine0 = objline.pobjLine(shtLine).Clone(Of clsMultiLineCtrl)()
                objLine1 = objline.pobjLine(shtLine - 1).Clone(Of clsMultiLineCtrl)()
                objline.pobjLine(shtLine) = objLine1
                objline.pobjLine(shtLine - 1) = objLine0
        End Select

        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, shtBlock)
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Swaps the selected line with the one below it, using clones. The selected line must be below
    ''' the line array's upper bound. Only the selected block's layout is reset.
    ''' </summary>
    Public Sub LineDown(ByVal vshtLineType As Short, ByVal vobjGraphics As Drawing.Graphics)

        Dim shtBlock As Short
        Dim shtLine As Short
        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine

        Select Case vshtLineType


            Case clsDefinition.enumLineType.MultiLine
                Dim objLine0 As New clsMultiLineCtrl
                Dim objLine1 As New clsMultiLineCtrl
                Dim objline As clsBlockMultiLine
                objline = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
                objLine0 = objline.pobjLine(shtLine).Clone(Of clsMultiLineCtrl)()
                objLine1 = objline.pobjLine(shtLine + 1).Clone(Of clsMultiLineCtrl)()
                objline.pobjLine(shtLine) = objLine1
                objline.pobjLine(shtLine + 1) = objLine0
        End Select
        pobjAdvBlockLayout.mReSetLayoutBlock(vobjGraphics, shtBlock)
        SetLayoutBlock()
    End Sub

#Region "MultiLine"
    ''' <summary>
    ''' Appends a new "ダミー" item to the selected line. With an existing item array, the new index is
    ''' its length. With none, the index is 1 and the ReDim creates slots 0 and 1, leaving slot 0
    ''' empty.
    ''' </summary>
    Public Sub AddItem()
        Dim intItem As Integer
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim objMulti As clsBlockMultiLine
        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        objMulti = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
        If Not objMulti.pobjLine(shtLine).pobjItem Is Nothing Then
            intItem = objMulti.pobjLine(shtLine).pobjItem.Length
        Else
            intItem = 1
        End If
        ReDim Preserve objMulti.pobjLine(shtLine).pobjItem(intItem)
        objMulti.pobjLine(shtLine).pobjItem(intItem) = New clsMultiLine("ダミー")
        SetLayoutBlock()
    End Sub


    ''' <summary>
    ''' Removes item vshtItem from the selected line by moving every later item down one slot and
    ''' then trimming the last slot. Example: with items 1 to 4, removing 2 puts item 3 in slot 2
    ''' and item 4 in slot 3, and the array shrinks to 0 to 3. Removing the last item copies nothing
    ''' and only trims.
    ''' </summary>
    Public Sub DeleteItem(ByVal vshtItem As Short)
        Dim intItem As Integer
        Dim idx As Short
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim objMulti As clsBlockMultiLine

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        objMulti = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
        If Not objMulti.pobjLine(shtLine).pobjItem Is Nothing Then
            intItem = UBound(objMulti.pobjLine(shtLine).pobjItem)

            For idx = 1 To intItem - 1
                If vshtItem <= idx Then
                    objMulti.pobjLine(shtLine).pobjItem(idx) = objMulti.pobjLine(shtLine).pobjItem(idx + 1)
                End If
            Next
        End If
        intItem = intItem - 1
        ReDim Preserve objMulti.pobjLine(shtLine).pobjItem(intItem)
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Appends a new control of the given type to the selected multi-line item, at an index equal
    ''' to the control array's length, so the array must already exist. SetRW then gives the new
    ''' control the item's read/write setting along with the others.
    ''' </summary>
    Public Sub AddMultiLineCtrl(ByVal vshtCtrlType As Short)
        Dim intCtrl As Integer
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        Dim objMulti As New clsMultiLine
        Dim objLineCtrl As clsBlockMultiLine
        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        objLineCtrl = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
        objMulti = CType(objLineCtrl.pobjLine(shtLine).pobjItem(shtItem), clsMultiLine)

        intCtrl = objMulti.pobjControl.Length
        ReDim Preserve objMulti.pobjControl(intCtrl)
        objMulti.pobjControl(intCtrl) = New clsControl(vshtCtrlType, "")
        SetRW()
        SetLayoutBlock()
    End Sub
#End Region

#Region "DetailCtrl"
    ''' <summary>
    ''' Appends a new control to the selected detail column. DetailCtrlCount returns the array
    ''' length, or 1 for a column without controls. Only detail columns get a control; for a total
    ''' column the count stays 0 and nothing is added, though SetRW and SetLayoutBlock still run.
    ''' </summary>
    Public Sub AddDetailCtrl(ByVal vshtCtrlType As Short)
        Dim intCtrl As Integer
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim objColumn As New clsColumnCtrl
        Dim objDetailCtrl As clsBlockDetail

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        objDetailCtrl = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockDetail)
        objColumn = CType(objDetailCtrl.pobjColumn(shtLine), clsColumnCtrl)

        DetailCtrlCount(objColumn, intCtrl)

        Select Case objColumn.pshtType
            Case clsDefinition.enumLineType.DetailColumn

                ReDim Preserve CType(objColumn.pobjColumn, clsColumn).pobjControl(intCtrl)
                If objColumn.pobjColumn.pobjControl(intCtrl) Is Nothing Then
                    objColumn.pobjColumn.pobjControl(intCtrl) = New clsControl(0, "")
                End If
                CType(objColumn.pobjColumn, clsColumn).pobjControl(intCtrl) = New clsControl(vshtCtrlType, "")
        End Select


        ' SetRW copies the column's read/write setting into all of its controls, including the one
        ' just added.
        SetRW()
        SetLayoutBlock()
    End Sub

    ''' <summary>
    ''' Pastes a copy of vobjCtrl as the last control of the selected multi-line item, after the
    ''' same title and key checks that AddMultiLineObj applies. Unlike there, label controls are not
    ''' exempt from retitling. A drop-down's master configuration also receives the control's new
    ''' title and key.
    ''' </summary>
    Public Sub AddMultiLineCtrlObj(ByVal vobjCtrl As clsControl)

        Dim idx As Integer
        Dim objCtrl As clsControl
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        Dim objMulti As New clsMultiLine
        Dim objLineCtrl As clsBlockMultiLine
        Dim objDrop As clsCtrlDrop
        Dim objJobNo As clsCtrlJobNo
        Dim objRef As clsCtrlReference

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        objCtrl = vobjCtrl.Clone
        If objCtrl.pshtType <> enumControlType.DummyControl Then
            If Not clsMethod.CheckCtrlTitle(objCtrl.pobjCtrl.pstrTitle) Then
                objCtrl.pobjCtrl.pstrTitle = MakeCtrlTitle(objCtrl.pshtType)
                If objCtrl.pshtType = enumControlType.DropDownListControl Then
                    objDrop = CType(objCtrl.pobjCtrl, clsCtrlDrop)
                    If Not objDrop.pobjMasterConfig Is Nothing Then
                        objDrop.pobjMasterConfig.pstrTitle = objCtrl.pobjCtrl.pstrTitle
                    End If
                End If
            End If
            If Not clsMethod.mCheckCtrlID(objCtrl.pstrCtrlKeyID) Then
                objCtrl.mResetMemory()
                objCtrl.pstrDBColumnName = ""
                objCtrl.pstrDBSubColumnName = ""
                objCtrl.pstrCtrlKeyID = pobjAdvForm.pintCtrlKeyCount.ToString

                pobjAdvForm.pintCtrlKeyCount = pobjAdvForm.pintCtrlKeyCount + 1
                If objCtrl.pshtType = enumControlType.DropDownListControl Then
                    objDrop = CType(objCtrl.pobjCtrl, clsCtrlDrop)
                    If Not objDrop.pobjMasterConfig Is Nothing Then
                        objDrop.pobjMasterConfig.pstrCtrlKeyID = objCtrl.pstrCtrlKeyID
                    End If
                ElseIf objCtrl.pshtType = enumControlType.JobNoControl Then
                    objJobNo = CType(objCtrl.pobjCtrl, clsCtrlJobNo)
                    objJobNo.pblnConvertFlag = False
                ElseIf objCtrl.pshtType = enumControlType.ReferenceControl Then
                    objRef = CType(objCtrl.pobjCtrl, clsCtrlReference)
                    objRef.pintTableIndex = 0
                End If

            End If
        End If
        objLineCtrl = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
        objMulti = CType(objLineCtrl.pobjLine(shtLine).pobjItem(shtItem), clsMultiLine)
        ' MultiCtrlCount returns the control array's length, or 1 when it is Nothing, as the index
        ' to append at.
        MultiCtrlCount(objMulti, idx)
        ReDim Preserve objMulti.pobjControl(idx)
        objMulti.pobjControl(idx) = objCtrl
        SetLayoutBlock()
    End Sub

#End Region

#Region "DeleteCtrl"
    ''' <summary>
    ''' Removes the selected control from the selected multi-line item by rebuilding a clone of the
    ''' item. The clone gets a fresh placeholder control in slot 0, and the other controls are
    ''' copied across with later ones shifted down by one. The clone then replaces the item.
    ''' </summary>
    Public Sub DeleteMultiLineCtrl()
        Dim idx As Short
        Dim blnFlg As Boolean
        Dim pintCtrl As Short
        Dim shtBlock As Short
        Dim shtLine As Short
        Dim shtItem As Short
        blnFlg = False
        Dim objForm As New clsMultiLine
        Dim objLineMulti As clsBlockMultiLine

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        shtItem = pobjAdvSelect.pshtSelectLineItem
        objLineMulti = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockMultiLine)
        objForm = objLineMulti.pobjLine(shtLine).pobjItem(shtItem).Clone(Of clsMultiLine)()
        objForm.pobjControl = Nothing
        ' pshtSelectCtrl counts real controls from 0, while the array keeps its placeholder at 0,
        ' so the slot to drop is one higher: a selection of 0 removes slot 1.
        pintCtrl = pobjAdvSelect.pshtSelectCtrl + 1
        ReDim Preserve objForm.pobjControl(0)
        objForm.pobjControl(0) = New clsControl(0, "")
        For idx = 1 To CType(UBound(objLineMulti.pobjLine(shtLine).pobjItem(shtItem).pobjControl), Short)
            If Not blnFlg And idx = pintCtrl Then
                blnFlg = True
            ElseIf Not blnFlg Then
                ReDim Preserve objForm.pobjControl(idx)
                objForm.pobjControl(idx) = objLineMulti.pobjLine(shtLine).pobjItem(shtItem).pobjControl(idx)
            ElseIf blnFlg Then
                ReDim Preserve objForm.pobjControl(idx - 1)
                objForm.pobjControl(idx - 1) = objLineMulti.pobjLine(shtLine).pobjItem(shtItem).pobjControl(idx)
            End If
        Next idx
        objLineMulti.pobjLine(shtLine).pobjItem(shtItem) = objForm
        SetLayoutBlock()
    End Sub


    ''' <summary>
    ''' Removes the selected control from the selected detail column with the same rebuild as
    ''' DeleteMultiLineCtrl. It works on a clone of the column and writes the clone back at the
    ''' selected line.
    ''' </summary>
    Public Sub DeleteDetailCtrl()
        Dim idx As Short
        Dim blnFlg As Boolean

        Dim shtBlock As Short
        Dim shtLine As Short
        Dim pintCtrl As Short

        blnFlg = False
        Dim objForm As New clsColumnCtrl
        Dim objDetail As clsBlockDetail
        Dim objColumn As clsColumn

        shtBlock = pobjAdvSelect.pshtSelctBlock
        shtLine = pobjAdvSelect.pshtSelectLine
        objDetail = CType(pobjAdvForm.pobjBlock(shtBlock).pobjBlock, clsBlockDetail)
        objForm = objDetail.pobjColumn(shtLine).Clone(Of clsColumnCtrl)()

        objForm.pobjColumn.pobjControl = Nothing
        pintCtrl = pobjAdvSelect.pshtSelectCtrl + 1
        ' The control array is resized through objColumn but written through objForm.pobjColumn,
        ' so both must refer to the same column object.
        objColumn = objForm.pobjColumn
        ReDim Preserve objColumn.pobjControl(0)
        objForm.pobjColumn.pobjControl(0) = New clsControl(0, "")

        For idx = 1 To CType(UBound(objDetail.pobjColumn(shtLine).pobjColumn.pobjControl), Short)
            If Not blnFlg And idx = pintCtrl Then
                blnFlg = True
            ElseIf Not blnFlg Then
                objColumn = objForm.pobjColumn
                ReDim Preserve objColumn.pobjControl(idx)
                objForm.pobjColumn.pobjControl(idx) = objDetail.pobjColumn(shtLine).pobjColumn.pobjControl(idx)
            ElseIf blnFlg Then
                objColumn = objForm.pobjColumn
                ReDim Preserve objColumn.pobjControl(idx - 1)
                objForm.pobjColumn.pobjControl(idx - 1) = objDetail.pobjColumn(shtLine).pobjColumn.pobjControl(idx)
            End If
        Next idx

        objDetail.pobjColumn(shtLine) = objForm
        SetLayoutBlock()

    End Sub
#End Region

    ''' <summary>
    ''' フォームのコントロールに、並び順の番号でHTMLのIDとDBカラムを振ります（登録前に行う）。
    ''' カラム名が使用済みの場合、SetColumnID が番号を進め、以降のコントロールはその続きを使います。
    ''' </summary>
    Public Sub SetControlID()
        Dim intIndex As Integer = 1
        ' The numbers come from position, so moving or deleting anything before running this
        ' changes the IDs of the controls that follow it.
        For Each objControl As clsControl In pobjAdvForm.GetControls(False)
            objControl.SetHTMLControlID(intIndex)
            objControl.SetColumnID(intIndex)
            intIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the layout objects and clears parent-block references across the whole form. Each
    ''' mutating method above calls it as its last step.
    ''' </summary>
    Public Sub SetLayoutBlock()
        Dim idx As Integer

        ' With no layout blocks, the first pass is skipped and only the reference clearing below
        ' runs.
        If pobjAdvBlockLayout.pobjBlock Is Nothing Then

        Else
            With pobjAdvBlockLayout

                ' The loop runs over the layout's block indexes but reads block types from
                ' pobjAdvForm at the same index, so the form must have at least as many blocks as
                ' the layout. Label blocks also reset their parent link, and every layout block
                ' resets its memory.
                For idx = 1 To UBound(.pobjBlock) Step 1

                    Select Case pobjAdvForm.pobjBlock(idx).penumBlockType

                        Case clsDefinition.enumBlockType.LabelBlock
                            CType(.pobjBlock(idx).pobjBlock, clsAdvBlockLabel).mResetParentEntBlock()
                        Case clsDefinition.enumBlockType.DetailBlock
                        Case clsDefinition.enumBlockType.MultiLineBlock

                    End Select

                    .pobjBlock(idx).mResetMemory()
                Next idx
            End With
        End If

        Dim block As clsBlockCtrl
        ' Every block, slot 0 included, must be non-null and have a non-null pobjBlock, since both
        ' are read for each entry. Detail tallies lose their parent block reference here.
        For Each block In pobjAdvForm.pobjBlock
            If block.penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                Dim detail As clsBlockDetail = CType(block.pobjBlock, Entity.Block.clsBlockDetail)
                If detail.pobjDetailTally IsNot Nothing Then
                    detail.pobjDetailTally.pobjParentBlock = Nothing
                End If
            End If
            ' The Where filters skip null lines, items and controls. Each line's item array and
            ' each item's control array must still exist, because Where throws
            ' ArgumentNullException on Nothing.
            If block.pobjBlock.pobjLine IsNot Nothing Then
                Dim vLinecls As clsLineCtrlBase
                Dim vItemcls As clsItemBase
                Dim vCtrlcls As clsControl
                For Each vLinecls In block.pobjBlock.pobjLine.Where(Function(p) Not p Is Nothing)
                    For Each vItemcls In vLinecls.pobjItem.Where(Function(p) Not p Is Nothing)
                        For Each vCtrlcls In vItemcls.pobjControl.Where(Function(p) Not p Is Nothing)
                            vCtrlcls.pobjParentBlock = Nothing
                        Next
                    Next
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Gives the index at which AddBlockObj appends: the array length, or 1 when there is no array,
    ''' which leaves slot 0 for the dummy block.
    ''' </summary>
    Private Sub BlockCount(ByVal vobjForm As clsForm, ByRef rintCount As Integer)
        If pobjAdvForm.pobjBlock Is Nothing Then

            rintCount = 1
        Else

            rintCount = pobjAdvForm.pobjBlock.Length
        End If
    End Sub

    ''' <summary>
    ''' Gives the next line index for a multi-line block in the same way. For any other block type,
    ''' rintCount is left as passed in.
    ''' </summary>
    Private Sub LineCount(ByVal vobjBlock As clsBlockCtrl, ByRef rintCount As Integer)

        Select Case vobjBlock.penumBlockType
            Case clsDefinition.enumBlockType.MultiLineBlock
                If CType(vobjBlock.pobjBlock, clsBlockMultiLine).pobjLine Is Nothing Then
                    rintCount = 1
                Else
                    rintCount = CType(vobjBlock.pobjBlock, clsBlockMultiLine).pobjLine.Length
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Gives the next control index for a multi-line item: 3 for an array holding slots 0 to 2, or
    ''' 1 when there is none.
    ''' </summary>
    Private Sub MultiCtrlCount(ByVal vobjLine As clsMultiLine, ByRef rintCount As Integer)

        If vobjLine.pobjControl Is Nothing Then
            rintCount = 1
        Else
            rintCount = vobjLine.pobjControl.Length

        End If

    End Sub

    ''' <summary>
    ''' Gives the next control index for a detail column in the same way. A total column leaves
    ''' rintCount untouched.
    ''' </summary>
    Private Sub DetailCtrlCount(ByVal vobjColumn As clsColumnCtrl, ByRef rintCount As Integer)

        Select Case vobjColumn.pshtType
            Case clsDefinition.enumLineType.DetailColumn
                If CType(vobjColumn.pobjColumn, clsColumn).pobjControl Is Nothing Then
                    rintCount = 1
                Else
                    rintCount = CType(vobjColumn.pobjColumn, clsColumn).pobjControl.Length
                End If
            Case clsDefinition.enumLineType.TotalColumn
        End Select

    End Sub

End Class
End Namespace
