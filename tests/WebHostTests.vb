Imports System.IO
Imports System.Net

Public Class WebHostTests
    <Fact>
    Public Sub MasterSearchPageServed()
        Using objHost As New TestWebHost(Path.Combine(TestWebHost.pstrRoot, "site"))
            Dim strHtml As String = New WebClient With {.Encoding = Text.Encoding.UTF8}.DownloadString(objHost.pstrUrl & "AdvFrmMaster.aspx")
            Assert.Contains("<table class=""label_all"">", strHtml)
            Assert.Contains("<input name=""btnSearch""", strHtml)
            Assert.Contains("function mInputErrorCheck()", strHtml)
        End Using
    End Sub
End Class
