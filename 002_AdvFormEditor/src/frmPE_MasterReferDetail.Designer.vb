<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPE_MasterReferDetail
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.lblTagName = New System.Windows.Forms.Label()
        Me.grpMaster = New System.Windows.Forms.GroupBox()
        Me.grpAuthType = New System.Windows.Forms.GroupBox()
        Me.rdoAuthWindows = New System.Windows.Forms.RadioButton()
        Me.rdoAuthSQL = New System.Windows.Forms.RadioButton()
        Me.lblAuthType = New System.Windows.Forms.Label()
        Me.txtDspColumnTitle = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtKeyColumnTitle = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpTableType = New System.Windows.Forms.GroupBox()
        Me.rdoTypeTable = New System.Windows.Forms.RadioButton()
        Me.rdoTypeView = New System.Windows.Forms.RadioButton()
        Me.txtDataBase = New System.Windows.Forms.TextBox()
        Me.lblDataBase = New System.Windows.Forms.Label()
        Me.rdoDB2 = New System.Windows.Forms.RadioButton()
        Me.cmbDspColumn = New System.Windows.Forms.ComboBox()
        Me.lblGetColumn = New System.Windows.Forms.Label()
        Me.cmbKeyColumn = New System.Windows.Forms.ComboBox()
        Me.lblKeyColumn = New System.Windows.Forms.Label()
        Me.cmbTableName = New System.Windows.Forms.ComboBox()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.btnGetTable = New System.Windows.Forms.Button()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.lblDBName = New System.Windows.Forms.Label()
        Me.rdoSQL = New System.Windows.Forms.RadioButton()
        Me.rdoOracle = New System.Windows.Forms.RadioButton()
        Me.lblRefColumn = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.dgvDisplay = New System.Windows.Forms.DataGridView()
        Me.dgvSearch = New System.Windows.Forms.DataGridView()
        Me.grpMaster.SuspendLayout()
        Me.grpAuthType.SuspendLayout()
        Me.grpTableType.SuspendLayout()
        CType(Me.dgvDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTagName
        '
        Me.lblTagName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTagName.Location = New System.Drawing.Point(76, 6)
        Me.lblTagName.Name = "lblTagName"
        Me.lblTagName.Size = New System.Drawing.Size(184, 20)
        Me.lblTagName.TabIndex = 0
        Me.lblTagName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpMaster
        '
        Me.grpMaster.Controls.Add(Me.grpAuthType)
        Me.grpMaster.Controls.Add(Me.lblAuthType)
        Me.grpMaster.Controls.Add(Me.txtDspColumnTitle)
        Me.grpMaster.Controls.Add(Me.Label3)
        Me.grpMaster.Controls.Add(Me.txtKeyColumnTitle)
        Me.grpMaster.Controls.Add(Me.Label2)
        Me.grpMaster.Controls.Add(Me.Label1)
        Me.grpMaster.Controls.Add(Me.grpTableType)
        Me.grpMaster.Controls.Add(Me.txtDataBase)
        Me.grpMaster.Controls.Add(Me.lblDataBase)
        Me.grpMaster.Controls.Add(Me.rdoDB2)
        Me.grpMaster.Controls.Add(Me.cmbDspColumn)
        Me.grpMaster.Controls.Add(Me.lblGetColumn)
        Me.grpMaster.Controls.Add(Me.cmbKeyColumn)
        Me.grpMaster.Controls.Add(Me.lblKeyColumn)
        Me.grpMaster.Controls.Add(Me.cmbTableName)
        Me.grpMaster.Controls.Add(Me.lblTableName)
        Me.grpMaster.Controls.Add(Me.btnGetTable)
        Me.grpMaster.Controls.Add(Me.txtPassword)
        Me.grpMaster.Controls.Add(Me.lblPassword)
        Me.grpMaster.Controls.Add(Me.txtUserName)
        Me.grpMaster.Controls.Add(Me.lblUserName)
        Me.grpMaster.Controls.Add(Me.txtDBName)
        Me.grpMaster.Controls.Add(Me.lblDBName)
        Me.grpMaster.Controls.Add(Me.rdoSQL)
        Me.grpMaster.Controls.Add(Me.rdoOracle)
        Me.grpMaster.Location = New System.Drawing.Point(12, 34)
        Me.grpMaster.Name = "grpMaster"
        Me.grpMaster.Size = New System.Drawing.Size(380, 379)
        Me.grpMaster.TabIndex = 0
        Me.grpMaster.TabStop = False
        Me.grpMaster.Text = "参照先情報"
        '
        'grpAuthType
        '
        Me.grpAuthType.Controls.Add(Me.rdoAuthWindows)
        Me.grpAuthType.Controls.Add(Me.rdoAuthSQL)
        Me.grpAuthType.Location = New System.Drawing.Point(130, 42)
        Me.grpAuthType.Name = "grpAuthType"
        Me.grpAuthType.Size = New System.Drawing.Size(242, 32)
        Me.grpAuthType.TabIndex = 262
        Me.grpAuthType.TabStop = False
        '
        'rdoAuthWindows
        '
        Me.rdoAuthWindows.AutoSize = True
        Me.rdoAuthWindows.Location = New System.Drawing.Point(133, 14)
        Me.rdoAuthWindows.Name = "rdoAuthWindows"
        Me.rdoAuthWindows.Size = New System.Drawing.Size(107, 16)
        Me.rdoAuthWindows.TabIndex = 1
        Me.rdoAuthWindows.Text = "Windows認証(&N)"
        Me.rdoAuthWindows.UseVisualStyleBackColor = True
        '
        'rdoAuthSQL
        '
        Me.rdoAuthSQL.AutoSize = True
        Me.rdoAuthSQL.Location = New System.Drawing.Point(6, 14)
        Me.rdoAuthSQL.Name = "rdoAuthSQL"
        Me.rdoAuthSQL.Size = New System.Drawing.Size(121, 16)
        Me.rdoAuthSQL.TabIndex = 0
        Me.rdoAuthSQL.Text = "SQL Server認証(&Q)"
        Me.rdoAuthSQL.UseVisualStyleBackColor = True
        '
        'lblAuthType
        '
        Me.lblAuthType.Location = New System.Drawing.Point(14, 58)
        Me.lblAuthType.Name = "lblAuthType"
        Me.lblAuthType.Size = New System.Drawing.Size(92, 16)
        Me.lblAuthType.TabIndex = 261
        Me.lblAuthType.Text = "認証方法："
        '
        'txtDspColumnTitle
        '
        Me.txtDspColumnTitle.Location = New System.Drawing.Point(130, 347)
        Me.txtDspColumnTitle.Name = "txtDspColumnTitle"
        Me.txtDspColumnTitle.Size = New System.Drawing.Size(240, 19)
        Me.txtDspColumnTitle.TabIndex = 260
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(19, 350)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 16)
        Me.Label3.TabIndex = 250
        Me.Label3.Text = "表示項目見出し(&I)："
        '
        'txtKeyColumnTitle
        '
        Me.txtKeyColumnTitle.Location = New System.Drawing.Point(130, 294)
        Me.txtKeyColumnTitle.Name = "txtKeyColumnTitle"
        Me.txtKeyColumnTitle.Size = New System.Drawing.Size(240, 19)
        Me.txtKeyColumnTitle.TabIndex = 220
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(19, 297)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 16)
        Me.Label2.TabIndex = 210
        Me.Label2.Text = "キー項目見出し(&Y)："
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 188)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 120
        Me.Label1.Text = "テーブル／ビュー："
        '
        'grpTableType
        '
        Me.grpTableType.Controls.Add(Me.rdoTypeTable)
        Me.grpTableType.Controls.Add(Me.rdoTypeView)
        Me.grpTableType.Location = New System.Drawing.Point(208, 177)
        Me.grpTableType.Name = "grpTableType"
        Me.grpTableType.Size = New System.Drawing.Size(162, 28)
        Me.grpTableType.TabIndex = 130
        Me.grpTableType.TabStop = False
        '
        'rdoTypeTable
        '
        Me.rdoTypeTable.AutoSize = True
        Me.rdoTypeTable.Location = New System.Drawing.Point(9, 9)
        Me.rdoTypeTable.Name = "rdoTypeTable"
        Me.rdoTypeTable.Size = New System.Drawing.Size(76, 16)
        Me.rdoTypeTable.TabIndex = 140
        Me.rdoTypeTable.Text = "テーブル(&E)"
        Me.rdoTypeTable.UseVisualStyleBackColor = True
        '
        'rdoTypeView
        '
        Me.rdoTypeView.AutoSize = True
        Me.rdoTypeView.Location = New System.Drawing.Point(90, 9)
        Me.rdoTypeView.Name = "rdoTypeView"
        Me.rdoTypeView.Size = New System.Drawing.Size(66, 16)
        Me.rdoTypeView.TabIndex = 150
        Me.rdoTypeView.Text = "ビュー(&W)"
        Me.rdoTypeView.UseVisualStyleBackColor = True
        '
        'txtDataBase
        '
        Me.txtDataBase.Location = New System.Drawing.Point(130, 152)
        Me.txtDataBase.Name = "txtDataBase"
        Me.txtDataBase.Size = New System.Drawing.Size(240, 19)
        Me.txtDataBase.TabIndex = 110
        '
        'lblDataBase
        '
        Me.lblDataBase.Location = New System.Drawing.Point(14, 156)
        Me.lblDataBase.Name = "lblDataBase"
        Me.lblDataBase.Size = New System.Drawing.Size(92, 16)
        Me.lblDataBase.TabIndex = 100
        Me.lblDataBase.Text = "データベース(&B)："
        '
        'rdoDB2
        '
        Me.rdoDB2.Location = New System.Drawing.Point(202, 24)
        Me.rdoDB2.Name = "rdoDB2"
        Me.rdoDB2.Size = New System.Drawing.Size(75, 16)
        Me.rdoDB2.TabIndex = 30
        Me.rdoDB2.Text = "DB2(&D)"
        '
        'cmbDspColumn
        '
        Me.cmbDspColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDspColumn.Location = New System.Drawing.Point(130, 319)
        Me.cmbDspColumn.Name = "cmbDspColumn"
        Me.cmbDspColumn.Size = New System.Drawing.Size(240, 20)
        Me.cmbDspColumn.TabIndex = 240
        '
        'lblGetColumn
        '
        Me.lblGetColumn.Location = New System.Drawing.Point(18, 323)
        Me.lblGetColumn.Name = "lblGetColumn"
        Me.lblGetColumn.Size = New System.Drawing.Size(92, 16)
        Me.lblGetColumn.TabIndex = 230
        Me.lblGetColumn.Text = "表示項目名(&C)："
        '
        'cmbKeyColumn
        '
        Me.cmbKeyColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKeyColumn.Location = New System.Drawing.Point(130, 268)
        Me.cmbKeyColumn.Name = "cmbKeyColumn"
        Me.cmbKeyColumn.Size = New System.Drawing.Size(240, 20)
        Me.cmbKeyColumn.TabIndex = 200
        '
        'lblKeyColumn
        '
        Me.lblKeyColumn.Location = New System.Drawing.Point(18, 272)
        Me.lblKeyColumn.Name = "lblKeyColumn"
        Me.lblKeyColumn.Size = New System.Drawing.Size(92, 16)
        Me.lblKeyColumn.TabIndex = 190
        Me.lblKeyColumn.Text = "キー項目名(&K)："
        '
        'cmbTableName
        '
        Me.cmbTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTableName.Location = New System.Drawing.Point(130, 242)
        Me.cmbTableName.Name = "cmbTableName"
        Me.cmbTableName.Size = New System.Drawing.Size(240, 20)
        Me.cmbTableName.TabIndex = 180
        '
        'lblTableName
        '
        Me.lblTableName.Location = New System.Drawing.Point(18, 246)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(92, 16)
        Me.lblTableName.TabIndex = 170
        Me.lblTableName.Text = "テーブル名(&T)："
        '
        'btnGetTable
        '
        Me.btnGetTable.Location = New System.Drawing.Point(242, 211)
        Me.btnGetTable.Name = "btnGetTable"
        Me.btnGetTable.Size = New System.Drawing.Size(128, 25)
        Me.btnGetTable.TabIndex = 160
        Me.btnGetTable.Text = "テーブル情報取得(&L)"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(130, 127)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(240, 19)
        Me.txtPassword.TabIndex = 90
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(14, 131)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(92, 16)
        Me.lblPassword.TabIndex = 80
        Me.lblPassword.Text = "パスワード(&P)："
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(130, 104)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(240, 19)
        Me.txtUserName.TabIndex = 70
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(14, 107)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(92, 16)
        Me.lblUserName.TabIndex = 60
        Me.lblUserName.Text = "ユーザー名(&U)："
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(130, 80)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(240, 19)
        Me.txtDBName.TabIndex = 50
        '
        'lblDBName
        '
        Me.lblDBName.Location = New System.Drawing.Point(14, 83)
        Me.lblDBName.Name = "lblDBName"
        Me.lblDBName.Size = New System.Drawing.Size(92, 16)
        Me.lblDBName.TabIndex = 40
        Me.lblDBName.Text = "サーバー名(&M)："
        '
        'rdoSQL
        '
        Me.rdoSQL.Checked = True
        Me.rdoSQL.Location = New System.Drawing.Point(16, 24)
        Me.rdoSQL.Name = "rdoSQL"
        Me.rdoSQL.Size = New System.Drawing.Size(104, 16)
        Me.rdoSQL.TabIndex = 10
        Me.rdoSQL.TabStop = True
        Me.rdoSQL.Text = "SQL Server(&S)"
        '
        'rdoOracle
        '
        Me.rdoOracle.Location = New System.Drawing.Point(120, 24)
        Me.rdoOracle.Name = "rdoOracle"
        Me.rdoOracle.Size = New System.Drawing.Size(76, 16)
        Me.rdoOracle.TabIndex = 20
        Me.rdoOracle.Text = "Oracle(&O)"
        '
        'lblRefColumn
        '
        Me.lblRefColumn.Location = New System.Drawing.Point(20, 10)
        Me.lblRefColumn.Name = "lblRefColumn"
        Me.lblRefColumn.Size = New System.Drawing.Size(50, 16)
        Me.lblRefColumn.TabIndex = 0
        Me.lblRefColumn.Text = "項目名："
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(313, 419)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 25)
        Me.btnCancel.TabIndex = 280
        Me.btnCancel.Text = "キャンセル"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(225, 419)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 25)
        Me.btnSave.TabIndex = 270
        Me.btnSave.Text = "OK"
        '
        'dgvDisplay
        '
        Me.dgvDisplay.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDisplay.Location = New System.Drawing.Point(461, 21)
        Me.dgvDisplay.Name = "dgvDisplay"
        Me.dgvDisplay.RowTemplate.Height = 21
        Me.dgvDisplay.Size = New System.Drawing.Size(419, 282)
        Me.dgvDisplay.TabIndex = 0
        '
        'dgvSearch
        '
        Me.dgvSearch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSearch.Location = New System.Drawing.Point(461, 309)
        Me.dgvSearch.Name = "dgvSearch"
        Me.dgvSearch.RowTemplate.Height = 21
        Me.dgvSearch.Size = New System.Drawing.Size(419, 281)
        Me.dgvSearch.TabIndex = 0
        '
        'frmPE_MasterReferDetail
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(401, 456)
        Me.Controls.Add(Me.dgvSearch)
        Me.Controls.Add(Me.dgvDisplay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblTagName)
        Me.Controls.Add(Me.grpMaster)
        Me.Controls.Add(Me.lblRefColumn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPE_MasterReferDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " マスタ参照のプロパティ"
        Me.grpMaster.ResumeLayout(False)
        Me.grpMaster.PerformLayout()
        Me.grpAuthType.ResumeLayout(False)
        Me.grpAuthType.PerformLayout()
        Me.grpTableType.ResumeLayout(False)
        Me.grpTableType.PerformLayout()
        CType(Me.dgvDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTagName As System.Windows.Forms.Label
    Friend WithEvents grpMaster As System.Windows.Forms.GroupBox
    Friend WithEvents txtDataBase As System.Windows.Forms.TextBox
    Friend WithEvents lblDataBase As System.Windows.Forms.Label
    Friend WithEvents rdoDB2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbTableName As System.Windows.Forms.ComboBox
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents btnGetTable As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents lblDBName As System.Windows.Forms.Label
    Friend WithEvents rdoSQL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOracle As System.Windows.Forms.RadioButton
    Friend WithEvents lblRefColumn As System.Windows.Forms.Label
    Friend WithEvents cmbDspColumn As System.Windows.Forms.ComboBox
    Friend WithEvents lblGetColumn As System.Windows.Forms.Label
    Friend WithEvents cmbKeyColumn As System.Windows.Forms.ComboBox
    Friend WithEvents lblKeyColumn As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dgvDisplay As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSearch As System.Windows.Forms.DataGridView
    Friend WithEvents grpTableType As System.Windows.Forms.GroupBox
    Friend WithEvents rdoTypeTable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTypeView As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDspColumnTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKeyColumnTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAuthType As System.Windows.Forms.Label
    Friend WithEvents grpAuthType As System.Windows.Forms.GroupBox
    Friend WithEvents rdoAuthWindows As System.Windows.Forms.RadioButton
    Friend WithEvents rdoAuthSQL As System.Windows.Forms.RadioButton
End Class
