' Keeps the editor's vertical stack of layout blocks (label, multi-line and detail) and the Y
' positions that tie them together. Blocks live in a 1-based array whose slot 0 holds a dummy
' control, and the block count matches the array's upper bound. New blocks go 5 units below the
' last one, and adding, removing or resizing a block moves every later block by the same amount so
' the gaps stay fixed. mReCreateLayoutBlock and mReSetLayoutBlock rebuild layout blocks from the
' entity blocks in pobjAdvForm, run each block's pLayout and pass the returned height change to
' ChangeBlock. Hit tests write the chosen block into the shared pobjAdvSelect, and the layout
' round-trips through XML serialization via its three public properties.
#Region " 参照 "
Imports System.Xml.Serialization
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.View.Block
#End Region

<Serializable(), _
 XmlRoot("clsAdvBlockLayout")> _
Public Class clsAdvBlockLayout

    ''' <summary>
    ''' Index 0 is the placeholder made by AddDummyCtrl; real blocks sit at 1 to _pshtBlockCount, in
    ''' top-to-bottom order.
    ''' </summary>
    Private _pobjBlock() As clsAdvBlockCtrl
    ''' <summary>
    ''' Number of real blocks, which is also the highest used index in _pobjBlock. Every method that
    ''' adds or removes a block changes this count and then ReDims the array to it.
    ''' </summary>
    Private _pshtBlockCount As Short = 0
    ''' <summary>
    ''' Carried through XML serialization with the blocks.
    ''' </summary>
    Private _pshtExpandCount As Short = 0

    ''' <summary>
    ''' The serialized array includes the slot 0 dummy, so a reloaded layout keeps the same 1-based
    ''' indexing.
    ''' </summary>
    <XmlElement("pobjBlock")> _
    Public Property pobjBlock() As clsAdvBlockCtrl()
        Get
            pobjBlock = _pobjBlock
        End Get
        Set(ByVal Value() As clsAdvBlockCtrl)
            _pobjBlock = Value
        End Set
    End Property

    <XmlElement("pshtBlockCount")> _
    Public Property pshtBlockCount() As Short
        Get
            pshtBlockCount = _pshtBlockCount
        End Get
        Set(ByVal Value As Short)
            _pshtBlockCount = Value
        End Set
    End Property

    <XmlElement("pshtExpandCount")> _
    Public Property pshtExpandCount() As Short
        Get
            pshtExpandCount = _pshtExpandCount
        End Get
        Set(ByVal Value As Short)
            _pshtExpandCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Makes sure slot 0 holds a dummy control (kind 0) before a real block is appended at index 1
    ''' or above. If the array already has a non-empty slot 0, nothing changes.
    ''' </summary>
    Public Sub AddDummyCtrl()
        If _pobjBlock Is Nothing Then
            ' ReDim Preserve on a Nothing array creates a one-element array, giving slot 0 a place
            ' to live.
            ReDim Preserve _pobjBlock(0)
            _pobjBlock(0) = New clsAdvBlockCtrl
            _pobjBlock(0).pshtKind = 0
            _pobjBlock(0).pobjBlock = New clsAdvBlockDummy
        ElseIf _pobjBlock(0) Is Nothing Then
            ReDim Preserve _pobjBlock(0)
            _pobjBlock(0) = New clsAdvBlockCtrl
            _pobjBlock(0).pshtKind = 0
            _pobjBlock(0).pobjBlock = New clsAdvBlockDummy
        End If
    End Sub

    ''' <summary>
    ''' Throws away the current layout and rebuilds one layout block for each entity block in
    ''' pobjAdvForm, in the same order, so layout index N matches form index N. Each multi-line or
    ''' detail block is reset to its entity's shape, then laid out with formGraphics. Any height
    ''' change reported by pLayout is pushed down to the blocks that follow through ChangeBlock.
    ''' </summary>
    Public Sub mReCreateLayoutBlock(ByVal formGraphics As Drawing.Graphics)
        Dim clsBlockBase As clsBlockCtrl
        Dim wintBlockCnt As Integer
        Dim wobjMultiLineEntBlock As clsBlockMultiLine
        Dim wobjAdvMultiLine As clsAdvBlockMultiLine
        Dim wshtLine As Short
        Dim wshtColumn As Short

        Dim wobjDetailEntBlock As clsBlockDetail
        Dim wobjDetailBlockLine As clsAdvDetailBlockLine
        Dim wshtFindWidth As Short
        Dim wshtFindHeight As Short

        ' Clearing the array and count makes the first AddBlock start again at Y = 5 and recreate
        ' the dummy slot.
        _pobjBlock = Nothing
        _pshtBlockCount = 0

        ' Form blocks are read from index 1, matching the 1-based layout array, so each AddBlock
        ' puts its new block at the same index wintBlockCnt.
        For wintBlockCnt = 1 To UBound(pobjAdvForm.pobjBlock)
            clsBlockBase = pobjAdvForm.pobjBlock(wintBlockCnt)
            With clsBlockBase
                If .penumBlockType = clsDefinition.enumBlockType.LabelBlock Then
                    Me.AddBlock(clsDefinition.enumBlockType.LabelBlock)

                ElseIf clsBlockBase.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
                    Me.AddBlock(clsDefinition.enumBlockType.MultiLineBlock)
                    wobjMultiLineEntBlock = CType(clsBlockBase.pobjBlock, clsBlockMultiLine)

                    ' AddBlock has just appended the new block, so the last element is the one to
                    ' reset to the entity's line upper bound.
                    wobjAdvMultiLine = CType(pobjBlock(UBound(pobjBlock)).pobjBlock, clsAdvBlockMultiLine)
                    wobjAdvMultiLine.mReset(UBound(clsBlockBase.pobjBlock.pobjLine))
                    wshtLine = 0
                    wshtColumn = 0
                    With pobjAdvBlockLayout
                        wobjMultiLineEntBlock = pobjAdvForm.pobjBlock(wintBlockCnt).pobjBlock
                        ' pLayout returns through ByRef wshtLine and wshtColumn; wshtColumn is
                        ' passed to ChangeBlock as the height delta, which grows this block and
                        ' moves later ones.
                        If pobjAdvBlockLayout.pobjBlock(wintBlockCnt).pobjBlock.pLayout(formGraphics, wobjMultiLineEntBlock.pshtTitleSize, wobjMultiLineEntBlock.pshtInputSize, wobjMultiLineEntBlock.pshtSize, wshtLine, wshtColumn) Then
                            .ChangeBlock(wintBlockCnt, wshtColumn)
                        End If
                    End With
                ElseIf .penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                    Me.AddBlock(clsDefinition.enumBlockType.DetailBlock)
                    wobjDetailEntBlock = CType(clsBlockBase.pobjBlock, clsBlockDetail)

                    wobjDetailBlockLine = CType(pobjBlock(UBound(pobjBlock)).pobjBlock, clsAdvDetailBlockLine)
                    ' The detail block is reset from the entity's column upper bound and its line
                    ' count before layout, so pLayout measures the real shape and not the 5-by-5
                    ' default from AddBlock.
                    wobjDetailBlockLine.mReset(UBound(clsBlockBase.pobjBlock.pobjColumn), wobjDetailEntBlock.pintLineCount)

                    wshtFindWidth = 0
                    wshtFindHeight = 0
                    With pobjAdvBlockLayout
                        ' The block's current width and height are given as input; wshtFindHeight
                        ' comes back as the height change used to shift the blocks below.
                        If pobjAdvBlockLayout.pobjBlock(wintBlockCnt).pobjBlock.pLayout(formGraphics, pobjAdvBlockLayout.pobjBlock(wintBlockCnt).pobjBlock.pshtWidth, pobjAdvBlockLayout.pobjBlock(wintBlockCnt).pobjBlock.pshtHeight, wshtFindWidth, wshtFindHeight) Then
                            .ChangeBlock(wintBlockCnt, wshtFindHeight)
                        End If
                    End With
                    pobjAdvSelect.pSelectCls()
                End If
            End With
        Next wintBlockCnt
    End Sub

    ''' <summary>
    ''' Rebuilds a single block in place, for example after its entity's properties change. A fresh
    ''' layout object of the entity's type is made at the old block's X, Y, width and height and put
    ''' in the same slot. It is then re-linked with mResetParentEntBlock, laid out again, and
    ''' ChangeBlock applies any height change to the blocks below.
    ''' </summary>
    Public Sub mReSetLayoutBlock(ByVal formGraphics As Graphics, ByVal vintBlockNumber As Integer)
        Dim wshtSize As Short, wshtFindLine As Short
        Dim clsBlockBase As clsBlockCtrl

        clsBlockBase = pobjAdvForm.pobjBlock(vintBlockNumber)
        With clsBlockBase
            If .penumBlockType = clsDefinition.enumBlockType.LabelBlock Then
                Dim wobjLabelEntBlock As clsBlockLabel
                Dim wobjLabelBlock As clsAdvBlockLabel

                wobjLabelEntBlock = clsBlockBase.pobjBlock
                wobjLabelBlock = New clsAdvBlockLabel
                ' The new label object starts from the old one's rectangle, so the block keeps its
                ' position in the stack.
                wobjLabelBlock.mInit(Me.pobjBlock(vintBlockNumber).pobjBlock.pshtX, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtY, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtWidth, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtHeight)
                Me.pobjBlock(vintBlockNumber).pobjBlock = wobjLabelBlock
                wobjLabelBlock.mResetParentEntBlock()

                wshtSize = 0 : wshtFindLine = 0
                If pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pLayout(formGraphics, pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pshtWidth, pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pshtHeight, wshtSize, wshtFindLine) Then
                    pobjAdvBlockLayout.ChangeBlock(vintBlockNumber, wshtFindLine)
                End If

            ElseIf .penumBlockType = clsDefinition.enumBlockType.MultiLineBlock Then
                Dim wobjMultiLineEntBlock As clsBlockMultiLine
                Dim wobjAdvMultiLineBlock As clsAdvBlockMultiLine
                Dim wobjEntBlock As clsBlockMultiLine

                wobjMultiLineEntBlock = CType(clsBlockBase.pobjBlock, clsBlockMultiLine)
                wobjAdvMultiLineBlock = New clsAdvBlockMultiLine
                ' The line argument is pobjLine.Length - 2, which is the upper bound minus one;
                ' for example a pobjLine of Length 5 gives 3.
                wobjAdvMultiLineBlock.mInit(Me.pobjBlock(vintBlockNumber).pobjBlock.pshtX, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtY, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtWidth, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtHeight, CShort(clsBlockBase.pobjBlock.pobjLine.Length - 2))
                Me.pobjBlock(vintBlockNumber).pobjBlock = wobjAdvMultiLineBlock
                wobjAdvMultiLineBlock.mResetParentEntBlock()
                ' mReset runs after mResetParentEntBlock so the reset works on the newly linked
                ' block with the entity's current line upper bound.
                wobjAdvMultiLineBlock.mReset(UBound(clsBlockBase.pobjBlock.pobjLine))

                wshtSize = 0 : wshtFindLine = 0
                wobjEntBlock = CType(pobjAdvForm.pobjBlock(vintBlockNumber).pobjBlock, clsBlockMultiLine)
                ' Title, input and item sizes come from the form entity, read straight from
                ' pobjAdvForm at the same index.
                If pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pLayout(formGraphics, wobjEntBlock.pshtTitleSize, wobjEntBlock.pshtInputSize, wobjEntBlock.pshtSize, wshtSize, wshtFindLine) Then
                    pobjAdvBlockLayout.ChangeBlock(vintBlockNumber, wshtFindLine)
                End If

            ElseIf .penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                Dim wobjDetailEntBlock As clsBlockDetail
                Dim wobjDetailAdvBlock As clsAdvDetailBlockLine

                wobjDetailEntBlock = CType(clsBlockBase.pobjBlock, clsBlockDetail)
                wobjDetailAdvBlock = New clsAdvDetailBlockLine
                ' Takes the same line-count argument as the multi-line case (Length - 2) plus the
                ' entity's pintLineCount narrowed with CShort.
                wobjDetailAdvBlock.mInit(Me.pobjBlock(vintBlockNumber).pobjBlock.pshtX, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtY, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtWidth, Me.pobjBlock(vintBlockNumber).pobjBlock.pshtHeight, CShort(clsBlockBase.pobjBlock.pobjLine.Length - 2), CShort(DirectCast(clsBlockBase.pobjBlock, clsBlockDetail).pintLineCount))
                Me.pobjBlock(vintBlockNumber).pobjBlock = wobjDetailAdvBlock
                wobjDetailAdvBlock.mResetParentEntBlock()
                wobjDetailAdvBlock.mReset(UBound(clsBlockBase.pobjBlock.pobjColumn), wobjDetailEntBlock.pintLineCount)

                wshtSize = 0 : wshtFindLine = 0
                If pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pLayout(formGraphics, pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pshtWidth, pobjAdvBlockLayout.pobjBlock(vintBlockNumber).pobjBlock.pshtHeight, wshtSize, wshtFindLine) Then
                    pobjAdvBlockLayout.ChangeBlock(vintBlockNumber, wshtFindLine)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Appends a new block of the given type below the last one at X = 5 and returns True. An
    ''' unknown type adds nothing and returns False, though AddDummyCtrl has still been called.
    ''' </summary>
    Public Function AddBlock(ByVal vshtBlockType As Short) As Boolean
        Dim wblnResult As Boolean = False

        Dim wshtXPosition As Short = 5, wshtYPosition As Short, wshtWidth As Short, wshtHeight As Short
        ' The new top is the last block's Y plus its height plus a 5-unit gap. For example, a last
        ' block at Y 5 with height 84 gives 5 + 84 + 5 = 94; with no blocks it is 5.
        If _pshtBlockCount = 0 Then wshtYPosition = 5 Else wshtYPosition = CShort(_pobjBlock(_pshtBlockCount).pshtSetYPosition + _pobjBlock(_pshtBlockCount).pobjBlock.pshtHeight) + 5

        ' Called after the Y is worked out and before the array grows, so a first block always
        ' finds slot 0 ready.
        AddDummyCtrl()

        Select Case vshtBlockType
            Case clsDefinition.enumBlockType.LabelBlock                         'Label
                Dim wobjLabelBlock As clsAdvBlockLabel
                wshtWidth = ADV_EDIT_BATR_LABELWIDTH : wshtHeight = ADV_EDIT_BATR_LABELHEIGHT
                wobjLabelBlock = New clsAdvBlockLabel
                wobjLabelBlock.mInit(wshtXPosition, wshtYPosition, wshtWidth, wshtHeight)

                _pshtBlockCount += 1
                ' The array is grown to the new count, so the upper bound keeps matching
                ' _pshtBlockCount.
                ReDim Preserve _pobjBlock(pshtBlockCount)
                _pobjBlock(_pshtBlockCount) = New clsAdvBlockCtrl
                ' Real blocks are marked kind 1; only the slot 0 dummy has kind 0.
                _pobjBlock(_pshtBlockCount).pshtKind = 1
                _pobjBlock(_pshtBlockCount).pobjBlock = wobjLabelBlock
                _pobjBlock(_pshtBlockCount).pshtSetYPosition = wshtYPosition

                wblnResult = True

            Case clsDefinition.enumBlockType.DetailBlock                         'Detail
                Dim wobjDetailBlock As clsAdvDetailBlockLine
                wshtWidth = 758 : wshtHeight = 159
                wobjDetailBlock = New clsAdvDetailBlockLine
                ' A new detail block starts at 758 by 159 with the trailing arguments set to 5 and
                ' 5.
                wobjDetailBlock.mInit(wshtXPosition, wshtYPosition, wshtWidth, wshtHeight, 5, 5)

                _pshtBlockCount += 1
                ReDim Preserve _pobjBlock(pshtBlockCount)
                _pobjBlock(_pshtBlockCount) = New clsAdvBlockCtrl
                _pobjBlock(_pshtBlockCount).pshtKind = 1
                _pobjBlock(_pshtBlockCount).pobjBlock = wobjDetailBlock
                _pobjBlock(_pshtBlockCount).pshtSetYPosition = wshtYPosition

                wblnResult = True

            Case clsDefinition.enumBlockType.MultiLineBlock
                Dim wobjMultiLineBlock As clsAdvBlockMultiLine
                wshtWidth = ADV_EDIT_BATR_LINEWIDTH : wshtHeight = 84
                wobjMultiLineBlock = New clsAdvBlockMultiLine
                ' A new multi-line block starts at 84 high with 3 as its line argument.
                wobjMultiLineBlock.mInit(wshtXPosition, wshtYPosition, wshtWidth, wshtHeight, 3)

                _pshtBlockCount += 1
                ReDim Preserve _pobjBlock(pshtBlockCount)
                _pobjBlock(_pshtBlockCount) = New clsAdvBlockCtrl
                _pobjBlock(_pshtBlockCount).pshtKind = 1
                _pobjBlock(_pshtBlockCount).pobjBlock = wobjMultiLineBlock
                _pobjBlock(_pshtBlockCount).pshtSetYPosition = wshtYPosition

                wblnResult = True
        End Select

        Return wblnResult
    End Function

    ''' <summary>
    ''' Appends a copy of an existing block control (late-bound through Object) and moves it so it
    ''' sits under the current last block. The shift is target Y minus the source's Y; for example,
    ''' a target of 94 and a source at 200 give -106. The copy's rectangle and pshtSetYPosition are
    ''' then moved by -106 and end at 94.
    ''' </summary>
    Public Function AddBlockObject(ByRef robjBlock As Object) As Boolean
        Dim wblnResult As Boolean = False

        Dim wshtBlockSize As Short, wshtYPosition As Short = 5

        Dim wshtBlockYPosition As Short, wshtYmovePosition As Short
        If _pshtBlockCount = 0 Then wshtBlockYPosition = 5 Else wshtBlockYPosition = CShort(_pobjBlock(pshtBlockCount).pshtSetYPosition + pobjBlock(pshtBlockCount).pobjBlock.pshtHeight) + 5

        wshtYmovePosition = CShort(robjBlock.pshtSetYPosition)
        wshtBlockSize = CShort(wshtBlockYPosition - wshtYmovePosition)

        AddDummyCtrl()

        _pshtBlockCount += 1
        ReDim Preserve _pobjBlock(pshtBlockCount)
        _pobjBlock(pshtBlockCount) = New clsAdvBlockCtrl
        ' The slot gets its own new control filled by pCopy, so later moves change the copy's
        ' rectangle and not robjBlock's.
        _pobjBlock(pshtBlockCount).pCopy(robjBlock)

        ' mResetMemory runs on the copy before it is moved.
        _pobjBlock(pshtBlockCount).mResetMemory()
        _pobjBlock(pshtBlockCount).pobjBlock.pSetRect(0, wshtBlockSize)
        _pobjBlock(pshtBlockCount).pshtSetYPosition = CShort(_pobjBlock(pshtBlockCount).pshtSetYPosition + wshtBlockSize)
        wblnResult = True

        Return wblnResult
    End Function

    ''' <summary>
    ''' Removes a block and closes the gap it leaves. When a block follows it, each later block is
    ''' copied one slot up and moved up. The move is the distance between the deleted block's top
    ''' and the next block's top, i.e. its height plus the 5-unit gap. The result is always True,
    ''' even when there are no blocks.
    ''' </summary>
    Public Function DelBlock(ByVal vshtBlockCnt As Short) As Boolean
        Dim wintCnt As Short
        Dim wshtDelSize As Short

        If _pshtBlockCount > 0 Then
            If _pshtBlockCount > vshtBlockCnt Then
                ' A negative value. For example, block 2 at Y 94 and block 3 at Y 183 give -89, so
                ' block 3 moves to Y 94 in slot 2.
                wshtDelSize = CShort(_pobjBlock(vshtBlockCnt).pshtSetYPosition - _pobjBlock(vshtBlockCnt + 1).pshtSetYPosition)
                For wintCnt = vshtBlockCnt To _pshtBlockCount - 1
                    ' pCopy fills the control object already in the slot, so each slot keeps its
                    ' own instance while its contents move up.
                    _pobjBlock(wintCnt).pCopy(_pobjBlock(wintCnt + 1))
                    _pobjBlock(wintCnt).pobjBlock.pSetRect(0, wshtDelSize)
                    _pobjBlock(wintCnt).pshtSetYPosition = CShort(_pobjBlock(wintCnt).pshtSetYPosition + wshtDelSize)
                Next wintCnt
                _pobjBlock(_pshtBlockCount) = Nothing
                _pshtBlockCount -= 1
            Else
                ' This branch is for deleting the last block, where nothing below needs to move.
                _pobjBlock(vshtBlockCnt) = Nothing
                _pshtBlockCount -= 1
            End If
            ' Shrinks the array to the new count, dropping the now-empty last slot.
            ReDim Preserve _pobjBlock(pshtBlockCount)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Hit test that selects the first block, in index order, whose pChkContains accepts the point.
    ''' It records that block's index and type in pobjAdvSelect. When no block is hit, the selected
    ''' block and type go back to 0 and False is returned; with no blocks at all, the selection is
    ''' left untouched.
    ''' </summary>
    Public Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
        Dim wblnChk As Boolean = False
        Dim wintCnt As Short

        If _pshtBlockCount > 0 Then
            For wintCnt = 1 To _pshtBlockCount
                If pobjBlock(wintCnt).pobjBlock.pChkContains(vintX, vintY) Then
                    pobjAdvSelect.pshtSelctBlock = wintCnt
                    pobjAdvSelect.pshtSelctBlockType = Integer.Parse(pobjBlock(wintCnt).penumType)

                    ' A label selection clears the line and control parts and uses the whole block
                    ' rectangle as the selection rectangle.
                    If pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.LabelBlock Then
                        pobjAdvSelect.pshtSelectLine = 0
                        pobjAdvSelect.pshtSelectCtrl = 0
                        pobjAdvSelect.pshtSelectCtrlType = 0
                        With pobjBlock(wintCnt).pobjBlock
                            '選択範囲Rectの設定
                            pobjAdvSelect.prcSelectRect.X = .pshtX
                            pobjAdvSelect.prcSelectRect.Y = .pshtY
                            pobjAdvSelect.prcSelectRect.Width = .pshtWidth
                            pobjAdvSelect.prcSelectRect.Height = .pshtHeight
                        End With

                    ElseIf pobjAdvSelect.pshtSelctBlockType = 1 And pobjAdvSelect.pshtSelectLine = 0 Then
                        With pobjBlock(wintCnt).pobjBlock
                            pobjAdvSelect.prcSelectRect.X = .pshtX
                            pobjAdvSelect.prcSelectRect.Y = .pshtY
                            pobjAdvSelect.prcSelectRect.Width = .pshtWidth
                            pobjAdvSelect.prcSelectRect.Height = .pshtHeight
                        End With

                    ElseIf pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock And pobjAdvSelect.pshtSelectLine = 0 Then
                        With pobjBlock(wintCnt).pobjBlock
                            pobjAdvSelect.prcSelectRect.X = .pshtX
                            pobjAdvSelect.prcSelectRect.Y = .pshtY
                            pobjAdvSelect.prcSelectRect.Width = .pshtWidth
                            pobjAdvSelect.prcSelectRect.Height = .pshtHeight
                        End With

                    ElseIf pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.DetailBlock And pobjAdvSelect.pshtSelectLine = 0 Then
                        With pobjBlock(wintCnt).pobjBlock
                            pobjAdvSelect.prcSelectRect.X = .pshtX
                            pobjAdvSelect.prcSelectRect.Y = .pshtY
                            pobjAdvSelect.prcSelectRect.Width = .pshtWidth
                            pobjAdvSelect.prcSelectRect.Height = .pshtHeight
                        End With
                    End If
                    wblnChk = True
                    Exit For
                End If
            Next wintCnt

            If wblnChk = False Then
                pobjAdvSelect.pshtSelctBlock = 0
                pobjAdvSelect.pshtSelctBlockType = 0
            End If
        End If

        Return wblnChk
    End Function

    ''' <summary>
    ''' Returns the first positive value from the blocks' own pChkPoint, scanning from block 1. When
    ''' none is positive, it returns the value from the last block checked, or 0 with no blocks.
    ''' </summary>
    Public Function pChkPoint(ByVal vintX As Integer, ByVal vintY As Integer) As Short
        Dim wshtKind As Short = 0
        Dim wintCnt As Short

        If _pshtBlockCount > 0 Then
            For wintCnt = 1 To _pshtBlockCount
                wshtKind = pobjBlock(wintCnt).pobjBlock.pChkPoint(vintX, vintY)
                If wshtKind > 0 Then
                    Exit For
                End If
            Next wintCnt
        End If

        Return wshtKind
    End Function

    ''' <summary>
    ''' Adds a line to a multi-line block, given a valid index from 1 to the count. The block's
    ''' AddLine returns the growth through ByRef wshtFindSize, and every later block moves down by
    ''' that amount. The result is True only when AddLine succeeded; a wrong index or block type
    ''' gives False.
    ''' </summary>
    Public Function AddLineBlockLine(ByVal vshtBlockNo As Short) As Boolean
        Dim wblnResult As Boolean = False
        Dim wshtFindSize As Short
        Dim wshtBlockYPosition As Short

        If pshtBlockCount >= vshtBlockNo And 0 < vshtBlockNo Then
            If pobjBlock(vshtBlockNo).penumType = clsDefinition.enumBlockType.MultiLineBlock Then
                If pobjBlock(vshtBlockNo).pobjBlock.AddLine(wshtFindSize) Then
                    If pshtBlockCount > vshtBlockNo Then
                        ' Only blocks after vshtBlockNo move; the grown block keeps its own Y.
                        For wshtBlockYPosition = CShort(vshtBlockNo + 1) To pshtBlockCount
                            pobjBlock(wshtBlockYPosition).pobjBlock.pSetRect(0, wshtFindSize)
                            pobjBlock(wshtBlockYPosition).pshtSetYPosition = CShort(pobjBlock(wshtBlockYPosition).pshtSetYPosition + wshtFindSize)
                        Next wshtBlockYPosition
                    End If
                    wblnResult = True
                End If

            End If
        End If

        Return wblnResult
    End Function

    ''' <summary>
    ''' Removes a line from a multi-line block, then moves every later block up by the size that
    ''' DelLine reports. Bad indexes, other block types and failed deletes leave everything
    ''' unchanged, and the result is always True.
    ''' </summary>
    Public Function DelLineBlockLine(ByVal vshtBlockNo As Short, ByVal vshtDelLineCnt As Short) As Boolean
        Dim wshtDelSize As Short
        Dim wshtBlockYPosition As Short

        If pshtBlockCount > 0 Then
            If pshtBlockCount >= vshtBlockNo And 0 < vshtBlockNo Then
                If pobjBlock(vshtBlockNo).penumType = clsDefinition.enumBlockType.MultiLineBlock Then
                    If pobjBlock(vshtBlockNo).pobjBlock.DelLine(vshtDelLineCnt, wshtDelSize) Then
                        If pshtBlockCount > vshtBlockNo Then
                            For wshtBlockYPosition = CShort(vshtBlockNo + 1) To pshtBlockCount
                                ' The size is negated because pSetRect takes a signed offset,
                                ' matching the subtraction on pshtSetYPosition below.
                                pobjBlock(wshtBlockYPosition).pobjBlock.pSetRect(0, CShort(-1 * wshtDelSize))
                                pobjBlock(wshtBlockYPosition).pshtSetYPosition = CShort(pobjBlock(wshtBlockYPosition).pshtSetYPosition - wshtDelSize)
                            Next wshtBlockYPosition
                        End If
                    End If
                End If
            End If


        End If

        Return True
    End Function

    ''' <summary>
    ''' Reorders lines inside one multi-line block. No other block is moved, and the result is True
    ''' only when the block's MoveLine succeeds.
    ''' </summary>
    Public Function MoveLineBlockLine(ByVal vshtBlockNo As Short, ByVal vshtFromLineCnt As Short, ByVal vshtToLineCnt As Short) As Boolean
        Dim wblnResult As Boolean = False

        If pshtBlockCount > 0 Then
            If pshtBlockCount >= vshtBlockNo And 0 < vshtBlockNo Then
                If pobjBlock(vshtBlockNo).penumType = clsDefinition.enumBlockType.MultiLineBlock Then
                    If pobjBlock(vshtBlockNo).pobjBlock.MoveLine(vshtFromLineCnt, vshtToLineCnt) Then
                        wblnResult = True
                    End If
                End If
            End If
        End If

        Return wblnResult
    End Function

    ''' <summary>
    ''' Copies another layout into this one, giving each slot from 0 to the count a new control
    ''' filled through pCopy, so this layout owns its own controls. When the source count is 0, only
    ''' the count is copied and this instance's existing array is kept.
    ''' </summary>
    Public Sub pCopy(ByRef objFrom As clsAdvBlockLayout)
        Dim wintCnt As Short

        _pshtBlockCount = objFrom.pshtBlockCount
        If _pshtBlockCount > 0 Then
            For wintCnt = 0 To _pshtBlockCount
                ' The array grows by one element per pass, so it ends with upper bound equal to
                ' the copied count.
                ReDim Preserve _pobjBlock(wintCnt)
                _pobjBlock(wintCnt) = New clsAdvBlockCtrl
                _pobjBlock(wintCnt).pCopy(objFrom.pobjBlock(wintCnt))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Changes a block's height by vshtSize, which may be negative, and moves every later block by
    ''' the same amount. For example, block 2 growing by 20 takes its height from 84 to 104, and
    ''' block 3 moves from Y 183 to 203. A zero size leaves the stack unchanged.
    ''' </summary>
    Public Sub ChangeBlock(ByVal vshtBlock As Short, ByVal vshtSize As Short)
        Dim wshtBlock As Short

        _pobjBlock(vshtBlock).pobjBlock.pshtHeight = CShort(_pobjBlock(vshtBlock).pobjBlock.pshtHeight + vshtSize)
        If vshtSize <> 0 Then
            If vshtBlock < _pshtBlockCount Then
                For wshtBlock = CShort(vshtBlock + 1) To _pshtBlockCount
                    _pobjBlock(wshtBlock).pobjBlock.pSetRect(0, vshtSize)
                    _pobjBlock(wshtBlock).pshtSetYPosition = CShort(_pobjBlock(wshtBlock).pshtSetYPosition + vshtSize)
                Next wshtBlock
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the area the layout covers. The height is the bottom of the last block, and the
    ''' width is the largest block width. rintWidth is only raised, never reset, so the caller's
    ''' starting value acts as a minimum. With no blocks, both outputs keep the caller's values.
    ''' </summary>
    Public Sub mGetBlockLayoutSize(ByRef rintWidth As Integer, ByRef rintHeight As Integer)
        Dim wshtBlock As Short

        Try
            If _pshtBlockCount > 0 Then
                ' A bottom edge above the Short range makes CShort throw; the empty Catch swallows
                ' it, leaving both outputs as they were.
                rintHeight = CShort(_pobjBlock(_pshtBlockCount).pshtSetYPosition + _pobjBlock(_pshtBlockCount).pobjBlock.pshtHeight)

                For wshtBlock = 1 To _pshtBlockCount
                    If _pobjBlock(wshtBlock).pobjBlock.pshtWidth > rintWidth Then
                        rintWidth = _pobjBlock(wshtBlock).pobjBlock.pshtWidth
                    End If
                Next wshtBlock
            End If
        Catch excptn As System.Exception
        End Try
    End Sub


End Class
