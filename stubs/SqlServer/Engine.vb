' Stands in for Microsoft SQL Server: runs the T-SQL that IMMS sends (its schema script, its queries, its
' stored procedures) by translating each statement to SQLite. Only what the program sends; no general engine.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Enum TT
    W   ' word
    Q   ' [quoted] identifier
    S   ' string
    N   ' number
    V   ' @variable
    P   ' punctuation
End Enum

Public Class Tok
    Public Kind As TT
    Public Text As String
    Public Sub New(ByVal kind As TT, ByVal text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub
    Private Shared ReadOnly SqliteReserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "LIMIT", "OFFSET", "GLOB", "REGEXP", "NOTNULL", "INDEXED", "RETURNING", "WINDOW", "RAISE"}
    Public Function Is_(ByVal word As String) As Boolean
        Return (Kind = TT.W OrElse Kind = TT.P) AndAlso String.Compare(Text, word, True) = 0
    End Function
    Public ReadOnly Property Ident() As Boolean
        Get
            Return Kind = TT.W OrElse Kind = TT.Q
        End Get
    End Property
    Public Overrides Function ToString() As String
        Select Case Kind
            Case TT.S : Return "'" & Text.Replace("'", "''") & "'"
            Case TT.Q : Return """" & Text.Replace("""", """""") & """"
            Case TT.W
                ' names that T-SQL allows and SQLite reserves
                If SqliteReserved.Contains(Text) Then Return """" & Text & """"
                Return Text
            Case Else : Return Text
        End Select
    End Function
End Class

Public Class Engine
    Private ReadOnly _cat As Catalog
    Public CurrentDb As String = "master"
    Private _noCount As Boolean
    Private Shared ReadOnly StmtStart As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "USE", "EXEC", "EXECUTE", "IF", "ELSE", "BEGIN", "END",
        "DECLARE", "SET", "RETURN", "BACKUP", "RESTORE", "TRUNCATE", "PRINT", "WHILE", "COMMIT", "ROLLBACK", "RAISERROR", "GRANT", "DBCC"}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(FnDateAdd))
        SqliteFunction.RegisterFunction(GetType(FnDateDiff))
        SqliteFunction.RegisterFunction(GetType(FnDatePart))
        SqliteFunction.RegisterFunction(GetType(FnObjName))
        SqliteFunction.RegisterFunction(GetType(FnObjProp))
        SqliteFunction.RegisterFunction(GetType(FnIsDate))
        SqliteFunction.RegisterFunction(GetType(FnLeft))
        SqliteFunction.RegisterFunction(GetType(FnRight))
    End Sub

    Public Sub New(ByVal cat As Catalog)
        _cat = cat
    End Sub

    Public Sub Close()
    End Sub

    ' sp_reset_connection: the login's database (when it is still there) and default options.
    Public Sub Reset(ByVal loginDb As String)
        _noCount = False
        Try
            UseDatabase(loginDb)
        Catch ex As SqlError
        End Try
    End Sub

    Public Sub UseDatabase(ByVal name As String)
        SyncLock _cat.Lock
            Dim e As DbEntry = _cat.Find(name)
            If e Is Nothing Then Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
            CurrentDb = e.Name
        End SyncLock
    End Sub

    ' ---- entry points ----
    Public Function ExecBatch(ByVal sql As String, ByVal vars As Dictionary(Of String, Object)) As List(Of Object)
        Dim items As New List(Of Object)
        If vars Is Nothing Then vars = NewScope()
        SyncLock _cat.Lock
            Try
                ' GO is a separator for client tools, and SQL Server itself rejects it. Here the
                ' text is split at each line holding only GO, and all parts share vars, so
                ' variables live past GO, unlike separate batches.
                For Each part As String In Regex.Split(sql, "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    Dim rc As Integer? = Nothing
                    RunBlock(Tokenize(part), vars, items, rc)
                Next
            Catch ex As SqlError
                Console.Error.WriteLine("stand-in: error " & ex.Number & " " & ex.Message.Replace(vbLf, " ") & " in batch: " & Left(sql, 200).Replace(vbLf, " "))
                items.Add(ex)
            End Try
        End SyncLock
        Return items
    End Function

    Public Function ExecRpc(ByVal proc As String, ByVal prms As List(Of RpcParam), ByRef status As Integer) As List(Of Object)
        Dim items As New List(Of Object)
        SyncLock _cat.Lock
            Try
                If String.Compare(proc, "sp_executesql", True) = 0 Then
                    Dim vars As Dictionary(Of String, Object) = NewScope()
                    ' Index 1, the parameter declarations, is skipped, so values keep the types
                    ' they were sent with instead of being converted to the declared types.
                    For i As Integer = 2 To prms.Count - 1
                        vars(prms(i).Name) = prms(i).Value
                    Next
                    Dim rc As Integer? = Nothing
                    RunBlock(Tokenize(CStr(prms(0).Value)), vars, items, rc)
                    For Each p As RpcParam In prms
                        If p.IsOutput Then p.Value = vars(p.Name)
                    Next
                Else
                    Dim args As New List(Of KeyValuePair(Of String, Object))
                    For Each p As RpcParam In prms
                        args.Add(New KeyValuePair(Of String, Object)(p.Name, p.Value))
                    Next
                    Dim outs As Dictionary(Of String, Object) = Nothing
                    status = CallProc(proc, args, items, outs)
                    For Each p As RpcParam In prms
                        If p.IsOutput AndAlso outs IsNot Nothing AndAlso outs.ContainsKey(p.Name) Then p.Value = outs(p.Name)
                    Next
                End If
            Catch ex As SqlError
                Console.Error.WriteLine("stand-in: error " & ex.Number & " " & ex.Message.Replace(vbLf, " ") & " in call: " & proc)
                items.Add(ex)
            End Try
        End SyncLock
        Return items
    End Function

    Private Shared Function NewScope() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Function

    ' ---- tokens ----
    Public Shared Function Tokenize(ByVal s As String) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "-"c Then
                While i < s.Length AndAlso s(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < s.Length AndAlso s(i + 1) = "*"c Then
                Dim e As Integer = s.IndexOf("*/", i + 2)
                i = If(e < 0, s.Length, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < s.Length AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder
                i += 1
                While i < s.Length
                    If s(i) = "'"c Then
                        If i + 1 < s.Length AndAlso s(i + 1) = "'"c Then
                            sb.Append("'"c) : i += 2
                        Else
                            i += 1 : Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                l.Add(New Tok(TT.S, sb.ToString()))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close As Char = If(c = "["c, "]"c, """"c)
                Dim sb As New StringBuilder
                i += 1
                While i < s.Length
                    If s(i) = close Then
                        If i + 1 < s.Length AndAlso s(i + 1) = close Then
                            sb.Append(close) : i += 2
                        Else
                            i += 1 : Exit While
                        End If
                    Else
                        sb.Append(s(i)) : i += 1
                    End If
                End While
                l.Add(New Tok(TT.Q, sb.ToString()))
            ElseIf c = "@"c Then
                Dim j As Integer = i + 1
                While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "@"c OrElse s(j) = "#"c OrElse s(j) = "$"c) : j += 1 : End While
                l.Add(New Tok(TT.V, s.Substring(i, j - i))) : i = j
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < s.Length AndAlso Char.IsDigit(s(i + 1))) Then
                Dim m As Match = Regex.Match(s.Substring(i), "^(0x[0-9a-fA-F]*|\d*\.?\d+([eE][-+]?\d+)?\.?)")
                l.Add(New Tok(TT.N, m.Value)) : i += m.Length
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim j As Integer = i + 1
                While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "#"c OrElse s(j) = "$"c) : j += 1 : End While
                l.Add(New Tok(TT.W, s.Substring(i, j - i))) : i = j
            Else
                Dim two As String = If(i + 1 < s.Length, s.Substring(i, 2), "")
                If two = "<>" OrElse two = "!=" OrElse two = ">=" OrElse two = "<=" OrElse two = "+=" Then
                    l.Add(New Tok(TT.P, two)) : i += 2
                Else
                    l.Add(New Tok(TT.P, c.ToString())) : i += 1
                End If
            End If
        End While
        Return l
    End Function

    ' ---- statements ----
    ' Runs the statements of a token list; rc gets the RETURN value, and stops the block.
    Private Sub RunBlock(ByVal t As List(Of Tok), ByVal vars As Dictionary(Of String, Object), ByVal items As List(Of Object), ByRef rc As Integer?)
        Dim pos As Integer = 0
        While pos < t.Count AndAlso rc Is Nothing
            RunStatement(t, pos, vars, items, rc)
        End While
    End Sub

    ' The end of the simple statement that starts at pos.
    Private Shared Function StmtEnd(ByVal t As List(Of Tok), ByVal pos As Integer) As Integer
        Dim first As String = t(pos).Text.ToUpperInvariant()
        If first = "CREATE" OrElse first = "ALTER" Then
            If pos + 1 < t.Count AndAlso Regex.IsMatch(t(pos + 1).Text, "^(PROC|PROCEDURE|VIEW|FUNCTION|TRIGGER)$", RegexOptions.IgnoreCase) Then Return t.Count
        End If
        Dim depth As Integer = 0, caseDepth As Integer = 0
        Dim seenValues As Boolean = False, seenSet As Boolean = False
        Dim i As Integer = pos + 1
        While i < t.Count
            Dim k As Tok = t(i)
            If k.Text = "(" AndAlso k.Kind = TT.P Then depth += 1
            If k.Text = ")" AndAlso k.Kind = TT.P Then depth -= 1
            If k.Text = ";" AndAlso k.Kind = TT.P AndAlso depth = 0 Then Return i
            If k.Kind = TT.W AndAlso depth = 0 Then
                Dim u As String = k.Text.ToUpperInvariant()
                If u = "CASE" Then caseDepth += 1
                If u = "VALUES" Then seenValues = True
                If u = "END" AndAlso caseDepth > 0 Then
                    caseDepth -= 1
                ElseIf StmtStart.Contains(u) Then
                    Dim prev As String = t(i - 1).Text.ToUpperInvariant()
                    Dim cont As Boolean = False
                    If u = "SELECT" AndAlso (first = "INSERT" AndAlso Not seenValues OrElse prev = "UNION" OrElse prev = "ALL" OrElse prev = "EXCEPT" OrElse prev = "INTERSECT" OrElse prev = "(") Then cont = True
                    If u = "SET" AndAlso (first = "UPDATE" AndAlso Not seenSet OrElse first = "ALTER") Then cont = True : seenSet = True
                    If (u = "DELETE" OrElse u = "UPDATE") AndAlso prev = "ON" AndAlso (first = "CREATE" OrElse first = "ALTER") Then cont = True
                    If u = "EXEC" AndAlso first = "INSERT" Then cont = True
                    If (u = "ALTER" OrElse u = "DROP") AndAlso first = "ALTER" Then cont = True
                    If Not cont Then Return i
                End If
            End If
            i += 1
        End While
        Return t.Count
    End Function

    Private Sub RunStatement(ByVal t As List(Of Tok), ByRef pos As Integer, ByVal vars As Dictionary(Of String, Object), ByVal items As List(Of Object), ByRef rc As Integer?)
        Dim k As Tok = t(pos)
        If k.Text = ";" Then pos += 1 : Return
        Dim u As String = k.Text.ToUpperInvariant()
        If u = "BEGIN" AndAlso Not (pos + 1 < t.Count AndAlso Regex.IsMatch(t(pos + 1).Text, "^(TRAN|TRANSACTION|DISTRIBUTED)$", RegexOptions.IgnoreCase)) Then
            pos += 1
            If pos < t.Count AndAlso t(pos).Is_("TRY") Then pos += 1
            While pos < t.Count AndAlso Not t(pos).Is_("END") AndAlso rc Is Nothing
                RunStatement(t, pos, vars, items, rc)
            End While
            If rc IsNot Nothing Then pos = t.Count : Return
            pos += 1
            If pos < t.Count AndAlso t(pos).Is_("TRY") Then
                pos += 1
                ' After BEGIN TRY the CATCH block is skipped. An error inside TRY is not caught
                ' and ends the call, whereas SQL Server would run the CATCH block.
                If pos + 1 < t.Count AndAlso t(pos).Is_("BEGIN") AndAlso t(pos + 1).Is_("CATCH") Then
                    Dim d As Integer = 0
                    While pos < t.Count
                        If t(pos).Is_("CATCH") AndAlso t(pos - 1).Is_("END") Then pos += 1 : Exit While
                        pos += 1
                    End While
                End If
            End If
            Return
        End If
        If u = "IF" OrElse u = "WHILE" Then
            Dim e As Integer = StmtEnd(t, pos)
            Dim cond As List(Of Tok) = t.GetRange(pos + 1, e - pos - 1)
            Dim bodyStart As Integer = e
            If u = "IF" Then
                pos = bodyStart
                Dim truth As Boolean = Eval(cond, vars)
                If truth Then
                    RunStatement(t, pos, vars, items, rc)
                Else
                    SkipStatement(t, pos)
                End If
                If pos < t.Count AndAlso t(pos).Text = ";" Then pos += 1
                If pos < t.Count AndAlso t(pos).Is_("ELSE") Then
                    pos += 1
                    If truth Then SkipStatement(t, pos) Else RunStatement(t, pos, vars, items, rc)
                End If
            Else
                Dim n As Integer = 0
                ' The loop stops after 100000 passes even while the condition still holds; SQL
                ' Server has no such limit.
                While Eval(cond, vars) AndAlso n < 100000 AndAlso rc Is Nothing
                    pos = bodyStart
                    RunStatement(t, pos, vars, items, rc)
                    n += 1
                End While
                pos = bodyStart
                SkipStatement(t, pos)
            End If
            Return
        End If
        Dim en As Integer = StmtEnd(t, pos)
        Dim st As List(Of Tok) = t.GetRange(pos, en - pos)
        pos = en
        Simple(st, vars, items, rc)
    End Sub

    Private Sub SkipStatement(ByVal t As List(Of Tok), ByRef pos As Integer)
        If pos >= t.Count Then Return
        If t(pos).Is_("BEGIN") AndAlso Not (pos + 1 < t.Count AndAlso Regex.IsMatch(t(pos + 1).Text, "^(TRAN|TRANSACTION)$", RegexOptions.IgnoreCase)) Then
            Dim d As Integer = 0, caseD As Integer = 0
            While pos < t.Count
                If t(pos).Is_("BEGIN") AndAlso Not (pos + 1 < t.Count AndAlso Regex.IsMatch(t(pos + 1).Text, "^(TRAN|TRANSACTION)$", RegexOptions.IgnoreCase)) Then d += 1
                If t(pos).Is_("CASE") Then caseD += 1
                If t(pos).Is_("END") Then
                    If caseD > 0 Then caseD -= 1 Else d -= 1
                End If
                pos += 1
                If d = 0 Then Exit While
            End While
            If pos < t.Count AndAlso (t(pos).Is_("TRY") OrElse t(pos).Is_("CATCH")) Then pos += 1
        ElseIf t(pos).Is_("IF") Then
            pos = StmtEnd(t, pos)
            SkipStatement(t, pos)
            If pos < t.Count AndAlso t(pos).Text = ";" Then pos += 1
            If pos < t.Count AndAlso t(pos).Is_("ELSE") Then pos += 1 : SkipStatement(t, pos)
        Else
            pos = StmtEnd(t, pos)
        End If
    End Sub

    Private Function Eval(ByVal cond As List(Of Tok), ByVal vars As Dictionary(Of String, Object)) As Boolean
        Dim sql As String = "SELECT CASE WHEN " & Translate(cond) & " THEN 1 ELSE 0 END"
        Return Convert.ToInt64(Query(sql, vars, cond).Rows(0)(0)) = 1
    End Function

    Private Function ScalarOf(ByVal expr As List(Of Tok), ByVal vars As Dictionary(Of String, Object)) As Object
        Return Query("SELECT " & Translate(expr), vars, expr).Rows(0)(0)
    End Function

    ' Splits tokens at top-level commas.
    Private Shared Function SplitCommas(ByVal t As List(Of Tok)) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim d As Integer = 0
        For Each k As Tok In t
            If k.Kind = TT.P AndAlso k.Text = "(" Then d += 1
            If k.Kind = TT.P AndAlso k.Text = ")" Then d -= 1
            If k.Kind = TT.P AndAlso k.Text = "," AndAlso d = 0 Then
                r.Add(cur) : cur = New List(Of Tok)
            Else
                cur.Add(k)
            End If
        Next
        If cur.Count > 0 Then r.Add(cur)
        Return r
    End Function

    Private Shared Function Words(ByVal t As List(Of Tok), ByVal n As Integer) As String
        Dim sb As New StringBuilder
        For i As Integer = 0 To Math.Min(n, t.Count) - 1
            sb.Append(t(i).Text.ToUpperInvariant()).Append(" "c)
        Next
        Return sb.ToString()
    End Function

    ' The object name at pos (skipping db/schema parts); pos moves past it.
    Private Shared Function ObjName(ByVal t As List(Of Tok), ByRef pos As Integer) As String
        Dim name As String = t(pos).Text
        pos += 1
        While pos + 1 < t.Count AndAlso t(pos).Text = "." AndAlso t(pos).Kind = TT.P
            If t(pos + 1).Text = "." Then pos += 1 : Continue While
            name = t(pos + 1).Text
            pos += 2
        End While
        Return name
    End Function

    Private Function Db() As SqliteConnection
        Return _cat.Conn(CurrentDb)
    End Function

    Private Sub Simple(ByVal st As List(Of Tok), ByVal vars As Dictionary(Of String, Object), ByVal items As List(Of Object), ByRef rc As Integer?)
        If st.Count = 0 Then Return
        Dim w As String = Words(st, 3)
        Dim u As String = st(0).Text.ToUpperInvariant()
        Select Case u
            Case "USE"
                UseDatabase(st(1).Text) : Return
            ' These do nothing: PRINT sends no message, GRANT changes no rights, and BEGIN TRAN
            ' starts no transaction, so ROLLBACK keeps every change that SQL Server would undo.
            Case "PRINT", "GRANT", "DBCC", "COMMIT", "ROLLBACK", "END", "ELSE" : Return
            Case "BEGIN" : Return ' BEGIN TRAN
            Case "RETURN"
                rc = If(st.Count > 1, Convert.ToInt32(ScalarOf(st.GetRange(1, st.Count - 1), vars)), 0) : Return
            Case "RAISERROR"
                Dim a As List(Of List(Of Tok)) = SplitCommas(st.GetRange(2, st.Count - 3))
                ' Only the message is used: severity and state are ignored and the number is
                ' always 50000, so even severity 10 or less ends the call, where SQL Server only
                ' sends an informational message.
                Throw New SqlError(50000, Convert.ToString(ScalarOf(a(0), vars)))
            Case "DECLARE"
                For Each d As List(Of Tok) In SplitCommas(st.GetRange(1, st.Count - 1))
                    Dim eq As Integer = d.FindIndex(Function(x) x.Text = "=")
                    ' The declared type is not applied: DECLARE @n int = 2.5 stores the real 2.5,
                    ' where SQL Server stores the int 2.
                    vars(d(0).Text) = If(eq > 0, ScalarOf(d.GetRange(eq + 1, d.Count - eq - 1), vars), Nothing)
                Next
                Return
            Case "SET"
                If st.Count > 1 AndAlso st(1).Kind = TT.V Then
                    vars(st(1).Text) = ScalarOf(st.GetRange(3, st.Count - 3), vars)
                ElseIf st.Count > 2 AndAlso st(1).Is_("NOCOUNT") Then
                    _noCount = st(2).Is_("ON")
                End If
                Return
            Case "EXEC", "EXECUTE"
                ExecStatement(st, vars, items) : Return
            Case "TRUNCATE"
                ' TRUNCATE runs as DELETE, so an identity column keeps counting from its highest
                ' value, whereas SQL Server's TRUNCATE TABLE resets it to the seed.
                st = Tokenize("DELETE FROM " & String.Join(" ", st.GetRange(2, st.Count - 2).ConvertAll(Function(x) x.ToString()).ToArray()))
            Case "BACKUP"
                Dim p As Integer = 2
                Dim name As String = ObjName(st, p)
                Dim disk As Integer = st.FindIndex(Function(x) x.Is_("DISK"))
                _cat.Backup(name, _cat.MapPath(CStr(Value(st(disk + 2), vars))))
                Return
            Case "RESTORE"
                DoRestore(st, vars, items) : Return
        End Select
        If w.StartsWith("CREATE DATABASE") Then
            DoCreateDatabase(st, vars) : Return
        ElseIf w.StartsWith("DROP DATABASE") Then
            Dim p As Integer = 2
            If st(p).Is_("IF") Then p += 2
            _cat.Drop(ObjName(st, p)) : Return
        ElseIf w.StartsWith("ALTER DATABASE") Then
            Return
        ElseIf Regex.IsMatch(w, "^(CREATE|ALTER) (PROC|PROCEDURE) ") Then
            Dim p As Integer = 2
            Dim name As String = ObjName(st, p)
            ' The body is kept as text and parsed only when called, so a syntax error in it fails
            ' at EXEC, whereas SQL Server rejects it at CREATE.
            Dim body As String = String.Join(" ", st.GetRange(p, st.Count - p).ConvertAll(Function(x) x.ToString()).ToArray())
            If u = "CREATE" AndAlso FindProc(name) IsNot Nothing Then Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
            RunSqlite("INSERT OR REPLACE INTO __procs(name, body) VALUES (@n, @b)", New Dictionary(Of String, Object) From {{"@n", name}, {"@b", body}})
            Return
        ElseIf Regex.IsMatch(w, "^DROP (PROC|PROCEDURE) ") Then
            Dim p As Integer = 2
            If st(p).Is_("IF") Then p += 2
            Dim name As String = ObjName(st, p)
            If FindProc(name) Is Nothing AndAlso Not st(2).Is_("IF") Then Throw New SqlError(3701, "Cannot drop the procedure '" & name & "', because it does not exist or you do not have permission.")
            RunSqlite("DELETE FROM __procs WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", name}})
            Return
        ElseIf Regex.IsMatch(w, "^(CREATE|ALTER) (FUNCTION|TRIGGER) ") OrElse Regex.IsMatch(w, "^CREATE (UNIQUE |CLUSTERED |NONCLUSTERED )*INDEX") OrElse w.StartsWith("DROP INDEX") OrElse Regex.IsMatch(w, "^(CREATE|DROP) (STATISTICS|LOGIN|USER|SCHEMA) ") Then
            Return
        ElseIf w.StartsWith("CREATE TABLE") Then
            RunSqlite(CreateTable(st), vars) : items.Add(New RowCount(&HC6, -1)) : Return
        ElseIf w.StartsWith("ALTER TABLE") Then
            AlterTable(st, vars) : Return
        ElseIf Regex.IsMatch(w, "^(CREATE|ALTER) VIEW ") Then
            Dim p As Integer = 2
            Dim name As String = ObjName(st, p)
            Dim a As Integer = st.FindIndex(p, Function(x) x.Is_("AS"))
            If u = "ALTER" Then RunSqlite("DROP VIEW IF EXISTS " & New Tok(TT.Q, name).ToString(), vars)
            RunSqlite("CREATE VIEW " & New Tok(TT.Q, name).ToString() & " AS " & Translate(st.GetRange(a + 1, st.Count - a - 1)), vars)
            Return
        End If
        ' SELECT @a = x, @b = y ... assigns the last row
        If u = "SELECT" AndAlso st.Count > 2 AndAlso st(1).Kind = TT.V AndAlso st(2).Text = "=" Then
            Dim fromAt As Integer = FromIndex(st)
            Dim targets As New List(Of String)
            Dim exprs As New List(Of String)
            For Each a As List(Of Tok) In SplitCommas(st.GetRange(1, fromAt - 1))
                targets.Add(a(0).Text)
                exprs.Add(Translate(a.GetRange(2, a.Count - 2)))
            Next
            Dim rs As ResultSet = Query("SELECT " & String.Join(", ", exprs.ToArray()) & " " & Translate(st.GetRange(fromAt, st.Count - fromAt)), vars, st)
            If rs.Rows.Count > 0 Then
                For i As Integer = 0 To targets.Count - 1
                    vars(targets(i)) = rs.Rows(rs.Rows.Count - 1)(i)
                Next
            End If
            Return
        End If
        If u = "INSERT" AndAlso st.Count > 1 AndAlso Not st(1).Is_("INTO") Then st.Insert(1, New Tok(TT.W, "INTO"))
        If u = "DELETE" AndAlso st.Count > 1 AndAlso Not st(1).Is_("FROM") Then st.Insert(1, New Tok(TT.W, "FROM"))
        Dim sql As String = Translate(st)
        If u = "SELECT" OrElse u = "WITH" Then
            items.Add(Query(sql, vars, st))
        Else
            Dim n As Integer = RunSqlite(sql, vars)
            Dim cmd As Integer = If(u = "INSERT", &HC3, If(u = "UPDATE", &HC5, If(u = "DELETE", &HC4, 0)))
            items.Add(New RowCount(cmd, If(_noCount OrElse cmd = 0, -1, n)))
        End If
    End Sub

    Private Shared Function FromIndex(ByVal st As List(Of Tok)) As Integer
        Dim d As Integer = 0
        For i As Integer = 0 To st.Count - 1
            If st(i).Text = "(" Then d += 1
            If st(i).Text = ")" Then d -= 1
            If d = 0 AndAlso (st(i).Is_("FROM") OrElse st(i).Is_("WHERE") OrElse st(i).Is_("ORDER")) Then Return i
        Next
        Return st.Count
    End Function

    Private Function Value(ByVal k As Tok, ByVal vars As Dictionary(Of String, Object)) As Object
        If k.Kind = TT.V Then Return vars(k.Text)
        If k.Kind = TT.N Then Return Double.Parse(k.Text, Inv)
        Return k.Text
    End Function

    ' ---- databases ----
    Private Sub DoCreateDatabase(ByVal st As List(Of Tok), ByVal vars As Dictionary(Of String, Object))
        Dim p As Integer = 2
        Dim name As String = ObjName(st, p)
        Dim files As New List(Of String), logical As New List(Of String)
        For i As Integer = p To st.Count - 1
            If st(i).Is_("FILENAME") Then files.Add(_cat.MapPath(CStr(Value(st(i + 2), vars))))
            If st(i).Is_("NAME") AndAlso st(i + 1).Text = "=" Then logical.Add(st(i + 2).Text)
        Next
        Dim attach As Boolean = st.Exists(Function(x) x.Is_("ATTACH") OrElse x.Is_("ATTACH_REBUILD_LOG"))
        _cat.Create(name, If(files.Count > 0, files(0), Nothing), If(files.Count > 1, files(1), Nothing),
                    If(logical.Count > 0, logical(0), Nothing), If(logical.Count > 1, logical(1), Nothing), attach)
    End Sub

    Private Sub DoRestore(ByVal st As List(Of Tok), ByVal vars As Dictionary(Of String, Object), ByVal items As List(Of Object))
        Dim disk As Integer = st.FindIndex(Function(x) x.Is_("DISK"))
        Dim bak As String = _cat.MapPath(CStr(Value(st(disk + 2), vars)))
        If st(1).Is_("FILELISTONLY") Then
            items.Add(_cat.FileList(bak)) : Return
        End If
        ' Nothing is returned or checked, whereas SQL Server returns the backup header or verifies
        ' the backup.
        If st(1).Is_("HEADERONLY") OrElse st(1).Is_("VERIFYONLY") Then Return
        Dim p As Integer = 2
        Dim name As String = ObjName(st, p)
        Dim moves As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = disk To st.Count - 1
            If st(i).Is_("MOVE") Then moves(CStr(Value(st(i + 1), vars))) = _cat.MapPath(CStr(Value(st(i + 3), vars)))
        Next
        _cat.Restore(name, bak, moves, st.Exists(Function(x) x.Is_("REPLACE")))
    End Sub

    ' ---- procedures ----
    Private Function FindProc(ByVal name As String) As String
        Dim rs As ResultSet = Query("SELECT body FROM __procs WHERE name = @n", New Dictionary(Of String, Object) From {{"@n", name}}, Nothing)
        Return If(rs.Rows.Count > 0, CStr(rs.Rows(0)(0)), Nothing)
    End Function

    Private Sub ExecStatement(ByVal st As List(Of Tok), ByVal vars As Dictionary(Of String, Object), ByVal items As List(Of Object))
        Dim p As Integer = 1
        Dim rcVar As String = Nothing
        If st(p).Kind = TT.V AndAlso st.Count > p + 1 AndAlso st(p + 1).Text = "=" Then rcVar = st(p).Text : p += 2
        If st(p).Text = "(" Then
            ExecBatchInto(CStr(ScalarOf(st.GetRange(p + 1, st.Count - p - 2), vars)), items) : Return
        End If
        Dim name As String = ObjName(st, p)
        Dim args As New List(Of KeyValuePair(Of String, Object))
        Dim outMap As New Dictionary(Of String, String)
        If p < st.Count Then
            For Each a As List(Of Tok) In SplitCommas(st.GetRange(p, st.Count - p))
                Dim pname As String = Nothing
                If a.Count > 2 AndAlso a(0).Kind = TT.V AndAlso a(1).Text = "=" Then pname = a(0).Text : a = a.GetRange(2, a.Count - 2)
                Dim isOut As Boolean = a.Count > 1 AndAlso (a(a.Count - 1).Is_("OUTPUT") OrElse a(a.Count - 1).Is_("OUT"))
                If isOut Then a = a.GetRange(0, a.Count - 1)
                Dim v As Object = If(a.Count = 1 AndAlso a(0).Kind = TT.W AndAlso Not a(0).Is_("NULL"), a(0).Text, ScalarOf(a, vars))
                If isOut AndAlso pname IsNot Nothing Then outMap(pname) = a(0).Text
                args.Add(New KeyValuePair(Of String, Object)(pname, v))
            Next
        End If
        Dim outs As Dictionary(Of String, Object) = Nothing
        Dim r As Integer = CallProc(name, args, items, outs)
        If rcVar IsNot Nothing Then vars(rcVar) = r
        For Each kv As KeyValuePair(Of String, String) In outMap
            If outs IsNot Nothing AndAlso outs.ContainsKey(kv.Key) Then vars(kv.Value) = outs(kv.Key)
        Next
    End Sub

    Private Sub ExecBatchInto(ByVal sql As String, ByVal items As List(Of Object))
        Dim rc As Integer? = Nothing
        RunBlock(Tokenize(sql), NewScope(), items, rc)
    End Sub

    Private Function Arg(ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal name As String, ByVal index As Integer) As Object
        For Each kv As KeyValuePair(Of String, Object) In args
            If kv.Key IsNot Nothing AndAlso String.Compare(kv.Key, name, True) = 0 Then Return kv.Value
        Next
        If index < args.Count AndAlso args(index).Key Is Nothing Then Return args(index).Value
        Return Nothing
    End Function

    Private Function CallProc(ByVal name As String, ByVal args As List(Of KeyValuePair(Of String, Object)), ByVal items As List(Of Object), ByRef outs As Dictionary(Of String, Object)) As Integer
        Select Case name.ToLowerInvariant()
            Case "sp_detach_db"
                _cat.Detach(CStr(Arg(args, "@dbname", 0))) : Return 0
            Case "sp_attach_db"
                Dim files As New List(Of String)
                For i As Integer = 1 To args.Count - 1
                    files.Add(_cat.MapPath(CStr(args(i).Value)))
                Next
                _cat.Create(CStr(Arg(args, "@dbname", 0)), files(0), If(files.Count > 1, files(1), Nothing), Nothing, Nothing, True)
                Return 0
            ' Only name, dbid and filename are returned, for every database, and any database name
            ' argument is ignored; SQL Server returns other columns and honours that argument.
            Case "sp_helpdb"
                Dim rs As New ResultSet
                rs.Cols.Add(New ColInfo("name", TK.NVarChar))
                rs.Cols.Add(New ColInfo("dbid", TK.SmallInt))
                rs.Cols.Add(New ColInfo("filename", TK.NVarChar))
                Dim id As Integer = 1
                For Each s As String In Catalog.SystemDbs
                    rs.Rows.Add(New Object() {s, id, _cat.Find(s).DataFile}) : id += 1
                Next
                For Each e As DbEntry In _cat.Entries()
                    rs.Rows.Add(New Object() {e.Name, id, e.DataFile}) : id += 1
                Next
                items.Add(rs) : Return 0
        End Select
        Dim body As String = FindProc(name)
        If body Is Nothing Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim t As List(Of Tok) = Tokenize(body)
        Dim asAt As Integer = t.FindIndex(Function(x) x.Is_("AS"))
        Dim head As List(Of Tok) = t.GetRange(0, asAt)
        If head.Count > 0 AndAlso head(0).Text = "(" Then head = head.GetRange(1, head.Count - 2)
        Dim withAt As Integer = head.FindIndex(Function(x) x.Is_("WITH"))
        If withAt >= 0 Then head = head.GetRange(0, withAt)
        Dim scope As Dictionary(Of String, Object) = NewScope()
        Dim outNames As New List(Of String)
        Dim idx As Integer = 0
        For Each d As List(Of Tok) In SplitCommas(head)
            If d.Count = 0 Then Continue For
            Dim pn As String = d(0).Text
            Dim eq As Integer = d.FindIndex(Function(x) x.Text = "=")
            Dim isOut As Boolean = d.Exists(Function(x) x.Is_("OUTPUT") OrElse x.Is_("OUT"))
            Dim given As Boolean = args.Exists(Function(kv) kv.Key IsNot Nothing AndAlso String.Compare(kv.Key, pn, True) = 0) OrElse (idx < args.Count AndAlso args(idx).Key Is Nothing)
            If given Then
                scope(pn) = Arg(args, pn, idx)
            ElseIf eq > 0 Then
                Dim dv As List(Of Tok) = d.GetRange(eq + 1, d.Count - eq - 1).FindAll(Function(x) Not (x.Is_("OUTPUT") OrElse x.Is_("OUT")))
                scope(pn) = ScalarOf(dv, scope)
            ElseIf Not isOut Then
                Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '" & pn & "', which was not supplied.")
            Else
                ' An OUTPUT parameter with no default may be left out here and starts as null,
                ' whereas SQL Server requires it like any parameter without a default.
                scope(pn) = Nothing
            End If
            If isOut Then outNames.Add(pn)
            idx += 1
        Next
        Dim saveNoCount As Boolean = _noCount
        Dim rc As Integer? = Nothing
        RunBlock(t.GetRange(asAt + 1, t.Count - asAt - 1), scope, items, rc)
        _noCount = saveNoCount
        outs = NewScope()
        For Each o As String In outNames
            outs(o) = scope(o)
        Next
        Return If(rc, 0)
    End Function

    ' ---- CREATE TABLE / ALTER TABLE ----
    Private Function ColumnDef(ByVal d As List(Of Tok), ByRef identity As Boolean) As String
        Dim sb As New StringBuilder(d(0).ToString())
        Dim i As Integer = 1
        Dim typeName As String = ""
        If i < d.Count AndAlso d(i).Ident AndAlso Not Regex.IsMatch(d(i).Text, "^(NOT|NULL|IDENTITY|PRIMARY|DEFAULT|CONSTRAINT|UNIQUE|COLLATE)$", RegexOptions.IgnoreCase) Then
            typeName = d(i).Text : i += 1
            If i < d.Count AndAlso d(i).Text = "(" Then
                Dim j As Integer = d.FindIndex(i, Function(x) x.Text = ")")
                Dim args As String = String.Join("", d.GetRange(i + 1, j - i - 1).ConvertAll(Function(x) x.Text).ToArray())
                ' The (max) part is dropped and other lengths are kept, but SQLite does not
                ' enforce them, so an over-long value is stored whole, where SQL Server raises a
                ' truncation error.
                If Not args.ToUpperInvariant().Contains("MAX") Then typeName &= "(" & args & ")"
                i = j + 1
            End If
        End If
        identity = d.Exists(Function(x) x.Is_("IDENTITY"))
        If identity Then
            ' IDENTITY becomes SQLite's autoincrementing rowid and the primary key. Seed and
            ' increment are skipped below, so numbering starts at 1 and steps by 1 whatever
            ' IDENTITY(seed, increment) says.
            sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT")
        Else
            sb.Append(" ").Append(typeName)
            ' NOCASE folds only ASCII letters, so 'É' and 'é' still differ, whereas SQL Server's
            ' case-insensitive collations fold them too.
            If Regex.IsMatch(typeName, "char|text", RegexOptions.IgnoreCase) Then sb.Append(" COLLATE NOCASE")
        End If
        While i < d.Count
            Dim k As Tok = d(i)
            If k.Is_("IDENTITY") Then
                i += 1
                If i < d.Count AndAlso d(i).Text = "(" Then i = d.FindIndex(i, Function(x) x.Text = ")") + 1
            ElseIf k.Is_("CONSTRAINT") Then
                i += 2
            ElseIf k.Is_("COLLATE") Then
                i += 2
            ElseIf k.Is_("PRIMARY") Then
                If Not identity Then sb.Append(" PRIMARY KEY")
                i += 2
                While i < d.Count AndAlso (d(i).Is_("CLUSTERED") OrElse d(i).Is_("NONCLUSTERED")) : i += 1 : End While
            ElseIf k.Is_("ROWGUIDCOL") OrElse k.Is_("SPARSE") OrElse k.Is_("CLUSTERED") OrElse k.Is_("NONCLUSTERED") Then
                i += 1
            ElseIf k.Is_("NOT") AndAlso i + 2 < d.Count AndAlso d(i + 1).Is_("FOR") Then
                i += 3
            ElseIf k.Is_("REFERENCES") Then
                ' REFERENCES ends the column, so foreign keys are neither created nor checked.
                ' Table-level FOREIGN KEY and CHECK constraints are dropped in CreateTable, while
                ' SQL Server enforces both.
                Exit While
            ElseIf k.Is_("DEFAULT") Then
                Dim j As Integer = i + 1
                Dim dep As Integer = 0
                Dim expr As New List(Of Tok)
                While j < d.Count
                    If d(j).Text = "(" Then dep += 1
                    If d(j).Text = ")" Then dep -= 1
                    expr.Add(d(j))
                    j += 1
                    If dep = 0 AndAlso (expr.Count > 0 AndAlso (j >= d.Count OrElse d(j).Kind = TT.W)) Then Exit While
                End While
                sb.Append(" DEFAULT (").Append(Translate(expr)).Append(")")
                i = j
            Else
                sb.Append(" ").Append(k.ToString())
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Private Function CreateTable(ByVal st As List(Of Tok)) As String
        Dim p As Integer = 2
        Dim name As String = ObjName(st, p)
        Dim close As Integer = p, dep As Integer = 0
        For close = p To st.Count - 1
            If st(close).Text = "(" Then dep += 1
            If st(close).Text = ")" Then
                dep -= 1
                If dep = 0 Then Exit For
            End If
        Next
        Dim defs As New List(Of String)
        Dim anyIdentity As Boolean = False
        Dim constraints As New List(Of List(Of Tok))
        For Each d As List(Of Tok) In SplitCommas(st.GetRange(p + 1, close - p - 1))
            If d.Count = 0 Then Continue For
            If Regex.IsMatch(d(0).Text, "^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK|INDEX)$", RegexOptions.IgnoreCase) AndAlso d(0).Kind = TT.W Then
                constraints.Add(d)
            Else
                Dim ident As Boolean
                defs.Add(ColumnDef(d, ident))
                anyIdentity = anyIdentity OrElse ident
            End If
        Next
        For Each c As List(Of Tok) In constraints
            Dim kp As Integer = c.FindIndex(Function(x) x.Is_("PRIMARY") OrElse x.Is_("UNIQUE"))
            If kp < 0 OrElse (c(kp).Is_("PRIMARY") AndAlso anyIdentity) Then Continue For
            Dim o As Integer = c.FindIndex(kp, Function(x) x.Text = "(")
            Dim e As Integer = c.FindIndex(o, Function(x) x.Text = ")")
            Dim cols As New List(Of String)
            For Each k As Tok In c.GetRange(o + 1, e - o - 1)
                If k.Kind = TT.Q OrElse (k.Kind = TT.W AndAlso Not k.Is_("ASC") AndAlso Not k.Is_("DESC")) Then cols.Add(k.ToString())
            Next
            defs.Add(If(c(kp).Is_("PRIMARY"), "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", cols.ToArray()) & ")")
        Next
        Return "CREATE TABLE " & New Tok(TT.Q, name).ToString() & " (" & String.Join(", ", defs.ToArray()) & ")"
    End Function

    Private Sub AlterTable(ByVal st As List(Of Tok), ByVal vars As Dictionary(Of String, Object))
        Dim p As Integer = 2
        Dim name As String = ObjName(st, p)
        Dim tbl As String = New Tok(TT.Q, name).ToString()
        If p >= st.Count Then Return
        If st(p).Is_("ADD") AndAlso Not (p + 1 < st.Count AndAlso Regex.IsMatch(st(p + 1).Text, "^(CONSTRAINT|PRIMARY|FOREIGN|UNIQUE|CHECK|DEFAULT)$", RegexOptions.IgnoreCase) AndAlso st(p + 1).Kind = TT.W) Then
            For Each d As List(Of Tok) In SplitCommas(st.GetRange(p + 1, st.Count - p - 1))
                Dim ident As Boolean
                RunSqlite("ALTER TABLE " & tbl & " ADD COLUMN " & ColumnDef(d, ident), vars)
            Next
        ElseIf st(p).Is_("DROP") AndAlso p + 1 < st.Count AndAlso st(p + 1).Is_("COLUMN") Then
            For Each d As List(Of Tok) In SplitCommas(st.GetRange(p + 2, st.Count - p - 2))
                RunSqlite("ALTER TABLE " & tbl & " DROP COLUMN " & d(0).ToString(), vars)
            Next
        End If
        ' ALTER COLUMN, constraints, CHECK/NOCHECK: SQLite keeps any value in any column
    End Sub

    ' ---- translation of expressions and DML ----
    Public Function Translate(ByVal src As List(Of Tok)) As String
        Dim t As New List(Of Tok)(src)
        Dim i As Integer = 0
        ' names: drop db and schema parts; system views
        While i < t.Count
            If t(i).Ident AndAlso i + 2 < t.Count AndAlso t(i + 1).Text = "." AndAlso t(i + 1).Kind = TT.P AndAlso (t(i + 2).Ident OrElse t(i + 2).Text = ".") Then
                Dim lower As String = t(i).Text.ToLowerInvariant()
                If lower = "sys" OrElse lower = "information_schema" Then
                    t(i) = New Tok(TT.W, "sys_" & t(i + 2).Text.ToLowerInvariant())
                    t.RemoveRange(i + 1, 2)
                    Continue While
                End If
                If i > 0 AndAlso t(i - 1).Text = "." Then i += 1 : Continue While
                ' a table alias before a column (a.b) stays; schema parts (dbo., master.dbo., db..) go
                If lower = "dbo" OrElse t(i + 2).Text = "." OrElse (i + 4 < t.Count AndAlso t(i + 3).Text = "." AndAlso t(i + 2).Text.ToLowerInvariant() = "dbo") Then
                    t.RemoveRange(i, 2)
                    Continue While
                End If
            End If
            If t(i).Kind = TT.W AndAlso (t(i).Text.ToLowerInvariant() = "sysobjects" OrElse t(i).Text.ToLowerInvariant() = "sysdatabases") Then t(i) = New Tok(TT.W, If(t(i).Text.ToLowerInvariant() = "sysobjects", "sys_objects", "sys_databases"))
            i += 1
        End While
        ' (subquery) alias PIVOT (agg(x) FOR col IN ([v1], ...)) -> the same grouped with one CASE per value
        i = t.FindIndex(Function(x) x.Kind = TT.W AndAlso x.Is_("PIVOT"))
        If i > 2 AndAlso t(i - 2).Text = ")" Then
            Dim subOpen As Integer = i - 2, dep As Integer = 0
            For subOpen = i - 2 To 0 Step -1
                If t(subOpen).Text = ")" Then dep += 1
                If t(subOpen).Text = "(" Then dep -= 1
                If dep = 0 Then Exit For
            Next
            Dim pClose As Integer = Matching(t, i + 1)
            Dim aggOpen As Integer = i + 3, aggClose As Integer = Matching(t, i + 3)
            Dim x As String = String.Join(" ", t.GetRange(aggOpen + 1, aggClose - aggOpen - 1).ConvertAll(Function(k) k.ToString()).ToArray())
            Dim col As Tok = t(aggClose + 2)
            Dim inOpen As Integer = aggClose + 4
            Dim values As List(Of List(Of Tok)) = SplitCommas(t.GetRange(inOpen + 1, Matching(t, inOpen) - inOpen - 1))
            Dim subT As List(Of Tok) = t.GetRange(subOpen + 2, i - subOpen - 4)
            Dim groups As New List(Of String)
            For Each c As List(Of Tok) In SplitCommas(subT.GetRange(0, FromIndex(subT)))
                Dim asAt As Integer = c.FindIndex(Function(k) k.Is_("AS"))
                Dim nm As Tok = If(asAt >= 0, c(asAt + 1), c(c.Count - 1))
                If String.Compare(nm.Text, col.Text, True) <> 0 AndAlso String.Compare(nm.Text, x, True) <> 0 AndAlso String.Compare(nm.ToString(), x, True) <> 0 Then groups.Add(nm.ToString())
            Next
            Dim sb2 As New StringBuilder("(SELECT " & String.Join(", ", groups.ToArray()))
            For Each v As List(Of Tok) In values
                sb2.Append(", ").Append(t(i + 2).Text).Append("(CASE WHEN ").Append(col.ToString()).Append(" = ").Append(New Tok(TT.S, v(0).Text).ToString())
                sb2.Append(" THEN ").Append(x).Append(" END) AS ").Append(New Tok(TT.Q, v(0).Text).ToString())
            Next
            sb2.Append(" FROM ").Append(String.Join(" ", t.GetRange(subOpen, i - subOpen).ConvertAll(Function(k) k.ToString()).ToArray()))
            sb2.Append(" GROUP BY ").Append(String.Join(", ", groups.ToArray())).Append(")")
            t.RemoveRange(subOpen, pClose - subOpen + 1)
            t.InsertRange(subOpen, Tokenize(sb2.ToString()))
        End If
        ' table hints
        i = 0
        While i < t.Count
            If t(i).Is_("WITH") AndAlso i + 2 < t.Count AndAlso t(i + 1).Text = "(" AndAlso Regex.IsMatch(t(i + 2).Text, "^(NOLOCK|ROWLOCK|UPDLOCK|HOLDLOCK|READUNCOMMITTED|TABLOCK|TABLOCKX|READPAST|XLOCK)$", RegexOptions.IgnoreCase) Then
                Dim e As Integer = t.FindIndex(i, Function(x) x.Text = ")")
                t.RemoveRange(i, e - i + 1)
                Continue While
            End If
            i += 1
        End While
        ' TOP n -> LIMIT n at the end of that SELECT
        i = 0
        While i < t.Count
            If t(i).Is_("TOP") AndAlso i > 0 AndAlso (t(i - 1).Is_("SELECT") OrElse t(i - 1).Is_("DISTINCT")) Then
                Dim n As String
                Dim len As Integer
                If t(i + 1).Text = "(" Then
                    n = t(i + 2).ToString() : len = 4
                Else
                    n = t(i + 1).ToString() : len = 2
                End If
                ' PERCENT is removed and the number is kept as a row count, so TOP 10 PERCENT
                ' gives up to 10 rows, not a tenth of them as in SQL Server.
                If i + len < t.Count AndAlso t(i + len).Is_("PERCENT") Then len += 1
                t.RemoveRange(i, len)
                Dim d As Integer = 0, e As Integer = i
                While e < t.Count
                    If t(e).Text = "(" Then d += 1
                    If t(e).Text = ")" Then
                        If d = 0 Then Exit While
                        d -= 1
                    End If
                    e += 1
                End While
                t.Insert(e, New Tok(TT.W, "LIMIT " & n))
                Continue While
            End If
            i += 1
        End While
        ' CONVERT(type, x [, style]) -> CAST(x AS type)
        i = 0
        While i < t.Count
            If t(i).Is_("CONVERT") AndAlso i + 1 < t.Count AndAlso t(i + 1).Text = "(" Then
                Dim e As Integer = Matching(t, i + 1)
                Dim a As List(Of List(Of Tok)) = SplitCommas(t.GetRange(i + 2, e - i - 2))
                ' Only these three styles are formatted; any other style is dropped and the value
                ' is cast as it is, not in the style SQL Server gives.
                If a.Count > 2 AndAlso Regex.IsMatch(a(2)(0).Text, "^(101|108|112)$") Then
                    ' date styles: 101 mm/dd/yyyy, 108 hh:mi:ss, 112 yyyymmdd
                    Dim fmt As String = If(a(2)(0).Text = "101", "%m/%d/%Y", If(a(2)(0).Text = "108", "%H:%M:%S", "%Y%m%d"))
                    Dim nf As New List(Of Tok) From {New Tok(TT.W, "strftime"), New Tok(TT.P, "("), New Tok(TT.S, fmt), New Tok(TT.P, ",")}
                    nf.AddRange(a(1)) : nf.Add(New Tok(TT.P, ")"))
                    t.RemoveRange(i, e - i + 1)
                    t.InsertRange(i, nf)
                    i += 1
                    Continue While
                End If
                Dim nt As New List(Of Tok) From {New Tok(TT.W, "CAST"), New Tok(TT.P, "(")}
                nt.AddRange(a(1)) : nt.Add(New Tok(TT.W, "AS")) : nt.AddRange(a(0)) : nt.Add(New Tok(TT.P, ")"))
                t.RemoveRange(i, e - i + 1)
                t.InsertRange(i, nt)
            End If
            i += 1
        End While
        Dim sb As New StringBuilder
        i = 0
        While i < t.Count
            Dim k As Tok = t(i)
            Dim nextIsParen As Boolean = i + 1 < t.Count AndAlso t(i + 1).Text = "("
            Dim lw As String = k.Text.ToLowerInvariant()
            If k.Kind = TT.W AndAlso nextIsParen AndAlso (lw = "getdate" OrElse lw = "getutcdate" OrElse lw = "current_timestamp" OrElse lw = "sysdatetime") Then
                sb.Append(If(lw = "getutcdate", "strftime('%Y-%m-%d %H:%M:%f','now')", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"))
                i += 3 : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso lw = "scope_identity" OrElse k.Kind = TT.V AndAlso lw = "@@identity" Then
                sb.Append("last_insert_rowid()")
                i += If(k.Kind = TT.V, 1, 3) : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.V AndAlso k.Text.StartsWith("@@") Then
                ' changes() counts only the last INSERT, UPDATE or DELETE, so a SELECT's rows are
                ' not counted as they are in SQL Server. @@VERSION and @@SERVERNAME are fixed
                ' texts, and every other @@ name, @@ERROR and @@TRANCOUNT among them, reads 0.
                sb.Append(If(lw = "@@rowcount", "changes()", If(lw = "@@version", "'Microsoft SQL Server 2012 (stand-in)'", If(lw = "@@servername", "'IMMS'", "0"))))
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso (lw = "left" OrElse lw = "right") Then
                sb.Append("tsql_").Append(lw)
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso lw = "isnull" Then
                sb.Append("ifnull")
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso lw = "len" Then
                sb.Append("length")
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso (lw = "object_id") Then
                Dim e As Integer = Matching(t, i + 1)
                Dim a As List(Of List(Of Tok)) = SplitCommas(t.GetRange(i + 2, e - i - 2))
                sb.Append("(SELECT object_id FROM sys_objects WHERE name = objname(").Append(Translate(a(0))).Append(")")
                If a.Count > 1 Then sb.Append(" AND type = trim(").Append(Translate(a(1))).Append(")")
                sb.Append(")")
                i = e + 1 : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso lw = "object_name" Then
                Dim e As Integer = Matching(t, i + 1)
                sb.Append("(SELECT name FROM sys_objects WHERE object_id = (").Append(Translate(t.GetRange(i + 2, e - i - 2))).Append("))")
                i = e + 1 : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.S AndAlso i > 0 AndAlso Regex.IsMatch(t(i - 1).Text, "^(=|<|>|<=|>=|<>|!=|BETWEEN|AND)$", RegexOptions.IgnoreCase) AndAlso DateLiteral(k.Text) IsNot Nothing Then
                ' a date compared with a datetime column: the form the stand-in stores
                sb.Append("'").Append(DateLiteral(k.Text)).Append("'")
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso lw = "col_length" Then
                Dim e As Integer = Matching(t, i + 1)
                Dim a As List(Of List(Of Tok)) = SplitCommas(t.GetRange(i + 2, e - i - 2))
                sb.Append("(SELECT 1 FROM pragma_table_info(objname(").Append(Translate(a(0))).Append(")) WHERE name = (").Append(Translate(a(1))).Append(") COLLATE NOCASE)")
                i = e + 1 : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso (lw = "dateadd" OrElse lw = "datediff" OrElse lw = "datepart") AndAlso t(i + 2).Kind = TT.W Then
                sb.Append(lw).Append("('").Append(t(i + 2).Text.ToLowerInvariant()).Append("'")
                i += 3 : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.W AndAlso nextIsParen AndAlso (lw = "year" OrElse lw = "month" OrElse lw = "day") Then
                sb.Append("datepart('").Append(lw).Append("', ")
                i += 2 : Continue While
            ElseIf k.Kind = TT.W AndAlso lw = "as" AndAlso i > 0 AndAlso IsCastType(t, i) Then
                Dim tl As String = t(i + 1).Text.ToLowerInvariant()
                Dim e As Integer = i + 2
                If e < t.Count AndAlso t(e).Text = "(" Then e = Matching(t, e) + 1
                If tl.Contains("date") OrElse tl.Contains("time") Then
                    sb.Append("AS TEXT")
                ElseIf tl.Contains("char") OrElse tl.Contains("text") Then
                    sb.Append("AS TEXT")
                ElseIf tl.Contains("int") OrElse tl = "bit" Then
                    sb.Append("AS INTEGER")
                Else
                    sb.Append("AS REAL")
                End If
                i = e : sb.Append(" "c) : Continue While
            ElseIf k.Kind = TT.P AndAlso k.Text = "+" AndAlso ((i > 0 AndAlso t(i - 1).Kind = TT.S) OrElse (i + 1 < t.Count AndAlso t(i + 1).Kind = TT.S)) Then
                sb.Append("||")
            ElseIf k.Kind = TT.N AndAlso k.Text.StartsWith("0x") Then
                sb.Append("X'").Append(k.Text.Substring(2)).Append("'")
            Else
                sb.Append(k.ToString())
            End If
            sb.Append(" "c)
            i += 1
        End While
        Return sb.ToString()
    End Function

    Private Shared Function DateLiteral(ByVal s As String) As String
        If Not Regex.IsMatch(s, "^(\d{4}-\d{1,2}-\d{1,2}|\d{1,2}/\d{1,2}/\d{4})([ T]\d{1,2}:\d{2}(:\d{2}(\.\d+)?)?( ?[AP]M)?)?$", RegexOptions.IgnoreCase) Then Return Nothing
        Dim d As Date
        If Not Date.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, d) Then Return Nothing
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Private Shared Function IsCastType(ByVal t As List(Of Tok), ByVal i As Integer) As Boolean
        ' AS inside CAST( ... AS type )
        Dim d As Integer = 0
        For j As Integer = i - 1 To 0 Step -1
            If t(j).Text = ")" Then d += 1
            If t(j).Text = "(" Then
                If d = 0 Then Return j > 0 AndAlso t(j - 1).Is_("CAST")
                d -= 1
            End If
        Next
        Return False
    End Function

    Private Shared Function Matching(ByVal t As List(Of Tok), ByVal open As Integer) As Integer
        Dim d As Integer = 0
        For j As Integer = open To t.Count - 1
            If t(j).Text = "(" AndAlso t(j).Kind = TT.P Then d += 1
            If t(j).Text = ")" AndAlso t(j).Kind = TT.P Then
                d -= 1
                If d = 0 Then Return j
            End If
        Next
        Return t.Count - 1
    End Function

    ' ---- SQLite ----
    Private Shared Function ToSqlite(ByVal v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
        ' a date sent as text in the sortable form is kept and compared as the dates are; other text,
        ' such as a date shown in a text column, stays as it was sent
        If TypeOf v Is String AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d{2}-\d{2}T\d{2}:\d{2}:\d{2}$") Then Return DateLiteral(CStr(v))
        ' A Decimal becomes a Double, so 0.1 is stored as a binary approximation, not the exact
        ' decimal SQL Server keeps.
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Guid Then Return v.ToString()
        Return v
    End Function

    Private Function MakeCommand(ByVal sql As String, ByVal vars As Dictionary(Of String, Object)) As SqliteCommand
        Dim c As SqliteConnection = Db()
        If sql.IndexOf("sys_databases", StringComparison.OrdinalIgnoreCase) >= 0 Then _cat.FillSysDatabases(c)
        Dim cmd As New SqliteCommand(sql, c)
        If vars IsNot Nothing Then
            For Each m As Match In Regex.Matches(sql, "@[A-Za-z_#$][\w#$@]*")
                If Not cmd.Parameters.Contains(m.Value) Then
                    Dim v As Object = Nothing
                    vars.TryGetValue(m.Value, v)
                    cmd.Parameters.Add(New SqliteParameter(m.Value, ToSqlite(v)))
                End If
            Next
        End If
        Return cmd
    End Function

    Private Function RunSqlite(ByVal sql As String, ByVal vars As Dictionary(Of String, Object)) As Integer
        Try
            Using cmd As SqliteCommand = MakeCommand(sql, vars)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw MapError(ex, sql)
        End Try
    End Function

    Private Shared Function MapError(ByVal ex As SqliteException, ByVal sql As String) As SqlError
        Console.Error.WriteLine("stand-in: " & ex.Message & " in: " & sql)
        Dim m As Match = Regex.Match(ex.Message, "no such table: (?:\w+\.)?(\S+)")
        If m.Success Then Return New SqlError(208, "Invalid object name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(ex.Message, "no such column: (\S+)")
        If m.Success Then Return New SqlError(207, "Invalid column name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(ex.Message, "duplicate column name: (\S+)")
        If m.Success Then Return New SqlError(2705, "Column names in each table must be unique. Column name '" & m.Groups(1).Value & "' is specified more than once.")
        m = Regex.Match(ex.Message, "(?:table|view) (\S+) already exists")
        If m.Success Then Return New SqlError(2714, "There is already an object named '" & m.Groups(1).Value.Trim(""""c) & "' in the database.")
        ' Every uniqueness failure becomes 2627 with a message naming a primary key, even for a
        ' UNIQUE constraint, which SQL Server names as such.
        If ex.Message.Contains("UNIQUE constraint") Then Return New SqlError(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. " & ex.Message)
        ' Any other failure, NOT NULL included, is reported as 102, SQL Server's number for a
        ' syntax error; SQL Server itself gives 515 for NOT NULL.
        Return New SqlError(102, ex.Message.Replace("SQLite error" & vbLf, ""))
    End Function

    Private Function Query(ByVal sql As String, ByVal vars As Dictionary(Of String, Object), ByVal src As List(Of Tok)) As ResultSet
        Dim rs As New ResultSet
        Try
            Using cmd As SqliteCommand = MakeCommand(sql, vars)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    Dim decl As New List(Of String)
                    For c As Integer = 0 To rd.FieldCount - 1
                        Dim dt As String = ""
                        Try
                            dt = rd.GetDataTypeName(c)
                        Catch
                        End Try
                        decl.Add(If(dt, "").Trim(""""c, "["c, "]"c).ToLowerInvariant())
                        Dim nm As String = rd.GetName(c)
                        rs.Cols.Add(New ColInfo(If(Regex.IsMatch(nm, "^\w+\(.*\)$|^'|^-?[\d.]+$|^\(|^CASE |[-+*/=<>(|] ", RegexOptions.IgnoreCase), "", nm), MapType(decl(c), rs.Cols.Count)))
                    Next
                    While rd.Read()
                        Dim row(rd.FieldCount - 1) As Object
                        For c As Integer = 0 To rd.FieldCount - 1
                            Dim raw As Object
                            Try
                                raw = rd.GetValue(c)
                            Catch
                                raw = Nothing
                            End Try
                            row(c) = raw
                        Next
                        rs.Rows.Add(row)
                    End While
                    For c As Integer = 0 To rs.Cols.Count - 1
                        FixColumn(rs, c, decl(c))
                    Next
                End Using
            End Using
        Catch ex As SqliteException
            Throw MapError(ex, sql)
        End Try
        Return rs
    End Function

    Private Shared Function MapType(ByVal decl As String, ByVal idx As Integer) As TK
        If decl.StartsWith("bigint") Then Return TK.BigInt
        If decl.StartsWith("smallint") Then Return TK.SmallInt
        If decl.StartsWith("tinyint") Then Return TK.TinyInt
        If decl.StartsWith("int") Then Return TK.Int
        If decl.StartsWith("bit") Then Return TK.Bit
        If decl.StartsWith("float") OrElse decl.StartsWith("double") Then Return TK.Float
        If decl.StartsWith("real") Then Return TK.Real
        If decl.StartsWith("datetime") OrElse decl.StartsWith("smalldatetime") OrElse decl = "date" Then Return TK.DateTime
        If decl.StartsWith("decimal") OrElse decl.StartsWith("numeric") Then Return TK.Decimal
        If decl.StartsWith("money") OrElse decl.StartsWith("smallmoney") Then Return TK.Money
        If decl.StartsWith("uniqueidentifier") Then Return TK.Guid
        If decl.Contains("binary") OrElse decl = "image" OrElse decl = "blob" Then Return TK.VarBinary
        If decl.Length > 0 Then Return TK.NVarChar
        Return CType(-1, TK)
    End Function

    ' Sets the wire type of a column from its declared type, or from its values for expressions,
    ' and converts the SQLite values to it.
    Private Shared Sub FixColumn(ByVal rs As ResultSet, ByVal c As Integer, ByVal decl As String)
        Dim col As ColInfo = rs.Cols(c)
        If CInt(col.Kind) = -1 Then
            col.Kind = TK.Int
            Dim seen As Boolean = False
            For Each r As Object() In rs.Rows
                Dim v As Object = r(c)
                If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                Dim k As TK
                If TypeOf v Is Long OrElse TypeOf v Is Integer Then
                    k = If(Convert.ToInt64(v) > Integer.MaxValue OrElse Convert.ToInt64(v) < Integer.MinValue, TK.BigInt, TK.Int)
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                    k = TK.Float
                ElseIf TypeOf v Is Byte() Then
                    k = TK.VarBinary
                ElseIf TypeOf v Is Date OrElse Regex.IsMatch(CStr(v), "^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}\.\d{3}$") Then
                    k = TK.DateTime
                Else
                    k = TK.NVarChar
                End If
                If Not seen OrElse (k = TK.BigInt AndAlso col.Kind = TK.Int) OrElse (k = TK.Float AndAlso (col.Kind = TK.Int OrElse col.Kind = TK.BigInt)) OrElse k = TK.NVarChar Then col.Kind = k
                seen = True
            Next
        End If
        If col.Kind = TK.Decimal Then
            Dim m As Match = Regex.Match(decl, "\((\d+)\s*(?:,\s*(\d+))?\)")
            col.Prec = CByte(If(m.Success, CInt(m.Groups(1).Value), 18))
            col.Scale = CByte(If(m.Success AndAlso m.Groups(2).Success, CInt(m.Groups(2).Value), 0))
        End If
        For Each r As Object() In rs.Rows
            Dim v As Object = r(c)
            If v Is Nothing OrElse TypeOf v Is DBNull Then r(c) = Nothing : Continue For
            Try
                Select Case col.Kind
                    Case TK.Int, TK.SmallInt, TK.TinyInt, TK.BigInt
                        If TypeOf v Is String Then v = Double.Parse(CStr(v), Inv)
                        r(c) = Convert.ToInt64(v)
                    Case TK.Bit
                        If TypeOf v Is String Then
                            r(c) = (String.Compare(CStr(v), "true", True) = 0 OrElse CStr(v) = "1")
                        Else
                            r(c) = Convert.ToInt64(v) <> 0
                        End If
                    Case TK.Float, TK.Real
                        r(c) = Convert.ToDouble(v, Inv)
                    Case TK.Decimal, TK.Money
                        r(c) = Convert.ToDecimal(v, Inv)
                    Case TK.DateTime
                        If Not TypeOf v Is Date Then
                            Dim d As Date
                            If TypeOf v Is String AndAlso Date.TryParse(CStr(v), Inv, DateTimeStyles.None, d) Then r(c) = d Else r(c) = Nothing
                        End If
                    Case TK.NVarChar
                        If TypeOf v Is Date Then
                            r(c) = CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
                        ElseIf TypeOf v Is Byte() Then
                            r(c) = Encoding.UTF8.GetString(CType(v, Byte()))
                        Else
                            r(c) = Convert.ToString(v, Inv)
                        End If
                        If CStr(r(c)).Length > 4000 Then col.IsLong = True
                    Case TK.VarBinary
                        If Not TypeOf v Is Byte() Then r(c) = Encoding.UTF8.GetBytes(Convert.ToString(v, Inv))
                        If CType(r(c), Byte()).Length > 8000 Then col.IsLong = True
                    Case TK.Guid
                        r(c) = If(TypeOf v Is Guid, v, New Guid(Convert.ToString(v)))
                End Select
            Catch ex As FormatException
                r(c) = Nothing
            Catch ex As InvalidCastException
                r(c) = Nothing
            End Try
        Next
    End Sub
End Class

' ---- SQL Server functions the program's T-SQL calls, for SQLite ----
Friend Module DateParts
    Public Function ToDate(ByVal v As Object) As Date?
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Dim d As Date
        If Date.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function
    Public Function Fmt(ByVal d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function
End Module

<SqliteFunction(Name:="dateadd", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnDateAdd
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim d As Date? = ToDate(args(2))
        If d Is Nothing Then Return Nothing
        Dim n As Double = Convert.ToDouble(args(1))
        Select Case CStr(args(0))
            ' CInt rounds, so dateadd('month', 1.5, d) adds 2 months here, where SQL Server
            ' truncates the fraction and adds 1.
            Case "year", "yy", "yyyy" : Return Fmt(d.Value.AddYears(CInt(n)))
            Case "month", "mm", "m" : Return Fmt(d.Value.AddMonths(CInt(n)))
            Case "week", "wk", "ww" : Return Fmt(d.Value.AddDays(7 * n))
            Case "hour", "hh" : Return Fmt(d.Value.AddHours(n))
            Case "minute", "mi", "n" : Return Fmt(d.Value.AddMinutes(n))
            Case "second", "ss", "s" : Return Fmt(d.Value.AddSeconds(n))
            ' Quarter, weekday, millisecond and any other part add days here: a quarter of 1 moves
            ' d one day, not three months as in SQL Server.
            Case Else : Return Fmt(d.Value.AddDays(n))
        End Select
    End Function
End Class

<SqliteFunction(Name:="datediff", Arguments:=3, FuncType:=FunctionType.Scalar)>
Public Class FnDateDiff
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim a As Date? = ToDate(args(1)), b As Date? = ToDate(args(2))
        If a Is Nothing OrElse b Is Nothing Then Return Nothing
        Select Case CStr(args(0))
            Case "year", "yy", "yyyy" : Return b.Value.Year - a.Value.Year
            Case "month", "mm", "m" : Return (b.Value.Year - a.Value.Year) * 12 + b.Value.Month - a.Value.Month
            ' Whole elapsed units are counted, so 10:59 to 11:00 gives 0 hours, where SQL Server
            ' counts boundaries crossed and gives 1; other parts, week and quarter included, give
            ' days.
            Case "hour", "hh" : Return CLng(Math.Floor((b.Value - a.Value).TotalHours))
            Case "minute", "mi", "n" : Return CLng(Math.Floor((b.Value - a.Value).TotalMinutes))
            Case "second", "ss", "s" : Return CLng(Math.Floor((b.Value - a.Value).TotalSeconds))
            Case Else : Return CLng((b.Value.Date - a.Value.Date).TotalDays)
        End Select
    End Function
End Class

<SqliteFunction(Name:="datepart", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnDatePart
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Dim d As Date? = ToDate(args(1))
        If d Is Nothing Then Return Nothing
        Select Case CStr(args(0))
            Case "year", "yy", "yyyy" : Return d.Value.Year
            Case "month", "mm", "m" : Return d.Value.Month
            Case "hour", "hh" : Return d.Value.Hour
            Case "minute", "mi", "n" : Return d.Value.Minute
            Case "weekday", "dw" : Return CInt(d.Value.DayOfWeek) + 1
            Case "dayofyear", "dy" : Return d.Value.DayOfYear
            ' Any other part, second, week and quarter among them, gives the day of the month,
            ' where SQL Server returns the part asked for.
            Case Else : Return d.Value.Day
        End Select
    End Function
End Class

' OBJECT_ID's name argument without schema and brackets.
<SqliteFunction(Name:="objname", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnObjName
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return Nothing
        Dim s As String = CStr(args(0))
        Dim parts() As String = s.Split("."c)
        Return parts(parts.Length - 1).Trim("["c, "]"c, """"c)
    End Function
End Class

' OBJECTPROPERTY(id, 'IsUserTable' / 'IsView' / 'IsProcedure'): the last digit of the id is the kind.
<SqliteFunction(Name:="objectproperty", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnObjProp
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return Nothing
        Dim kind As Long = Convert.ToInt64(args(0)) Mod 10
        Select Case CStr(args(1)).ToLowerInvariant()
            Case "isusertable", "istable" : Return If(kind = 1, 1, 0)
            Case "isview" : Return If(kind = 2, 1, 0)
            Case "isprocedure" : Return If(kind = 3, 1, 0)
        End Select
        ' An unknown property gives 0, where SQL Server's OBJECTPROPERTY gives null.
        Return 0
    End Function
End Class

<SqliteFunction(Name:="isdate", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class FnIsDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        Return If(ToDate(args(0)) Is Nothing, 0, 1)
    End Function
End Class

<SqliteFunction(Name:="tsql_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnLeft
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return Nothing
        Dim s As String = Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)
        ' A negative length gives an empty string, where SQL Server's LEFT raises an error.
        Return s.Substring(0, Math.Max(0, Math.Min(s.Length, Convert.ToInt32(args(1)))))
    End Function
End Class

<SqliteFunction(Name:="tsql_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class FnRight
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args() As Object) As Object
        If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return Nothing
        Dim s As String = Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)
        Dim n As Integer = Math.Max(0, Math.Min(s.Length, Convert.ToInt32(args(1))))
        Return s.Substring(s.Length - n)
    End Function
End Class
