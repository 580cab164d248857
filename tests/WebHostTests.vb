Imports System.IO
Imports System.Net

Public Class WebHostTests
    <Fact>
    Public Sub MasterSearchPageServed()
        ' Using kills the host when the test ends, even if an assertion fails.
        Using objHost As New TestWebHost(Path.Combine(TestWebHost.pstrRoot, "site"))
            Dim strHtml As String = New WebClient With {.Encoding = Text.Encoding.UTF8}.DownloadString(objHost.pstrUrl & "AdvFrmMaster.aspx")
            Assert.Contains("<table class=""label_all"">", strHtml)
            Assert.Contains("<input name=""btnSearch""", strHtml)
            Assert.Contains("function mInputErrorCheck()", strHtml)
            ' 検索(POST)：日付にならない値は日付型のメッセージ
            strHtml = Text.Encoding.UTF8.GetString(New WebClient().UploadValues(objHost.pstrUrl & "AdvFrmMaster.aspx", New Specialized.NameValueCollection From {{"REGDATE4", "2026/13/45"}}))
            Assert.Contains("2026/13/45を日付型に変換できません", strHtml)
            ' 項目定義がなければキーと表示値の2列で空の一覧
            strHtml = mRender(FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.mCreateErrorNullHtmlTable(Nothing, 1))
            Assert.Contains("<span>キー</span>", strHtml)
            Assert.Contains("<span>表示値</span>", strHtml)
        End Using
    End Sub
End Class
