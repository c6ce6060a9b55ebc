Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

' Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port for the tests and stops it after.
Public Class SqlServerStandIn
    Implements IDisposable

    ''' <summary>
    ''' The server process; the constructor waits for its first line of output before it sets
    ''' ServerName.
    ''' </summary>
    Private ReadOnly _proc As Process
    Public ReadOnly ServerName As String
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "imms-sql-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Binding port 0 and then stopping the listener gets a free loopback port, which is
        ' released so the server process can bind it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(SqlServerStandIn).Assembly.Location), "SqlServerStandIn.exe")
        ' The program runs under mono with the port and the data folder as arguments; both paths
        ' are quoted in case they hold spaces.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & DataDir & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        _proc = Process.Start(psi)
        ' Blocks until the process prints its first line, so no test connects before the server is
        ' up.
        _proc.StandardOutput.ReadLine()
        ServerName = "127.0.0.1," & port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _proc.HasExited Then _proc.Kill()
        _proc.WaitForExit()
        ' Deleting the data folder is best effort: any failure is ignored so that Dispose never
        ' throws.
        Try
            Directory.Delete(DataDir, True)
        Catch
        End Try
    End Sub
End Class
