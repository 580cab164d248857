' Dialog that writes a mobile ASPX page for one form, identified by the number and name given to
' the constructor, into a folder the user picks. On load it fills the folder with the application
' path, builds the target path and resets the shared editor state (settings, selection, undo,
' clipboard, branch and condition lists, form object). On OK it validates the inputs with
' IsOutputForm, asks for confirmation and creates a subfolder named after the form number. It then
' loads the registered layout of kind 1, deserializes it into the shared form object and hands it
' to the mobile generator. GetOutFullPathName rebuilds the target path whenever the folder
' changes.
#Region "Imports"

Imports FENDADEX.EV.AF.FormEditor
Imports FENDADEX.EV.AF.FormEditor.AdvForm.Common
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Common
Imports FENDADEX.EV.AF.FormEditor.Logic
Imports AdvFormEditor.Logic.Common
Imports System.Text.RegularExpressions
Imports System.IO
Imports AdvFormEditor.basFunctionCommon

#End Region

Public Class frmAdvMobileMain

#Region "Define"

#Region "定数"

    ''' <summary>
    ''' The placeholder takes the form number, so form "A01" gives the file name "MobileA01.aspx".
    ''' </summary>
    Private Const OUT_FILE_NAME_ASPX As String = "Mobile{0}.aspx"

#End Region

#Region "変数"
    ''' <summary>
    ''' Used as the subfolder name and inside the file name, which is why IsOutputForm checks it for
    ''' characters that are not allowed in folder names.
    ''' </summary>
    Private _strFormNo As String
    Private _strFormName As String

#End Region

#End Region

#Region "関数"

#Region "New"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(ByVal strFormNo As String, ByVal strFormName As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()


        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _strFormNo = strFormNo
        _strFormName = strFormName
        ' Shows number and name joined by a colon, e.g. "A01:Order".
        Me.txtForm.Text = strFormNo & ":" & strFormName

    End Sub


#End Region

#End Region

#Region "イベント"
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' If this changes the text, txtOutDir_TextChanged also sets txtOutPath; the next line sets
        ' it in any case.
        Me.txtOutDir.Text = mGetAppPath()
        Me.txtOutPath.Text = GetOutFullPathName(Me.txtOutDir.Text, _strFormNo)

        ''系統図画面の初期処理  2013/3/6 作成

        '// 共通設定ファイルを読み込む
        pobjAdvToolCommon = clsCommon.mDeserializeSetting()

        '// 選択情報をクリア
        pobjAdvSelect = New clsAdvSelect

        '// Undo情報・クリップボード情報を初期化
        pobjAdvUndo = New clsAdvUndo()       '// Undo情報
        pobjAdvClipboard = New clsAdvClipboard()     '// クリップボード情報

        '----------------------------------------------
        '//分岐用キー情報を生成 2013/2/21
        '----------------------------------------------
        pobjBranchList = New List(Of clsAdvBranchKeyData)                               '// 分岐用キー情報
        pobjConditionList = New List(Of clsAdvConditionData)                            '// 条件情報

        ' Starts as an empty form; cmdOK_Click replaces it with the deserialized layout before
        ' generating.
        pobjAdvForm = New clsForm

    End Sub

    Private Sub txtOutDir_TextChanged(sender As Object, e As EventArgs) Handles txtOutDir.TextChanged

        ' An empty folder clears the path, so IsOutputForm then rejects output with its "path not
        ' set" message.
        If String.IsNullOrEmpty(Me.txtOutDir.Text) Then
            Me.txtOutPath.Text = String.Empty
        Else
            Me.txtOutPath.Text = GetOutFullPathName(Me.txtOutDir.Text, _strFormNo)
        End If

    End Sub

    Private Sub cmdSelDir_Click(sender As Object, e As EventArgs) Handles cmdSelDir.Click

        ' The dialog opens at the current folder; on cancel both text boxes stay as they were.
        Me.dlgSelDir.SelectedPath = Me.txtOutDir.Text
        If (Me.dlgSelDir.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Me.txtOutDir.Text = Me.dlgSelDir.SelectedPath
            Me.txtOutPath.Text = GetOutFullPathName(Me.txtOutDir.Text, _strFormNo)
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Try

            If (Me.IsOutputForm() = False) Then
                Exit Sub
            End If

            '------------------------------------------------------------------------------------------
            '// チェックOKならば、モバイル用フォームの生成を行なう
            '------------------------------------------------------------------------------------------
            If (basWfs_YESNOInfoMsg("モバイル用フォームを出力します。よろしいですか？") = MsgBoxResult.Yes) Then
                Dim objAdvEditLayoutRegistData As New clsAdvEditLayoutRegistData

                Dim strLayout As String = ""
                Dim strErrMsg As String = String.Empty

                Dim blnRet As Boolean = True

                ' The file goes inside a subfolder named after the form number, so it must exist
                ' before generation; folder C:\out and form A01 need C:\out\A01.
                If (Not Directory.Exists(Me.txtOutDir.Text & "\" & _strFormNo)) Then
                    Directory.CreateDirectory(Me.txtOutDir.Text & "\" & _strFormNo)
                End If

                '1:系統図
                blnRet = objAdvEditLayoutRegistData.mGetRegistLayoutFile(_strFormNo, 1, strLayout, strErrMsg)
                ' Kind 1 is the layout read here; on failure strLayout is not used and strErrMsg
                ' carries the reason into the error message below.
                If (blnRet) Then
                    pobjAdvForm = AdvFormEditor.Logic.FormCommon.clsSerializer.DeSerializeFormXMLString(strLayout)
                    If (pobjAdvForm IsNot Nothing) Then
                        ' The name given to the constructor overrides whatever name the layout XML
                        ' holds before the page is generated.
                        pobjAdvForm.pstrName = _strFormName
                        Dim objGeneMobileMain As New clsAdvGenerateMobileMain(pobjAdvForm)
                        blnRet = objGeneMobileMain.mGenerateASPX(Me.txtOutPath.Text, strErrMsg)
                    End If
                End If

                '//終了宣言
                If (blnRet) Then
                    basWfs_OKMsg("モバイル用フォームの出力を完了しました。")
                    ' The dialog closes only on success; on failure it stays open so the user can
                    ' change the folder and retry.
                    Me.Close()
                Else
                    basWfs_CommonErrMsg("モバイル用フォーム出力処理を中止しました。" & vbLf & strErrMsg)
                End If

            Else
                Exit Sub
            End If

        Catch ex As Exception
            ' Catches any exception from this handler, including folder creation and
            ' deserialization, and shows its message with the same heading as the failure branch.
            basWfs_CommonErrMsg("モバイル用フォーム出力処理を中止しました。" & vbLf & ex.Message)
        End Try

    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click

        Me.Close()

    End Sub
#End Region

#Region "メソッド"

    ''' <summary>
    ''' フォーム生成OKか返す
    ''' </summary>
    ''' <returns>true:ok</returns>
    ''' <remarks></remarks>
    Private Function IsOutputForm() As Boolean

        ' The form number becomes both a folder and a file name, so any of these characters
        ' rejects it.
        Const EscapeChars As String = "+/\:*?""<>|#{}%&~"
        ' Rejects a leading underscore, a leading dot, two dots in a row or a trailing dot; "_A1",
        ' ".A1", "A..1" and "A1." all fail.
        Const RegPattern As String = "^[_]|^[.]|[.]{2}|[.]$"

        '------------------------------------------------------------------------------------------
        '// 出力先フォルダが未入力の場合
        '------------------------------------------------------------------------------------------
        If (String.IsNullOrEmpty(Me.txtOutDir.Text)) Then
            basWfs_CommonErrMsg("出力先フォルダが入力されていません")
            Return False
        End If

        '------------------------------------------------------------------------------------------
        '// 出力先フルパス名が設定されていない場合
        '------------------------------------------------------------------------------------------
        If (String.IsNullOrEmpty(Me.txtOutPath.Text)) Then
            basWfs_CommonErrMsg("出力先フルパス名が設定されていません")
            Return False
        End If

        '------------------------------------------------------------------------------------------
        '// フォルダ名として使用できない文字チェック
        '------------------------------------------------------------------------------------------
        If (_strFormNo.IndexOfAny(EscapeChars.ToCharArray()) >= 0 OrElse Regex.IsMatch(_strFormNo, RegPattern)) Then
            basWfs_CommonErrMsg("フォーム番号にフォルダ名として使用できない文字が含まれています")
            Return False
        End If

        '------------------------------------------------------------------------------------------
        '// 出力先フォルダが存在しない場合
        '------------------------------------------------------------------------------------------
        If (Not Directory.Exists(Me.txtOutDir.Text)) Then
            ' Only the chosen folder must already exist; cmdOK_Click creates the form-number
            ' subfolder under it.
            basWfs_CommonErrMsg("出力先フォルダが存在しません")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' フルパス名を返す
    ''' </summary>
    ''' <param name="dir"></param>
    ''' <param name="fno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOutFullPathName(ByVal dir As String, ByVal fno As String) As String

        ' Starts from the current path text, so if an exception is caught the previous path is
        ' returned unchanged.
        Dim strFilePathName As String = Me.txtOutPath.Text
        Dim invalidPathChars As Char() = Path.GetInvalidPathChars()

        Try

            ' Only the folder is checked here; the form number is checked later by IsOutputForm.
            If (dir.IndexOfAny(invalidPathChars) >= 0) Then
                basWfs_CommonErrMsg("出力先フォルダにフォルダ名として使用できない文字が含まれています")
                strFilePathName = ""
            Else
                ' Folder C:\out and form A01 give C:\out\A01\MobileA01.aspx.
                strFilePathName = Path.Combine(dir, fno & "\" & String.Format(OUT_FILE_NAME_ASPX, fno))
            End If

        Catch ex As Exception
            basWfs_CommonErrMsg(ex.Message)
        End Try

        Return strFilePathName

    End Function

#End Region

End Class
