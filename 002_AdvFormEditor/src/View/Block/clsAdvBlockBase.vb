' Shared base for the editor's view blocks. It keeps a block's name, type, position, size and its
' array of line controls, and gives derived blocks hooks for painting, hit testing, layout and
' line editing, most of which do nothing here. A block finds the clsAdvBlockCtrl that owns it by
' scanning pobjAdvBlockLayout.pobjBlock for the entry whose pobjBlock is this instance, and it
' reaches its entity data through that owner. The entity block is cached in pobjEntLine until
' mResetParentEntBlock clears it, together with the line controls' memory and the owner's own
' cached reference. Deleting and moving lines shifts content between array slots with pCopy; the
' line objects themselves stay in their slots.
Namespace View.Block
  <Serializable()> _
Public MustInherit Class clsAdvBlockBase

#Region " メンバ定義 "
  Private _pstrName As String                           '枠名称
  Private _pshtType As Short                            'ブロック種別 1:項目、2:ラベル情報
  Private _pshtKind As Short                            'ブロック区分 ※詳細ブロック用（デフォルト区分ID）
  Private _pshtX As Short                               '表示X座標
  Private _pshtY As Short                               '表示Y座標
  Private _pshtWidth As Short                           '表示横幅
  Private _pshtHeight As Short                          '表示縦幅
  Private _pshtTitleHeight As Short                     'ブロックタイトル表示幅
  ''' <summary>
  ''' Line count. DelLine shifts slots up to this index and then resizes pobjCtrl so that its upper
  ''' bound equals the new count.
  ''' </summary>
  Private _pshtCtrlCnt As Short                         '含まれる明細行の数
  Private _pobjCtrl() As View.Line.clsAdvLineCtrlBase  '含まれる明細行


  ''' <summary>
  ''' Cache behind pobjEntLine. Nothing means the block must be looked up again through the owning
  ''' clsAdvBlockCtrl.
  ''' </summary>
  Private _pobjEntLine As Entity.Block.clsBlockBase   '実データ用


#End Region

#Region " プロパティ "
  Public Property pstrName() As String
    Get
      Return _pstrName
    End Get
    Set(ByVal Value As String)
      _pstrName = Value
    End Set
  End Property
  Public Property pshtType() As Short
    Get
      Return _pshtType
    End Get
    Set(ByVal Value As Short)
      _pshtType = Value
    End Set
  End Property
  Public Property pshtKind() As Short
    Get
      Return _pshtKind
    End Get
    Set(ByVal Value As Short)
      _pshtKind = Value
    End Set
  End Property
  Public Property pshtX() As Short
    Get
      Return _pshtX
    End Get
    Set(ByVal Value As Short)
      _pshtX = Value
    End Set
  End Property
  Public Property pshtY() As Short
    Get
      Return _pshtY
    End Get
    Set(ByVal Value As Short)
      _pshtY = Value
    End Set
  End Property
  Public Property pshtWidth() As Short
    Get
      Return _pshtWidth
    End Get
    Set(ByVal Value As Short)
      _pshtWidth = Value
    End Set
  End Property
  Public Property pshtHeight() As Short
    Get
      Return _pshtHeight
    End Get
    Set(ByVal Value As Short)
      _pshtHeight = Value
    End Set
  End Property
  Public Property pshtTitleHeight() As Short
    Get
      Return _pshtTitleHeight
    End Get
    Set(ByVal Value As Short)
      _pshtTitleHeight = Value
    End Set
  End Property
  Public Property pshtCtrlCnt() As Short
    Get
      Return _pshtCtrlCnt
    End Get
    Set(ByVal Value As Short)
      _pshtCtrlCnt = Value
    End Set
  End Property
  Public Property pobjCtrl() As View.Line.clsAdvLineCtrlBase()
    Get
      Return _pobjCtrl
    End Get
    Set(ByVal Value As View.Line.clsAdvLineCtrlBase())
      _pobjCtrl = Value
    End Set
  End Property

  Public ReadOnly Property pobjEntLine() As Entity.Block.clsBlockBase
    Get
      ' Resolved on first read and kept until mResetParentEntBlock. The lookup needs this block to
      ' be held by an entry in pobjAdvBlockLayout.pobjBlock, because GetEntityBlock reads through
      ' that owner without checking it for Nothing.
      If _pobjEntLine Is Nothing Then
        _pobjEntLine = Me.GetEntityBlock()
      End If
      Return _pobjEntLine
    End Get
  End Property

#End Region

#Region " 再設定 "
  ''' <summary>
  ''' Drops every cached link to entity data for this block: first its own entity reference, then
  ''' the memory of each non-null line control, then the owning control's entity reference.
  ''' ResetEntBlock only clears that one field, so this method does not call back into
  ''' clsAdvBlockCtrl.mResetMemory, which itself calls this method.
  ''' </summary>
  Public Sub mResetParentEntBlock()
    Me._pobjEntLine = Nothing
    
    If Not Me.pobjCtrl Is Nothing Then
      For Each lc As View.Line.clsAdvLineCtrlBase In Me.pobjCtrl
        If Not lc Is Nothing Then
          lc.mResetMemory()
        End If
      Next
    End If

    ' The owner is found by identity. When this block is not yet registered in the layout, there
    ' is nothing on the owner side to reset.
    Dim pb As clsAdvBlockCtrl = Me.GetParentBlock

    If Not pb Is Nothing Then
      pb.ResetEntBlock()
    End If
  End Sub


#End Region


  Public Sub New()
  End Sub
#Region " 変更不可な抽象プロシージャ 2009.02.05 追加 "

#Region " 汎用移動 "
  ''' <summary>
  ''' 指定された座標にオブジェクトを移動する
  ''' </summary>
  ''' <param name="vshtX"></param>
  ''' <param name="vshtY"></param>
  ''' <remarks>
  ''' ※2009.02.07
  ''' </remarks>
  Public Overridable Sub pSetRect(ByVal vshtX As Short, ByVal vshtY As Short)
    ' Moves by an offset, not to an absolute point: X 40 with vshtX -10 gives 30. A sum outside
    ' the Short range raises an overflow error under VB's default checking.
    Me.pshtX = CShort(Me.pshtX + vshtX)
    Me.pshtY = CShort(Me.pshtY + vshtY)
  End Sub
#End Region
#End Region

#Region " 変更可能な抽象プロシージャ "

#Region " 描画処理 "
  ''' <summary>
  ''' オブジェクトを描画する
  ''' </summary>
  ''' <remarks>
  ''' ※継承先にて実装すること
  ''' </remarks>
  Public Overridable Sub pPaint(ByVal vArgs As System.Windows.Forms.PaintEventArgs)
  End Sub
#End Region

#Region " 接触判定 "
  ''' <summary>
  ''' 座標にオブジェクトが在るかを判定する
  ''' </summary>
  ''' <returns>オブジェクトが在ればTrue,なければFalse</returns>
  ''' <remarks>
  ''' ※継承先にて実装すること
  ''' </remarks>
  Public Overridable Function pChkContains(ByVal vintX As Integer, ByVal vintY As Integer) As Boolean
    ' The base version returns Nothing, which converts to False; derived blocks supply the real
    ' test.
    Return Nothing
  End Function

  ''' <summary>
  ''' 座標にオブジェクトの範囲が在るかを判定する
  ''' </summary>
  ''' <returns>オブジェクトの範囲が在ればオブジェクト範囲を具体化するオブジェクト指定</returns>
  ''' <remarks>
  ''' ※継承先にて実装すること
  ''' </remarks>
  Public Overridable Function pChkPoint(ByVal vintX As Integer, _
                            ByVal vintY As Integer) As Short
    ' Nothing converts to 0 here, which means no hit.
    Return Nothing
  End Function
#End Region

#Region " 明細行管理 "


  ''' <summary>
  ''' 明細行が無い場合のダミー明細行追加 2009.06.16 追加
  ''' </summary>
  ''' <remarks>
  ''' 編集空間上からの明細行を消す操作をしても、実体データは残るため、
  ''' ブロックの実体データから直接明細行データがなくなることは無いが、
  ''' XMLにシリアライズするときに、明細行数がゼロになる。
  ''' 原因はXMLシリアライズに渡すオブジェクトをVB.NET版で構成されているｸﾞﾛｰﾊﾞﾙ変数の
  ''' ｵﾌﾞｼﾞｪｸﾄにしているからみたい。
  ''' このメソッドではとりあえず無理やりブロックデータに明細行が一つも無い場合は、
  ''' ダミーの明細行を１つ追加するようにしている
  ''' </remarks>
  Private Sub AddDummyDetailLine()
    ' With no array at all, ReDim Preserve creates a one-slot array and slot 0 gets a new detail
    ' line. An existing array only has slot 0 filled when that slot is empty; the other slots are
    ' not examined.
    If pobjCtrl Is Nothing Then
      ReDim Preserve pobjCtrl(0)
      pobjCtrl(0) = New View.Line.clsAdvDetailLineCtrl
    ElseIf pobjCtrl(0) Is Nothing Then
      pobjCtrl(0) = New View.Line.clsAdvDetailLineCtrl
    End If
  End Sub

  ''' <summary>
  ''' 明細行を１つ削除する
  ''' </summary>
  ''' <returns>削除できればTrue、できなければFalse</returns>
  ''' <remarks></remarks>
  Public Function DelLine(ByVal vshtLineCnt As Short) As Boolean
    DelLine = False

    ' Refuses to remove the last remaining line and returns False instead, so this method never
    ' takes a block below one line.
    If Me.pshtCtrlCnt > 1 Then

      Dim lintLossHeight As Short = Me.pobjCtrl(vshtLineCnt).pshtHeight + 1  '明細行の縦幅＋１（複数行の場合無視させる）の分だけマイナス
      Dim i As Short

      '渡された行数が間に在る場合
      If Me.pshtCtrlCnt > vshtLineCnt Then
        For i = vshtLineCnt To Me.pshtCtrlCnt - 1
          '消去先(つまり消される側データ)に常に上書き
          '（１行目を消す場合、２行目を１行目に、３行目を２行目に、４行目を...）
          Me.pobjCtrl(i).pCopy(Me.pobjCtrl(i + 1))
        Next

        ' The content of the last slot now also sits one slot above, so its reference is released
        ' before the array shrinks.
        Me.pobjCtrl(Me.pshtCtrlCnt) = Nothing

      Else  '渡された行数が最終行の場合
        ' An index at or beyond the count only clears that slot; nothing is shifted.
        Me.pobjCtrl(vshtLineCnt) = Nothing
      End If

      '内包する明細行が削れることをブロックの高さに反映して抜ける
      Me.pshtCtrlCnt -= 1
      ' Preserve keeps slots 0 through the new count and discards the rest, which keeps the upper
      ' bound in step with pshtCtrlCnt for the indexing above.
      ReDim Preserve Me.pobjCtrl(Me.pshtCtrlCnt)

      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' 明細行を移動する(早送り)
  ''' ここはいまいち自身無い
  ''' </summary>
  ''' <returns>移動できればTrue,できなければFalse</returns>
  ''' <remarks></remarks>
  Public Function MoveLine(ByVal vshtFromLineCnt As Short, ByVal vshtToLineCnt As Short) As Boolean
    MoveLine = False
    ' Both indices must be positive and different; otherwise the method returns False and changes
    ' nothing. Neither index is checked against pshtCtrlCnt or the array bounds, so callers must
    ' pass slots that exist.
    If vshtFromLineCnt <> vshtToLineCnt And vshtToLineCnt > 0 And vshtFromLineCnt > 0 Then
      ' Holds a copy of the moving line while the lines between the two positions shift over its
      ' slot.
      Dim clnTemp As New View.Line.clsAdvMultiLineCtrl
      Dim lintMoveHeight As Short
      Dim i As Short

      '吐き出し（なんとなくリークしそう???）
      clnTemp.pCopy(Me.pobjCtrl(vshtFromLineCnt))

      '移動元が移動先より大きい場合（上に移動）
      If vshtFromLineCnt > vshtToLineCnt Then
        '移動する幅
        lintMoveHeight = Me.pobjCtrl(vshtToLineCnt).pshtY - Me.pobjCtrl(vshtFromLineCnt).pshtY
        '移動すべきオブジェクトを移動する
        '（４行目の枠を２行目に移動する場合、４行目の枠を３行目に移動(以下略)）
        For i = vshtFromLineCnt - 1 To vshtToLineCnt Step -1
          Me.pobjCtrl(i + 1).pCopy(Me.pobjCtrl(i))    '移動元枠 を 移動先の枠座標に
        Next


      ElseIf vshtFromLineCnt < vshtToLineCnt Then  '移動元が移動先より小さい場合（下に移動）
        lintMoveHeight = Me.pobjCtrl(vshtToLineCnt).pshtY - Me.pobjCtrl(vshtFromLineCnt).pshtY _
                         - (Me.pobjCtrl(vshtFromLineCnt).pshtHeight - Me.pobjCtrl(vshtToLineCnt).pshtHeight)
        For i = vshtFromLineCnt + 1 To vshtToLineCnt
          Me.pobjCtrl(i - 1).pCopy(Me.pobjCtrl(i))    '移動先枠 を 移動元の枠座標に
        Next
      End If

      ' Shared final step for both directions. The saved content has to be copied in last, because
      ' the shifting loop has already overwritten the target slot.
      Me.pobjCtrl(vshtToLineCnt).pCopy(clnTemp)
      clnTemp = Nothing

      MoveLine = True
    End If
  End Function


  ''' <summary>
  ''' The placeholder overloads in this region return False and leave their ByRef outputs unchanged
  ''' unless a derived block overrides them.
  ''' </summary>
  Public Overridable Function pLayout(ByRef formGraphics As System.Drawing.Graphics, _
                                      ByVal vshtBlockWidth As Short, ByVal vshtBlockHeight As Short, _
                                      ByRef rshtWidth As Short, ByRef rshtHeight As Short) _
                                      As Boolean

  End Function

  ''' <summary>
  ''' 枠内容の追加設定(タイトル幅指定あり)
  ''' </summary>
  ''' <param name="vshtTitle">タイトル幅</param>
  ''' <param name="vshtInput">入力エリア幅</param>
  ''' <param name="vshtSize">指定項目数</param>
  ''' <returns>
  ''' 幅
  ''' 高さ
  ''' </returns>
  ''' <remarks>
  ''' </remarks>
  Public Overridable Function pLayout(ByRef formGraphics As System.Drawing.Graphics, _
                                      ByVal vshtTitle() As Short, ByVal vshtInput() As Short, ByVal vshtSize As Short, _
                                      ByRef rshtWidth As Short, ByRef rshtHeight As Short) As Boolean

  End Function

  Public Overridable Function pLayout(ByRef formGraphics As System.Drawing.Graphics) As Boolean
  End Function

  Public Overridable Function AddLine(ByRef shtRise As Short) As Boolean
  End Function

  Public Overridable Function AddLineObject(ByRef robjLine As View.Line.clsAdvMultiLineCtrl, _
                                            ByRef shtRise As Short) As Boolean
  End Function

  ''' <summary>
  ''' 明細行を１つ削除する
  ''' </summary>
  ''' <param name="shtLoss">削減される高さ</param>
  ''' <returns>削除できればTrue、できなければFalse</returns>
  ''' <remarks></remarks>
  Public Overridable Function DelLine(ByVal vshtLineCnt As Short, _
                                      ByRef shtLoss As Short) As Boolean
  End Function

#End Region
#End Region

#Region "列幅再設定用ユーティリティ関数"
  ''' <summary>
  ''' 親のブロックのコントロールオブジェクトを返却する
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetParentBlock() As clsAdvBlockCtrl
    ' Linear search by reference over the whole layout. The first entry whose pobjBlock is this
    ' exact instance is returned, and Nothing comes back when no entry matches.
    Dim allParentBlock As clsAdvBlockCtrl() = pobjAdvBlockLayout.pobjBlock
    For Each currentParentBlock As clsAdvBlockCtrl In allParentBlock
      If currentParentBlock.pobjBlock Is Me Then
        Return currentParentBlock
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' このブロックの所属している内容を保持しているブロックを返却する
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetEntityBlock() As Entity.Block.clsBlockBase
    ' Goes from this block to its owning control, then to that control's entity control, then to
    ' that entity control's block. The owner must exist, because its result is used without a
    ' Nothing check.
    Dim parentBlock As clsAdvBlockCtrl = Me.GetParentBlock()
    Return parentBlock.pobjEntBlock.pobjBlock

  End Function

#End Region

End Class
End Namespace
