Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The sample form's page (MobileGenerationTests), written by the editor's mobile page output into a new folder
''' and served there by the web host with a jobs file (job 1 stored, job 2 new, both of applicant U1) and the user
''' directory that serve.sh writes.
''' </summary>
Public Class MobilePageSite
    Implements IDisposable
    Public ReadOnly pobjHost As TestWebHost

    Public Sub New()
        Dim strSite As String = Path.GetDirectoryName(MobileGenerationTests.mGenerate(MobileGenerationTests.mCreateForm(True)))
        File.WriteAllText(Path.Combine(strSite, "jobs.xml"), "<jobs><job no=""1"" applicant=""U1""><NewDataSet><T_TRIP><txt002>京都出張</txt002><txt004>200</txt004></T_TRIP>" &
                          "<T_TRIP_D><ADV_RECINDEX>1</ADV_RECINDEX><txtCol011>2</txtCol011></T_TRIP_D></NewDataSet></job><job no=""2"" applicant=""U1"" /></jobs>")
        pobjHost = New TestWebHost(strSite)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pobjHost.Dispose()
    End Sub
End Class

<Collection("AdvFormEditor globals")>
Public Class MobilePageTests
    Implements IClassFixture(Of MobilePageSite)
    Private ReadOnly _pstrUrl As String

    Public Sub New(ByVal vobjSite As MobilePageSite)
        _pstrUrl = vobjSite.pobjHost.pstrUrl & "MobileF01.aspx?"
    End Sub

    Private Function mGet(ByVal vstrQuery As String) As String
        Return New WebClient With {.Encoding = Text.Encoding.UTF8}.DownloadString(_pstrUrl & vstrQuery)
    End Function

    ''' <summary>The input of the name: its value and whether it is written (not hidden for a read-only display).</summary>
    Private Shared Function mInput(ByVal vstrHtml As String, ByVal vstrName As String) As String
        Dim strInput As String = Regex.Match(vstrHtml, "<input name=""" & vstrName & """[^>]*>").Value
        Return Regex.Match(strInput, " value=""([^""]*)""").Groups(1).Value & If(strInput.Contains("display:none"), " read-only", "")
    End Function

    ''' <summary>
    ''' Posts the page's form as a browser does (each input's value; a check box or radio button only when checked)
    ''' with the changed values and the save button; returns the answer.
    ''' </summary>
    Private Function mPost(ByVal vstrQuery As String, ByVal vstrHtml As String, ParamArray vastrChange() As String) As String
        Dim objValues As New NameValueCollection
        For Each objInput As Match In Regex.Matches(vstrHtml, "<input [^>]*>")
            Dim objAttr = Regex.Matches(objInput.Value, "(\w+)=""([^""]*)""").Cast(Of Match).ToDictionary(Function(p) p.Groups(1).Value, Function(p) WebUtility.HtmlDecode(p.Groups(2).Value))
            If objAttr.ContainsKey("name") AndAlso (Not {"checkbox", "radio", "submit"}.Contains(objAttr("type")) OrElse objAttr.ContainsKey("checked")) Then
                objValues(objAttr("name")) = If(objAttr.ContainsKey("value"), objAttr("value"), "")
            End If
        Next
        For intI As Integer = 0 To vastrChange.Length - 1 Step 2
            objValues(vastrChange(intI)) = vastrChange(intI + 1)
        Next
        objValues("cmdSave") = "保存"
        Return Text.Encoding.UTF8.GetString(New WebClient().UploadValues(_pstrUrl & vstrQuery, objValues))
    End Function

    <Fact>
    Public Sub StoredJobByStageWithScripts()
        ' ステージ S1 では S1 の項目（項目1と明細）だけ書込み、計算とチェックのスクリプト付き
        Dim strHtml As String = mGet("JobNum=1&UserNum=U1&StageLabel=S1")
        Assert.Equal({"京都出張", "200 read-only", "2"}, {mInput(strHtml, "txt002"), mInput(strHtml, "txt004"), mInput(strHtml, "txtCol011_1")})
        Assert.Contains("strMeg = ""項目1は省略できません"";", strHtml)
        Assert.Contains("function mCalculatecalc005Account()", strHtml)
        Assert.Contains("function mLoadCalculate()", strHtml)
        Assert.Contains("name=""cmdSave""", strHtml)
        Assert.Equal("&quot;至急&quot; &amp; 本日", mInput(strHtml, "chk007"))
        ' ステージなしは読取専用で保存なし
        strHtml = mGet("JobNum=1&UserNum=U1")
        Assert.Equal({"京都出張 read-only", "<div id=""divMessage""></div>"}, {mInput(strHtml, "txt002"), Regex.Match(strHtml, "<div id=""divMessage"">.*?</div>").Value})
        Assert.DoesNotContain("name=""cmdSave""", strHtml)
    End Sub

    <Fact>
    Public Sub NewJobDefaultsThenSavedValuesAndTwoDetailRows()
        Const QUERY As String = "JobNum=2&UserNum=U1&StageLabel=S1"
        Dim strHtml As String = mGet(QUERY)
        Assert.Equal({"山田 太郎", "100 read-only", Date.Today.ToString("yyyy\/MM\/dd")}, {mInput(strHtml, "txt002"), mInput(strHtml, "txt004"), mInput(strHtml, "date009_result")})
        Assert.Contains("<div id=""divMessage"">保存しました</div>", WebUtility.HtmlDecode(mPost(QUERY, strHtml, "txt002", "大阪出張", "txtCol011_1", "3", "txtCol013_1", "1000", "txtCol011_2", "1", "txtCol013_2", "500")))
        ' 保存時に読取専用だった項目（txt004 など）は保存されず、初期値のまま
        strHtml = mGet(QUERY)
        Assert.Equal({"大阪出張", "100 read-only", "3", "1000", "1", "500", ""},
                     {"txt002", "txt004", "txtCol011_1", "txtCol013_1", "txtCol011_2", "txtCol013_2", "txtCol011_3"}.Select(Function(p) mInput(strHtml, p)).ToArray)
    End Sub
End Class
