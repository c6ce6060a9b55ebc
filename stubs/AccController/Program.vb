' Stands in for ACC controllers on TCP/IP: the listener. Usage: mono AccControllerStandIn.exe PORT
' It listens on 127.0.0.1:PORT only. Each request frame (FF x5, 3C C3, 82 00, FCB, address and
' length low byte first, command, data, CRC-16/XMODEM high byte first over the bytes after 3C C3)
' goes to the controller of its address, whose answer goes back in the same frame with FCB C1.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Private ReadOnly Controllers As New Dictionary(Of Integer, Controller)

    Public Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: AccControllerStandIn PORT")
            Environment.Exit(2)
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("ACC controller stand-in listening on 127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim s As NetworkStream = client.GetStream()
            Try
                Do
                    ' find 3C C3, then 82 00 FCB, address, length; then command, data and CRC
                    Dim prev As Integer = 0, b As Integer = s.ReadByte()
                    While Not (prev = &H3C AndAlso b = &HC3)
                        If b < 0 Then Return
                        prev = b
                        b = s.ReadByte()
                    End While
                    Dim head As Byte() = Read(s, 7)
                    Dim len As Integer = head(5) + 256 * head(6)
                    Dim body As Byte() = Read(s, len + 2)
                    Dim framed As Byte() = head.Concat(body.Take(len)).ToArray()
                    If Crc(framed) <> body(len) * 256 + body(len + 1) Then
                        Console.WriteLine("bad CRC, frame dropped")
                        Continue Do
                    End If
                    Dim address As Integer = head(3) + 256 * head(4)
                    Dim ctl As Controller
                    SyncLock Controllers
                        If Not Controllers.TryGetValue(address, ctl) Then
                            ctl = New Controller()
                            Controllers.Add(address, ctl)
                        End If
                    End SyncLock
                    Dim answer As Byte()
                    SyncLock ctl
                        answer = ctl.Answer(body(0), body.Skip(1).Take(len - 1).ToArray())
                    End SyncLock
                    ' one line a request: its address, command and data, then the command answered and its data length
                    Console.WriteLine("address " & address & ": " & String.Join(" ", body.Take(len).Select(Function(x) x.ToString("X2"))) & " -> " & answer(0).ToString("X2") & " (" & answer.Length - 1 & " bytes)")
                    Console.Out.Flush()
                    Dim reply As New List(Of Byte) From {&H82, &H0, &HC1, head(3), head(4), CByte(answer.Length Mod 256), CByte(answer.Length \ 256)}
                    reply.AddRange(answer)
                    Dim c As Integer = Crc(reply.ToArray())
                    Dim frame As Byte() = New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &H3C, &HC3}.Concat(reply).Concat({CByte(c >> 8), CByte(c And &HFF)}).ToArray()
                    s.Write(frame, 0, frame.Length)
                Loop
            Catch ex As IO.IOException
                ' the program closed the link
            End Try
        End Using
    End Sub

    Private Function Read(ByVal s As NetworkStream, ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim n As Integer = 0
        While n < count
            Dim got As Integer = s.Read(buf, n, count - n)
            If got = 0 Then Throw New IO.EndOfStreamException()
            n += got
        End While
        Return buf
    End Function

    ' CRC-16/XMODEM: polynomial 1021, start 0
    Private Function Crc(ByVal bytes As Byte()) As Integer
        Dim c As Integer = 0
        For Each b As Byte In bytes
            c = c Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                c = If((c And &H8000) <> 0, (c << 1) Xor &H1021, c << 1) And &HFFFF
            Next
        Next
        Return c
    End Function
End Module
