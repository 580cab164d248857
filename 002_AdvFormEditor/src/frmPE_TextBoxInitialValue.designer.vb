<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPE_TextBoxInitialValue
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.rdoFixValue = New System.Windows.Forms.RadioButton
        Me.rdoApplyInfo = New System.Windows.Forms.RadioButton
        Me.grpApply = New System.Windows.Forms.GroupBox
        Me.grpApplyAnotherSection = New System.Windows.Forms.GroupBox
        Me.rdoApplyOriginalSection = New System.Windows.Forms.RadioButton
        Me.rdoApplyAnotherSection = New System.Windows.Forms.RadioButton
        Me.grpApplyAgent = New System.Windows.Forms.GroupBox
        Me.rdoApplyAgentUser = New System.Windows.Forms.RadioButton
        Me.rdoApplyApplicnt = New System.Windows.Forms.RadioButton
        Me.cmbApplyType = New System.Windows.Forms.ComboBox
        Me.lblApplyType = New System.Windows.Forms.Label
        Me.grpFix = New System.Windows.Forms.GroupBox
        Me.lblInitialValue = New System.Windows.Forms.Label
        Me.txtInitialValue = New System.Windows.Forms.TextBox
        Me.grpApply.SuspendLayout()
        Me.grpApplyAnotherSection.SuspendLayout()
        Me.grpApplyAgent.SuspendLayout()
        Me.grpFix.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(215, 238)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 25)
        Me.btnCancel.TabIndex = 160
        Me.btnCancel.Text = "キャンセル"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(127, 238)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 25)
        Me.btnSave.TabIndex = 150
        Me.btnSave.Text = "OK"
        '
        'rdoFixValue
        '
        Me.rdoFixValue.AutoSize = True
        Me.rdoFixValue.Location = New System.Drawing.Point(13, 13)
        Me.rdoFixValue.Name = "rdoFixValue"
        Me.rdoFixValue.Size = New System.Drawing.Size(126, 16)
        Me.rdoFixValue.TabIndex = 10
        Me.rdoFixValue.TabStop = True
        Me.rdoFixValue.Text = "固定値を使用する(&F)"
        Me.rdoFixValue.UseVisualStyleBackColor = True
        '
        'rdoApplyInfo
        '
        Me.rdoApplyInfo.AutoSize = True
        Me.rdoApplyInfo.Location = New System.Drawing.Point(145, 13)
        Me.rdoApplyInfo.Name = "rdoApplyInfo"
        Me.rdoApplyInfo.Size = New System.Drawing.Size(150, 16)
        Me.rdoApplyInfo.TabIndex = 20
        Me.rdoApplyInfo.Text = "申請者情報を使用する(&S)"
        Me.rdoApplyInfo.UseVisualStyleBackColor = True
        '
        'grpApply
        '
        Me.grpApply.Controls.Add(Me.grpApplyAnotherSection)
        Me.grpApply.Controls.Add(Me.grpApplyAgent)
        Me.grpApply.Controls.Add(Me.cmbApplyType)
        Me.grpApply.Controls.Add(Me.lblApplyType)
        Me.grpApply.Location = New System.Drawing.Point(6, 35)
        Me.grpApply.Name = "grpApply"
        Me.grpApply.Size = New System.Drawing.Size(289, 197)
        Me.grpApply.TabIndex = 60
        Me.grpApply.TabStop = False
        Me.grpApply.Text = "申請者情報"
        '
        'grpApplyAnotherSection
        '
        Me.grpApplyAnotherSection.Controls.Add(Me.rdoApplyOriginalSection)
        Me.grpApplyAnotherSection.Controls.Add(Me.rdoApplyAnotherSection)
        Me.grpApplyAnotherSection.Location = New System.Drawing.Point(8, 118)
        Me.grpApplyAnotherSection.Name = "grpApplyAnotherSection"
        Me.grpApplyAnotherSection.Size = New System.Drawing.Size(275, 68)
        Me.grpApplyAnotherSection.TabIndex = 120
        Me.grpApplyAnotherSection.TabStop = False
        Me.grpApplyAnotherSection.Text = "申請部署変更時(&O)"
        '
        'rdoApplyOriginalSection
        '
        Me.rdoApplyOriginalSection.AutoSize = True
        Me.rdoApplyOriginalSection.Location = New System.Drawing.Point(6, 40)
        Me.rdoApplyOriginalSection.Name = "rdoApplyOriginalSection"
        Me.rdoApplyOriginalSection.Size = New System.Drawing.Size(154, 16)
        Me.rdoApplyOriginalSection.TabIndex = 140
        Me.rdoApplyOriginalSection.TabStop = True
        Me.rdoApplyOriginalSection.Text = "本来の部署情報を表示(&R)"
        Me.rdoApplyOriginalSection.UseVisualStyleBackColor = True
        '
        'rdoApplyAnotherSection
        '
        Me.rdoApplyAnotherSection.AutoSize = True
        Me.rdoApplyAnotherSection.Location = New System.Drawing.Point(6, 18)
        Me.rdoApplyAnotherSection.Name = "rdoApplyAnotherSection"
        Me.rdoApplyAnotherSection.Size = New System.Drawing.Size(172, 16)
        Me.rdoApplyAnotherSection.TabIndex = 130
        Me.rdoApplyAnotherSection.TabStop = True
        Me.rdoApplyAnotherSection.Text = "変更された部署情報を表示(&H)"
        Me.rdoApplyAnotherSection.UseVisualStyleBackColor = True
        '
        'grpApplyAgent
        '
        Me.grpApplyAgent.Controls.Add(Me.rdoApplyAgentUser)
        Me.grpApplyAgent.Controls.Add(Me.rdoApplyApplicnt)
        Me.grpApplyAgent.Location = New System.Drawing.Point(8, 47)
        Me.grpApplyAgent.Name = "grpApplyAgent"
        Me.grpApplyAgent.Size = New System.Drawing.Size(275, 65)
        Me.grpApplyAgent.TabIndex = 90
        Me.grpApplyAgent.TabStop = False
        Me.grpApplyAgent.Text = "代理申請時(&D)"
        '
        'rdoApplyAgentUser
        '
        Me.rdoApplyAgentUser.AutoSize = True
        Me.rdoApplyAgentUser.Location = New System.Drawing.Point(6, 18)
        Me.rdoApplyAgentUser.Name = "rdoApplyAgentUser"
        Me.rdoApplyAgentUser.Size = New System.Drawing.Size(165, 16)
        Me.rdoApplyAgentUser.TabIndex = 100
        Me.rdoApplyAgentUser.TabStop = True
        Me.rdoApplyAgentUser.Text = "代理申請者の情報を表示(&E)"
        Me.rdoApplyAgentUser.UseVisualStyleBackColor = True
        '
        'rdoApplyApplicnt
        '
        Me.rdoApplyApplicnt.AutoSize = True
        Me.rdoApplyApplicnt.Location = New System.Drawing.Point(6, 40)
        Me.rdoApplyApplicnt.Name = "rdoApplyApplicnt"
        Me.rdoApplyApplicnt.Size = New System.Drawing.Size(176, 16)
        Me.rdoApplyApplicnt.TabIndex = 110
        Me.rdoApplyApplicnt.TabStop = True
        Me.rdoApplyApplicnt.Text = "本来の申請者の情報を表示(&A)"
        Me.rdoApplyApplicnt.UseVisualStyleBackColor = True
        '
        'cmbApplyType
        '
        Me.cmbApplyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbApplyType.Location = New System.Drawing.Point(68, 21)
        Me.cmbApplyType.Name = "cmbApplyType"
        Me.cmbApplyType.Size = New System.Drawing.Size(196, 20)
        Me.cmbApplyType.TabIndex = 80
        '
        'lblApplyType
        '
        Me.lblApplyType.AutoSize = True
        Me.lblApplyType.Location = New System.Drawing.Point(6, 24)
        Me.lblApplyType.Name = "lblApplyType"
        Me.lblApplyType.Size = New System.Drawing.Size(50, 12)
        Me.lblApplyType.TabIndex = 70
        Me.lblApplyType.Text = "種別(&T)："
        '
        'grpFix
        '
        Me.grpFix.Controls.Add(Me.lblInitialValue)
        Me.grpFix.Controls.Add(Me.txtInitialValue)
        Me.grpFix.Location = New System.Drawing.Point(6, 278)
        Me.grpFix.Name = "grpFix"
        Me.grpFix.Size = New System.Drawing.Size(289, 197)
        Me.grpFix.TabIndex = 30
        Me.grpFix.TabStop = False
        Me.grpFix.Text = "固定値を使用する"
        '
        'lblInitialValue
        '
        Me.lblInitialValue.AutoSize = True
        Me.lblInitialValue.Location = New System.Drawing.Point(6, 22)
        Me.lblInitialValue.Name = "lblInitialValue"
        Me.lblInitialValue.Size = New System.Drawing.Size(58, 12)
        Me.lblInitialValue.TabIndex = 40
        Me.lblInitialValue.Text = "初期値(&I)："
        '
        'txtInitialValue
        '
        Me.txtInitialValue.Location = New System.Drawing.Point(68, 19)
        Me.txtInitialValue.Name = "txtInitialValue"
        Me.txtInitialValue.Size = New System.Drawing.Size(196, 19)
        Me.txtInitialValue.TabIndex = 50
        '
        'frmPE_TextBoxInitialValue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 270)
        Me.Controls.Add(Me.grpFix)
        Me.Controls.Add(Me.grpApply)
        Me.Controls.Add(Me.rdoApplyInfo)
        Me.Controls.Add(Me.rdoFixValue)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPE_TextBoxInitialValue"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " 初期値の詳細設定"
        Me.grpApply.ResumeLayout(False)
        Me.grpApply.PerformLayout()
        Me.grpApplyAnotherSection.ResumeLayout(False)
        Me.grpApplyAnotherSection.PerformLayout()
        Me.grpApplyAgent.ResumeLayout(False)
        Me.grpApplyAgent.PerformLayout()
        Me.grpFix.ResumeLayout(False)
        Me.grpFix.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents rdoFixValue As System.Windows.Forms.RadioButton
    Friend WithEvents rdoApplyInfo As System.Windows.Forms.RadioButton
    Friend WithEvents grpApply As System.Windows.Forms.GroupBox
    Friend WithEvents grpApplyAnotherSection As System.Windows.Forms.GroupBox
    Friend WithEvents grpApplyAgent As System.Windows.Forms.GroupBox
    Friend WithEvents rdoApplyApplicnt As System.Windows.Forms.RadioButton
    Friend WithEvents cmbApplyType As System.Windows.Forms.ComboBox
    Friend WithEvents lblApplyType As System.Windows.Forms.Label
    Friend WithEvents rdoApplyOriginalSection As System.Windows.Forms.RadioButton
    Friend WithEvents rdoApplyAnotherSection As System.Windows.Forms.RadioButton
    Friend WithEvents rdoApplyAgentUser As System.Windows.Forms.RadioButton
    Friend WithEvents grpFix As System.Windows.Forms.GroupBox
    Friend WithEvents lblInitialValue As System.Windows.Forms.Label
    Friend WithEvents txtInitialValue As System.Windows.Forms.TextBox


End Class
