''-------------------------------------------------------------------------------
''  式様書：フォームエディタのデータベース設計書
''  設計書の「FORM_TITLE」テーブル参照場所
''-------------------------------------------------------------------------------
Partial Public Class clsDefinition
    ''' <summary>
    ''' These fields are Shared rather than Const, so code can reassign them at run time, and each
    ''' holds one value for the whole application.
    ''' </summary>
    Public Shared ADVINTDETAILMAX As Integer = 5
    ''' <summary>
    ''' This is a one-element Char array holding the single quote, Chr(39).
    ''' </summary>
    Public Shared ADVCHARSUPPRESSION() As Char = {Chr(39)}
    Public Shared ADVMULTILINEITEMMAX As Integer = 10 ''マルチライン内のアイテム表示最大数

    ''Add 2010 05 07 Start
    Public Shared ADVDETAILREFBUTTONFLAG As Boolean = False
    ''Add End

    ''-------------------------------------------------------------------------------
    ''リセット起動時の計上処理実施フラグ隠蔽
    ''-------------------------------------------------------------------------------
    Public Shared ADVRESETREAPPLY As Boolean = True ''リセット機能時の計上処理するフラグ

    ''-------------------------------------------------------------------------------
    ''新規登録時引用機能復活
    ''-------------------------------------------------------------------------------
    Public Shared ADVRESTTNEWUSEAPPLY As Boolean = True

    ''' <summary>
    ''' The values are set explicitly and do not follow declaration order. DummyBlock is 5 although
    ''' it is listed first, so the number, not the position, identifies each block type.
    ''' </summary>
    Public Enum enumBlockType
        DummyBlock = 5
        LineBlock = 1
        LabelBlock = 2
        DetailBlock = 3
        MultiLineBlock = 4
    End Enum
End Class
