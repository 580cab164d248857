' Provides the abstract base for the editor's display controls. It holds a control's size, name,
' type and kind, builds the concrete control class for a numeric type code through mCreateCtrl,
' and hit-tests a point against the rectangle made from the derived pshtX/pshtY and the stored
' size. It also finds where this instance sits in the layout pobjAdvBlockLayout. To do this it
' walks blocks, lines, items and control slots until it reaches a slot whose pobjCtrl is this very
' object. The first successful walk caches all four positions, and later lookups read those fields
' until mResetMemory clears them, so the cached positions keep pointing at the old slots unless
' the reset is done after the layout changes.
Imports AdvFormEditor.View.Line
Imports AdvFormEditor.View.Block
Imports AdvFormEditor.View.Item
Imports AdvFormEditor.Entity.Control
Imports System.Xml.Serialization

Namespace View.Control
''' <summary>
''' コントロール基本
''' </summary>
<Serializable(),
XmlInclude(GetType(clsAdvCheckBoxCtrl)),
XmlInclude(GetType(clsAdvCalcTextCtrl)),
XmlInclude(GetType(clsAdvDateTextCtrl)),
XmlInclude(GetType(clsAdvDetailMasterReferCtrl)),
XmlInclude(GetType(clsAdvDetailCheckBoxCtrl)),
XmlInclude(GetType(clsAdvDetailDateTextCtrl)),
XmlInclude(GetType(clsAdvDetailDropDownCtrl)),
XmlInclude(GetType(clsAdvDropDownCtrl)),
XmlInclude(GetType(clsAdvJobNumCtrl)),
XmlInclude(GetType(clsAdvMasterReferCtrl)),
XmlInclude(GetType(clsAdvRadioButtonCtrl)),
XmlInclude(GetType(clsAdvReferenceCtrl)),
XmlInclude(GetType(clsAdvRouteFinderCtrl)),
XmlInclude(GetType(clsAdvTextAreaCtrl)),
XmlInclude(GetType(clsAdvTextCtrl)),
XmlInclude(GetType(clsAdvDetailRouteFinderCtrl)),
XmlInclude(GetType(clsAdvDetailRadioButtonCtrl)),
XmlInclude(GetType(clsAdvDetailTextCtrl))>
    Public MustInherit Class clsAdvCtrlBase
#Region " 変数定義 "

        ''' <summary> 名前 </summary>
        Private _pstrName As String
        ''' <summary> タイプ </summary>
        Private _pshtType As Short
        ''' <summary> 種類 </summary>
        Private _pshtKind As Short
        ''' <summary> X座標 </summary>
        Private _pshtX As Short
        ''' <summary> Y座標 </summary>
        Private _pshtY As Short
        ''' <summary> 幅 </summary>
        Private _pshtWidth As Short
        ''' <summary> 高さ </summary>
        Private _pshtHeight As Short

        ''' <summary>
        ''' Cache behind pobjEntControl, filled on first read by GetEntityControl and kept until
        ''' mResetMemory clears it.
        ''' </summary>
        Private _pobjEntControl As Entity.Control.clsCtrlBase = Nothing
        ''' <summary>
        ''' Cache behind pobjParentControl: the item slot object that holds this control, as found
        ''' by GetParentControl.
        ''' </summary>
        Private _pobjParentControl As clsAdvEditCtrl = Nothing
        ''' <summary>
        ''' Cache behind pintControlNumber; it is filled through GetParentControlNumber, so once set
        ''' it holds the same value as _pintCtrlNumber.
        ''' </summary>
        Private _pintControlNumber As Nullable(Of Integer) = Nothing

        ''' <summary>
        ''' Block, line and item slot indexes found by the layout walk; every successful walk sets
        ''' all three together with _pintCtrlNumber, so they always describe the same slot.
        ''' </summary>
        Private _pintBlockNumber As Nullable(Of Integer) = Nothing
        Private _pintLineNumber As Nullable(Of Integer) = Nothing
        Private _pintItemNumber As Nullable(Of Integer) = Nothing

        ''' <summary>
        ''' Control slot index inside the item; GetParentControlNumber checks this cache before
        ''' walking the layout.
        ''' </summary>
        Private _pintCtrlNumber As Nullable(Of Integer) = Nothing

#End Region

#Region " プロパティ定義 "

        ''' <summary>
        ''' Position comes from each derived class, and pChkContains reads these rather than a
        ''' stored field; as read-only properties they are also not written by XmlSerializer.
        ''' </summary>
        Public MustOverride ReadOnly Property pshtX() As Short
        Public MustOverride ReadOnly Property pshtY() As Short
        Public Property pstrName() As String
            Get
                Return Me._pstrName
            End Get
            Set(ByVal Value As String)
                Me._pstrName = Value
            End Set
        End Property
        Public Property pshtType() As Short
            Get
                Return Me._pshtType
            End Get
            Set(ByVal Value As Short)
                Me._pshtType = Value
            End Set
        End Property
        Public Property pshtKind() As Short
            Get
                Return Me._pshtKind
            End Get
            Set(ByVal Value As Short)
                Me._pshtKind = Value
            End Set
        End Property
        Public Property pshtWidth() As Short
            Get
                Return Me._pshtWidth
            End Get
            Set(ByVal Value As Short)
                Me._pshtWidth = Value
            End Set
        End Property
        Public Property pshtHeight() As Short
            Get
                Return Me._pshtHeight
            End Get
            Set(ByVal Value As Short)
                Me._pshtHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' Lazy lookup: while the cache is Nothing the whole layout is searched, and if the control
        ''' is not found Nothing is returned and the search repeats on every read.
        ''' </summary>
        Public ReadOnly Property pobjEntControl As Entity.Control.clsCtrlBase
            Get
                If _pobjEntControl Is Nothing Then
                    _pobjEntControl = Me.GetEntityControl
                End If
                Return _pobjEntControl
            End Get
        End Property

        ''' <summary>
        ''' Resolved through GetParentControl, which also fills the block, line, item and control
        ''' position caches as a side effect.
        ''' </summary>
        Public ReadOnly Property pobjParentControl As clsAdvEditCtrl
            Get
                If _pobjParentControl Is Nothing Then
                    _pobjParentControl = Me.GetParentControl
                End If
                Return _pobjParentControl
            End Get
        End Property

        ''' <summary>
        ''' Nothing means this control sits in no item slot of the layout; a miss is not cached, so
        ''' the next read searches again.
        ''' </summary>
        Public ReadOnly Property pintControlNumber() As Nullable(Of Integer)
            Get
                If Not _pintControlNumber.HasValue Then
                    Me._pintControlNumber = Me.GetParentControlNumber
                End If
                Return _pintControlNumber
            End Get
        End Property

#End Region

#Region " メソッド定義 "

        ''' <summary>
        ''' Drawing and layout measuring are left to each derived class; both receive the entity
        ''' control that describes the field, and rshtWidth is ByRef so an override can change it
        ''' for the caller.
        ''' </summary>
        Public MustOverride Sub pPaint(ByVal vArgs As PaintEventArgs, ByRef robjCtrl As Entity.Control.clsCtrlBase)
        Public MustOverride Sub pGetLayout(ByRef formGraphics As System.Drawing.Graphics, ByRef rshtWidth As Short, ByRef robjCtrl As Entity.Control.clsCtrlBase)

        ''' <summary>
        ''' Clears every cached lookup, so the next read of pobjEntControl, pobjParentControl,
        ''' pintControlNumber or any GetParent*Number method walks the layout again; the caches are
        ''' otherwise never refreshed after controls move between blocks, lines, items or slots.
        ''' </summary>
        Public Sub mResetMemory()
            _pobjEntControl = Nothing
            _pobjParentControl = Nothing
            _pintControlNumber = Nothing
            _pintBlockNumber = Nothing
            _pintControlNumber = Nothing
            _pintCtrlNumber = Nothing
            _pintItemNumber = Nothing
            _pintLineNumber = Nothing
        End Sub

#Region " コンストラクタ "

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks>変数の初期化を行う</remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' コントロール種類（enumControlType の値）の表示コントロールを作成します。vblnDetail が True の場合は
        ''' 明細用クラスのある種類を明細用で作成します。表示クラスのない種類は Nothing を返します。
        ''' </summary>
        Public Shared Function mCreateCtrl(ByVal vshtCtrlType As Short, ByVal vblnDetail As Boolean) As clsAdvCtrlBase
            ' Type codes 2, 7, 9 and 15 have no detail class and ignore vblnDetail, e.g. (2, True)
            ' still gives clsAdvTextAreaCtrl; a code with no case, such as 8 or 12, falls through
            ' to Nothing, so callers must check the result.
            Select Case vshtCtrlType
                Case 1
                    ' Codes 1, 3, 4, 5, 6, 10 and 11 each return the detail class when vblnDetail
                    ' is True and the standard class otherwise.
                    If vblnDetail Then Return New clsAdvDetailTextCtrl
                    Return New clsAdvTextCtrl
                Case 2
                    Return New clsAdvTextAreaCtrl
                Case 3
                    If vblnDetail Then Return New clsAdvDetailDropDownCtrl
                    Return New clsAdvDropDownCtrl
                Case 4
                    If vblnDetail Then Return New clsAdvDetailDateTextCtrl
                    Return New clsAdvDateTextCtrl
                Case 5
                    If vblnDetail Then Return New clsAdvDetailCheckBoxCtrl
                    Return New clsAdvCheckBoxCtrl
                Case 6
                    If vblnDetail Then Return New clsAdvDetailRadioButtonCtrl
                    Return New clsAdvRadioButtonCtrl
                Case 7
                    Return New clsAdvCalcTextCtrl
                Case 9
                    Return New clsAdvJobNumCtrl
                Case 10
                    If vblnDetail Then Return New clsAdvDetailRouteFinderCtrl
                    Return New clsAdvRouteFinderCtrl
                Case 11
                    If vblnDetail Then Return New clsAdvDetailMasterReferCtrl
                    Return New clsAdvMasterReferCtrl
                Case 15
                    Return New clsAdvReferenceCtrl
            End Select
            Return Nothing
        End Function

#End Region

#Region " 初期化処理 "

        ''' <summary>
        ''' vshtX and vshtY are not stored here, since position is supplied by the derived
        ''' pshtX/pshtY; only size is set, and kind is reset to 3 on every call.
        ''' </summary>
        Public Overridable Sub mInit(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Me.pshtWidth = vshtWidth
            Me.pshtHeight = vshtHeight
            Me.pshtKind = 3
        End Sub

#End Region

#Region " オブジェクト位置チェック処理 "

        ''' <summary>
        ''' オブジェクト位置チェック処理
        ''' </summary>
        ''' <param name="vintX">チェック対象のX座標</param>
        ''' <param name="vintY">チェック対象のY座標</param>
        Public Overridable Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
            ' Rectangle.Contains includes the left and top edges but excludes the right and bottom
            ' ones: with X 10 and width 20, x 10 and x 29 hit while x 30 misses, and the same
            ' holds vertically.
            Dim rctCtrl As New System.Drawing.Rectangle

            rctCtrl.X = Me.pshtX
            rctCtrl.Y = Me.pshtY
            rctCtrl.Width = Me.pshtWidth
            rctCtrl.Height = Me.pshtHeight
            Return (rctCtrl.Contains(vintX, vintY))
        End Function

#End Region

#End Region

        ''' <summary>
        ''' Copies size, name, type and kind only; position and all cached layout lookups on this
        ''' instance stay as they were.
        ''' </summary>
        Public Overridable Sub pCopy(ByRef objFrom As clsAdvCtrlBase)
            With objFrom
                Me.pshtWidth = .pshtWidth
                Me.pshtHeight = .pshtHeight
                Me.pstrName = .pstrName
                Me.pshtType = .pshtType
                Me.pshtKind = .pshtKind
            End With
        End Sub

        ''' <summary>
        ''' The base version ignores robjCtrl and returns the stored height; an override can compute
        ''' it from the entity instead.
        ''' </summary>
        Public Overridable Function pGetHeight(ByRef robjCtrl As Entity.Control.clsCtrlBase) As Short
            pGetHeight = Me._pshtHeight
        End Function
        ''' <summary>
        ''' Writes the backing fields directly, bypassing the property setters, and stores position
        ''' as well as size, unlike mInit.
        ''' </summary>
        Public Overridable Sub pSetLayout(ByVal vshtX As Short, ByVal vshtY As Short, ByVal vshtWidth As Short, ByVal vshtHeight As Short)
            Me._pshtX = vshtX
            Me._pshtY = vshtY
            Me._pshtWidth = vshtWidth
            Me._pshtHeight = vshtHeight
        End Sub

#Region " 所持位置の取得 "

        ''' <summary>
        ''' 所持しているブロックの位置を返します
        ''' </summary>
        ''' <returns>見つかればブロック位置を、なければNULLを返します</returns>
        Public Function GetParentBlockNumber() As Nullable(Of Integer)
            Dim l_ary_obj_blocks() As clsAdvBlockCtrl
            Dim l_obj_block_layout As clsAdvBlockLayout

            ' A cached block number returns at once; otherwise the four-level walk below runs.
            If Me._pintBlockNumber IsNot Nothing Then Return Me._pintBlockNumber
            l_obj_block_layout = pobjAdvBlockLayout
            l_ary_obj_blocks = l_obj_block_layout.pobjBlock

            ' Every level starts at index 1, so slot 0 of each array is never searched, and the
            ' bound Count - 1 reaches the last slot.
            For lin_block As Integer = 1 To l_ary_obj_blocks.Count - 1
                Dim l_obj_block As clsAdvBlockCtrl = l_obj_block_layout.pobjBlock(lin_block)
                If l_obj_block IsNot Nothing Then
                    If l_obj_block.pobjBlock IsNot Nothing Then
                        If l_obj_block.pobjBlock.pobjCtrl IsNot Nothing Then
                            For lin_line As Integer = 1 To l_obj_block.pobjBlock.pobjCtrl.Count - 1
                                Dim l_obj_line As clsAdvLineCtrlBase = l_obj_block.pobjBlock.pobjCtrl(lin_line)
                                If l_obj_line IsNot Nothing Then
                                    If l_obj_line.pobjCtrl IsNot Nothing Then
                                        For lin_item As Integer = 1 To l_obj_line.pobjCtrl.Count - 1
                                            Dim l_obj_item As clsAdvItemCtrlBase = l_obj_line.pobjCtrl(lin_item)
                                            If l_obj_item IsNot Nothing Then
                                                If l_obj_item.pobjCtrl IsNot Nothing Then
                                                    For lin_cntrol As Integer = 1 To l_obj_item.pobjCtrl.Count - 1
                                                        If l_obj_item.pobjCtrl(lin_cntrol) IsNot Nothing Then
                                                            ' Matching is by reference identity, so a copy made
                                                            ' through pCopy is not found in the original's slot.
                                                            If l_obj_item.pobjCtrl(lin_cntrol).pobjCtrl Is Me Then
                                                                ' All four positions are stored on a hit, so the
                                                                ' other GetParent*Number methods then answer from
                                                                ' cache without walking.
                                                                Me._pintBlockNumber = lin_block
                                                                Me._pintLineNumber = lin_line
                                                                Me._pintItemNumber = lin_item
                                                                Me._pintCtrlNumber = lin_cntrol
                                                                Return lin_block
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' On a miss nothing is cached, so every later call repeats the full walk.
            Return Nothing
        End Function

        ''' <summary>
        ''' 所持しているラインの位置を返します
        ''' </summary>
        ''' <returns>見つかればライン位置を、なければNULLを返します</returns>
        Public Function GetParentLineNumber() As Nullable(Of Integer)
            Dim l_ary_obj_blocks() As clsAdvBlockCtrl
            Dim l_obj_block_layout As clsAdvBlockLayout
            ' Runs the same walk as GetParentBlockNumber and returns the line index of the first
            ' matching slot, caching all four positions.
            If Me._pintLineNumber.HasValue Then
                Return Me._pintLineNumber
            End If

            l_obj_block_layout = pobjAdvBlockLayout
            l_ary_obj_blocks = l_obj_block_layout.pobjBlock
            For lin_block As Integer = 1 To l_ary_obj_blocks.Count - 1
                Dim l_obj_block As clsAdvBlockCtrl = l_obj_block_layout.pobjBlock(lin_block)
                If l_obj_block Is Nothing = False AndAlso l_obj_block.pobjBlock Is Nothing = False AndAlso l_obj_block.pobjBlock.pobjCtrl Is Nothing = False Then
                    For lin_line As Integer = 1 To l_obj_block.pobjBlock.pobjCtrl.Count - 1
                        Dim l_obj_line As clsAdvLineCtrlBase = l_obj_block.pobjBlock.pobjCtrl(lin_line)
                        If l_obj_line Is Nothing = False AndAlso l_obj_line.pobjCtrl Is Nothing = False Then
                            For lin_item As Integer = 1 To l_obj_line.pobjCtrl.Count - 1
                                Dim l_obj_item As clsAdvItemCtrlBase = l_obj_line.pobjCtrl(lin_item)
                                If l_obj_item Is Nothing = False AndAlso l_obj_item.pobjCtrl Is Nothing = False Then
                                    For lin_cntrol As Integer = 1 To l_obj_item.pobjCtrl.Count - 1
                                        If l_obj_item.pobjCtrl(lin_cntrol) Is Nothing = False AndAlso l_obj_item.pobjCtrl(lin_cntrol).pobjCtrl Is Me Then
                                            Me._pintBlockNumber = lin_block
                                            Me._pintLineNumber = lin_line
                                            Me._pintItemNumber = lin_item
                                            Me._pintCtrlNumber = lin_cntrol
                                            Return lin_line
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 所持しているアイテムの位置を返します
        ''' </summary>
        ''' <returns>見つかればアイテム位置を、なければNULLを返します</returns>
        Public Function GetParentItemNumber() As Nullable(Of Integer)
            Dim l_ary_obj_blocks() As clsAdvBlockCtrl
            Dim l_obj_block_layout As clsAdvBlockLayout

            ' Runs the same walk and returns the item index of the first matching slot, again
            ' caching all four positions.
            If Me._pintItemNumber.HasValue Then
                Return Me._pintItemNumber
            End If

            l_obj_block_layout = pobjAdvBlockLayout
            l_ary_obj_blocks = l_obj_block_layout.pobjBlock
            For lin_block As Integer = 1 To l_ary_obj_blocks.Count - 1
                Dim l_obj_block As clsAdvBlockCtrl = l_obj_block_layout.pobjBlock(lin_block)
                If l_obj_block Is Nothing = False Then
                    For lin_line As Integer = 1 To l_obj_block.pobjBlock.pobjCtrl.Count - 1
                        Dim l_obj_line As clsAdvLineCtrlBase = l_obj_block.pobjBlock.pobjCtrl(lin_line)
                        If l_obj_line Is Nothing = False AndAlso l_obj_line.pobjCtrl Is Nothing = False Then
                            For lin_item As Integer = 1 To l_obj_line.pobjCtrl.Count - 1
                                Dim l_obj_item As clsAdvItemCtrlBase = l_obj_line.pobjCtrl(lin_item)
                                If l_obj_item Is Nothing = False AndAlso l_obj_item.pobjCtrl Is Nothing = False Then
                                    For lin_cntrol As Integer = 1 To l_obj_item.pobjCtrl.Count - 1
                                        If l_obj_item.pobjCtrl(lin_cntrol) Is Nothing = False AndAlso l_obj_item.pobjCtrl(lin_cntrol).pobjCtrl Is Me Then
                                            Me._pintBlockNumber = lin_block
                                            Me._pintLineNumber = lin_line
                                            Me._pintItemNumber = lin_item
                                            Me._pintCtrlNumber = lin_cntrol
                                            Return lin_item
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            Return Nothing

        End Function

        ''' <summary>
        ''' 所持しているコントロールの位置を返します
        ''' </summary>
        ''' <returns>見つかればコントロール位置を、なければNULLを返します</returns>
        Public Function GetParentControlNumber() As Nullable(Of Integer)
            Dim l_ary_obj_blocks() As clsAdvBlockCtrl
            Dim l_obj_block_layout As clsAdvBlockLayout
            ' This is the cache that pintControlNumber reads through.
            If Me._pintCtrlNumber.HasValue Then
                Return Me._pintCtrlNumber
            End If

            l_obj_block_layout = pobjAdvBlockLayout
            l_ary_obj_blocks = l_obj_block_layout.pobjBlock
            For lin_block As Integer = 1 To l_ary_obj_blocks.Count - 1
                Dim l_obj_block As clsAdvBlockCtrl = l_obj_block_layout.pobjBlock(lin_block)
                If l_obj_block Is Nothing = False Then
                    If l_obj_block.pobjBlock Is Nothing = False AndAlso l_obj_block.pobjBlock.pobjCtrl Is Nothing = False Then
                        For lin_line As Integer = 1 To l_obj_block.pobjBlock.pobjCtrl.Count - 1
                            Dim l_obj_line As clsAdvLineCtrlBase = l_obj_block.pobjBlock.pobjCtrl(lin_line)
                            If l_obj_line Is Nothing = False AndAlso l_obj_line.pobjCtrl Is Nothing = False Then
                                For lin_item As Integer = 1 To l_obj_line.pobjCtrl.Count - 1
                                    Dim l_obj_item As clsAdvItemCtrlBase = l_obj_line.pobjCtrl(lin_item)
                                    If l_obj_item Is Nothing = False AndAlso l_obj_item.pobjCtrl Is Nothing = False Then
                                        For lin_cntrol As Integer = 1 To l_obj_item.pobjCtrl.Count - 1
                                            If l_obj_item.pobjCtrl(lin_cntrol) Is Nothing = False AndAlso l_obj_item.pobjCtrl(lin_cntrol).pobjCtrl Is Me Then
                                                Me._pintBlockNumber = lin_block
                                                Me._pintLineNumber = lin_line
                                                Me._pintItemNumber = lin_item
                                                Me._pintCtrlNumber = lin_cntrol
                                                Return lin_cntrol
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Walks the view layout to find this control, then reads the entity from pobjAdvForm at
        ''' the same block, line and item; it neither reads nor fills the position caches, so each
        ''' call is a full walk.
        ''' </summary>
        Public Function GetEntityControl() As Entity.Control.clsCtrlBase
            Dim l_ary_obj_blocks() As clsAdvBlockCtrl
            Dim l_obj_block_layout As clsAdvBlockLayout
            l_obj_block_layout = pobjAdvBlockLayout
            l_ary_obj_blocks = l_obj_block_layout.pobjBlock
            For lin_block As Integer = 1 To l_ary_obj_blocks.Count - 1
                Dim l_obj_block As clsAdvBlockCtrl = l_obj_block_layout.pobjBlock(lin_block)
                If l_obj_block IsNot Nothing AndAlso l_obj_block.pobjBlock.pobjCtrl IsNot Nothing Then
                    For lin_line As Integer = 1 To l_obj_block.pobjBlock.pobjCtrl.Count - 1
                        Dim l_obj_line As clsAdvLineCtrlBase = l_obj_block.pobjBlock.pobjCtrl(lin_line)
                        If l_obj_line IsNot Nothing AndAlso l_obj_line.pobjCtrl IsNot Nothing Then
                            For lin_item As Integer = 1 To l_obj_line.pobjCtrl.Count - 1
                                Dim l_obj_item As clsAdvItemCtrlBase = l_obj_line.pobjCtrl(lin_item)
                                If l_obj_item IsNot Nothing AndAlso l_obj_item.pobjCtrl IsNot Nothing Then
                                    For lin_cntrol As Integer = 1 To l_obj_item.pobjCtrl.Count - 1
                                        If l_obj_item.pobjCtrl(lin_cntrol) IsNot Nothing AndAlso l_obj_item.pobjCtrl(lin_cntrol).pobjCtrl Is Me Then
                                            ' The entity form's control array is addressed one
                                            ' past the view slot index, e.g. view slot 2 maps to
                                            ' entity control 3.
                                            Return pobjAdvForm.pobjBlock(lin_block).pobjBlock.pobjLine(lin_line).pobjItem(lin_item).pobjControl(lin_cntrol + 1).pobjCtrl
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The order of calls affects only cost: GetParentBlockNumber does the walk and caches all
        ''' four indexes, so the next three calls return from cache.
        ''' </summary>
        Public Function GetParentControl() As clsAdvEditCtrl
            Dim l_obj_block_layout = pobjAdvBlockLayout

            Dim l_num_block_no = Me.GetParentBlockNumber
            If l_num_block_no IsNot Nothing Then
                Dim l_num_line_no = Me.GetParentLineNumber
                If l_num_line_no IsNot Nothing Then
                    Dim l_num_item_no = Me.GetParentItemNumber
                    If l_num_item_no IsNot Nothing Then
                        Dim l_num_ctrl_no = Me.GetParentControlNumber
                        If l_num_ctrl_no IsNot Nothing Then
                            ' Returns the item's slot object whose pobjCtrl is this control, not
                            ' the control itself.
                            Return l_obj_block_layout.pobjBlock(l_num_block_no).pobjBlock.pobjCtrl(l_num_line_no).pobjCtrl(l_num_item_no).pobjCtrl(l_num_ctrl_no)
                        End If
                    End If

                End If
            End If

            ' Reached when the control was not found at any level of the layout.
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
