' Stand-in for the web server (IIS) that serves the pages: System.Web's ApplicationHost over a site folder,
' answering GET and POST on 127.0.0.1 at the port given on the command line: mono WebHost.exe SITE PORT.
' ApplicationHost loads clsWebHost from SITE/bin, so WebHost.exe is copied there (stubs/WebHost/serve.sh).
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Web.Hosting

Public Module basWebHost
    Public Sub Main(ByVal vastrArgs() As String)
        Dim objHost As clsWebHost = CType(ApplicationHost.CreateApplicationHost(GetType(clsWebHost), "/", Path.GetFullPath(vastrArgs(0))), clsWebHost)
        objHost.mListen(CInt(vastrArgs(1)))
    End Sub
End Module

''' <summary>サイトのアプリケーションドメインで要求を受けて処理する</summary>
Public Class clsWebHost
    Inherits MarshalByRefObject

    Public Sub mListen(ByVal vintPort As Integer)
        Dim objListener As New HttpListener
        objListener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", vintPort))
        objListener.Start()
        Console.WriteLine("listening on http://127.0.0.1:{0}/", vintPort)
        Do
            HttpRuntime.ProcessRequest(New clsWorkerRequest(objListener.GetContext()))
        Loop
    End Sub
End Class

''' <summary>
''' One request: the method, headers and body go to ASP.NET; the status, headers and body it sends are
''' written back when the request ends.
''' </summary>
Public Class clsWorkerRequest
    Inherits SimpleWorkerRequest
    Private ReadOnly _pobjContext As HttpListenerContext
    Private ReadOnly _pabytBody As Byte()
    Private ReadOnly _pobjOutput As New MemoryStream

    Public Sub New(ByVal vobjContext As HttpListenerContext)
        MyBase.New(vobjContext.Request.Url.AbsolutePath.Substring(1), vobjContext.Request.Url.Query.TrimStart("?"c), TextWriter.Null)
        _pobjContext = vobjContext
        Using objBody As New MemoryStream
            vobjContext.Request.InputStream.CopyTo(objBody)
            _pabytBody = objBody.ToArray()
        End Using
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return _pobjContext.Request.HttpMethod
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return _pobjContext.Request.Headers(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return _pobjContext.Request.Headers(name)
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _pabytBody
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        _pobjContext.Response.StatusCode = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        ' テキストには ASP.NET が書いたエンコーディングの charset を付ける
        If index = HeaderContentType AndAlso value.StartsWith("text/") AndAlso Not value.Contains("charset") Then value &= "; charset=" & HttpContext.Current.Response.ContentEncoding.WebName
        SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        ' 長さは書き戻す時に設定する
        If name <> "Content-Length" Then _pobjContext.Response.AddHeader(name, value)
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        _pobjOutput.Write(data, 0, length)
    End Sub

    Public Overrides Sub EndOfRequest()
        _pobjContext.Response.ContentLength64 = _pobjOutput.Length
        _pobjOutput.WriteTo(_pobjContext.Response.OutputStream)
        _pobjContext.Response.Close()
    End Sub
End Class
