''' <summary>
'''　アドバンスドフォーム：作成画面Undo
''' </summary>
''' <remarks>
''' </remarks>
Public Class clsAdvUndo
    ''' <summary>レイアウト情報クラス(Undo用)</summary>
    Private pobjUndoLayout As clsAdvBlockLayout
    ''' <summary>レイアウト情報クラス(Redo用)</summary>
    Private pobjRedoLayout As clsAdvBlockLayout


    ''' <summary>フォーム情報クラス(Undo用)</summary>
    Private pobjUndoForm As AdvFormEditor.Entity.Base.clsForm = Nothing
    ''' <summary>レイアウト情報クラス(Redo用)</summary>
    Private pobjRedoForm As AdvFormEditor.Entity.Base.clsForm = Nothing
    ''' <summary>フォーム情報クラス(初期Undo用)</summary>
    Private pobjReUndoForm As AdvFormEditor.Entity.Base.clsForm


    ''' <summary>
    ''' Undoの実行を判断
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function mCheckUndo() As Boolean
        Dim blnRtn As Boolean

        ' Undo is possible only while a snapshot is held; a single level is kept.
        If Me.pobjUndoForm Is Nothing = True Then
            blnRtn = False
        Else
            blnRtn = True
        End If

        Return blnRtn
    End Function


    ''' <summary>
    ''' Redoの実行を判断
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function mCheckRedo() As Boolean
        Dim blnRtn As Boolean

        ' Redo is possible only after an undo, and only until the next mSetUndo clears it.
        If Me.pobjRedoForm Is Nothing = True Then
            blnRtn = False
        Else
            blnRtn = True
        End If

        Return blnRtn
    End Function

    ''' <summary>
    ''' Undoクラスを設定する
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub mSetUndo()
        '最初Undoの場合

        If Me.pobjUndoForm Is Nothing = False Then
            ' An existing snapshot is kept as the re-undo form before it is replaced, so
            ' mUndoClear can step back to it.
            If pobjReUndoForm Is Nothing = False Then
                pobjReUndoForm = Nothing
            End If
            pobjReUndoForm = New AdvFormEditor.Entity.Base.clsForm
            pobjReUndoForm = pobjUndoForm.Clone()
            pobjUndoForm = Nothing

        End If

        pobjUndoForm = New AdvFormEditor.Entity.Base.clsForm
        ' The snapshot copies the shared pobjAdvForm as it is now, so it must be taken before the
        ' edit it should undo.
        pobjUndoForm = pobjAdvForm.Clone()
        ' A new edit drops any pending redo.
        If Me.pobjRedoForm Is Nothing = False Then
            Me.pobjRedoForm = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Undoの実行部分
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function mUndo() As Boolean
        Dim blnRtn As Boolean

        If Me.pobjUndoForm Is Nothing = False Then
            If Me.pobjRedoForm Is Nothing = False Then
                Me.pobjRedoForm = Nothing
            End If
            pobjRedoForm = New AdvFormEditor.Entity.Base.clsForm
            ' The current form is saved for redo before the snapshot is restored.
            pobjRedoForm = pobjAdvForm.Clone()

            ' A clone is restored so that the live form shares no objects with stored snapshots.
            pobjAdvForm = pobjUndoForm.Clone()

            ' The editor's global layout is re-pointed to the restored form's layout so later
            ' drawing uses the restored state.
            pobjAdvBlockLayout = pobjAdvForm.pobjBlockLayout
            ' After one undo, mCheckUndo returns False until mSetUndo runs again.
            pobjUndoForm = Nothing

            blnRtn = True
        Else
            blnRtn = False
        End If

        Return blnRtn
    End Function


    ''' <summary>
    ''' Redoの実行部分
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Function mRedo() As Boolean
        Dim blnRtn As Boolean

        If Me.pobjRedoForm Is Nothing = False Then
            If Me.pobjUndoForm Is Nothing = False Then
                Me.pobjUndoForm = Nothing
            End If
            pobjUndoForm = New AdvFormEditor.Entity.Base.clsForm
            ' Redo mirrors Undo: the current form becomes the undo snapshot before the redo form
            ' is restored.
            pobjUndoForm = pobjAdvForm.Clone()

            pobjAdvForm = pobjRedoForm.Clone()
            pobjAdvBlockLayout = pobjAdvForm.pobjBlockLayout
            pobjRedoForm = Nothing

            blnRtn = True
        Else
            blnRtn = False
        End If

        Return blnRtn
    End Function


    ''' <summary>
    ''' フォーム移動時、Undo(Redo)を初期化
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub mUndoClear()
        ' After mSetUndo runs for states A then B, undo holds B and re-undo holds A. This call
        ' sets undo back to A and clears re-undo, and it leaves redo as it is.
        If Me.pobjUndoForm Is Nothing = False Then
            If Me.pobjReUndoForm Is Nothing = False Then
                Me.pobjUndoForm = pobjReUndoForm.Clone
                Me.pobjReUndoForm = Nothing
            Else
                Me.pobjUndoForm = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Undo(Redo)をしない場合、ClearUndo処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub mUndoNothing()
        '------------------------------
        '　    UndoクラスをClearする。
        '------------------------------
        Me.pobjUndoForm = Nothing
        ' Both snapshots are dropped, but the re-undo form is kept.
        Me.pobjRedoForm = Nothing
    End Sub
End Class
