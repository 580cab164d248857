' Holds the message texts for mobile form output: validation errors about the form number and
' output folder, the cancel and completion notices, and the confirmation prompt shown before
' output.
Imports AdvFormEditor.Logic
Imports AdvFormEditor.Logic.FormCommon

Public Module basAdvMobileEditCommon

    Public Const ADV_ERR_MOBILE_INVALID_FORMNO_EMPTY As String = "フォーム番号にフォルダ名として使用できない文字が含まれています"
    Public Const ADV_ERR_MOBILE_INVALID_DIRNAME_EMPTY As String = "出力先フォルダにフォルダ名として使用できない文字が含まれています"
    Public Const ADV_ERR_MOBILE_DIR_EMPTY As String = "出力先フォルダが入力されていません"
    Public Const ADV_ERR_MOBILE_FULLPATH_EMPTY As String = "出力先フルパス名が設定されていません"
    Public Const ADV_ERR_MOBILE_DIR_NOTEXISTS As String = "出力先フォルダが存在しません"

    Public Const ADV_ERR_MOBILE_ASPX_OUTPUT As String = "モバイル用フォーム出力処理を中止しました。"
    Public Const ADV_ERR_MOBILE_ASPX_COMPLETE As String = "モバイル用フォームの出力を完了しました。"

    Public Const ADV_CONFIRM_MOBILE_OUTPUT As String = "モバイル用フォームを出力します。よろしいですか？"
End Module
