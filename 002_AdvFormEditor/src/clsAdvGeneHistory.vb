''' <summary>
''' フォーム登録履歴の一件（clsAdvEditHistoryData.mGetFormRegistHistory の結果）
''' </summary>
Public Class clsAdvGeneHistory
    ''' <summary>
    ''' Every value, including the registration date, is kept as a string.
    ''' </summary>
    Public Property pstrFormNo As String
    Public Property pstrFormName As String
    Public Property pstrTable As String
    Public Property pstrFileName As String
    Public Property pstrRegDate As String
End Class
