<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvEditMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRegist = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRegistList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRegistOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRegistDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMobile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheck = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlock = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlockAddLine = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlockAddLabel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlockAddDetail = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuBlockUp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlockDown = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBlockDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLine = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineUp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineDown = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrl = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlDate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlTextArea = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlRadio = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlCheck = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlDrop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlJobNo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlCalc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlRoute = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlMaster = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlReference = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCtrlDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSep7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCtrlInitialValue = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCtrlMasterSetting = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlFormNo = New System.Windows.Forms.Panel
        Me.lblFormNo = New System.Windows.Forms.Label
        Me.txtFormNo = New System.Windows.Forms.TextBox
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.picEdit = New System.Windows.Forms.PictureBox
        Me.prgProperty = New System.Windows.Forms.PropertyGrid
        Me.stsMain = New System.Windows.Forms.StatusStrip
        Me.lblNotes = New System.Windows.Forms.ToolStripStatusLabel
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.mnuMain.SuspendLayout()
        Me.pnlFormNo.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        CType(Me.picEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.stsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuBlock, Me.mnuLine, Me.mnuCtrl})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(1100, 24)
        Me.mnuMain.TabIndex = 0
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Text = "新規作成(&N)"
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Text = "開く(&O)..."
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Text = "名前を付けて保存(&A)..."
        Me.mnuRegist.Name = "mnuRegist"
        Me.mnuRegist.Text = "登録(&R)"
        Me.mnuRegistList.Name = "mnuRegistList"
        Me.mnuRegistList.Text = "登録済みフォーム一覧(&L)"
        Me.mnuRegistOpen.Name = "mnuRegistOpen"
        Me.mnuRegistOpen.Text = "登録済みフォームを開く(&G)"
        Me.mnuRegistDel.Name = "mnuRegistDel"
        Me.mnuRegistDel.Text = "登録の削除(&D)"
        Me.mnuMobile.Name = "mnuMobile"
        Me.mnuMobile.Text = "モバイル用フォーム出力(&M)..."
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "終了(&X)"
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSep1, Me.mnuRegist, Me.mnuRegistList, Me.mnuRegistOpen, Me.mnuRegistDel, Me.mnuMobile, Me.mnuSep2, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "ファイル(&F)"
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.Text = "元に戻す(&U)"
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.Text = "やり直す(&R)"
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Text = "コピー(&C)"
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.Text = "貼り付け(&P)"
        Me.mnuCheck.Name = "mnuCheck"
        Me.mnuCheck.Text = "フォームのチェック(&K)"
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuSep3, Me.mnuCopy, Me.mnuPaste, Me.mnuSep4, Me.mnuCheck})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Text = "編集(&E)"
        Me.mnuBlockAddLine.Name = "mnuBlockAddLine"
        Me.mnuBlockAddLine.Text = "行ブロック追加"
        Me.mnuBlockAddLine.Tag = 4S
        Me.mnuBlockAddLabel.Name = "mnuBlockAddLabel"
        Me.mnuBlockAddLabel.Text = "ラベルブロック追加"
        Me.mnuBlockAddLabel.Tag = 2S
        Me.mnuBlockAddDetail.Name = "mnuBlockAddDetail"
        Me.mnuBlockAddDetail.Text = "明細行ブロック追加"
        Me.mnuBlockAddDetail.Tag = 3S
        Me.mnuBlockUp.Name = "mnuBlockUp"
        Me.mnuBlockUp.Text = "選択ブロック上へ移動"
        Me.mnuBlockDown.Name = "mnuBlockDown"
        Me.mnuBlockDown.Text = "選択ブロック下へ移動"
        Me.mnuBlockDel.Name = "mnuBlockDel"
        Me.mnuBlockDel.Text = "選択ブロック削除"
        Me.mnuBlock.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBlockAddLine, Me.mnuBlockAddLabel, Me.mnuBlockAddDetail, Me.mnuSep5, Me.mnuBlockUp, Me.mnuBlockDown, Me.mnuBlockDel})
        Me.mnuBlock.Name = "mnuBlock"
        Me.mnuBlock.Text = "ブロック(&B)"
        Me.mnuLineAdd.Name = "mnuLineAdd"
        Me.mnuLineAdd.Text = "行追加"
        Me.mnuLineUp.Name = "mnuLineUp"
        Me.mnuLineUp.Text = "選択行上へ移動"
        Me.mnuLineDown.Name = "mnuLineDown"
        Me.mnuLineDown.Text = "選択行下へ移動"
        Me.mnuLineDel.Name = "mnuLineDel"
        Me.mnuLineDel.Text = "選択行削除"
        Me.mnuLine.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLineAdd, Me.mnuLineUp, Me.mnuLineDown, Me.mnuLineDel})
        Me.mnuLine.Name = "mnuLine"
        Me.mnuLine.Text = "行(&L)"
        Me.mnuCtrlText.Name = "mnuCtrlText"
        Me.mnuCtrlText.Text = "テキストボックス追加"
        Me.mnuCtrlText.Tag = 1S
        Me.mnuCtrlDate.Name = "mnuCtrlDate"
        Me.mnuCtrlDate.Text = "日付テキストボックス追加"
        Me.mnuCtrlDate.Tag = 4S
        Me.mnuCtrlTextArea.Name = "mnuCtrlTextArea"
        Me.mnuCtrlTextArea.Text = "テキストエリア追加"
        Me.mnuCtrlTextArea.Tag = 2S
        Me.mnuCtrlRadio.Name = "mnuCtrlRadio"
        Me.mnuCtrlRadio.Text = "ラジオボタン追加"
        Me.mnuCtrlRadio.Tag = 6S
        Me.mnuCtrlCheck.Name = "mnuCtrlCheck"
        Me.mnuCtrlCheck.Text = "チェックボックス追加"
        Me.mnuCtrlCheck.Tag = 5S
        Me.mnuCtrlDrop.Name = "mnuCtrlDrop"
        Me.mnuCtrlDrop.Text = "ドロップダウンリスト追加"
        Me.mnuCtrlDrop.Tag = 3S
        Me.mnuCtrlJobNo.Name = "mnuCtrlJobNo"
        Me.mnuCtrlJobNo.Text = "採番追加"
        Me.mnuCtrlJobNo.Tag = 9S
        Me.mnuCtrlCalc.Name = "mnuCtrlCalc"
        Me.mnuCtrlCalc.Text = "計算コントロール追加"
        Me.mnuCtrlCalc.Tag = 7S
        Me.mnuCtrlRoute.Name = "mnuCtrlRoute"
        Me.mnuCtrlRoute.Text = "乗換案内コントロール追加"
        Me.mnuCtrlRoute.Tag = 10S
        Me.mnuCtrlMaster.Name = "mnuCtrlMaster"
        Me.mnuCtrlMaster.Text = "マスタ参照追加"
        Me.mnuCtrlMaster.Tag = 11S
        Me.mnuCtrlReference.Name = "mnuCtrlReference"
        Me.mnuCtrlReference.Text = "関連申請コントロール追加"
        Me.mnuCtrlReference.Tag = 15S
        Me.mnuCtrlDel.Name = "mnuCtrlDel"
        Me.mnuCtrlDel.Text = "コントロール削除"
        Me.mnuCtrlInitialValue.Name = "mnuCtrlInitialValue"
        Me.mnuCtrlInitialValue.Text = "初期値(&I)..."
        Me.mnuCtrlMasterSetting.Name = "mnuCtrlMasterSetting"
        Me.mnuCtrlMasterSetting.Text = "マスタ参照設定(&M)..."
        Me.mnuCtrl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCtrlText, Me.mnuCtrlDate, Me.mnuCtrlTextArea, Me.mnuCtrlRadio, Me.mnuCtrlCheck, Me.mnuCtrlDrop, Me.mnuCtrlJobNo, Me.mnuCtrlCalc, Me.mnuCtrlRoute, Me.mnuCtrlMaster, Me.mnuCtrlReference, Me.mnuSep6, Me.mnuCtrlDel, Me.mnuSep7, Me.mnuCtrlInitialValue, Me.mnuCtrlMasterSetting})
        Me.mnuCtrl.Name = "mnuCtrl"
        Me.mnuCtrl.Text = "コントロール(&C)"
        '
        'pnlFormNo
        '
        Me.pnlFormNo.Controls.Add(Me.lblFormNo)
        Me.pnlFormNo.Controls.Add(Me.txtFormNo)
        Me.pnlFormNo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFormNo.Location = New System.Drawing.Point(0, 24)
        Me.pnlFormNo.Name = "pnlFormNo"
        Me.pnlFormNo.Size = New System.Drawing.Size(1100, 28)
        Me.pnlFormNo.TabIndex = 4
        '
        'lblFormNo
        '
        Me.lblFormNo.Location = New System.Drawing.Point(12, 7)
        Me.lblFormNo.Name = "lblFormNo"
        Me.lblFormNo.Size = New System.Drawing.Size(110, 16)
        Me.lblFormNo.TabIndex = 0
        Me.lblFormNo.Text = "フォーム番号(&N)："
        '
        'txtFormNo
        '
        Me.txtFormNo.Location = New System.Drawing.Point(128, 4)
        Me.txtFormNo.Name = "txtFormNo"
        Me.txtFormNo.Size = New System.Drawing.Size(120, 20)
        Me.txtFormNo.TabIndex = 1
        '
        'pnlEdit
        '
        Me.pnlEdit.AutoScroll = True
        Me.pnlEdit.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlEdit.Controls.Add(Me.picEdit)
        Me.pnlEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEdit.Location = New System.Drawing.Point(0, 24)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(820, 654)
        Me.pnlEdit.TabIndex = 1
        '
        'picEdit
        '
        Me.picEdit.BackColor = System.Drawing.Color.White
        Me.picEdit.Location = New System.Drawing.Point(0, 0)
        Me.picEdit.Name = "picEdit"
        Me.picEdit.Size = New System.Drawing.Size(800, 1600)
        Me.picEdit.TabIndex = 0
        Me.picEdit.TabStop = False
        '
        'prgProperty
        '
        Me.prgProperty.Dock = System.Windows.Forms.DockStyle.Right
        Me.prgProperty.Location = New System.Drawing.Point(820, 24)
        Me.prgProperty.Name = "prgProperty"
        Me.prgProperty.Size = New System.Drawing.Size(280, 654)
        Me.prgProperty.TabIndex = 2
        '
        'stsMain
        '
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblNotes})
        Me.stsMain.Location = New System.Drawing.Point(0, 678)
        Me.stsMain.Name = "stsMain"
        Me.stsMain.Size = New System.Drawing.Size(1100, 22)
        Me.stsMain.TabIndex = 3
        '
        'lblNotes
        '
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Text = "　機能アイコンからコマンドを選択してください..."
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "レイアウトファイル (*.afr)|*.afr|すべてのファイル (*.*)|*.*"
        '
        'dlgSave
        '
        Me.dlgSave.DefaultExt = "afr"
        Me.dlgSave.Filter = "レイアウトファイル (*.afr)|*.afr|すべてのファイル (*.*)|*.*"
        '
        'frmAdvEditMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1100, 700)
        Me.Controls.Add(Me.pnlEdit)
        Me.Controls.Add(Me.prgProperty)
        Me.Controls.Add(Me.stsMain)
        Me.Controls.Add(Me.pnlFormNo)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmAdvEditMain"
        Me.Text = "申請フォームエディタ"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.pnlFormNo.ResumeLayout(False)
        Me.pnlFormNo.PerformLayout()
        Me.pnlEdit.ResumeLayout(False)
        CType(Me.picEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.stsMain.ResumeLayout(False)
        Me.stsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRegist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegistList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegistOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegistDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMobile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlockAddLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlockAddLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlockAddDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBlockUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlockDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBlockDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlTextArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlRadio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlCheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlDrop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlJobNo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlRoute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlReference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCtrlDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCtrlInitialValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCtrlMasterSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlFormNo As System.Windows.Forms.Panel
    Friend WithEvents lblFormNo As System.Windows.Forms.Label
    Friend WithEvents txtFormNo As System.Windows.Forms.TextBox
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents picEdit As System.Windows.Forms.PictureBox
    Friend WithEvents prgProperty As System.Windows.Forms.PropertyGrid
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblNotes As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
End Class
