' Keeps the form entity passed to the constructor; each MakeHTML call builds text in a new
' StringBuilder and writes it to the caller's string, which receives the opening HTML tag.
Option Strict On

Imports System.Text
Imports AdvFormEditor.Entity.Base

Namespace Logic.Convert

    ''' <summary>
    ''' 形態ドキュメントに適用するHTMLの定義処理
    ''' </summary>
    Public Class clsConvHTML

        '======================
        ' メンバー変数
        '======================
        ' 形態エンティティクラス
        Dim objForm As clsForm

#Region "メソッド"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="vobjForm">形態エンティティクラス</param>
        Public Sub New(ByVal vobjForm As clsForm)
            objForm = vobjForm
        End Sub

        ''' <summary>
        ''' 形態HTMLの作成
        ''' </summary>
        Public Sub MakeHTML(ByRef rstrHTML As String)
            ' Because the buffer is new on every call, rstrHTML is replaced rather than appended
            ' to.
            Dim vobjBuf As New StringBuilder

            ' 作成するHTMLタグ
            With objForm
                vobjBuf.Append("<HTML>")

            End With

            ' OUTPUT
            rstrHTML = vobjBuf.ToString()

        End Sub

#End Region

    End Class

End Namespace
