' Wraps one view block in the layout and links it to the matching entity block of the form. Entity
' data is found by position: this control's index in pobjAdvBlockLayout.pobjBlock is used as the
' index into pobjAdvForm.pobjBlock, so the two arrays must stay aligned. The entity link and the
' per-line item maximum are cached until mResetMemory clears them, along with the wrapped block's
' own caches. pCopy clones the wrapped block and then resets the caches on the clone.
Imports System.Xml.Serialization
Imports AdvFormEditor.Entity

Namespace View.Block
<Serializable(), XmlRoot("clsAdvBlockCtrl")> _
Public Class clsAdvBlockCtrl
  ''' <summary>
  ''' Needs pobjBlock to be set. Clears both caches here before the inner block clears its line
  ''' memory and calls back into ResetEntBlock.
  ''' </summary>
  Sub mResetMemory()
    Me._pintItemMaxNumber = Nothing
    Me._pobjEntBlock = Nothing
    Me.pobjBlock.mResetParentEntBlock()
  End Sub
  Private _pstrName As String  'ブロック名称
  <XmlElement("pstrName")> Public Property pstrName() As String
    Get
      Return _pstrName
    End Get
    Set(ByVal Value As String)
      _pstrName = Value
    End Set
  End Property

  ''' <summary>
  ''' タイプを取得する
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <XmlElement("pshtType")> Public ReadOnly Property penumType() As clsDefinition.enumBlockType
    Get
      ' Matches on the simple type name of the wrapped block. Any block type not listed, such as
      ' clsAdvBlockDummy, falls through and returns the enum's zero value.
      Select Case pobjBlock.[GetType]().Name
        Case GetType(Entity.Base.clsArrayDummy).Name
          Return clsDefinition.enumBlockType.DummyBlock
        Case GetType(clsAdvBlockLabel).Name
          Return clsDefinition.enumBlockType.LabelBlock
        Case GetType(clsAdvDetailBlockLine).Name
          Return clsDefinition.enumBlockType.DetailBlock
        Case GetType(clsAdvBlockMultiLine).Name
          Return clsDefinition.enumBlockType.MultiLineBlock
      End Select
    End Get
  End Property
  Private _pshtKind As Short   '区分 ※詳細ブロック用（デフォルト区分ID）

  <XmlElement("pshtKind")> Public Property pshtKind() As Short
    Get
      Return _pshtKind
    End Get
    Set(ByVal Value As Short)
      _pshtKind = Value
    End Set
  End Property
  Private _pobjBlock As clsAdvBlockBase  'ブロックオブジェクト
  <XmlElement("pobjBlock")> Public Property pobjBlock() As clsAdvBlockBase
    Get
      Return _pobjBlock
    End Get
    Set(ByVal Value As clsAdvBlockBase)
      _pobjBlock = Value
    End Set
  End Property
  Private _pshtSetYPosition As Short    '固定宣言された場合のＹ座標  2009.11.05

  <XmlElement("pshtSetYPosition")> Public Property pshtSetYPosition() As Short
    Get
      Return _pshtSetYPosition
    End Get
    Set(ByVal Value As Short)
      _pshtSetYPosition = Value
    End Set
  End Property
  Private _pobjEntBlock As Entity.Block.clsBlockCtrl = Nothing  '実データへの参照 2009.05.13


  <XmlElement("pobjEntBlock")> Public ReadOnly Property pobjEntBlock() As Entity.Block.clsBlockCtrl
    Get
      ' Stays Nothing when no index is found, so the lookup repeats on every read until it
      ' succeeds.
      If Me._pobjEntBlock Is Nothing Then
        Me._pobjEntBlock = Me.GetEntityBlock()
      End If
      Return Me._pobjEntBlock
    End Get
  End Property

  Private _pintItemMaxNumber As Nullable(Of Integer) = Nothing
  ''' <summary>
  ''' 項目の最大数（実データのブロックで１行に含まれる項目数の最大）を取得します。mResetMemory まで保持します。
  ''' </summary>
  Public ReadOnly Property pintItemMaxNumber() As Integer?
    Get
      ' Largest item count over the entity block's lines: lines with 3, 5 and 2 items give 5. A
      ' Nothing line array gives 0, while Max needs at least one line when the array exists.
      If Me._pintItemMaxNumber Is Nothing Then
        Dim aobjLines() As Entity.Line.clsLineCtrlBase = Me.pobjEntBlock.GetLines()
        Me._pintItemMaxNumber = If(aobjLines Is Nothing, 0, aobjLines.Max(Function(p) p.GetItems().Length))
      End If
      Return Me._pintItemMaxNumber
    End Get
  End Property

 
  Public Sub ResetEntBlock()
    ' Clears only the entity link; pintItemMaxNumber keeps its value until mResetMemory.
    Me._pobjEntBlock = Nothing

  End Sub

  Public Sub New()

  End Sub

  ''' <summary>
  ''' ブロック単位での構造体
  ''' </summary>
  ''' <param name="objFrom"></param>
  ''' <remarks></remarks>
  Public Sub pCopy(ByRef objFrom As clsAdvBlockCtrl)
    With Me
      '(Shallow Copy)
      _pstrName = objFrom.pstrName
      _pshtKind = objFrom._pshtKind
      _pshtSetYPosition = objFrom.pshtSetYPosition

      '(deep Copy)
      If _pobjBlock Is Nothing Then
        _pobjBlock = New clsAdvBlockDummy
      End If

      Dim s As System.IO.MemoryStream
      s = AdvFormEditor.Logic.FormCommon.clsSerializer.SerializeObject(objFrom.pobjBlock)
        ' A serialize and deserialize round trip gives this control its own copy of the block,
        ' sharing no block object with objFrom.
        Me.pobjBlock = AdvFormEditor.Logic.FormCommon.clsSerializer.DeSerializeObject(Of clsAdvBlockBase)(s)
        ' Runs after the assignment so that GetParentBlock can find this control as the new
        ' block's owner when it is in the layout. This clears any entity link the clone carries.
        Me.pobjBlock.mResetParentEntBlock()

      '(ファイナル・リリース)
      s = Nothing

             End With
  End Sub
  ''' <summary>
  ''' 実データクラスのブロックインデックスを取得
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetEntityBlockNumber() As Nullable(Of Integer)
    Dim i As Integer
    With pobjAdvBlockLayout
      i = Array.IndexOf(.pobjBlock, Me)
      ' Found by reference. Both a missing entry (-1) and slot 0 give Nothing, so only positions
      ' from 1 upward map to entity blocks.
      If i > 0 Then
        Return i
      End If
    End With
    Return Nothing
  End Function

  ''' <summary>
  ''' このブロックの所属している内容を保持しているブロックを返却する
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetEntityBlock() As Entity.Block.clsBlockCtrl
    '実データインデックスでの指定
    Dim allEntBlock As Entity.Block.clsBlockCtrl() = pobjAdvForm.pobjBlock
    Dim idx As Nullable(Of Integer) = Me.GetEntityBlockNumber()
    If Not idx.HasValue Then
      Return Nothing
    End If

    ' A control at layout index 3 returns pobjAdvForm.pobjBlock(3).
    Return allEntBlock(idx.Value)
  End Function


End Class
End Namespace
