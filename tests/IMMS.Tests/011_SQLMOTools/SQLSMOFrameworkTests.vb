Imports System.Collections.Specialized
Imports System.IO
Imports SQLMOTools
Imports Xunit

' 011's database jobs through SQLSMOFramework, against the SQL Server stand-in.
Public Class SQLSMOFrameworkTests
    Implements IClassFixture(Of SqlServerStandIn)

    ''' <summary>
    ''' Comes from the class fixture, so one SqlServerStandIn process serves every test in this
    ''' class; that is why each test makes databases under unique names.
    ''' </summary>
    Private ReadOnly _srv As SqlServerStandIn
    ''' <summary>
    ''' xUnit builds the class anew for each test, so each test gets its own framework pointed at
    ''' the fixture's shared server name.
    ''' </summary>
    Private ReadOnly _smo As SQLSMOFramework

    Public Sub New(ByVal srv As SqlServerStandIn)
        _srv = srv
        _smo = New SQLSMOFramework(srv.ServerName)
    End Sub

    ''' <summary>
    ''' Wraps loose SQL strings in the StringCollection that ExecuteSQL takes, one element per
    ''' string; NewDb passes a GO line inside one string and relies on ExecuteSQL running both
    ''' batches.
    ''' </summary>
    Private Sub Exec(ByVal db As String, ByVal ParamArray sql() As String)
        Dim c As New StringCollection
        c.AddRange(sql)
        _smo.ExecuteSQL(db, c)
    End Sub

    Private Function NewDb(ByVal prefix As String) As String
        ' Eight hex characters of a new GUID keep names from colliding on the shared server,
        ' giving names such as Create3f9a1c2b.
        Dim name As String = prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
        Exec("master", "CREATE DATABASE [" & name & "]")
        ' CREATE TABLE and INSERT are split by GO so they run as separate batches; every database
        ' made here has a Sites table with one row, which the tests check with TableExists.
        Exec(name, "CREATE TABLE Sites (SiteID int IDENTITY(1,1) NOT NULL, Name nvarchar(50) NULL)" & vbCrLf & "GO" & vbCrLf & "INSERT INTO Sites (Name) VALUES (N'North')")
        Return name
    End Function

    <Fact>
    Public Sub CreatedDatabaseExistsAndListsUntilDropped()
        Dim db As String = NewDb("Create")
        Assert.True(_smo.DatabaseExists(db))
        Assert.Contains(db, _smo.GetDatabaseNames())
        Assert.True(_smo.TableExists(db, "Sites"))
        Assert.True(_smo.DropDB(db))
        Assert.False(_smo.DatabaseExists(db))
    End Sub

    <Fact>
    Public Sub BackupThenRestoreBringsTheDatabaseBack()
        Dim db As String = NewDb("Bak")
        ' The backup is written into the fixture's temporary data folder, which Dispose deletes
        ' with everything in it.
        Dim bak As String = Path.Combine(_srv.DataDir, db & ".bak")
        Assert.True(_smo.BackupDatabase(db, bak))
        Assert.True(File.Exists(bak))
        ' Dropping before restoring makes sure RestoreDatabase recreates the database from the
        ' file rather than finding it still there.
        _smo.DropDB(db)
        Assert.True(_smo.RestoreDatabase(bak, db))
        Assert.True(_smo.TableExists(db, "Sites"))
    End Sub

    <Fact>
    Public Sub CopyDatabaseRestoresTheBackupUnderTheNewNameThenDetachAndAttach()
        ' The source's files lie in a Data folder beside the entry assembly; the copy's go to the program's Data folder.
        Dim dataDir As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location), "Data")
        ' The source is made with explicit .mdf and .ldf paths in that Data folder, so that the
        ' same two paths can be handed to AttachDB after the detach.
        Dim src As String = "Src" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Exec("master", "CREATE DATABASE [" & src & "] ON PRIMARY (NAME = [" & src & "], FILENAME = '" & dataDir & "\" & src & ".mdf') LOG ON (NAME = [" & src & "_Log], FILENAME = '" & dataDir & "\" & src & ".ldf')")
        Exec(src, "CREATE TABLE Sites (SiteID int IDENTITY(1,1) NOT NULL)")
        Dim bak As String = Path.Combine(_srv.DataDir, src & ".bak")
        _smo.BackupDatabase(src, bak)
        ' CopyDatabase takes the source name, the new name and a backup path; the copy is checked
        ' by its Sites table, and the source must still exist afterwards.
        Assert.True(_smo.CopyDatabase(src, src & "Copy", bak))
        Assert.True(_smo.TableExists(src & "Copy", "Sites"))
        Assert.True(_smo.DatabaseExists(src))
        ' After a successful detach the database is no longer listed, while its files stay on disk
        ' for the attach below.
        Assert.True(_smo.DetachDB(src, False))
        Assert.False(_smo.DatabaseExists(src))
        Dim files As New StringCollection
        files.AddRange({Path.Combine(dataDir, src & ".mdf"), Path.Combine(dataDir, src & ".ldf")})
        ' Attaching the two files brings the source back under its old name.
        Assert.True(_smo.AttachDB(src, files))
        Assert.True(_smo.DatabaseExists(src))
        ' Both databases are dropped so that they do not stay on the server the other tests share.
        _smo.DropDB(src)
        _smo.DropDB(src & "Copy")
    End Sub

    <Fact>
    Public Sub AFailedBackupOrCopyIsReported()
        Dim db As String = NewDb("Fail")
        ' A backup into a folder that is a file cannot be written.
        Dim blocker As String = Path.Combine(_srv.DataDir, db & ".blocker")
        ' An empty file takes the name the backup's folder would need, so any path below it cannot
        ' be written and the backup fails at the write.
        File.WriteAllText(blocker, "")
        Assert.False(_smo.BackupDatabase(db, Path.Combine(blocker, db & ".bak")))
        ' A copy from a backup that is not there copies nothing.
        Assert.False(_smo.CopyDatabase(db, db & "Copy", Path.Combine(_srv.DataDir, db & ".none.bak")))
        ' The copy is dropped as well, in case the failed copy left a database under that name.
        _smo.DropDB(db & "Copy")
        _smo.DropDB(db)
    End Sub

    <Fact>
    Public Sub ServerThatFailsTheConnectionSetsTheConnectErrorFlag()
        ' A listener that drops every connection fails at once (a closed port makes SqlClient retry for 15 s).
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Port 0 lets the operating system pick a free loopback port, and the listener is started
        ' so connections are accepted instead of refused.
        l.Start()
        ' Accepts and at once closes each connection in a loop; once Stop is called,
        ' AcceptTcpClient throws, the empty Catch swallows it, and the thread ends.
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              Do
                                                  l.AcceptTcpClient().Close()
                                              Loop
                                          Catch ex As Exception ' Mono may throw ObjectDisposedException rather than SocketException once the listener stops
                                          End Try
                                      End Sub)
        ' A background thread cannot keep the test process alive if the listener is never stopped.
        t.IsBackground = True
        t.Start()
        ' The server name uses SQL Server's host,port form; the connection is dropped on accept,
        ' so DatabaseExists returns False quickly.
        Assert.False(New SQLSMOFramework("127.0.0.1," & CType(l.LocalEndpoint, Net.IPEndPoint).Port).DatabaseExists("master"))
        ' SQLServerConnectError is shared state on SMODeclarations, so this reads the flag that
        ' the failed call just set.
        Assert.True(SMODeclarations.SQLServerConnectError)
        l.Stop()
    End Sub
End Class
