Option Strict On
Option Explicit On

''' <summary>
''' 汎用帳票モバイル共通関数群
''' </summary>
''' <remarks></remarks>
Public Class clsMethodMobile
    ''' <summary>
    ''' HTMLエンコードした文字列を返す。
    ''' </summary>
    ''' <param name="vstrData">文字列</param>
    ''' <returns>HTMLエンコード文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function mGetHTMLEncodeScript(ByVal vstrData As String) As String
        ' Doubling quotes lets the text sit inside the generated string literal: He said "hi"
        ' becomes mGetHtmlEncodeString("He said ""hi""").
        Dim strResult As String = "<%=mGetHtmlEncodeString(""" & vstrData.Replace("""", """""") & """)%>"
        Return strResult
    End Function

End Class
