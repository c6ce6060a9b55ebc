Imports System.IO
Imports System.Net
Imports System.Net.Sockets

' Runs stubs/AccController (AccControllerStandIn.exe, copied beside the tests) on a free loopback port.
Public Class AccControllerStandIn
    Implements IDisposable

    Private ReadOnly _proc As Process
    Public ReadOnly Port As Integer

    Public Sub New()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(AccControllerStandIn).Assembly.Location), "AccControllerStandIn.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & Port)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        _proc = Process.Start(psi)
        _proc.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _proc.HasExited Then _proc.Kill()
        _proc.WaitForExit()
    End Sub
End Class
