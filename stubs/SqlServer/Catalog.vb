' Stands in for Microsoft SQL Server: the databases of the instance. Each database is a SQLite file (the
' data file path the program names, its log file an empty placeholder); databases.txt in the data folder
' lists them. Attach, detach, drop, backup and restore are file operations.
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Keeps the databases as tab-separated lines in databases.txt, each with a name, a data file, a
''' log file and two logical names. The four system databases are not stored there; Find builds them
''' under the data folder. Conn opens one cached SQLite connection per database and adds the temp
''' views that catalog queries read. Create, Detach, Drop, Backup and Restore change the files and
''' then rewrite the list.
''' </summary>
Public Class DbEntry
    Public Name As String
    Public DataFile As String
    Public LogFile As String
    Public LogicalData As String
    Public LogicalLog As String
End Class

Public Class Catalog
    Public ReadOnly DataDir As String
    Public ReadOnly Lock As New Object
    Private ReadOnly _conns As New Dictionary(Of String, SqliteConnection)(StringComparer.OrdinalIgnoreCase)
    Public Shared ReadOnly SystemDbs() As String = {"master", "tempdb", "model", "msdb"}

    Public Sub New(ByVal dataDir As String)
        Me.DataDir = dataDir
        Directory.CreateDirectory(dataDir)
    End Sub

    Private ReadOnly Property ListFile() As String
        Get
            Return Path.Combine(DataDir, "databases.txt")
        End Get
    End Property

    Public Function Entries() As List(Of DbEntry)
        Dim l As New List(Of DbEntry)
        If File.Exists(ListFile) Then
            For Each line As String In File.ReadAllLines(ListFile)
                Dim f() As String = line.Split(ControlChars.Tab)
                If f.Length >= 5 Then l.Add(New DbEntry With {.Name = f(0), .DataFile = f(1), .LogFile = f(2), .LogicalData = f(3), .LogicalLog = f(4)})
            Next
        End If
        Return l
    End Function

    Private Sub Save(ByVal l As List(Of DbEntry))
        File.WriteAllLines(ListFile, l.ConvertAll(Function(e) String.Join(ControlChars.Tab, {e.Name, e.DataFile, e.LogFile, e.LogicalData, e.LogicalLog})).ToArray())
    End Sub

    Public Function Find(ByVal name As String) As DbEntry
        If Array.Exists(SystemDbs, Function(s) String.Compare(s, name, True) = 0) Then
            Return New DbEntry With {.Name = name.ToLowerInvariant(), .DataFile = Path.Combine(DataDir, name.ToLowerInvariant() & ".sqlite"), .LogFile = "", .LogicalData = name, .LogicalLog = name & "log"}
        End If
        Return Entries().Find(Function(e) String.Compare(e.Name, name, True) = 0)
    End Function

    ' A path the program gives (Windows form, or a Unix path with backslashes) as a file here.
    Public Function MapPath(ByVal p As String) As String
        p = p.Trim().Replace("\"c, "/"c)
        ' A path with a drive letter keeps only its file name and is placed in the data folder, so
        ' C:\A\x.mdf and D:\B\x.mdf name the same file, whereas SQL Server uses each path as
        ' given.
        If p.Length >= 2 AndAlso p(1) = ":"c Then Return Path.Combine(DataDir, Path.GetFileName(p))
        If Not Path.IsPathRooted(p) Then Return Path.Combine(DataDir, p)
        Return Path.GetFullPath(p)
    End Function

    Public Function Conn(ByVal name As String) As SqliteConnection
        Dim e As DbEntry = Find(name)
        If e Is Nothing Then Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        Dim c As SqliteConnection = Nothing
        If Not _conns.TryGetValue(e.Name, c) Then
            c = New SqliteConnection("Data Source=" & e.DataFile)
            c.Open()
            Using cmd As New SqliteCommand("PRAGMA synchronous = OFF; CREATE TABLE IF NOT EXISTS __procs(name TEXT PRIMARY KEY COLLATE NOCASE, body TEXT);" &
                    "CREATE TEMP VIEW sys_tables AS SELECT name COLLATE NOCASE AS name, rowid * 10 + 1 AS object_id FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE '\_\_%' ESCAPE '\' AND name NOT LIKE 'sqlite%';" &
                    "CREATE TEMP VIEW sys_objects AS SELECT name COLLATE NOCASE AS name, rowid * 10 + CASE type WHEN 'table' THEN 1 ELSE 2 END AS object_id, rowid * 10 + CASE type WHEN 'table' THEN 1 ELSE 2 END AS id, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS xtype FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE '\_\_%' ESCAPE '\' AND name NOT LIKE 'sqlite%' " &
                    "UNION ALL SELECT name, rowid * 10 + 3, rowid * 10 + 3, 'P', 'P' FROM main.__procs;" &
                    "CREATE TEMP VIEW sys_dm_db_partition_stats AS SELECT m.rowid * 10 + 1 AS object_id, COUNT(d.name) AS used_page_count FROM main.sqlite_master m LEFT JOIN dbstat('main') d ON d.name = m.name WHERE m.type = 'table' AND m.name NOT LIKE '\_\_%' ESCAPE '\' AND m.name NOT LIKE 'sqlite%' GROUP BY m.name;" &
                    "CREATE TEMP VIEW sys_partitions AS SELECT object_id, object_id AS partition_id FROM sys_tables;" &
                    "CREATE TEMP VIEW sys_allocation_units AS SELECT object_id AS container_id, used_page_count AS used_pages FROM sys_dm_db_partition_stats;" &
                    "CREATE TEMP TABLE sys_databases(name TEXT COLLATE NOCASE, database_id INTEGER, recovery_model INTEGER, recovery_model_desc TEXT, state INTEGER, state_desc TEXT, physical_name TEXT);", c)
                cmd.ExecuteNonQuery()
            End Using
            _conns(e.Name) = c
        End If
        Return c
    End Function

    Public Sub CloseDb(ByVal name As String)
        Dim c As SqliteConnection = Nothing
        If _conns.TryGetValue(name, c) Then
            c.Close()
            c.Dispose()
            _conns.Remove(name)
        End If
    End Sub

    ' Fills the temp table that stands for sys.databases on the given connection.
    Public Sub FillSysDatabases(ByVal c As SqliteConnection)
        Using cmd As New SqliteCommand("DELETE FROM temp.sys_databases", c)
            cmd.ExecuteNonQuery()
        End Using
        Dim all As New List(Of DbEntry)
        For Each s As String In SystemDbs
            all.Add(Find(s))
        Next
        all.AddRange(Entries())
        For i As Integer = 0 To all.Count - 1
            ' Every database reads as recovery model 3, SIMPLE and ONLINE, and ids follow list
            ' order, so a detach renumbers the databases after it, whereas SQL Server keeps each
            ' database's id and its own settings.
            Using cmd As New SqliteCommand("INSERT INTO temp.sys_databases VALUES (@n, @i, 3, 'SIMPLE', 0, 'ONLINE', @f)", c)
                cmd.Parameters.AddWithValue("@n", all(i).Name)
                cmd.Parameters.AddWithValue("@i", i + 1)
                cmd.Parameters.AddWithValue("@f", all(i).DataFile)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Public Sub Create(ByVal name As String, ByVal dataFile As String, ByVal logFile As String, ByVal logicalData As String, ByVal logicalLog As String, ByVal attach As Boolean)
        If Find(name) IsNot Nothing Then Throw New SqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        If String.IsNullOrEmpty(dataFile) Then dataFile = Path.Combine(DataDir, name & ".mdf")
        If String.IsNullOrEmpty(logFile) Then logFile = Path.Combine(Path.GetDirectoryName(dataFile), Path.GetFileNameWithoutExtension(dataFile) & "_log.ldf")
        If attach Then
            If Not File.Exists(dataFile) Then Throw New SqlError(5120, "Unable to open the physical file """ & dataFile & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        Else
            If File.Exists(dataFile) Then Throw New SqlError(5170, "Cannot create file '" & dataFile & "' because it already exists. Change the file path or the file name, and retry the operation.")
            Directory.CreateDirectory(Path.GetDirectoryName(dataFile))
            ' The data file starts empty, which SQLite opens as a new database, whereas SQL Server
            ' writes a data file of its initial size.
            File.WriteAllBytes(dataFile, New Byte() {})
        End If
        If Not File.Exists(logFile) Then
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            File.WriteAllBytes(logFile, New Byte() {})
        End If
        Dim l As List(Of DbEntry) = Entries()
        l.Add(New DbEntry With {.Name = name, .DataFile = dataFile, .LogFile = logFile,
              .LogicalData = If(String.IsNullOrEmpty(logicalData), name, logicalData),
              .LogicalLog = If(String.IsNullOrEmpty(logicalLog), name & "_log", logicalLog)})
        Save(l)
    End Sub

    Private Function Registered(ByVal name As String) As DbEntry
        Dim e As DbEntry = Entries().Find(Function(x) String.Compare(x.Name, name, True) = 0)
        If e Is Nothing Then Throw New SqlError(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.")
        Return e
    End Function

    Public Sub Detach(ByVal name As String)
        Dim e As DbEntry = Registered(name)
        CloseDb(e.Name)
        Save(Entries().FindAll(Function(x) String.Compare(x.Name, name, True) <> 0))
    End Sub

    Public Sub Drop(ByVal name As String)
        Dim e As DbEntry = Registered(name)
        Detach(name)
        If File.Exists(e.DataFile) Then File.Delete(e.DataFile)
        If File.Exists(e.LogFile) Then File.Delete(e.LogFile)
    End Sub

    ' A backup is a copy of the SQLite file with its file list in the table __backupfiles.
    Public Sub Backup(ByVal name As String, ByVal target As String)
        Dim e As DbEntry = Find(name)
        If e Is Nothing Then Throw New SqlError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        Conn(e.Name)
        CloseDb(e.Name)
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.Copy(e.DataFile, target, True)
        Using c As New SqliteConnection("Data Source=" & target)
            c.Open()
            Using cmd As New SqliteCommand("DROP TABLE IF EXISTS __backupfiles; CREATE TABLE __backupfiles(LogicalName TEXT, PhysicalName TEXT, Type TEXT, FileId INTEGER);" &
                                           "INSERT INTO __backupfiles VALUES (@ld, @pd, 'D', 1); INSERT INTO __backupfiles VALUES (@ll, @pl, 'L', 2)", c)
                cmd.Parameters.AddWithValue("@ld", e.LogicalData)
                cmd.Parameters.AddWithValue("@pd", e.DataFile)
                cmd.Parameters.AddWithValue("@ll", e.LogicalLog)
                cmd.Parameters.AddWithValue("@pl", If(e.LogFile, ""))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function FileList(ByVal bak As String) As ResultSet
        If Not File.Exists(bak) Then Throw New SqlError(3201, "Cannot open backup device '" & bak & "'. Operating system error 2(The system cannot find the file specified.).")
        Dim rs As New ResultSet
        For Each n As String In {"LogicalName", "PhysicalName", "Type", "FileGroupName"}
            rs.Cols.Add(New ColInfo(n, TK.NVarChar))
        Next
        rs.Cols.Add(New ColInfo("Size", TK.Decimal) With {.Prec = 20})
        rs.Cols.Add(New ColInfo("MaxSize", TK.Decimal) With {.Prec = 20})
        rs.Cols.Add(New ColInfo("FileId", TK.BigInt))
        Using c As New SqliteConnection("Data Source=" & bak)
            c.Open()
            Using cmd As New SqliteCommand("SELECT LogicalName, PhysicalName, Type FROM __backupfiles ORDER BY FileId", c)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    Dim id As Integer = 1
                    While rd.Read()
                        ' Size is the whole backup file's length in both rows and MaxSize is
                        ' fixed, whereas SQL Server reports each file's own sizes.
                        rs.Rows.Add(New Object() {rd.GetString(0), rd.GetString(1), rd.GetString(2), If(rd.GetString(2) = "D", "PRIMARY", Nothing), CDec(New FileInfo(bak).Length), 35184372080640D, id})
                        id += 1
                    End While
                End Using
            End Using
        End Using
        Return rs
    End Function

    Public Sub Restore(ByVal name As String, ByVal bak As String, ByVal moves As Dictionary(Of String, String), ByVal replace As Boolean)
        Dim files As ResultSet = FileList(bak)
        Dim e As DbEntry = Find(name)
        If e IsNot Nothing AndAlso Not replace AndAlso String.Compare(e.LogicalData, CStr(files.Rows(0)(0)), True) <> 0 Then
            Throw New SqlError(3154, "The backup set holds a backup of a database other than the existing '" & name & "' database.")
        End If
        Dim dataFile As String = Nothing, logFile As String = Nothing
        For Each r As Object() In files.Rows
            Dim target As String = Nothing
            If Not moves.TryGetValue(CStr(r(0)), target) Then target = If(e IsNot Nothing, If(CStr(r(2)) = "D", e.DataFile, e.LogFile), MapPath(CStr(r(1))))
            If CStr(r(2)) = "D" Then dataFile = target Else logFile = target
        Next
        If e IsNot Nothing Then Detach(e.Name)
        Directory.CreateDirectory(Path.GetDirectoryName(dataFile))
        File.Copy(bak, dataFile, True)
        Using c As New SqliteConnection("Data Source=" & dataFile)
            c.Open()
            Using cmd As New SqliteCommand("DROP TABLE IF EXISTS __backupfiles", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Create(name, dataFile, logFile, CStr(files.Rows(0)(0)), If(files.Rows.Count > 1, CStr(files.Rows(1)(0)), Nothing), True)
    End Sub
End Class
