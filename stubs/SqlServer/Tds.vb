' Stands in for Microsoft SQL Server: the TDS side. Pre-login (no encryption), login7, SQL batches,
' RPC (procedures by name, sp_executesql), result sets, row counts, return values, output parameters and
' errors, with the SMUX headers that MARS puts around TDS.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Serves one TDS client connection per TdsSession. Run reads each message through ReadMessage,
''' which strips MARS SMUX headers and joins the packets of each session id. It then dispatches on
''' the packet type to pre-login, login, batch, RPC, transaction or attention handling, and sends
''' the TokenWriter's bytes back split into packets of the negotiated size. TdsReader decodes RPC
''' parameter types and values into ColInfo and .NET objects, and TokenWriter encodes result sets,
''' row counts, errors, environment changes and return values. The SQL itself goes to an Engine, and
''' WriteItems turns the Engine's list of ResultSet, RowCount and SqlError items into tokens in the
''' same order.
''' </summary>
Public Enum TK
    Int
    BigInt
    SmallInt
    TinyInt
    Bit
    Float
    Real
    DateTime
    [Decimal]
    Money
    NVarChar
    VarBinary
    Guid
End Enum

' A column of a result set, or the type of a parameter.
Public Class ColInfo
    Public Name As String
    Public Kind As TK = TK.NVarChar
    Public Prec As Byte = 18
    Public Scale As Byte = 0
    Public IsLong As Boolean
    Public Sub New(ByVal name As String, ByVal kind As TK)
        Me.Name = name
        Me.Kind = kind
    End Sub
End Class

Public Class ResultSet
    Public Cols As New List(Of ColInfo)
    Public Rows As New List(Of Object())
End Class

Public Class RowCount
    Public Cmd As Integer
    Public Count As Long
    Public Sub New(ByVal cmd As Integer, ByVal count As Long)
        Me.Cmd = cmd
        Me.Count = count
    End Sub
End Class

Public Class SqlError
    Inherits Exception
    Public Number As Integer
    Public Severity As Byte
    Public Sub New(ByVal number As Integer, ByVal message As String, Optional ByVal severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class

Public Class RpcParam
    Public Name As String
    Public IsOutput As Boolean
    Public Type As ColInfo
    Public Value As Object
End Class

Public Class TdsSession
    Private Const SMUX_SYN As Byte = 1, SMUX_ACK As Byte = 2, SMUX_FIN As Byte = 4, SMUX_DATA As Byte = 8
    ''' <summary>
    ''' This stub sends the same fixed receive window with every SMUX packet and never reads the
    ''' client's window or sequence numbers, so its replies are never held back for flow control.
    ''' SQL Server, unlike this stub, keeps to the window the client announces.
    ''' </summary>
    Private Const WINDOW As UInteger = &H7FFFFFF0UI
    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _engine As Engine
    Private ReadOnly _parts As New Dictionary(Of Integer, MemoryStream)
    Private ReadOnly _seq As New Dictionary(Of Integer, UInteger)
    Private _smux As Boolean
    Private _packetSize As Integer = 4096
    Private _loginDb As String = "master"
    Private _reset As Boolean
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(ByVal client As TcpClient, ByVal cat As Catalog)
        _client = client
        ' replies go out at once (with Nagle's delay every MARS reply waits for the client's delayed ACK)
        _client.NoDelay = True
        _stream = client.GetStream()
        _engine = New Engine(cat)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim sid As Integer, type As Byte, payload() As Byte = Nothing
                If Not ReadMessage(sid, type, payload) Then Exit Do
                Dim w As New TokenWriter
                If _reset Then _engine.Reset(_loginDb)
                Select Case type
                    Case &H12 : WritePrelogin(w, payload)
                    Case &H10 : DoLogin(w, payload)
                    Case &H1 : DoBatch(w, payload)
                    Case &H3 : DoRpc(w, payload)
                    Case &HE : DoTransaction(w, payload)
                    Case &H6 : w.Done(&HFD, &H20, 0, 0)  ' attention
                    Case Else : Continue Do
                End Select
                WriteMessage(sid, w.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            _engine.Close()
            _client.Close()
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadExact(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            Dim r As Integer = _stream.Read(b, got, n - got)
            If r <= 0 Then Throw New IOException("closed")
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef sid As Integer, ByRef type As Byte, ByRef payload() As Byte) As Boolean
        Do
            Dim first() As Byte
            Try
                first = ReadExact(1)
            Catch ex As IOException
                Return False
            End Try
            Dim pkt() As Byte
            sid = 0
            If first(0) = &H53 Then
                _smux = True
                Dim h() As Byte = ReadExact(15)
                Dim flags As Byte = h(0)
                sid = BitConverter.ToUInt16(h, 1)
                Dim len As Integer = BitConverter.ToInt32(h, 3)
                If (flags And SMUX_SYN) <> 0 Then
                    SendSmux(sid, SMUX_ACK, Nothing)
                    Continue Do
                End If
                If (flags And SMUX_DATA) = 0 Then Continue Do
                pkt = ReadExact(len - 16)
                SendSmux(sid, SMUX_ACK, Nothing)
            Else
                Dim h() As Byte = ReadExact(7)
                Dim len As Integer = h(1) * 256 + h(2)
                Dim rest() As Byte = ReadExact(len - 8)
                ReDim pkt(len - 1)
                pkt(0) = first(0)
                Array.Copy(h, 0, pkt, 1, 7)
                Array.Copy(rest, 0, pkt, 8, rest.Length)
            End If
            If Not _parts.ContainsKey(sid) Then
                _parts(sid) = New MemoryStream
                ' a pooled connection taken again: back to the login's database
                _reset = (pkt(1) And &H18) <> 0
            End If
            _parts(sid).Write(pkt, 8, pkt.Length - 8)
            If (pkt(1) And 1) <> 0 Then
                type = pkt(0)
                payload = _parts(sid).ToArray()
                _parts.Remove(sid)
                Return True
            End If
        Loop
    End Function

    Private Sub SendSmux(ByVal sid As Integer, ByVal flags As Byte, ByVal data() As Byte)
        Dim n As Integer = If(data Is Nothing, 0, data.Length)
        Dim seq As UInteger = 0
        If flags = SMUX_DATA Then
            _seq.TryGetValue(sid, seq)
            seq += 1UI
            _seq(sid) = seq
        End If
        Dim h As New MemoryStream
        Dim bw As New BinaryWriter(h)
        bw.Write(CByte(&H53)) : bw.Write(flags) : bw.Write(CUShort(sid)) : bw.Write(CUInt(16 + n)) : bw.Write(seq) : bw.Write(WINDOW)
        If n > 0 Then bw.Write(data)
        bw.Flush()
        _stream.Write(h.ToArray(), 0, CInt(h.Length))
    End Sub

    Private Sub WriteMessage(ByVal sid As Integer, ByVal payload() As Byte)
        Dim max As Integer = _packetSize - 8
        Dim off As Integer = 0, id As Integer = 1
        Do
            Dim n As Integer = Math.Min(max, payload.Length - off)
            Dim last As Boolean = off + n >= payload.Length
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = CByte(If(last, 1, 0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And &HFF)
            p(4) = 0 : p(5) = 51 : p(6) = CByte(id And &HFF) : p(7) = 0
            Array.Copy(payload, off, p, 8, n)
            If _smux Then SendSmux(sid, SMUX_DATA, p) Else _stream.Write(p, 0, p.Length)
            off += n : id += 1
            If last Then Exit Do
        Loop
    End Sub

    ' ---- pre-login and login ----
    Private Sub WritePrelogin(ByVal w As TokenWriter, ByVal req() As Byte)
        Dim mars As Byte = 0
        Dim i As Integer = 0
        While i < req.Length AndAlso req(i) <> &HFF
            Dim off As Integer = req(i + 1) * 256 + req(i + 2)
            If req(i) = 4 AndAlso off < req.Length Then mars = req(off)
            i += 5
        End While
        Dim data() As Byte = {11, 0, 8, &H34, 0, 0, 2, 0, mars}
        Dim opts(,) As Integer = {{0, 0, 6}, {1, 6, 1}, {2, 7, 1}, {3, 8, 0}, {4, 8, 1}}
        Dim hdr As Integer = 5 * 5 + 1
        For k As Integer = 0 To 4
            w.B(CByte(opts(k, 0))) : w.BE16(hdr + opts(k, 1)) : w.BE16(opts(k, 2))
        Next
        w.B(&HFF)
        w.Bytes(data)
    End Sub

    ''' <summary>
    ''' This stub reads only the packet size and the database from the login, and never checks the
    ''' user name or password. Any login to a database it can open succeeds, unlike SQL Server,
    ''' which checks the credentials.
    ''' </summary>
    Private Sub DoLogin(ByVal w As TokenWriter, ByVal p() As Byte)
        _packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(p, 8)))
        Dim dbOff As Integer = BitConverter.ToUInt16(p, 68), dbLen As Integer = BitConverter.ToUInt16(p, 70)
        Dim db As String = Encoding.Unicode.GetString(p, dbOff, dbLen * 2)
        If db.Length = 0 Then db = "master"
        Try
            _engine.UseDatabase(db)
        Catch ex As SqlError
            w.ErrorToken(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
            ' This stub always names 'sa' in the failure message, whatever user logged in, where
            ' SQL Server names the login that was given.
            w.ErrorToken(18456, 14, "Login failed for user 'sa'.")
            w.Done(&HFD, 2, 0, 0)
            Return
        End Try
        _loginDb = _engine.CurrentDb
        w.EnvChange(1, _engine.CurrentDb, "master")
        ' This stub reports the same fixed collation bytes for every database, where SQL Server
        ' reports the collation of the database that was opened.
        w.EnvChangeBytes(7, Collation, New Byte() {})
        w.EnvChange(2, "us_english", "")
        ' LOGINACK: TDS 7.4, "Microsoft SQL Server" 11.0.2100
        Dim body As New TokenWriter
        body.B(1) : body.Bytes(New Byte() {&H74, 0, 0, 4}) : body.BVarChar("Microsoft SQL Server") : body.Bytes(New Byte() {11, 0, 8, &H34})
        w.B(&HAD) : w.U16(body.Length) : w.Bytes(body.ToArray())
        w.EnvChange(4, CStr(_packetSize), CStr(_packetSize))
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ' ---- requests ----
    Private Shared Function SkipHeaders(ByVal p() As Byte) As Integer
        If p.Length >= 4 Then
            Dim total As Integer = BitConverter.ToInt32(p, 0)
            If total >= 4 AndAlso total <= p.Length AndAlso total < 1024 Then Return total
        End If
        Return 0
    End Function

    ' Transaction manager requests get their descriptors; the statements themselves commit one by one.
    Private Sub DoTransaction(ByVal w As TokenWriter, ByVal p() As Byte)
        Dim req As Integer = BitConverter.ToUInt16(p, SkipHeaders(p))
        Dim desc() As Byte = BitConverter.GetBytes(CLng(1))
        If req = 5 Then w.EnvChangeBytes(8, desc, New Byte() {})
        If req = 7 Then w.EnvChangeBytes(9, New Byte() {}, desc)
        If req = 8 Then w.EnvChangeBytes(10, New Byte() {}, desc)
        w.Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub DoBatch(ByVal w As TokenWriter, ByVal p() As Byte)
        Dim off As Integer = SkipHeaders(p)
        Dim sql As String = Encoding.Unicode.GetString(p, off, p.Length - off)
        Dim oldDb As String = _engine.CurrentDb
        Dim items As List(Of Object) = _engine.ExecBatch(sql, Nothing)
        WriteItems(w, items, oldDb, False)
    End Sub

    Private Sub DoRpc(ByVal w As TokenWriter, ByVal p() As Byte)
        Dim r As New TdsReader(p, SkipHeaders(p))
        Dim nameLen As Integer = r.U16()
        Dim proc As String
        If nameLen = &HFFFF Then
            Dim id As Integer = r.U16()
            proc = If(id = 10, "sp_executesql", If(id = 11, "sp_prepare", "proc" & id))
        Else
            proc = r.Str(nameLen)
        End If
        r.U16()
        Dim prms As New List(Of RpcParam)
        While r.Pos < p.Length
            Dim b As Byte = p(r.Pos)
            If b = &H80 OrElse b = &HFF Then Exit While
            Dim prm As New RpcParam
            ' a name is matched as the server compares names, without trailing spaces ("@ETMode ")
            prm.Name = r.Str(r.B()).TrimEnd()
            prm.IsOutput = (r.B() And 1) <> 0
            prm.Type = r.TypeInfo()
            prm.Value = r.Value(prm.Type)
            prms.Add(prm)
        End While
        Dim oldDb As String = _engine.CurrentDb
        Dim status As Integer = 0
        Dim items As List(Of Object) = _engine.ExecRpc(proc, prms, status)
        WriteItems(w, items, oldDb, True)
        w.B(&H79) : w.I32(status)
        Dim ord As Integer = 0
        For Each prm As RpcParam In prms
            If prm.IsOutput Then
                w.B(&HAC) : w.U16(ord) : w.BVarChar(prm.Name) : w.B(1) : w.I32(0) : w.U16(1)
                w.TypeInfo(prm.Type) : w.Value(prm.Type, prm.Value)
            End If
            ord += 1
        Next
        w.Done(&HFE, If(items.Exists(Function(o) TypeOf o Is SqlError), 2, 0), 0, 0)
    End Sub

    Private Sub WriteItems(ByVal w As TokenWriter, ByVal items As List(Of Object), ByVal oldDb As String, ByVal inProc As Boolean)
        Dim doneTok As Byte = CByte(If(inProc, &HFF, &HFD))
        If _engine.CurrentDb <> oldDb Then w.EnvChange(1, _engine.CurrentDb, oldDb)
        For i As Integer = 0 To items.Count - 1
            Dim more As Integer = If(i < items.Count - 1 OrElse inProc, 1, 0)
            Dim o As Object = items(i)
            If TypeOf o Is ResultSet Then
                Dim rs As ResultSet = CType(o, ResultSet)
                w.B(&H81) : w.U16(rs.Cols.Count)
                For Each c As ColInfo In rs.Cols
                    ' This stub sends every column with user type 0 and the nullable flag set, and
                    ' every integer column as nullable INTN. SQL Server instead reports each
                    ' column's real nullability and its declared type.
                    w.I32(0) : w.U16(1) : w.TypeInfo(c) : w.BVarChar(c.Name)
                Next
                For Each row As Object() In rs.Rows
                    w.B(&HD1)
                    For k As Integer = 0 To rs.Cols.Count - 1
                        w.Value(rs.Cols(k), row(k))
                    Next
                Next
                w.Done(doneTok, more Or &H10, &HC1, rs.Rows.Count)
            ElseIf TypeOf o Is RowCount Then
                Dim rc As RowCount = CType(o, RowCount)
                w.Done(doneTok, more Or If(rc.Count >= 0, &H10, 0), rc.Cmd, Math.Max(0, rc.Count))
            ElseIf TypeOf o Is SqlError Then
                Dim e As SqlError = CType(o, SqlError)
                w.ErrorToken(e.Number, e.Severity, e.Message)
                w.Done(doneTok, more Or 2, 0, 0)
            End If
        Next
        If items.Count = 0 AndAlso Not inProc Then w.Done(&HFD, 0, 0, 0)
    End Sub
End Class

Public Class TdsReader
    Private ReadOnly _p() As Byte
    Public Pos As Integer
    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(28591)

    Public Sub New(ByVal p() As Byte, ByVal pos As Integer)
        _p = p
        Me.Pos = pos
    End Sub
    Public Function B() As Byte
        Pos += 1
        Return _p(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(_p, Pos - 2)
    End Function
    Public Function Take(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(_p, Pos, r, 0, n)
        Pos += n
        Return r
    End Function
    Public Function Str(ByVal chars As Integer) As String
        Pos += chars * 2
        Return Encoding.Unicode.GetString(_p, Pos - chars * 2, chars * 2)
    End Function

    ' TYPE_INFO of a parameter; Prec carries the wire type, Scale the length kind.
    Public Function TypeInfo() As ColInfo
        Dim t As Byte = B()
        Dim c As New ColInfo("", TK.NVarChar)
        c.Prec = t
        Select Case t
            Case &H30 : c.Kind = TK.TinyInt : c.Scale = 1
            Case &H32 : c.Kind = TK.Bit : c.Scale = 1
            Case &H34 : c.Kind = TK.SmallInt : c.Scale = 2
            Case &H38 : c.Kind = TK.Int : c.Scale = 4
            Case &H7F : c.Kind = TK.BigInt : c.Scale = 8
            Case &H3B : c.Kind = TK.Real : c.Scale = 4
            Case &H3E : c.Kind = TK.Float : c.Scale = 8
            Case &H3D : c.Kind = TK.DateTime : c.Scale = 8
            Case &H3A : c.Kind = TK.DateTime : c.Scale = 4
            Case &H3C : c.Kind = TK.Money : c.Scale = 8
            Case &H7A : c.Kind = TK.Money : c.Scale = 4
            Case &H1F : c.Kind = TK.Int : c.Scale = 0
            Case &H26
                Dim l As Byte = B()
                c.Kind = If(l = 8, TK.BigInt, If(l = 2, TK.SmallInt, If(l = 1, TK.TinyInt, TK.Int)))
            Case &H68 : B() : c.Kind = TK.Bit
            Case &H6D : c.Kind = If(B() = 4, TK.Real, TK.Float)
            Case &H6F : B() : c.Kind = TK.DateTime
            Case &H6E : B() : c.Kind = TK.Money
            Case &H24 : B() : c.Kind = TK.Guid
            Case &H6A, &H6C : B() : c.Kind = TK.Decimal : c.Prec = B() : c.Scale = B() : Return c
            Case &H28 : c.Kind = TK.DateTime
            Case &H29, &H2A, &H2B : B() : c.Kind = TK.DateTime
            Case &HE7, &HEF, &HA7, &HAF
                c.IsLong = (U16() = &HFFFF) : Take(5)
            Case &HA5, &HAD
                c.Kind = TK.VarBinary : c.IsLong = (U16() = &HFFFF)
            Case &H63, &H23
                Pos += 4 : Take(5)
            Case &H22
                c.Kind = TK.VarBinary : Pos += 4
            Case &H27, &H2F
                B() : Take(5)
            Case &H25, &H2D
                B() : c.Kind = TK.VarBinary
            Case Else
                Throw New SqlError(8000, "Unsupported parameter type " & t)
        End Select
        If c.Kind <> TK.Decimal Then c.Scale = 0
        Return c
    End Function

    Public Function Value(ByVal c As ColInfo) As Object
        Dim t As Byte = c.Prec
        If c.Kind = TK.Decimal Then t = &H6A
        Dim len As Integer
        Select Case t
            Case &H30 : len = 1
            Case &H32 : len = 1
            Case &H34 : len = 2
            Case &H38, &H3B, &H3A, &H7A : len = 4
            Case &H7F, &H3E, &H3D, &H3C : len = 8
            Case &H1F : Return Nothing
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim raw() As Byte
                If c.IsLong Then
                    raw = Plp()
                Else
                    Dim l As Integer = U16()
                    If l = &HFFFF Then Return Nothing
                    raw = Take(l)
                End If
                If raw Is Nothing Then Return Nothing
                If c.Kind = TK.VarBinary Then Return raw
                If t = &HE7 OrElse t = &HEF Then Return Encoding.Unicode.GetString(raw)
                Return Ansi.GetString(raw)
            Case &H63, &H23, &H22
                Dim l As Integer = BitConverter.ToInt32(_p, Pos) : Pos += 4
                If l = -1 Then Return Nothing
                Dim raw() As Byte = Take(l)
                If t = &H22 Then Return raw
                Return If(t = &H63, Encoding.Unicode.GetString(raw), Ansi.GetString(raw))
            Case &H27, &H2F, &H25, &H2D
                Dim l As Integer = B()
                If l = 0 Then Return Nothing
                Dim raw() As Byte = Take(l)
                If c.Kind = TK.VarBinary Then Return raw
                Return Ansi.GetString(raw)
            Case Else
                len = B()
                If len = 0 Then Return Nothing
        End Select
        Dim d() As Byte = Take(len)
        Select Case c.Prec
            Case &H28 : Return New Date(1, 1, 1).AddDays(d(0) Or (CInt(d(1)) << 8) Or (CInt(d(2)) << 16))
            Case &H29, &H2A, &H2B
                Dim tl As Integer = If(c.Prec = &H28, 0, len - 3 - If(c.Prec = &H2B, 2, 0))
                Dim ticks As Long = 0
                For k As Integer = tl - 1 To 0 Step -1
                    ticks = ticks * 256 + d(k)
                Next
                Dim scale As Integer = 7
                Dim days As Integer = d(tl) Or (CInt(d(tl + 1)) << 8) Or (CInt(d(tl + 2)) << 16)
                Return New Date(1, 1, 1).AddDays(days).AddTicks(ticks * CLng(10 ^ (7 - scale)))
        End Select
        Select Case c.Kind
            Case TK.TinyInt : Return CInt(d(0))
            Case TK.Bit : Return d(0) <> 0
            Case TK.SmallInt : Return CInt(BitConverter.ToInt16(d, 0))
            Case TK.Int : Return BitConverter.ToInt32(d, 0)
            Case TK.BigInt : Return BitConverter.ToInt64(d, 0)
            Case TK.Real : Return CDbl(BitConverter.ToSingle(d, 0))
            Case TK.Float : Return BitConverter.ToDouble(d, 0)
            Case TK.Guid : Return New Guid(d)
            Case TK.Money
                If len = 4 Then Return CDec(BitConverter.ToInt32(d, 0)) / 10000D
                Return CDec((CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4)) / 10000D
            Case TK.DateTime
                If len = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0))
            Case TK.Decimal
                Dim v As Decimal = 0
                For k As Integer = len - 1 To 1 Step -1
                    v = v * 256 + d(k)
                Next
                v = v / CDec(10 ^ c.Scale)
                Return If(d(0) = 0, -v, v)
        End Select
        Return Nothing
    End Function

    Private Function Plp() As Byte()
        Dim total As ULong = BitConverter.ToUInt64(_p, Pos) : Pos += 8
        If total = ULong.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim l As Integer = BitConverter.ToInt32(_p, Pos) : Pos += 4
            If l = 0 Then Exit Do
            ms.Write(_p, Pos, l) : Pos += l
        Loop
        Return ms.ToArray()
    End Function
End Class

Public Class TokenWriter
    Private ReadOnly _ms As New MemoryStream
    Private ReadOnly _w As New BinaryWriter(_ms)
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Public ReadOnly Property Length() As Integer
        Get
            _w.Flush()
            Return CInt(_ms.Length)
        End Get
    End Property
    Public Function ToArray() As Byte()
        _w.Flush()
        Return _ms.ToArray()
    End Function
    Public Sub B(ByVal v As Byte)
        _w.Write(v)
    End Sub
    Public Sub Bytes(ByVal v() As Byte)
        _w.Write(v)
    End Sub
    Public Sub U16(ByVal v As Integer)
        _w.Write(CUShort(v And &HFFFF))
    End Sub
    Public Sub BE16(ByVal v As Integer)
        _w.Write(CByte((v >> 8) And &HFF)) : _w.Write(CByte(v And &HFF))
    End Sub
    Public Sub I32(ByVal v As Integer)
        _w.Write(v)
    End Sub
    Public Sub BVarChar(ByVal s As String)
        If s Is Nothing Then s = ""
        If s.Length > 255 Then s = s.Substring(0, 255)
        _w.Write(CByte(s.Length)) : _w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(ByVal s As String)
        _w.Write(CUShort(s.Length)) : _w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub Done(ByVal token As Byte, ByVal status As Integer, ByVal cmd As Integer, ByVal count As Long)
        _w.Write(token) : U16(status) : U16(cmd) : _w.Write(count)
    End Sub

    Public Sub EnvChange(ByVal type As Byte, ByVal newV As String, ByVal oldV As String)
        U16CountedToken(&HE3, Sub(t)
                                  t.B(type) : t.BVarChar(newV) : t.BVarChar(oldV)
                              End Sub)
    End Sub
    Public Sub EnvChangeBytes(ByVal type As Byte, ByVal newV() As Byte, ByVal oldV() As Byte)
        U16CountedToken(&HE3, Sub(t)
                                  t.B(type) : t.B(CByte(newV.Length)) : t.Bytes(newV) : t.B(CByte(oldV.Length)) : t.Bytes(oldV)
                              End Sub)
    End Sub
    Public Sub ErrorToken(ByVal number As Integer, ByVal severity As Byte, ByVal msg As String)
        U16CountedToken(&HAA, Sub(t)
                                  ' In this stub the server name is always the fixed string IMMS,
                                  ' the state and the line number are always 1, and the procedure
                                  ' name is always empty. SQL Server fills these from the server
                                  ' and from the statement that failed.
                                  t.I32(number) : t.B(1) : t.B(severity) : t.USVarChar(msg) : t.BVarChar("IMMS") : t.BVarChar("") : t.I32(1)
                              End Sub)
    End Sub
    Private Sub U16CountedToken(ByVal token As Byte, ByVal body As Action(Of TokenWriter))
        Dim t As New TokenWriter
        body(t)
        B(token) : U16(t.Length) : Bytes(t.ToArray())
    End Sub

    Public Sub TypeInfo(ByVal c As ColInfo)
        Select Case c.Kind
            Case TK.Int : B(&H26) : B(4)
            Case TK.BigInt : B(&H26) : B(8)
            Case TK.SmallInt : B(&H26) : B(2)
            Case TK.TinyInt : B(&H26) : B(1)
            Case TK.Bit : B(&H68) : B(1)
            Case TK.Float : B(&H6D) : B(8)
            Case TK.Real : B(&H6D) : B(4)
            Case TK.DateTime : B(&H6F) : B(8)
            Case TK.Money : B(&H6E) : B(8)
            Case TK.Guid : B(&H24) : B(16)
            Case TK.Decimal : B(&H6A) : B(17) : B(c.Prec) : B(c.Scale)
            ' This stub declares every string as an 8000-byte NVARCHAR, or as MAX, rather than
            ' with the column's own declared length as SQL Server does.
            Case TK.NVarChar : B(&HE7) : U16(If(c.IsLong, &HFFFF, 8000)) : Bytes(Collation)
            Case TK.VarBinary : B(&HA5) : U16(If(c.IsLong, &HFFFF, 8000))
        End Select
    End Sub

    Public Sub Value(ByVal c As ColInfo, ByVal v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            If c.IsLong Then
                _w.Write(ULong.MaxValue)
            ElseIf c.Kind = TK.NVarChar OrElse c.Kind = TK.VarBinary Then
                U16(&HFFFF)
            Else
                B(0)
            End If
            Return
        End If
        Select Case c.Kind
            Case TK.Int : B(4) : _w.Write(Convert.ToInt32(v))
            Case TK.BigInt : B(8) : _w.Write(Convert.ToInt64(v))
            Case TK.SmallInt : B(2) : _w.Write(Convert.ToInt16(v))
            Case TK.TinyInt : B(1) : _w.Write(Convert.ToByte(v))
            Case TK.Bit : B(1) : B(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case TK.Float : B(8) : _w.Write(Convert.ToDouble(v))
            Case TK.Real : B(4) : _w.Write(Convert.ToSingle(v))
            Case TK.Guid : B(16) : _w.Write(If(TypeOf v Is Guid, CType(v, Guid), New Guid(CStr(v))).ToByteArray())
            Case TK.DateTime
                Dim d As Date = Convert.ToDateTime(v)
                Dim days As Integer = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                Dim ticks As UInteger = CUInt(Math.Round((d - d.Date).TotalMilliseconds * 0.3))
                B(8) : _w.Write(days) : _w.Write(ticks)
            Case TK.Money
                Dim m As Long = CLng(Math.Round(Convert.ToDecimal(v) * 10000D))
                B(8) : _w.Write(CInt(m >> 32)) : _w.Write(CUInt(m And &HFFFFFFFFL))
            Case TK.Decimal
                Dim dv As Decimal = Math.Round(Convert.ToDecimal(v), c.Scale)
                Dim neg As Boolean = dv < 0
                Dim bits() As Integer = Decimal.GetBits(Math.Abs(dv) * CDec(10 ^ c.Scale))
                ' the scaled value is whole, so the 96-bit integer part holds it once the scale is taken off
                Dim scaled As Decimal = Decimal.Truncate(Math.Abs(dv) * CDec(10 ^ c.Scale))
                bits = Decimal.GetBits(scaled)
                B(17) : B(CByte(If(neg, 0, 1)))
                _w.Write(bits(0)) : _w.Write(bits(1)) : _w.Write(bits(2)) : _w.Write(0)
            Case TK.NVarChar
                Dim raw() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                Var(c, raw)
            Case TK.VarBinary
                Var(c, If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(CStr(v))))
        End Select
    End Sub

    Private Sub Var(ByVal c As ColInfo, ByVal raw() As Byte)
        If c.IsLong Then
            _w.Write(CULng(raw.Length))
            If raw.Length > 0 Then _w.Write(raw.Length) : _w.Write(raw)
            _w.Write(0)
        Else
            U16(raw.Length) : _w.Write(raw)
        End If
    End Sub
End Class
