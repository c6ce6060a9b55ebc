Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Runs stubs/AccController (AccControllerStandIn.exe, copied beside the tests) on a free loopback port.
Public Class AccControllerStandIn
    Implements IDisposable

    Private ReadOnly _proc As Process
    Public ReadOnly Port As Integer
    ' each request's command and data, as the stand-in logs them
    Public ReadOnly Requests As New List(Of Byte())

    Public Sub New()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(AccControllerStandIn).Assembly.Location), "AccControllerStandIn.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & Port)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim listening As New ManualResetEventSlim()
        _proc = Process.Start(psi)
        ' its first line says it listens; then one line a request: "address A: command data -> ..."
        AddHandler _proc.OutputDataReceived, Sub(s, e)
                                                 If e.Data Is Nothing Then Return
                                                 If Not e.Data.Contains(" -> ") Then listening.Set() : Return
                                                 Dim hex As String = e.Data.Substring(e.Data.IndexOf(": ") + 2).Split({" -> "}, StringSplitOptions.None)(0)
                                                 SyncLock Requests
                                                     Requests.Add(hex.Split(" "c).Select(Function(h) Convert.ToByte(h, 16)).ToArray())
                                                 End SyncLock
                                             End Sub
        _proc.BeginOutputReadLine()
        listening.Wait(10000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _proc.HasExited Then _proc.Kill()
        ' the rest of its log is read before the caller looks at Requests
        _proc.WaitForExit()
    End Sub
End Class
