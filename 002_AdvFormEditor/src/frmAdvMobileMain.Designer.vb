<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvMobileMain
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
        Me.lblForm = New System.Windows.Forms.Label
        Me.lblOutDir = New System.Windows.Forms.Label
        Me.cmdSelDir = New System.Windows.Forms.Button
        Me.txtForm = New System.Windows.Forms.TextBox
        Me.txtOutDir = New System.Windows.Forms.TextBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.dlgSelDir = New System.Windows.Forms.FolderBrowserDialog
        Me.dlgSelFile = New System.Windows.Forms.OpenFileDialog
        Me.txtOutPath = New System.Windows.Forms.TextBox
        Me.lblOutPath = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblForm
        '
        Me.lblForm.Location = New System.Drawing.Point(12, 26)
        Me.lblForm.Name = "lblForm"
        Me.lblForm.Size = New System.Drawing.Size(110, 16)
        Me.lblForm.TabIndex = 0
        Me.lblForm.Text = "フォーム："
        '
        'lblOutDir
        '
        Me.lblOutDir.Location = New System.Drawing.Point(12, 62)
        Me.lblOutDir.Name = "lblOutDir"
        Me.lblOutDir.Size = New System.Drawing.Size(110, 16)
        Me.lblOutDir.TabIndex = 2
        Me.lblOutDir.Text = "出力先フォルダ(&F)："
        '
        'cmdSelDir
        '
        Me.cmdSelDir.Location = New System.Drawing.Point(557, 56)
        Me.cmdSelDir.Name = "cmdSelDir"
        Me.cmdSelDir.Size = New System.Drawing.Size(67, 25)
        Me.cmdSelDir.TabIndex = 4
        Me.cmdSelDir.Text = "参照(&R)..."
        '
        'txtForm
        '
        Me.txtForm.BackColor = System.Drawing.SystemColors.Control
        Me.txtForm.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtForm.Location = New System.Drawing.Point(128, 22)
        Me.txtForm.Name = "txtForm"
        Me.txtForm.ReadOnly = True
        Me.txtForm.Size = New System.Drawing.Size(423, 20)
        Me.txtForm.TabIndex = 1
        Me.txtForm.TabStop = False
        '
        'txtOutDir
        '
        Me.txtOutDir.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOutDir.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtOutDir.Location = New System.Drawing.Point(128, 58)
        Me.txtOutDir.MaxLength = 0
        Me.txtOutDir.Name = "txtOutDir"
        Me.txtOutDir.Size = New System.Drawing.Size(423, 20)
        Me.txtOutDir.TabIndex = 3
        '
        'cmdExit
        '
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Location = New System.Drawing.Point(520, 155)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(104, 25)
        Me.cmdExit.TabIndex = 8
        Me.cmdExit.Text = "閉じる(&C)"
        '
        'dlgSelFile
        '
        Me.dlgSelFile.CheckFileExists = False
        Me.dlgSelFile.DefaultExt = "aspx"
        Me.dlgSelFile.Filter = "ASPX ファイル (*.aspx)|*.aspx"
        '
        'txtOutPath
        '
        Me.txtOutPath.BackColor = System.Drawing.SystemColors.Control
        Me.txtOutPath.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOutPath.Location = New System.Drawing.Point(128, 94)
        Me.txtOutPath.Name = "txtOutPath"
        Me.txtOutPath.ReadOnly = True
        Me.txtOutPath.Size = New System.Drawing.Size(423, 20)
        Me.txtOutPath.TabIndex = 6
        Me.txtOutPath.TabStop = False
        '
        'lblOutPath
        '
        Me.lblOutPath.Location = New System.Drawing.Point(12, 98)
        Me.lblOutPath.Name = "lblOutPath"
        Me.lblOutPath.Size = New System.Drawing.Size(110, 16)
        Me.lblOutPath.TabIndex = 5
        Me.lblOutPath.Text = "出力先フルパス名："
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(410, 155)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(104, 25)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK(&O)"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmAdvMobileMain
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(647, 206)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtOutPath)
        Me.Controls.Add(Me.lblOutPath)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.txtOutDir)
        Me.Controls.Add(Me.txtForm)
        Me.Controls.Add(Me.cmdSelDir)
        Me.Controls.Add(Me.lblOutDir)
        Me.Controls.Add(Me.lblForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvMobileMain"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "モバイル用フォーム作成ツール"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblForm As System.Windows.Forms.Label
    Friend WithEvents lblOutDir As System.Windows.Forms.Label
    Friend WithEvents cmdSelDir As System.Windows.Forms.Button
    Friend WithEvents txtForm As System.Windows.Forms.TextBox
    Friend WithEvents txtOutDir As System.Windows.Forms.TextBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents dlgSelDir As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dlgSelFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtOutPath As TextBox
    Friend WithEvents lblOutPath As Label
    Friend WithEvents cmdOK As Button
End Class
