' Locates an item control inside the shared block layout and lazily caches its parent block,
' parent line, item index and matching entity item. Each lookup scans
' basAdvEditCommon.pobjAdvBlockLayout block by block and line by line, and matches the item by
' reference. The read-only properties store the first non-Nothing result in private fields.
' mResetMemory clears those fields and cascades to the child edit controls, so it must run after
' the layout changes or the cached positions go stale.
Imports AdvFormEditor.View.Block
Imports AdvFormEditor.View.Line
Imports AdvFormEditor.View.Control

Namespace View.Item
    <Serializable()> _
    Public Class clsAdvItemCtrlBase

        ''' <summary>
        ''' Edit controls that belong to this item; mResetMemory walks this array, skipping Nothing
        ''' slots.
        ''' </summary>
        Private _pobjCtrl() As clsAdvEditCtrl

#Region "プロパティ"

        ''' <summary>
        ''' 編集コントロールを取得・設定します。
        ''' </summary>
        Public Property pobjCtrl As clsAdvEditCtrl()
            Get
                Return Me._pobjCtrl
            End Get
            Set(ByVal value As clsAdvEditCtrl())
                Me._pobjCtrl = value
            End Set
        End Property

        Private _pobjEntItem As Entity.Item.clsItemBase
        ''' <summary>
        ''' 対応するEntityItemを取得します。
        ''' </summary>
        Public ReadOnly Property pobjEntItem As Entity.Item.clsItemBase
            Get
                ' A failed lookup leaves the field Nothing, so each read repeats the full layout
                ' scan until the item is found.
                If Me._pobjEntItem Is Nothing Then
                    Me._pobjEntItem = Me.GetEntityItem
                End If
                Return Me._pobjEntItem
            End Get
        End Property

        Private _pobjParentLine As clsAdvLineCtrlBase = Nothing
        ''' <summary>
        ''' 親行コントロールを取得します。
        ''' </summary>
        Public ReadOnly Property pobjParentLine As clsAdvLineCtrlBase
            Get
                ' As with the entity item, Nothing is never cached, so an item outside any line
                ' rescans on every access.
                If Me._pobjParentLine Is Nothing Then
                    Me._pobjParentLine = Me.GetParentLine
                End If
                Return _pobjParentLine
            End Get
        End Property

        Private _pintItemNumber As Integer? = Nothing
        ''' <summary>
        ''' 項目番号を取得します。
        ''' </summary>
        Public ReadOnly Property pintItemNumber As Integer?
            Get
                ' Nullable so that Nothing means "not yet computed"; a found index of 0 is a real
                ' value and stays cached.
                If Me._pintItemNumber Is Nothing Then
                    Me._pintItemNumber = Me.GetParentItemNumber
                End If
                Return Me._pintItemNumber
            End Get
        End Property

        Private _pobjParentBlock As clsAdvBlockCtrl = Nothing
        ''' <summary>
        ''' 親ブロックコントロールを取得します。
        ''' </summary>
        Public ReadOnly Property pobjParentBlock As clsAdvBlockCtrl
            Get
                If Me._pobjParentBlock Is Nothing Then
                    Me._pobjParentBlock = Me.GetParentBlock
                End If
                Return Me._pobjParentBlock
            End Get
        End Property

        ''' <summary>
        ''' 項目の最大数を取得します。
        ''' </summary>
        Public ReadOnly Property pintItemMaxNumber As Integer?
            Get
                ' Yields Nothing when the item sits in no block, instead of dereferencing a
                ' missing parent.
                If Me.pobjParentBlock Is Nothing Then
                    Return Nothing
                End If
                Return Me.pobjParentBlock.pintItemMaxNumber
            End Get
        End Property

#End Region

        ''' <summary>
        ''' 親ブロックの番号を取得します。
        ''' </summary>
        ''' <returns>成功した場合 親ブロックの番号,失敗した場合 Nothing</returns>
        Public Function GetParentBlockNumber() As Integer?
            ' Reads the shared layout on each call, so the result reflects the layout at call
            ' time, not any cached parent.
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            Dim objBlock() As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock

            ' Starts at 1, so block slot 0 is never searched; an empty or single-element array
            ' skips the loop entirely.
            For intCntBlock As Integer = 1 To objBlock.Count - 1
                Dim objTmpBlcok As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock(intCntBlock)
                If objTmpBlcok IsNot Nothing AndAlso objTmpBlcok.pobjBlock IsNot Nothing AndAlso objTmpBlcok.pobjBlock.pobjCtrl IsNot Nothing Then
                    ' For Each visits every line slot, including index 0, whereas the line and
                    ' item scans below start at 1.
                    For Each objLineCtrl As clsAdvLineCtrlBase In objTmpBlcok.pobjBlock.pobjCtrl
                        If objLineCtrl IsNot Nothing AndAlso objLineCtrl.pobjCtrl IsNot Nothing Then
                            ' Uses Is, so only this exact instance matches; an equal but separate
                            ' control is not found.
                            If objLineCtrl.pobjCtrl.Where(Function(p) p Is Me).Any Then
                                ' Returns the first block that holds the item, e.g. an item in
                                ' pobjBlock(2).pobjBlock.pobjCtrl(3).pobjCtrl(1) gives 2.
                                Return intCntBlock
                            End If
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 親行の番号を取得します。
        ''' </summary>
        ''' <returns>成功した場合 親行の番号,失敗した場合 Nothing</returns>
        Public Function GetParentLineNumber() As Integer?
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            Dim objBlock() As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock
            For intCntBlock As Integer = 1 To objBlock.Count - 1
                Dim objTmpBlcok As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock(intCntBlock)
                If objTmpBlcok IsNot Nothing AndAlso objTmpBlcok.pobjBlock IsNot Nothing AndAlso objTmpBlcok.pobjBlock.pobjCtrl IsNot Nothing Then
                    ' Line slot 0 is skipped here; only slots 1 through Count-1 are checked.
                    For intCntLine As Integer = 1 To objTmpBlcok.pobjBlock.pobjCtrl.Count - 1
                        Dim objLineCtrl As clsAdvLineCtrlBase = objTmpBlcok.pobjBlock.pobjCtrl(intCntLine)
                        If objLineCtrl IsNot Nothing AndAlso objLineCtrl.pobjCtrl IsNot Nothing Then
                            If objLineCtrl.pobjCtrl.Where(Function(p) p Is Me).Any Then
                                ' For the same example, returns 3. The block index is not
                                ' returned, so the caller pairs this with GetParentBlockNumber.
                                Return intCntLine
                            End If
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 項目の番号を取得します。
        ''' </summary>
        ''' <returns>成功した場合 項目の番号,失敗した場合 Nothing</returns>
        Public Function GetParentItemNumber() As Integer?
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            Dim objBlock() As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock
            For intCntBlock As Integer = 1 To objBlock.Count - 1
                Dim objTmpBlcok As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock(intCntBlock)
                If objTmpBlcok IsNot Nothing AndAlso objTmpBlcok.pobjBlock IsNot Nothing AndAlso objTmpBlcok.pobjBlock.pobjCtrl IsNot Nothing Then
                    For intCntLine As Integer = 1 To objTmpBlcok.pobjBlock.pobjCtrl.Count - 1
                        Dim objLineCtrl As clsAdvLineCtrlBase = objTmpBlcok.pobjBlock.pobjCtrl(intCntLine)
                        If objLineCtrl IsNot Nothing AndAlso objLineCtrl.pobjCtrl IsNot Nothing Then
                            If objLineCtrl.pobjCtrl.Where(Function(p) p Is Me).Any Then
                                ' Position of this item within its line's control array; in the
                                ' example this is 1, and slot 0 can be returned here.
                                Return Array.IndexOf(objLineCtrl.pobjCtrl, Me)
                            End If
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 対応するEntityItemを取得します。
        ''' </summary>
        ''' <returns>成功した場合 EntityItem,失敗した場合 Nothing</returns>
        Public Function GetEntityItem() As Entity.Item.clsItemBase
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            Dim objBlock() As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock
            For intCntBlock As Integer = 1 To objBlock.Count - 1
                Dim objTmpBlcok As clsAdvBlockCtrl = objAdvBlockLayout.pobjBlock(intCntBlock)
                If objTmpBlcok IsNot Nothing AndAlso objTmpBlcok.pobjBlock IsNot Nothing AndAlso objTmpBlcok.pobjBlock.pobjCtrl IsNot Nothing Then
                    For intCntLine As Integer = 1 To objTmpBlcok.pobjBlock.pobjCtrl.Count - 1
                        Dim objLineCtrl As clsAdvLineCtrlBase = objTmpBlcok.pobjBlock.pobjCtrl(intCntLine)
                        If objLineCtrl IsNot Nothing AndAlso objLineCtrl.pobjCtrl IsNot Nothing Then
                            If objLineCtrl.pobjCtrl.Where(Function(p) p Is Me).Any Then
                                ' Converts the view position into the entity form by using the
                                ' same block, line and item indices. The entity form must
                                ' therefore be aligned index for index with the view layout. In
                                ' the example this reads
                                ' pobjAdvForm.pobjBlock(2).pobjBlock.pobjLine(3).pobjItem(1).
                                Return basAdvEditCommon.pobjAdvForm.pobjBlock(intCntBlock).pobjBlock.pobjLine(intCntLine).pobjItem(Array.IndexOf(objLineCtrl.pobjCtrl, Me))
                            End If
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 親行を取得します。
        ''' </summary>
        Public Function GetParentLine() As clsAdvLineCtrlBase
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            ' Runs two separate full scans, first for the block and then for the line. The results
            ' are then combined to index the layout.
            Dim intBlock As Integer? = Me.GetParentBlockNumber
            If intBlock IsNot Nothing Then
                Dim intLine As Integer? = Me.GetParentLineNumber
                If intLine IsNot Nothing Then
                    ' The nullable indices are known non-Nothing here and convert implicitly to
                    ' array indices.
                    Return objAdvBlockLayout.pobjBlock(intBlock).pobjBlock.pobjCtrl(intLine)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 親ブロックを取得します。
        ''' </summary>
        Public Function GetParentBlock() As clsAdvBlockCtrl
            Dim objAdvBlockLayout As clsAdvBlockLayout = basAdvEditCommon.pobjAdvBlockLayout
            Dim intBlock As Integer? = Me.GetParentBlockNumber
            If intBlock IsNot Nothing Then
                ' Returns the block control itself rather than its number; Nothing when the item
                ' is not placed in any block.
                Return objAdvBlockLayout.pobjBlock(intBlock)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' コントロールのメモリをリセットします。
        ''' </summary>
        Public Sub mResetMemory()
            ' Clearing all four caches forces the next property read to rescan the current layout.
            ' Without this, a moved or renumbered item would keep reporting its old parents and
            ' index.
            Me._pobjEntItem = Nothing
            Me._pobjParentLine = Nothing
            Me._pintItemNumber = Nothing
            Me._pobjParentBlock = Nothing

            ' Resets the child edit controls too, so the whole item subtree drops its cached state
            ' together.
            If Me.pobjCtrl IsNot Nothing Then
                For Each objCtrl As clsAdvEditCtrl In Me.pobjCtrl
                    If objCtrl IsNot Nothing Then
                        objCtrl.mResetMemory()
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace
