' Stand-in for the document-management service client (FENDADEX.EV.AF.Link.clsVFLink). Folders and templates are
' answered from an XML file instead of the service; the editor's DMURL setting names it (a path or a file: URL):
' <DM>
'   <Folders><Folder><ID>1</ID><Name>...</Name><Templates><Template type="INPUT">5</Template></Templates>
'     <Folder>...</Folder></Folder></Folders>
'   <Templates><Template type="input"><ID>5</ID><Attribute name="..." required="true" /></Template></Templates>
' </DM>
' A reply is the matching elements under a root of the same name (<Folders> or <Templates>).
Imports System.Xml.Linq

Namespace FENDADEX.EV.AF.Link
    Public Class clsVFLink
        Private _pstrFile As String

        ''' <param name="vblnOption">呼び出し側は False を渡す（この代替では使わない）</param>
        Public Sub New(ByVal vblnOption As Boolean)
        End Sub

        ''' <param name="vstrURL">DM のファイル（パスまたは file: の URL）</param>
        ''' <param name="vstrDBConnect">DB 接続文字列（この代替では使わない。残りの二つも同じく、呼び出し側は Nothing と False を渡す）</param>
        Public Sub mInit(ByVal vstrURL As String, ByVal vstrDBConnect As String, ByVal vobjOption As Object, ByVal vblnOption As Boolean)
            If vstrURL.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then
                _pstrFile = New Uri(vstrURL).LocalPath
            Else
                _pstrFile = vstrURL
            End If
        End Sub

        ''' <summary>
        ''' 子要素 vstrField の値が vstrValue に一致する（vstrCondition "equal"）フォルダを、どの階層からも返す。
        ''' 失敗時は "" を返し、rstrError にエラー内容を入れる。
        ''' </summary>
        ''' <param name="vintOption">取得の指定（呼び出し側は 1 または 3。この代替ではフォルダ要素を丸ごと返す）</param>
        ''' <param name="vstrUser">DM のユーザー（ファイルには認証がないため使わない）</param>
        Public Function mGetFolders(ByVal vstrField As String, ByVal vstrCondition As String, ByVal vstrValue As String, _
                                    ByVal vintOption As Integer, ByVal vstrUser As String, ByVal vstrPassword As String, _
                                    ByRef rstrError As String) As String
            Try
                If vstrCondition <> "equal" Then
                    rstrError = "検索条件 " & vstrCondition & " には対応していません"
                    Return ""
                End If
                Return New XElement("Folders", XDocument.Load(_pstrFile).Root.Element("Folders").Descendants("Folder") _
                    .Where(Function(e) CStr(e.Element(vstrField)) = vstrValue)).ToString()
            Catch ex As Exception
                rstrError = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>種類（type 属性、大文字小文字を区別しない）が vstrType のテンプレートを返す</summary>
        ''' <param name="vblnOption">呼び出し側は True を渡す（この代替では使わない）</param>
        Public Function mGetTemplates(ByVal vblnOption As Boolean, ByVal vstrType As String, ByRef rstrError As String) As String
            Try
                Return New XElement("Templates", XDocument.Load(_pstrFile).Root.Element("Templates").Elements("Template") _
                    .Where(Function(e) String.Equals(CStr(e.Attribute("type")), vstrType, StringComparison.OrdinalIgnoreCase))).ToString()
            Catch ex As Exception
                rstrError = ex.Message
                Return ""
            End Try
        End Function
    End Class
End Namespace
