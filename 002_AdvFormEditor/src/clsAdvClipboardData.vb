''' <summary>
'''　アドバンスドフォーム：クリップボード情報管理クラス
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _
Public Class clsAdvClipboardData
    ''' <summary>プレビュー情報</summary>
    Public pobjView As Object
    ''' <summary>実体情報</summary>
    Public pobjEntity As Object
    ''' <summary>Kind</summary>
    Public pshtKind As Short
End Class
