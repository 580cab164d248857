' Wraps one concrete editor control, pobjCtrl, together with its type code and horizontal margin,
' and locates itself in the shared block layout. The parent item and the matching entity are
' resolved lazily on first read by scanning pobjAdvBlockLayout for this exact instance, going
' block by block, line by line and item by item, and are cached until mResetMemory clears them.
' pCopy rebuilds pobjCtrl from the type code and clones the entity. Block indexes start at 1 in
' every search.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports AdvFormEditor.Entity.Control

Namespace View.Control

    ''' <summary>
    ''' clsAdvEditCtrl の概要の説明です
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), System.Xml.Serialization.XmlRoot("clsAdvEditCtrl")> _
    Public Class clsAdvEditCtrl

        ''' <summary>
        ''' メモリを解放します
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub mResetMemory()

            '親アイテムコントロールオブジェクトへの参照
            _pobjParentItem = Nothing

            'エンティティコントロールオブジェクトへの参照
            _pobjEntControl = Nothing

            ' The cleared references are rebuilt by the next read of pobjParentItem or
            ' pobjEntControl; the wrapped control is also told to release its own references.
            If Not pobjCtrl Is Nothing Then
                pobjCtrl.mResetMemory()
            End If

        End Sub

        ''' <summary>
        ''' コントロールの処理オブジェクト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlElement("pobjCtrl")> _
        Public Property pobjCtrl() As clsAdvCtrlBase
            Get
                Return _pobjCtrl
            End Get
            Set(ByVal Value As clsAdvCtrlBase)
                _pobjCtrl = Value
            End Set
        End Property

        Private _pobjCtrl As clsAdvCtrlBase

        ''' <summary>
        ''' コントロールの内容
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlElement("pshtCtrlType")> _
        Public Property pshtCtrlType() As Short
            Get
                Return _pshtCtrlType
            End Get
            Set(ByVal Value As Short)
                _pshtCtrlType = Value
            End Set
        End Property

        'コントロールの内容
        Private _pshtCtrlType As Short

        ''' <summary>
        ''' 次のコントロールとの幅
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlElement("pshtNextXMargin")> _
        Public Property pshtNextXMargin() As Short
            Get
                Return _pshtNextXMargin
            End Get
            Set(ByVal Value As Short)
                _pshtNextXMargin = Value
            End Set
        End Property

        Private _pshtNextXMargin As Short

        ''' <summary>
        ''' コントロールのエンティティ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlElement("pobjEntControl")> _
        Public ReadOnly Property pobjEntControl() As AdvFormEditor.Entity.Control.clsControl
            Get
                ' The first read searches the layout. If the control is not found, the field stays
                ' Nothing and the next read searches again.
                If _pobjEntControl Is Nothing Then
                    _pobjEntControl = GetEntityControl()
                End If

                Return _pobjEntControl
            End Get
        End Property

        'コントロールの内容エンティティ
        Private _pobjEntControl As AdvFormEditor.Entity.Control.clsControl

        ''' <summary>
        ''' 親アイテムコントロール
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property pobjParentItem() As AdvFormEditor.View.Item.clsAdvItemCtrlBase
            Get
                ' Same lazy pattern as pobjEntControl; GetParentItem builds the value from three
                ' separate position searches.
                If _pobjParentItem Is Nothing Then
                    _pobjParentItem = GetParentItem()
                End If

                Return _pobjParentItem
            End Get
        End Property

        '親アイテムコントロールオブジェクトへの参照
        Private _pobjParentItem As AdvFormEditor.View.Item.clsAdvItemCtrlBase

        ''' <summary>
        ''' コピー処理
        ''' </summary>
        ''' <param name="objFrom">コピー元オブジェクト</param>
        ''' <remarks></remarks>
        Public Sub pCopy(ByRef objFrom As clsAdvEditCtrl)

            ' The type code is copied first because the Select below picks the new pobjCtrl class
            ' from Me.pshtCtrlType.
            Me.pshtCtrlType = objFrom.pshtCtrlType
            Me.pshtNextXMargin = objFrom.pshtNextXMargin
            If Not Me.pobjCtrl Is Nothing Then
                Me.pobjCtrl = Nothing
            End If
            ' Reading objFrom.pobjEntControl may start its layout search. The clone is written
            ' straight to the field, which skips this object's own lookup.
            If objFrom.pobjEntControl IsNot Nothing Then
                Me._pobjEntControl = objFrom.pobjEntControl.Clone()
            End If

            ' Codes 1, 3, 4, 5, 6, 10 and 11 create the detail class only when objFrom.pobjCtrl is
            ' exactly that class (GetType Is does not match subclasses), and otherwise the plain
            ' class. Codes 2, 7, 9 and 15 always create one fixed class. Any other code leaves
            ' pobjCtrl as Nothing. For the listed codes, objFrom.pobjCtrl must not be Nothing.
            ' Code 5 is also the pshtType the detail check box sets in mInit.
            Select Case Me.pshtCtrlType
                Case 1  'テキスト
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailTextCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailTextCtrl
                    Else
                        Me.pobjCtrl = New clsAdvTextCtrl
                    End If
                    ' The new control then copies its own fields from the source; for a detail
                    ' check box these are the size, name, type, kind and row count.
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 4   '日付時刻
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailDateTextCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailDateTextCtrl
                    Else
                        Me.pobjCtrl = New clsAdvDateTextCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 2   'テキストエリア
                    Me.pobjCtrl = New clsAdvTextAreaCtrl
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 3   'ドロップダウンリスト
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailDropDownCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailDropDownCtrl
                    Else
                        Me.pobjCtrl = New clsAdvDropDownCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 5   'チェックボックス
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailCheckBoxCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailCheckBoxCtrl
                    Else
                        Me.pobjCtrl = New clsAdvCheckBoxCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 6    'ラジオボタン
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailRadioButtonCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailRadioButtonCtrl
                    Else
                        Me.pobjCtrl = New clsAdvRadioButtonCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 7   '計算式・集計式
                    Me.pobjCtrl = New clsAdvCalcTextCtrl
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 9 '連番コントロール
                    Me.pobjCtrl = New clsAdvJobNumCtrl
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 10 '経路入力コントロール
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailRouteFinderCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailRouteFinderCtrl
                    Else
                        Me.pobjCtrl = New clsAdvRouteFinderCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 11   'マスタ参照
                    '200709_集約対応_詳細コントロールを集約の専用クラスに変更
                    If objFrom.pobjCtrl.GetType Is GetType(clsAdvDetailMasterReferCtrl) Then
                        Me.pobjCtrl = New clsAdvDetailMasterReferCtrl
                    Else
                        Me.pobjCtrl = New clsAdvMasterReferCtrl
                    End If
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)
                Case 15

                    Me.pobjCtrl = New clsAdvReferenceCtrl
                    Call Me.pobjCtrl.pCopy(objFrom.pobjCtrl)


            End Select

        End Sub

        ''' <summary>
        ''' 親のブロック位置を取得します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetParentBlockNumber() As Integer?

            ' Walks the blocks from index 1 and every line and item inside each, and returns block
            ' index i for the first item whose control list holds this instance by reference (Is).
            ' Levels that are Nothing are skipped, and a result of Nothing means the control is
            ' not in the layout.
            With pobjAdvBlockLayout
                For i As Integer = 1 To .pobjBlock.Count - 1
                    Dim objBlock = .pobjBlock(i)
                    If Not objBlock Is Nothing AndAlso Not objBlock.pobjBlock Is Nothing AndAlso Not objBlock.pobjBlock.pobjCtrl Is Nothing Then
                        For Each objLine In objBlock.pobjBlock.pobjCtrl
                            If Not objLine Is Nothing AndAlso Not objLine.pobjCtrl Is Nothing Then
                                For Each objItem In objLine.pobjCtrl
                                    If Not objItem Is Nothing AndAlso Not objItem.pobjCtrl Is Nothing Then
                                        If (From obj As View.Control.clsAdvEditCtrl In objItem.pobjCtrl Where obj Is Me).Any Then
                                            Return i
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' 親の行位置を取得します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetParentLineNumber() As Integer?

            With pobjAdvBlockLayout
                For i As Integer = 1 To .pobjBlock.Count - 1
                    Dim objBlock = .pobjBlock(i)
                    If Not objBlock Is Nothing AndAlso Not objBlock.pobjBlock Is Nothing AndAlso Not objBlock.pobjBlock.pobjCtrl Is Nothing Then
                        ' Lines are counted from index 1, and the result is the line index j
                        ' inside the block that holds this instance.
                        For j As Integer = 1 To objBlock.pobjBlock.pobjCtrl.Count - 1
                            Dim objLine = objBlock.pobjBlock.pobjCtrl(j)
                            If Not objLine Is Nothing AndAlso Not objLine.pobjCtrl Is Nothing Then
                                For Each objItem In objLine.pobjCtrl
                                    If Not objItem Is Nothing AndAlso Not objItem.pobjCtrl Is Nothing Then
                                        If (From obj As View.Control.clsAdvEditCtrl In objItem.pobjCtrl Where obj Is Me).Any Then
                                            Return j
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' 親のアイテム位置を取得します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetParentItemNumber() As Integer?

            With pobjAdvBlockLayout
                For i As Integer = 1 To .pobjBlock.Count - 1
                    Dim objBlock = .pobjBlock(i)
                    If Not objBlock Is Nothing AndAlso Not objBlock.pobjBlock Is Nothing AndAlso Not objBlock.pobjBlock.pobjCtrl Is Nothing Then
                        For j As Integer = 1 To objBlock.pobjBlock.pobjCtrl.Count - 1
                            Dim objLine = objBlock.pobjBlock.pobjCtrl(j)
                            If Not objLine Is Nothing AndAlso Not objLine.pobjCtrl Is Nothing Then
                                ' Items are counted from index 1, and k is the item index, the
                                ' last level that GetParentItem needs.
                                For k As Integer = 1 To objLine.pobjCtrl.Count - 1
                                    Dim objItem = objLine.pobjCtrl(k)
                                    If Not objItem Is Nothing AndAlso Not objItem.pobjCtrl Is Nothing Then
                                        If (From obj As View.Control.clsAdvEditCtrl In objItem.pobjCtrl Where obj Is Me).Any Then
                                            Return k
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' コントロールのエンティティを取得します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityControl() As clsControl

            With pobjAdvBlockLayout
                For i As Integer = 1 To .pobjBlock.Count - 1
                    Dim objBlock = .pobjBlock(i)
                    If Not objBlock Is Nothing AndAlso Not objBlock.pobjBlock Is Nothing AndAlso Not objBlock.pobjBlock.pobjCtrl Is Nothing Then
                        For j As Integer = 1 To objBlock.pobjBlock.pobjCtrl.Count - 1
                            Dim objLine = objBlock.pobjBlock.pobjCtrl(j)
                            If Not objLine Is Nothing AndAlso Not objLine.pobjCtrl Is Nothing Then
                                For k As Integer = 1 To objLine.pobjCtrl.Count - 1
                                    Dim objItem = objLine.pobjCtrl(k)
                                    If Not objItem Is Nothing AndAlso Not objItem.pobjCtrl Is Nothing AndAlso (From obj As View.Control.clsAdvEditCtrl In objItem.pobjCtrl Where obj Is Me).Any Then
                                        ' Array.IndexOf gives this instance's 0-based position in
                                        ' the item's control array, and the entity is fetched at
                                        ' that position plus 1, so the first view control maps to
                                        ' entity control 1. Indexes i, j and k are reused
                                        ' unchanged in basAdvEditCommon.pobjAdvForm, so the view
                                        ' tree and the entity tree must stay aligned.
                                        Dim intCtrlNumber = Array.IndexOf(objItem.pobjCtrl, Me)

                                        Return basAdvEditCommon.pobjAdvForm.pobjBlock(i).pobjBlock.pobjLine(j).pobjItem(k).pobjControl(intCtrlNumber + 1)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' 親のアイテムを取得します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetParentItem() As AdvFormEditor.View.Item.clsAdvItemCtrlBase
            With pobjAdvBlockLayout

                ' Each of the three calls rescans the layout from the start, and the item is
                ' fetched only when all three find the control.
                Dim intBlock = GetParentBlockNumber()
                If intBlock IsNot Nothing Then

                    Dim intLine = GetParentLineNumber()
                    If intLine IsNot Nothing Then

                        Dim intItem = GetParentItemNumber()
                        If intItem IsNot Nothing Then

                            Return .pobjBlock(intBlock).pobjBlock.pobjCtrl(intLine).pobjCtrl(intItem)

                        End If
                    End If
                End If

            End With

            ' Nothing is returned when any of the three searches fails.
            Return Nothing
        End Function

    End Class
End Namespace
