#Region "Imports"

Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Logic.FormCommon

#End Region

''' <summary>
''' 申請フォームエディタのメイン画面。編集領域（PictureBox）とプロパティ、メニューの各コマンドから
''' 既存の編集クラス（clsAdvFormControl、clsAdvBlockLayout、clsAdvUndo、clsAdvClipboard ほか）を呼び出す。
''' 実データ（pobjAdvForm）を変えた後は、ブロックレイアウトを実データから作り直して描画する。
''' </summary>
Public Class frmAdvEditMain

#Region "変数"
    ''' <summary>起動時に開くレイアウトファイル（コマンドライン引数）</summary>
    Private _strOpenFile As String
#End Region

#Region "起動"
    ''' <summary>
    ''' エディタの起動。引数にレイアウトファイルを指定すると、それを開いた状態で起動する。
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main(ByVal vastrArgs() As String)
        ' The form is created before Application.Run so that the first argument can be stored in
        ' _strOpenFile before the Load event reads it.
        Dim frmMain As New frmAdvEditMain
        ' Only the first argument is used and any further ones are ignored; with no arguments the
        ' field stays Nothing and Load shows just the new blank form.
        If vastrArgs.Length > 0 Then frmMain._strOpenFile = vastrArgs(0)
        Application.Run(frmMain)
    End Sub
#End Region

#Region "イベント"
    Private Sub frmAdvEditMain_Load(sender As Object, e As EventArgs) Handles Me.Load

        '// frmAdvMobileMain の Load と同じ初期処理
        pobjAdvToolCommon = clsCommon.mDeserializeSetting()
        ' These assignments replace the shared objects, so any earlier selection, undo history,
        ' clipboard object and branch or condition lists are dropped; they must exist before
        ' mnuNew_Click below, because mSetForm calls pobjAdvUndo.mUndoNothing and
        ' pobjAdvSelect.pSelectCls.
        pobjAdvSelect = New clsAdvSelect
        pobjAdvUndo = New clsAdvUndo()
        pobjAdvClipboard = New clsAdvClipboard()
        pobjBranchList = New List(Of clsAdvBranchKeyData)
        pobjConditionList = New List(Of clsAdvConditionData)

        '// 編集画面（グリッド表示）
        pobjAdvEditWork = New clsAdvEditWork(Me.picEdit)
        pobjAdvEditWork.pblnGridView = True

        ' mnuNew_Click ignores both arguments, so Nothing is enough; it installs a blank form
        ' first, so pobjAdvForm is set before the first paint or mouse event even if opening the
        ' file below fails.
        mnuNew_Click(Nothing, Nothing)
        ' A file named on the command line replaces the blank form; if deserialization throws,
        ' mOpenLayout shows the load error and the blank form stays.
        If Not String.IsNullOrEmpty(_strOpenFile) Then mOpenLayout(_strOpenFile)

    End Sub

    ''' <summary>
    ''' The drawing order is grid, then blocks, then the selection frame, so each later layer is
    ''' painted over the earlier ones.
    ''' </summary>
    Private Sub picEdit_Paint(sender As Object, e As PaintEventArgs) Handles picEdit.Paint
        pobjAdvEditWork.pViewGrid(e)
        '// frmAdvMobileMain を開いている間はグローバルのフォームがその画面のものなので、ブロックは描かない
        If pobjAdvForm.pobjBlockLayout IsNot pobjAdvBlockLayout Then Exit Sub
        ' Blocks are indexed from 1 to pshtBlockCount; with a count of 0 the loop body does not
        ' run and only the grid is shown.
        For shtBlock As Short = 1 To pobjAdvBlockLayout.pshtBlockCount
            pobjAdvBlockLayout.pobjBlock(shtBlock).pobjBlock.pPaint(e)
        Next
        ' The selection frame is drawn last so it stays visible above block contents.
        If pobjAdvSelect.pblnSelect Then pobjAdvSelect.pPaint(e)
    End Sub

    ''' <summary>
    ''' The selection is cleared first, so a click on empty space leaves nothing selected and
    ''' mShowProperty falls back to showing the form itself.
    ''' </summary>
    Private Sub picEdit_MouseDown(sender As Object, e As MouseEventArgs) Handles picEdit.MouseDown
        '// pChkPoint で見つかったものを pChkContains で選択する
        pobjAdvSelect.pSelectCls()
        ' Only a positive result from pChkPoint leads to pChkContains, whose result becomes
        ' pblnSelect; on a miss the cleared state is kept.
        If pobjAdvBlockLayout.pChkPoint(e.X, e.Y) > 0 Then
            pobjAdvSelect.pblnSelect = pobjAdvBlockLayout.pChkContains(e.X, e.Y)
        End If
        mShowProperty()
        ' Invalidate only queues a repaint, which picEdit_Paint then draws from the current layout
        ' and selection.
        Me.picEdit.Invalidate()
    End Sub

    Private Sub prgProperty_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles prgProperty.PropertyValueChanged
        '// 項目・明細列の段階と見出しをそのコントロールへ写す
        If TypeOf mGetSelectEntity() Is clsItemBase Then mSetCtrlRW()
        ' The layout is rebuilt from pobjAdvForm after every grid change, so edited sizes or texts
        ' reach the drawn blocks; unlike menu commands routed through mEdit, this path calls no
        ' mSetUndo first.
        mReLayout()
    End Sub
#End Region

#Region "ファイル"
    Private Sub mnuNew_Click(sender As Object, e As EventArgs) Handles mnuNew.Click
        ' Only pobjStyle is set on the new form; mSetForm then clears undo and selection, and
        ' mReLayout skips building blocks while pobjBlock is Nothing.
        mSetForm(New clsForm With {.pobjStyle = mNewStyle()})
    End Sub

    Private Sub mnuOpen_Click(sender As Object, e As EventArgs) Handles mnuOpen.Click
        ' Cancelling the dialog leaves the current form untouched.
        If Me.dlgOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then mOpenLayout(Me.dlgOpen.FileName)
    End Sub

    Private Sub mnuSave_Click(sender As Object, e As EventArgs) Handles mnuSave.Click
        ' Saving always asks for a file name, even for a form opened from a file; cancelling
        ' returns before anything is serialized.
        If Me.dlgSave.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            ' A failed write is reported under ADV_ERR_SAVEAFR with the exception text, and the
            ' edited form stays as it is.
            clsSerializer.SerializeFormXML(pobjAdvForm, Me.dlgSave.FileName)
        Catch ex As Exception
            basWfs_CommonErrMsg(ADV_ERR_SAVEAFR & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' フォームのレイアウトと登録履歴をデータベースに登録する
    ''' </summary>
    Private Sub mnuRegist_Click(sender As Object, e As EventArgs) Handles mnuRegist.Click
        Dim strErr As String = ""
        Dim blnInsert As Boolean
        ' A blank form number stops the command here with its own message, before any database
        ' call.
        If mCheckFormNo() = False Then Exit Sub

        Try
            ' SetControlID runs before the layout is serialized on the next lines, so the IDs it
            ' assigns are part of the stored XML.
            pobjFormController.SetControlID()
            Dim objLayout As New clsAdvEditLayoutRegistData
            objLayout.FormNo = Me.txtFormNo.Text
            ' The layout is stored as the same XML the file save writes, but as a string instead
            ' of a file.
            objLayout.LayoutFile = clsSerializer.SerializeFormXMLString(pobjAdvForm)

            Dim objHistory As New clsAdvEditHistoryData
            objHistory.FormNo = Me.txtFormNo.Text
            objHistory.FormName = pobjAdvForm.pstrName
            objHistory.Table = pobjAdvForm.pstrTableName
            ' The page name is built from the form number, e.g. form number 123 gives
            ' "Mobile123.aspx".
            objHistory.Aspx = "Mobile" & Me.txtFormNo.Text & ".aspx"
            ' The registration time is kept as text with minute precision on a 24-hour clock.
            objHistory.RegDate = Now.ToString("yyyy/MM/dd HH:mm")

            ' AndAlso means the history is written only after mCreateData returns True; a False
            ' from either call shows strErr under ADV_ERR_CREATEERR.
            If objLayout.mCreateData(strErr) AndAlso objHistory.mRegistFormData(blnInsert, strErr) Then
                basWfs_OKMsg(ADV_ERR_CREATE)
            Else
                basWfs_CommonErrMsg(ADV_ERR_CREATEERR & vbLf & strErr)
            End If
        Catch ex As Exception
            ' Exceptions from any step, including SetControlID and serialization, are shown with
            ' the same heading plus the exception text.
            basWfs_CommonErrMsg(ADV_ERR_CREATEERR & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 登録済みフォーム（登録履歴）のフォーム番号を一覧表示する
    ''' </summary>
    Private Sub mnuRegistList_Click(sender As Object, e As EventArgs) Handles mnuRegistList.Click
        Dim strErr As String = ""
        Dim objList As ArrayList = Nothing
        Dim objHistory As New clsAdvEditHistoryData
        ' objList is filled by this call; strErr is filled when it returns False.
        If objHistory.mGetFormRegistHistory(objList, strErr) Then
            ' Each entry becomes its own line of form number, name and registration date separated
            ' by full-width spaces; String.Concat joins them without a separator because each
            ' piece starts with its own line feed, so an empty list shows only the heading.
            basWfs_OKMsg("登録済みフォーム：" & String.Concat(objList.Cast(Of clsAdvGeneHistory).Select(Function(p) vbLf & p.pstrFormNo & "　" & p.pstrFormName & "　" & p.pstrRegDate)))
        Else
            ' ADV_ERR_UPDEDITLOAD is used as a format string with the error text as its {0}
            ' placeholder.
            basWfs_CommonErrMsg(String.Format(ADV_ERR_UPDEDITLOAD, strErr))
        End If
    End Sub

    ''' <summary>
    ''' フォーム番号の登録済みレイアウト（モバイル用フォーム出力と同じ Regain 1）を開く
    ''' </summary>
    Private Sub mnuRegistOpen_Click(sender As Object, e As EventArgs) Handles mnuRegistOpen.Click
        Dim strErr As String = ""
        Dim strLayout As String = ""
        If mCheckFormNo() = False Then Exit Sub

        Try
            Dim objLayout As New clsAdvEditLayoutRegistData
            ' On False the error is shown and the form being edited is kept.
            If objLayout.mGetRegistLayoutFile(Me.txtFormNo.Text, 1, strLayout, strErr) = False Then
                basWfs_CommonErrMsg(String.Format(ADV_ERR_UPDEDITLOAD, strErr))
                Exit Sub
            End If
            ' A loaded layout replaces the edited form through mSetForm, so undo history and
            ' selection are cleared exactly as when opening a file.
            mSetForm(clsSerializer.DeSerializeFormXMLString(strLayout))
        Catch ex As Exception
            basWfs_CommonErrMsg(String.Format(ADV_ERR_UPDEDITLOAD, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' フォーム番号の登録（レイアウトと登録履歴）を削除する
    ''' </summary>
    Private Sub mnuRegistDel_Click(sender As Object, e As EventArgs) Handles mnuRegistDel.Click
        Dim strErr As String = ""
        If mCheckFormNo() = False Then Exit Sub

        Dim objLayout As New clsAdvEditLayoutRegistData
        objLayout.FormNo = Me.txtFormNo.Text
        Dim objHistory As New clsAdvEditHistoryData
        objHistory.FormNo = Me.txtFormNo.Text
        ' The layout is deleted first; the history delete runs only after it returns True, and
        ' each failure has its own message.
        If objLayout.mDeleteLayoutData(strErr) = False Then
            basWfs_CommonErrMsg(String.Format(ADV_ERR_DELLAYOUT, strErr))
        ElseIf objHistory.mDeleteFormData(strErr) = False Then
            basWfs_CommonErrMsg(String.Format(ADV_ERR_DELREGIST, strErr))
        End If
    End Sub

    ''' <summary>
    ''' モバイル用フォーム出力。frmAdvMobileMain の Load は編集中のグローバルを作り直すので、閉じた後に戻す。
    ''' </summary>
    Private Sub mnuMobile_Click(sender As Object, e As EventArgs) Handles mnuMobile.Click
        If mCheckFormNo() = False Then Exit Sub

        ' The three references are saved before the dialog because its Load rebuilds these
        ' globals; putting the same objects back afterwards keeps the edits and the undo history.
        Dim objForm As clsForm = pobjAdvForm
        Dim objSelect As clsAdvSelect = pobjAdvSelect
        Dim objUndo As clsAdvUndo = pobjAdvUndo
        ' Using disposes the dialog once ShowDialog returns, since a form shown modally is only
        ' hidden when it closes.
        Using frmMobile As New frmAdvMobileMain(Me.txtFormNo.Text, pobjAdvForm.pstrName)
            frmMobile.ShowDialog(Me)
        End Using
        ' pobjAdvBlockLayout is not among the saved values; mReLayout below rebuilds it from the
        ' restored form, and until then picEdit_Paint skips the blocks because
        ' pobjAdvForm.pobjBlockLayout no longer matches it.
        pobjAdvForm = objForm
        pobjAdvSelect = objSelect
        pobjAdvUndo = objUndo
        mReLayout()
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
#End Region

#Region "編集"
    Private Sub mnuUndo_Click(sender As Object, e As EventArgs) Handles mnuUndo.Click
        ' The layout is rebuilt only when mUndo returns True; on False nothing is redrawn.
        If pobjAdvUndo.mUndo() Then mReLayout()
    End Sub

    Private Sub mnuRedo_Click(sender As Object, e As EventArgs) Handles mnuRedo.Click
        If pobjAdvUndo.mRedo() Then mReLayout()
    End Sub

    Private Sub mnuCopy_Click(sender As Object, e As EventArgs) Handles mnuCopy.Click
        Try
            pobjAdvClipboard.mSetClipboard()
        Catch ex As Exception
            basWfs_CommonErrMsg(ADV_ERR_COPY & vbLf & ex.Message)
        End Try
    End Sub

    Private Sub mnuPaste_Click(sender As Object, e As EventArgs) Handles mnuPaste.Click
        Try
            ' Paste happens only when mCheckClipboard returns True; the Graphics is created just
            ' for the paste and disposed before the layout is rebuilt.
            If pobjAdvClipboard.mCheckClipboard() Then
                Using objGraphics As Graphics = Me.picEdit.CreateGraphics()
                    pobjAdvClipboard.mPasteClipboard(objGraphics)
                End Using
                mReLayout()
            End If
        Catch ex As Exception
            basWfs_CommonErrMsg(ADV_ERR_PASTE & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' clsMethod のチェックを実行し、結果を表示する
    ''' </summary>
    Private Sub mnuCheck_Click(sender As Object, e As EventArgs) Handles mnuCheck.Click
        ' Every check appends its findings to the same builder, so all checks run whatever earlier
        ' ones found, and the messages appear in call order.
        Dim sbText As New System.Text.StringBuilder
        clsMethod.mCheckItemControlNothing(sbText)
        clsMethod.mCheckControlIDDuplication(sbText)
        clsMethod.mCheckControlIDConvert(sbText)
        clsMethod.mCheckTitleUserListControlIDConvert(sbText)
        clsMethod.mCheckTitleUserListControlIDExist(sbText)
        clsMethod.mCheckStageConditionCtrlIDCheck(sbText)
        clsMethod.mCheckStageConditionCtrlIDExist(sbText)
        clsMethod.mCheckBranchDataCtrlIDCheck(sbText)
        clsMethod.mCheckBranchDataCtrlIDExist(sbText)
        clsMethod.mCheckCalcSettingCtrlIDCheck(sbText)
        clsMethod.mCheckCalcSettingCtrlIDExist(sbText)
        clsMethod.mCheckDetailCalcSettingCtrlIDCheck(sbText)
        clsMethod.mCheckDetailCalcSettingCtrlIDExist(sbText)
        clsMethod.mCheckDetailCalcSumSettingCtrlIDCheck(sbText)
        clsMethod.mCheckDetailCalcSumSettingCtrlIDExist(sbText)
        clsMethod.mCheckRouteFinderCtrlIDCheck(sbText)
        clsMethod.mCheckRouteFinderCtrlIDExist(sbText)
        clsMethod.mCheckDropDownListCtrl(sbText)
        clsMethod.mCheckMasterReferCtrl(sbText)
        clsMethod.mCheckReferenceCtrl(sbText)
        clsMethod.mCheckDMSetting(sbText)
        ' Any text at all counts as a failure and is shown in one error dialog; only an empty
        ' builder gives the completion message.
        If sbText.Length > 0 Then
            basWfs_CommonErrMsg(sbText.ToString())
        Else
            basWfs_OKMsg("フォームのチェックを完了しました。")
        End If
    End Sub
#End Region

#Region "ブロック・行・コントロール"
    Private Sub mnuBlockAdd_Click(sender As Object, e As EventArgs) Handles mnuBlockAddLine.Click, mnuBlockAddLabel.Click, mnuBlockAddDetail.Click
        ' One handler serves three menu items, and the clicked item's Tag supplies the block type;
        ' the lambda runs inside mEdit's Try, so a Tag that CShort cannot convert is reported
        ' under ADV_ERR_BLOCKADD.
        mEdit(ADV_ERR_BLOCKADD, Sub(g) pobjFormController.AddBlock(CShort(DirectCast(sender, ToolStripItem).Tag)))
    End Sub

    Private Sub mnuBlockUp_Click(sender As Object, e As EventArgs) Handles mnuBlockUp.Click
        ' A selected block of 0 means no block is selected, and block 1 is already the top, so
        ' only 2 and above can move up.
        If pobjAdvSelect.pshtSelctBlock = 0 Then
            mNotes(ADV_TEXTNOTES_BUPSELECT)
        ElseIf pobjAdvSelect.pshtSelctBlock = 1 Then
            mNotes(ADV_TEXTNOTES_BUP)
        Else
            mEdit(ADV_ERR_BLOCKUP, Sub(g)
                                       pobjFormController.BlockUp(g)
                                       ' The selection follows the moved block, e.g. block 3 moved
                                       ' up becomes block 2, so the selection goes from 3 to 2.
                                       pobjAdvSelect.pshtSelctBlock -= 1S
                                   End Sub)
        End If
    End Sub

    Private Sub mnuBlockDown_Click(sender As Object, e As EventArgs) Handles mnuBlockDown.Click
        If pobjAdvSelect.pshtSelctBlock = 0 Then
            mNotes(ADV_TEXTNOTES_BDOWNSELECT)
        ElseIf pobjAdvSelect.pshtSelctBlock >= pobjAdvBlockLayout.pshtBlockCount Then
            mNotes(ADV_TEXTNOTES_BDOWN)
        Else
            mEdit(ADV_ERR_BLOCKDOWN, Sub(g)
                                         pobjFormController.BlockDown(g)
                                         ' The selection follows the block to its new index, one
                                         ' higher.
                                         pobjAdvSelect.pshtSelctBlock += 1S
                                     End Sub)
        End If
    End Sub

    Private Sub mnuBlockDel_Click(sender As Object, e As EventArgs) Handles mnuBlockDel.Click
        ' The index is copied before pSelectCls clears the selection, because the lambda runs
        ' after the clear and would otherwise read the cleared value.
        Dim shtBlock As Short = pobjAdvSelect.pshtSelctBlock
        If shtBlock = 0 Then
            mNotes(ADV_TEXTNOTES_BDELSELECT)
        Else
            pobjAdvSelect.pSelectCls()
            mEdit(ADV_ERR_BLOCKDEL, Sub(g)
                                        ' The block is removed both from the drawn layout and from
                                        ' the form data, using the same captured 1-based index.
                                        pobjAdvBlockLayout.DelBlock(shtBlock)
                                        pobjFormController.DeleteBlock(shtBlock, g)
                                    End Sub)
        End If
    End Sub

    Private Sub mnuLineAdd_Click(sender As Object, e As EventArgs) Handles mnuLineAdd.Click
        ' Lines can be added only to a multi-line block; any other block type, or no selection,
        ' shows a note.
        If pobjAdvSelect.pshtSelctBlockType <> clsDefinition.enumBlockType.MultiLineBlock Then
            mNotes(ADV_TEXTNOTES_LADDSELECT)
        Else
            mEdit(ADV_ERR_LINEADD, Sub(g) pobjFormController.AddLine(clsDefinition.enumLineType.MultiLine))
        End If
    End Sub

    Private Sub mnuLineUp_Click(sender As Object, e As EventArgs) Handles mnuLineUp.Click
        If pobjAdvSelect.pshtSelctBlockType <> clsDefinition.enumBlockType.MultiLineBlock OrElse pobjAdvSelect.pshtSelectLine = 0 Then
            mNotes(ADV_TEXTNOTES_LUPSELECT)
        ElseIf pobjAdvSelect.pshtSelectLine = 1 Then
            mNotes(ADV_TEXTNOTES_LUP)
        Else
            mEdit(ADV_ERR_LINEUP, Sub(g)
                                      pobjFormController.LineUp(clsDefinition.enumLineType.MultiLine, g)
                                      ' The selection moves with the line, one index lower.
                                      pobjAdvSelect.pshtSelectLine -= 1S
                                  End Sub)
        End If
    End Sub

    Private Sub mnuLineDown_Click(sender As Object, e As EventArgs) Handles mnuLineDown.Click
        If pobjAdvSelect.pshtSelctBlockType <> clsDefinition.enumBlockType.MultiLineBlock OrElse pobjAdvSelect.pshtSelectLine = 0 Then
            mNotes(ADV_TEXTNOTES_LDOWNSELECT)
        ElseIf pobjAdvSelect.pshtSelectLine >= UBound(pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock).pobjBlock.pobjLine) Then
            mNotes(ADV_TEXTNOTES_LDOWN)
        Else
            mEdit(ADV_ERR_LINEDOWN, Sub(g)
                                        pobjFormController.LineDown(clsDefinition.enumLineType.MultiLine, g)
                                        pobjAdvSelect.pshtSelectLine += 1S
                                    End Sub)
        End If
    End Sub

    Private Sub mnuLineDel_Click(sender As Object, e As EventArgs) Handles mnuLineDel.Click
        If pobjAdvSelect.pshtSelctBlockType <> clsDefinition.enumBlockType.MultiLineBlock OrElse pobjAdvSelect.pshtSelectLine = 0 Then
            mNotes(ADV_TEXTNOTES_LDELSELECT)
        ElseIf UBound(pobjAdvForm.pobjBlock(pobjAdvSelect.pshtSelctBlock).pobjBlock.pobjLine) < 2 Then
            mNotes(ADV_TEXTNOTES_LDEL)
        Else
            '// 削除は選択中の行を読むので、選択の解除は削除の後、プロパティの再表示の前
            mEdit(ADV_ERR_LINEDEL, Sub(g)
                                       pobjFormController.DeleteLine(clsDefinition.enumLineType.MultiLine, g)
                                       pobjAdvSelect.pSelectCls()
                                   End Sub)
        End If
    End Sub

    Private Sub mnuCtrlAdd_Click(sender As Object, e As EventArgs) Handles mnuCtrlText.Click, mnuCtrlDate.Click, mnuCtrlTextArea.Click, mnuCtrlRadio.Click, mnuCtrlCheck.Click, mnuCtrlDrop.Click, mnuCtrlJobNo.Click, mnuCtrlCalc.Click, mnuCtrlRoute.Click, mnuCtrlMaster.Click, mnuCtrlReference.Click
        '// 種類ごとの配置できない理由（添字はコントロールの種類）
        Dim astrNotes() As String = {"", ADV_TEXTNOTES_TXTBOX, ADV_TEXTNOTES_ATXT, ADV_TEXTNOTES_DROP, ADV_TEXTNOTES_DTXT, ADV_TEXTNOTES_CHECK, ADV_TEXTNOTES_RADIO, _
                                     ADV_TEXTNOTES_CTRL, "", ADV_TEXTNOTES_JNUM, ADV_TEXTNOTES_ROUTE, ADV_TEXTNOTES_MASTER, "", "", "", ADV_TEXTNOTES_REFERENCE}
        ' The Tag gives the control type, which also indexes astrNotes (indexes 0 to 15); types 0,
        ' 8, 12, 13 and 14 have an empty note.
        Dim shtType As Short = CShort(DirectCast(sender, ToolStripItem).Tag)
        Dim shtSize As Short
        ' The checks run in order: a selected line is required, then the line's view in
        ' pobjAdvBlockLayout must accept the type through AddCtrl, and only then is the form data
        ' changed, detail blocks through AddDetailCtrl and every other block type through
        ' AddMultiLineCtrl.
        If pobjAdvSelect.pshtSelectLine = 0 Then
            mNotes(ADV_TEXTNOTES_CTRLADD)
        ElseIf pobjAdvBlockLayout.pobjBlock(pobjAdvSelect.pshtSelctBlock).pobjBlock.pobjCtrl(pobjAdvSelect.pshtSelectLine).AddCtrl(shtType, shtSize) = False Then
            '// 行（項目）の View が配置を断った
            mNotes(astrNotes(shtType))
        ElseIf pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.DetailBlock Then
            mEdit(ADV_ERR_CTRLADD, Sub(g) pobjFormController.AddDetailCtrl(shtType))
        Else
            mEdit(ADV_ERR_CTRLADD, Sub(g) pobjFormController.AddMultiLineCtrl(shtType))
        End If
    End Sub

    Private Sub mnuCtrlDel_Click(sender As Object, e As EventArgs) Handles mnuCtrlDel.Click
        ' A selected control of 0 means no control is selected; in both branches the selection is
        ' cleared after the delete and before mEdit's rebuild refreshes the property grid.
        If pobjAdvSelect.pshtSelectCtrl = 0 Then
            mNotes(ADV_TEXTNOTES_CTRLDEL)
        ElseIf pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.DetailBlock Then
            mEdit(ADV_ERR_CTRLDEL, Sub(g)
                                       pobjFormController.DeleteDetailCtrl()
                                       pobjAdvSelect.pSelectCls()
                                   End Sub)
        Else
            mEdit(ADV_ERR_CTRLDEL, Sub(g)
                                       pobjFormController.DeleteMultiLineCtrl()
                                       pobjAdvSelect.pSelectCls()
                                   End Sub)
        End If
    End Sub

    ''' <summary>
    ''' 選択したテキストボックスの初期値（frmPE_TextBoxInitialValue）。OK で閉じたときだけ書き戻す。
    ''' </summary>
    Private Sub mnuCtrlInitialValue_Click(sender As Object, e As EventArgs) Handles mnuCtrlInitialValue.Click
        ' TryCast gives Nothing when a block or item is selected or nothing is, and the TypeOf
        ' test then rejects controls whose body is not a text box.
        Dim objCtrl As clsControl = TryCast(mGetSelectEntity(), clsControl)
        If objCtrl Is Nothing OrElse Not TypeOf objCtrl.pobjCtrl Is clsCtrlTextBox Then
            mNotes(ADV_TEXTNOTES_NOCTRL)
            Exit Sub
        End If

        Dim objText As clsCtrlTextBox = DirectCast(objCtrl.pobjCtrl, clsCtrlTextBox)
        ' The dialog starts from the control's current values; only a True pblnOK writes them
        ' back, so Cancel leaves the control unchanged and records no undo step.
        Using frmInitial As New frmPE_TextBoxInitialValue
            frmInitial.pobjInitialValue = objText.pobjApplyInitialValue
            frmInitial.pstrFixInitialValue = objText.pstrInitial
            frmInitial.ShowDialog(Me)
            If frmInitial.pblnOK Then
                ' The undo snapshot is taken before the two assignments, so undo returns to the
                ' values from before the dialog.
                pobjAdvUndo.mSetUndo()
                objText.pobjApplyInitialValue = frmInitial.pobjInitialValue
                objText.pstrInitial = frmInitial.pstrFixInitialValue
                mReLayout()
                '// 同じオブジェクトを選び直しても Mono のプロパティは値を読み直さない
                Me.prgProperty.Refresh()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' 選択したマスタ参照コントロールの設定（frmPE_MasterReferDetail）。OK で閉じたときだけ書き戻す。
    ''' </summary>
    Private Sub mnuCtrlMasterSetting_Click(sender As Object, e As EventArgs) Handles mnuCtrlMasterSetting.Click
        ' As with the initial value command, only a control whose body is a master reference is
        ' accepted.
        Dim objCtrl As clsControl = TryCast(mGetSelectEntity(), clsControl)
        If objCtrl Is Nothing OrElse Not TypeOf objCtrl.pobjCtrl Is clsCtrlMasterRefer Then
            mNotes(ADV_TEXTNOTES_NOCTRL)
            Exit Sub
        End If

        Dim objMaster As clsCtrlMasterRefer = DirectCast(objCtrl.pobjCtrl, clsCtrlMasterRefer)
        Using frmMaster As New frmPE_MasterReferDetail
            frmMaster.pstrTitle = objMaster.pstrTitle
            frmMaster.pobjFrmMaster = objMaster.pobjMasterReferSetting
            frmMaster.ShowDialog(Me)
            If frmMaster.pblnOK Then
                ' The undo snapshot comes before the setting is replaced, and nothing is written
                ' when the dialog is cancelled.
                pobjAdvUndo.mSetUndo()
                objMaster.pobjMasterReferSetting = frmMaster.pobjFrmMaster
                mReLayout()
            End If
        End Using
    End Sub
#End Region

#Region "メソッド"
    ''' <summary>
    ''' 編集コマンド共通：Undo に登録してから実行し、レイアウトを作り直す。失敗はメッセージで知らせる。
    ''' </summary>
    Private Sub mEdit(ByVal vstrErr As String, ByVal vobjEdit As Action(Of Graphics))
        ' The guidance label is reset first, so an earlier note disappears even if the edit then
        ' fails.
        Me.lblNotes.Text = ADV_TEXTNOTES_READY
        Try
            ' The snapshot is taken before vobjEdit runs, so undo returns to the state before the
            ' command.
            pobjAdvUndo.mSetUndo()
            ' A Graphics for picEdit is created per command and disposed by Using whether the
            ' action returns or throws.
            Using objGraphics As Graphics = Me.picEdit.CreateGraphics()
                vobjEdit(objGraphics)
            End Using
            ' The rebuild is reached only when the action did not throw; on an exception the
            ' message shows vstrErr and the exception text, and the layout is not rebuilt.
            mReLayout()
        Catch ex As Exception
            basWfs_CommonErrMsg(vstrErr & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 実データ（pobjAdvForm）からブロックレイアウトを作り直し、選択枠・プロパティとともに再描画する
    ''' </summary>
    Private Sub mReLayout()
        '// mReCreateLayoutBlock は明細行ブロックで選択を解除するので、選択は作り直しの間だけ退避する
        Dim objSelect As clsAdvSelect = pobjAdvSelect
        ' A throwaway clsAdvSelect takes the global's place during the rebuild, so whatever
        ' mReCreateLayoutBlock does to the selection does not touch the saved one.
        pobjAdvSelect = New clsAdvSelect
        pobjAdvBlockLayout = New clsAdvBlockLayout
        ' The same new layout is set on the global and on the form; picEdit_Paint draws blocks
        ' only while these two references match.
        pobjAdvForm.pobjBlockLayout = pobjAdvBlockLayout
        ' A form without a block array gets an empty layout, and nothing is built.
        If pobjAdvForm.pobjBlock IsNot Nothing Then
            Using objGraphics As Graphics = Me.picEdit.CreateGraphics()
                pobjAdvBlockLayout.mReCreateLayoutBlock(objGraphics)
            End Using
        End If
        pobjAdvSelect = objSelect
        ' pSetNowRect is called after the restore, so it works against the rebuilt
        ' pobjAdvBlockLayout.
        pobjAdvSelect.pSetNowRect()
        mShowProperty()
        Me.picEdit.Invalidate()
    End Sub

    Private Sub mOpenLayout(ByVal vstrPath As String)
        Try
            ' mSetForm is reached only when deserialization succeeds, so on an error the current
            ' form and its undo history stay.
            mSetForm(clsSerializer.DeSerializeFormXML(vstrPath))
        Catch ex As Exception
            basWfs_CommonErrMsg(ADV_ERR_LOADAFR & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 編集するフォームを差し替える（元に戻す履歴と選択をクリアして再描画）
    ''' </summary>
    Private Sub mSetForm(ByVal vobjForm As clsForm)
        ' The form is replaced first, then undo is cleared so the old form's history cannot be
        ' applied to the new one, and the selection is cleared so old indexes do not point into
        ' the new form, before the rebuild.
        pobjAdvForm = vobjForm
        pobjAdvUndo.mUndoNothing()
        pobjAdvSelect.pSelectCls()
        mReLayout()
    End Sub

    ''' <summary>
    ''' 選択中の実データ：コントロール（clsControl）、項目、ブロックの順。未選択は Nothing。
    ''' </summary>
    Private Function mGetSelectEntity() As Object
        With pobjAdvSelect
            ' The result is the most specific level selected: Nothing when there is no selection
            ' or block 0, the block when no line is selected or the block has no lines, the item
            ' when no control is selected, otherwise the control.
            If .pblnSelect = False OrElse .pshtSelctBlock = 0 Then Return Nothing
            Dim objBlock As clsBlockBase = pobjAdvForm.pobjBlock(.pshtSelctBlock).pobjBlock
            If .pshtSelectLine = 0 OrElse objBlock.pobjLine Is Nothing Then Return objBlock
            ' Math.Max treats an item number of 0 as item 1, e.g. 0 gives 1 and 2 stays 2.
            Dim objItem As clsItemBase = objBlock.pobjLine(.pshtSelectLine).pobjItem(Math.Max(.pshtSelectLineItem, 1S))
            ' For a selected control n the result is pobjControl(n + 1), e.g. control 1 gives
            ' pobjControl(2).
            If .pshtSelectCtrl = 0 Then Return objItem
            '// 項目のコントロールは見出し（pobjControl(1)）の次から選択番号 1 で数える
            Return objItem.pobjControl(.pshtSelectCtrl + 1)
        End With
    End Function

    Private Sub mShowProperty()
        Dim objEntity As Object = mGetSelectEntity()
        ' A clsControl wrapper is replaced by its pobjCtrl so the grid shows the concrete
        ' control's properties; If falls back to the whole form when nothing is selected.
        If TypeOf objEntity Is clsControl Then objEntity = DirectCast(objEntity, clsControl).pobjCtrl
        Me.prgProperty.SelectedObject = If(objEntity, pobjAdvForm)
    End Sub

    Private Sub mNotes(ByVal vstrNotes As String)
        Me.lblNotes.Text = vstrNotes
    End Sub

    Private Function mCheckFormNo() As Boolean
        ' Only an empty number is rejected, so a number made only of spaces passes; the
        ' registration, open, delete and mobile output commands all depend on this check.
        If String.IsNullOrEmpty(Me.txtFormNo.Text) Then
            basWfs_CommonErrMsg("フォーム番号を入力してください")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 新規フォームのスタイル（View クラスの描画とスタイルシート作成が読む全項目）
    ''' </summary>
    Private Shared Function mNewStyle() As clsStyle
        ' Each call builds a new style with every property set to a fixed string, colors as
        ' #RRGGBB, so two new forms never share a style object.
        Dim objStyle As New clsStyle
        With objStyle
            .pstrGenBgColor = "#FFFFFF"
            .pstrBloBorderColor = "#000000"
            .pstrBloBorderThickness = "細"
            .pstrBloBorderKind = "1本線"
            .pstrCtrlMustInputColor = "#DCDCDC"
            .pstrCtrlMustReadColor = "#DCDCDC"
            .pstrCtrlMustFontSize = "指定なし"
            .pstrCtrlMustFontColor = "#000000"
            .pstrCtrlMustFontDecoration = "normal"
            .pstrCtrlMustFontFace = "指定なし"
            .pstrCtrlMustAlign = "left"
            .pstrCtrlOptInputColor = "#DCDCDC"
            .pstrCtrlOptReadColor = "#DCDCDC"
            .pstrCtrlOptFontSize = "指定なし"
            .pstrCtrlOptFontColor = "#000000"
            .pstrCtrlOptFontDecoration = "normal"
            .pstrCtrlOptFontFace = "指定なし"
            .pstrCtrlOptAlign = "left"
            .pstrCtrlInputColor = "#FFFFFF"
            .pstrCtrlFontSize = "指定なし"
            .pstrCtrlFontColor = "#000000"
            .pstrCtrlFontDecoration = "normal"
            .pstrCtrlFontFace = "指定なし"
            .pstrCtrlAlign = "left"
            .pstrLblBorderColor = "#000000"
            .pstrLblBorderThickness = "細"
            .pstrLblBorderKind = "1本線"
            .pstrLblBgColor = "#FFFFFF"
            .pstrLblFontSize = "指定なし"
            .pstrLblFontColor = "#000000"
            .pstrLblFontDecoration = "normal"
            .pstrLblFontFace = "指定なし"
            .pstrLblAlign = "left"
            .pstrCtrlPrintColor = "#FFFFFF"
            .pstrPrintFontColor = "#000000"
        End With
        Return objStyle
    End Function
#End Region

End Class
