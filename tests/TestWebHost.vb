Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>stubs/WebHost/serve.sh over a site folder on a free port, until Dispose.</summary>
Public Class TestWebHost
    Implements IDisposable
    Public Shared ReadOnly pstrRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Public ReadOnly pstrUrl As String
    Private ReadOnly _pobjProcess As Process

    Public Sub New(ByVal vstrSite As String)
        ' Port 0 lets the system pick a free loopback port; the listener is stopped before the
        ' script starts so that the script can bind the same port number.
        Dim objPort As New TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, IPEndPoint).Port
        objPort.Stop()
        pstrUrl = String.Format("http://127.0.0.1:{0}/", intPort)
        ' Both paths are quoted so spaces survive bash's argument parsing, and standard output is
        ' redirected so the loop below can wait for the script.
        _pobjProcess = Process.Start(New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(pstrRoot, "stubs/WebHost/serve.sh"), vstrSite, intPort)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim strLine As String
        ' The constructor blocks until a line starting with "listening" arrives; a Nothing line
        ' means the script's output ended, so it throws instead of looping forever.
        Do
            strLine = _pobjProcess.StandardOutput.ReadLine()
            If strLine Is Nothing Then Throw New Exception("web host ended")
        Loop Until strLine.StartsWith("listening")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill stops the script, then Dispose frees the process handle.
        _pobjProcess.Kill()
        _pobjProcess.Dispose()
    End Sub
End Class
