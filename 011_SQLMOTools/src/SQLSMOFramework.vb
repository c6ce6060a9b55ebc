' Wraps SQL Server Management Objects (SMO) and plain ADO.NET so a desktop program can manage
' databases on one named SQL Server instance. It can check for, attach, detach, drop, back up,
' restore and copy databases, and can start that instance's Windows service. The constructor
' stores the server name and builds the shared ActiveServer, which most operations reuse; the
' restore, copy and backup routines replace it with a fresh Server before they start. Switches to
' single-user and back to multi-user bracket attach, detach, drop and restore, so other sessions
' are rolled back first. Most failures go to an UnexpectedExceptionHandler and end as False or an
' empty result, and backup progress is passed on through the PostPercentage event.
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports System.IO
Imports System.Threading
Imports L337Toolkit

Public Class SQLSMOFramework
    Implements IDisposable


    'the name of the server    
    Protected WithEvents ActiveServer As Server
    'local progess increment size
    Private _progInc As Integer = 2

    ''' <summary>
    ''' One handler, tagged "SQLMOTools", receives the exceptions of the instance methods; Shared
    ''' methods cannot reach an instance field and create their own.
    ''' </summary>
    Private PctHdl As UnexpectedExceptionHandler = _
               New UnexpectedExceptionHandler("SQLMOTools")

    'event defs for dataset creation
    Public Event PostPercentage(ByVal sender As Object, ByVal perc As Integer)

    ''' <summary>
    ''' Its Tick is wired to PostSrvPercent, which posts -1 each Interval; the constructor sets that
    ''' Interval to 100 ms.
    ''' </summary>
    Private WithEvents tmr As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    ''' <summary>
    ''' Kept apart from ActiveServer so that new Server objects and the service name can be rebuilt
    ''' from it; StartService, the restore, copy and backup methods all read it.
    ''' </summary>
    Private CurrSrvName As String
    ''' <summary>
    ''' Set by Dispose(Boolean) so that a second Dispose call finds the object already disposed.
    ''' </summary>
    Private IsDisposed As Boolean = False

    ''' <summary>
    ''' Starts a named instance's service through NET.EXE and reports whether it exited with code 0;
    ''' for example "PC1\SQLEXPRESS" runs NET.EXE START "SQL Server (SQLEXPRESS)". A name with no
    ''' backslash is taken as the default instance and gets False without running anything.
    ''' </summary>
    Public Function StartServiceUsingNetStart(serverName As String) As Boolean
        Try
            Dim SQLInstance As String
            ' Only the part after the first backslash is used; with "A\B\C", strArr(1) is "B".
            Dim strArr() As String = Split(serverName, "\")
            Dim hex As Integer
            If strArr.Length >= 2 Then
                SQLInstance = strArr(1)
            Else
                'already default instance
                Return False
            End If

            'an instance name must not break out of the quoted service name
            If InStr(SQLInstance, Chr(34)) > 0 Then
                Return False
            End If

            ' WaitForExit blocks until NET.EXE exits, so a later retry sees the service state after
            ' the start attempt.
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start("NET.EXE", "START " & Chr(34) & "SQL Server (" & SQLInstance & ")" & Chr(34))
                p.WaitForExit()
                hex = p.ExitCode
            End Using
            ' Any nonzero exit code from NET.EXE yields False, whatever its cause.
            If hex = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' If the handler returns, the function ends with no Return and yields False, the
            ' Boolean default.
            PctHdl.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' DatabaseExists calls this entry point, which puts a second catch with its own handler around
    ''' the NET.EXE call.
    ''' </summary>
    Public Function StartService(serverName As String) As Boolean
        Try
            Return Me.StartServiceUsingNetStart(serverName)
        Catch ex As Exception
            Dim UnhandledHdl As UnexpectedExceptionHandler = _
               New UnexpectedExceptionHandler("SQLMOTools")
            UnhandledHdl.HandleException(ex, True)
        Finally

        End Try
    End Function


    'access the server connection 
    Public Property ServerRef() As Server
        Get
            ' Several methods assign a new Server to ActiveServer, so a value read here earlier
            ' may not be the object that later calls use.
            Return Me.ActiveServer
        End Get
        Set(ByVal value As Server)
            Me.ActiveServer = value
        End Set
    End Property

    'constructor
    Public Sub New(ByVal strServerName As String)
        Try
            ' Assigned before the Server is built so it is set even when that constructor throws;
            ' the repeat after the Try does the same.
            CurrSrvName = strServerName
            'try connecting
            ActiveServer = New Server(strServerName)
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        End Try
        CurrSrvName = strServerName
        'set the timer to a default value
        tmr.Interval = 100
    End Sub

    'routine used to adjust the progress size
    Public Property ProgressIncrement() As Integer
        Get
            Return _progInc
        End Get
        Set(ByVal value As Integer)
            Me._progInc = value
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when both the database and the table exist; when the database is missing
    ''' no Return runs, so the result is False, and it is also False when the handler returns.
    ''' </summary>
    Public Function TableExists(ByVal dbName As String, ByVal tblName As String) As Boolean
        Try
            If (ActiveServer.Databases.Contains(dbName) = True) Then
                If (ActiveServer.Databases(dbName).Tables.Contains(tblName) = True) Then
                    Return True
                End If
                Return False
            End If
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally

        End Try
    End Function
    Public Function GetDatabaseNames() As List(Of String)
        Try

            Dim dbList As List(Of String)
            dbList = New List(Of String)
            Dim db As Database
            ' Enumerating Databases makes SMO read the list from the server, so an unreachable
            ' server surfaces here as an exception and the caller gets an empty list.
            For Each db In ActiveServer.Databases
                dbList.Add(db.Name)
            Next
            Return dbList
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
            Return (New List(Of String))
        Finally

        End Try

    End Function
    'executes the sql strings on the database
    Public Sub ExecuteSQL(ByVal dbName As String, ByVal sqlColl As StringCollection)
        Try
            ' Does nothing, without any signal, when there is no Server or dbName is not on it;
            ' ExecuteNonQuery on a StringCollection runs each string against that database.
            If Not ActiveServer Is Nothing Then
                If (ActiveServer.Databases.Contains(dbName)) Then
                    ActiveServer.Databases(dbName).ExecuteNonQuery(sqlColl)
                End If
            End If
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally

        End Try
    End Sub
    Public Function DatabaseExists(ByVal dbName As String) As Boolean
        Try
            Try
                ' Cleared on every call so the flag reflects only this check.
                SMODeclarations.SQLServerConnectError = False
                If (ActiveServer.Databases.Contains(dbName) = True) Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                'try to start the service
                If (Me.StartService(Me.CurrSrvName)) Then
                    Try
                        If (ActiveServer.Databases.Contains(dbName) = True) Then
                            Return True
                        End If
                        Return False
                    Catch inner As Exception
                        ' Connection failures are recognised by message text with the Like
                        ' pattern, so "Failed to connect to server PC1\X." sets
                        ' SQLServerConnectError; this code only ever clears the display flag,
                        ' never sets it.
                        If (inner.Message Like "Failed to connect to server *") Then
                            SMODeclarations.SQLServerConnectError = True
                            If (SMODeclarations.ShowSQLServerErrorMessage = True) Then
                                SMODeclarations.ShowSQLServerErrorMessage = False
                            End If
                        End If
                    End Try
                Else
                    ' The same message test runs when the service could not be started; any other
                    ' error simply gives False.
                    If (ex.Message Like "Failed to connect to server *") Then
                        SMODeclarations.SQLServerConnectError = True
                        If (SMODeclarations.ShowSQLServerErrorMessage = True) Then
                            SMODeclarations.ShowSQLServerErrorMessage = False
                        End If
                    End If
                    Return False
                End If
            End Try
        Catch outerEx As Exception
            PctHdl.HandleException(outerEx, True)
        Finally

        End Try

    End Function
    'attaches the database from a list of detached files
    Public Function AttachDB(ByVal dbName As String, ByVal files As StringCollection) As Boolean

        Try
            ' When dbName is not yet on the server, SetSingleUserMode does nothing because of its
            ' Contains check; the Finally step then acts on the newly attached database.
            Me.SetSingleUserMode(dbName)
            ' The listed files go in the given order; RebuildLog asks the server to rebuild the
            ' log as part of the attach.
            ActiveServer.AttachDatabase(dbName, files, AttachOptions.RebuildLog)
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally
            Me.SetMultiUserMode(dbName)
        End Try

    End Function
    Public Function DropDB(ByVal dbname As String) As Boolean
        Try
            ' Single-user with immediate rollback ends other sessions so that Drop is not blocked;
            ' after a successful drop the database is gone, so the SetMultiUserMode call in
            ' Finally finds nothing and does nothing.
            SetSingleUserMode(dbname)
            ActiveServer.Databases(dbname).Drop()
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally
            SetMultiUserMode(dbname)
        End Try

    End Function


    'detaches the database from the server
    Public Function DetachDB(ByVal dbName As String, ByVal update As Boolean) As Boolean

        Try
            Me.SetSingleUserMode(dbName)
            ' update is passed to SMO as its update-statistics flag; after a successful detach the
            ' database is no longer listed, so the multi-user step in Finally is skipped.
            ActiveServer.DetachDatabase(dbName, update)
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
            Return False
        Finally
            Me.SetMultiUserMode(dbName)
        End Try
    End Function

    'handles setting DB in single user mode
    Public Sub SetSingleUserMode(ByVal dbName As String)
        Try
            'set database to singel user mode with rollback
            Dim altCmd As String = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET SINGLE_USER With ROLLBACK IMMEDIATE "
            ' The switch is tried at most five times, one second apart, for up to about five
            ' seconds; DoEvents keeps the window message loop running while it waits. Every
            ' failure, including a missing server, is swallowed, and nothing reports whether the
            ' switch took effect.
            If ActiveServer.Databases.Contains(dbName) Then
                For i As Integer = 1 To 5
                    Try
                        ActiveServer.Databases("master").ExecuteNonQuery(altCmd)
                        Exit For
                    Catch vEx As Exception
                        Thread.Sleep(1000)
                        System.Windows.Forms.Application.DoEvents()
                    End Try
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub
    'handles setting DB in multi user mode
    Public Sub SetMultiUserMode(ByVal dbName As String)
        Try
            'set database to multi user mode with rollback
            Dim altCmd As String = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET MULTI_USER With ROLLBACK IMMEDIATE "
            ' Uses the same retry scheme as SetSingleUserMode and is called from Finally blocks to
            ' undo it, so it must not throw.
            If ActiveServer.Databases.Contains(dbName) Then
                For i As Integer = 1 To 5
                    Try
                        ActiveServer.Databases("master").ExecuteNonQuery(altCmd)
                        Exit For
                    Catch vEx As Exception
                        Thread.Sleep(1000)
                        System.Windows.Forms.Application.DoEvents()
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    'sets the DB in single user mode and back to multi user mode
    Private Sub AlterSingleUser(ByVal dbName As String, ByVal srv As String)
        Try
            ' Uses its own connection rather than ActiveServer, and each ALTER has its own Try so
            ' the return to multi-user is still tried when the single-user step fails. Going to
            ' single-user with rollback and straight back ends the other sessions while leaving
            ' the database open to all.
            Dim conn As ServerConnection = New ServerConnection(srv)
            Dim srvr As Server = New Server(conn)

            'set database to singel user mode with rollback
            Dim altCmd As String = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET SINGLE_USER With ROLLBACK IMMEDIATE "
            Try
                srvr.Databases("master").ExecuteNonQuery(altCmd)

            Catch ex As Exception
                PctHdl.HandleException(ex, True)
            End Try
            altCmd = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET MULTI_USER With ROLLBACK IMMEDIATE "
            Try
                srvr.Databases("master").ExecuteNonQuery(altCmd)
            Catch ex As Exception
                PctHdl.HandleException(ex, True)
            End Try

        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        End Try
    End Sub

    'reads the list of files held in a backup
    Public Shared Function RestoreFileList(ByVal fileName As String, ByVal serverName As String) As DataTable
        ' Shared and self-contained: it opens its own connection to master, logging in as sa (Windows
        ' authentication cannot be had under Mono).
        ' The path is read by the server, not by this process. Returns an empty table on any
        ' failure, which RestoreDatabaseTSQL treats as no files found.
        Try
            ' The result has one row per file in the backup, with columns including LogicalName,
            ' PhysicalName and Type, which RestoreDatabaseTSQL reads.
            Dim cn As SqlConnection
            Dim da As SqlDataAdapter
            cn = New SqlConnection("Data Source=" & serverName & "; User ID=sa; Pooling='true'; Initial Catalog=master")

            ' The path is placed inside a literal, so EscapeLiteral doubles any quote: C:\a'b.bak
            ' becomes 'C:\a''b.bak'.
            Dim strSql As String = " RESTORE FILELISTONLY FROM DISK = '" & EscapeLiteral(fileName) & "'"

            da = New SqlDataAdapter(strSql, cn)
            Dim dt As New DataTable
            da.Fill(dt)
            cn.Close()
            cn.Dispose()
            da.Dispose()
            Return dt
        Catch ex As Exception
            ' A Shared method cannot use the instance field PctHdl, so this catch builds its own
            ' handler.
            Dim UnhandledHdl As UnexpectedExceptionHandler = _
               New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            UnhandledHdl.HandleException(ex, True)
            Return New DataTable
        End Try
    End Function


    'restores the database
    Public Function RestoreDatabaseTSQL(ByVal filePath As String, ByVal dbName As String) As Boolean
        Try
            Dim fl As DataTable = RestoreFileList(filePath, CurrSrvName)
            Dim dbFile As String = ""
            Dim logFile As String = ""
            Dim dbLogical As String = ""
            Dim logLogical As String = ""
            Dim physName As Object
            Dim logicName As Object
            ' Among data ("D") and log ("L") rows the last one seen wins, so with several data
            ' files only the final one listed is kept.
            For Each dr As DataRow In fl.Rows
                physName = dr.Item("PhysicalName")
                logicName = dr.Item("LogicalName")
                If (dr.Item("Type") = "D") Then
                    dbFile = Trim(CType(physName, String))
                    dbLogical = Trim(CType(logicName, String))
                ElseIf (dr.Item("Type") = "L") Then
                    logFile = Trim(CType(physName, String))
                    logLogical = Trim(CType(logicName, String))
                End If
            Next
            ' Nothing on the server changes unless all four names were found; otherwise no Return
            ' runs and the result is False.
            If (Len(dbFile) > 0 AndAlso Len(logFile) > 0 AndAlso Len(dbLogical) > 0 AndAlso Len(logLogical) > 0) Then
                Try


                    ' The database named after the data file's base name is detached with
                    ' statistics updated, e.g. "C:\Data\Stock.mdf" gives "Stock"; DetachDB returns
                    ' False when that does not succeed.
                    Dim detached As Boolean = Me.DetachDB(System.IO.Path.GetFileNameWithoutExtension(dbFile), True)
                    Dim targ As String
                    Dim targL As String

                    ' Restoring as "Copy1" writes Copy1.mdf and Copy1.ldf into DataFolder.
                    targ = DataFolder & "\" & dbName & ".mdf"
                    targL = DataFolder & "\" & dbName & ".ldf"

                    ' Names go through QuoteIdentifier and values through EscapeLiteral, so
                    ' brackets and quotes stay inside their tokens; REPLACE overwrites an existing
                    ' dbName, and STATS = 10 has the server report progress every ten percent.
                    Dim restTSQL As String = "RESTORE DATABASE " & QuoteIdentifier(dbName) & " " & _
                                    "FROM  DISK = N'" & EscapeLiteral(filePath) & "' " & _
                                    " WITH  FILE = 1, " & _
                                    " MOVE N'" & EscapeLiteral(dbLogical) & "' " & _
                                    "TO N'" & EscapeLiteral(targ) & "', " & _
                                    "  MOVE N'" & EscapeLiteral(logLogical) & "' TO N'" & EscapeLiteral(targL) & "',  NOUNLOAD,  REPLACE,  STATS = 10"

                    'set server connection and db object to master 
                    Dim srvconn As ServerConnection = New ServerConnection(CurrSrvName)
                    ' The new connection replaces ActiveServer, so later calls on this object use
                    ' it.
                    ActiveServer = New Server(srvconn)
                    Dim restored As Boolean = False
                    Try
                        ActiveServer.Databases("master").ExecuteNonQuery(restTSQL)
                        restored = True
                    Catch rEx As Exception
                        PctHdl.HandleException(rEx, True)
                    End Try
                    ' The source is reattached from the files the backup lists, where it was
                    ' detached from.
                    Dim file As StringCollection = New StringCollection()
                    'add the data file 
                    file.Add(dbFile)
                    'add the log file 
                    file.Add(logFile)
                    'reattach the db to the server 
                    If (restored OrElse detached) Then
                        ' Reattaching also runs after a failed restore when the detach had
                        ' succeeded, so the source is not left detached; the return value reflects
                        ' only the restore.
                        Me.AttachDB(System.IO.Path.GetFileNameWithoutExtension(dbFile), file)
                    End If

                    Return restored

                Catch ex As Exception
                    PctHdl.HandleException(ex, True)
                Finally

                End Try
            End If
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally

        End Try

    End Function

    'restores the database
    Public Function RestoreDatabase(ByVal filePath As String, ByVal dbName As String) As Boolean
        ' bDetach marks that dbName is on the server, found there or attached here, so it is
        ' cycled through single-user now and set to multi-user again in Finally.
        Dim bDetach As Boolean

        Dim restore As New Restore
        Dim bkDevice As BackupDeviceItem = New BackupDeviceItem(filePath, DeviceType.File)

        Dim fileColl As StringCollection = New StringCollection

        Dim conn As ServerConnection = New ServerConnection(CurrSrvName)
        ActiveServer = New Server(conn)
        bDetach = False
        Try
            If ActiveServer Is Nothing Then
                Return False
            End If

            If (Not ActiveServer.Databases.Contains(dbName)) Then
                'attach existing data files if they are present

                Try
                    ' Files are looked for under the startup folder, e.g.
                    ' StartupPath\Data\Stock.mdf and Stock.ldf; both must exist before an attach
                    ' is tried, and errors here are ignored.
                    Dim bdatPath As String = System.Windows.Forms.Application.StartupPath & "\Data\" & dbName & ".mdf"
                    Dim blogPath As String = System.Windows.Forms.Application.StartupPath & "\Data\" & dbName & ".ldf"

                    If IO.File.Exists(bdatPath) AndAlso IO.File.Exists(blogPath) Then
                        fileColl.Add(bdatPath)
                        fileColl.Add(blogPath)

                        If (Me.AttachDB(dbName, fileColl)) Then
                            bDetach = True
                        End If
                    End If
                Catch vEx As Exception

                End Try

            Else
                bDetach = True
            End If

            If (bDetach) Then
                ' Going to single-user with immediate rollback and straight back ends other
                ' sessions before the restore; errors from either step are ignored.
                Dim altCmd As String = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET SINGLE_USER With ROLLBACK IMMEDIATE "
                Try
                    ActiveServer.Databases("master").ExecuteNonQuery(altCmd)
                Catch ex As Exception

                End Try
                altCmd = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET MULTI_USER With ROLLBACK IMMEDIATE "
                Try
                    ActiveServer.Databases("master").ExecuteNonQuery(altCmd)

                Catch ex As Exception

                End Try
            End If


            restore.Action = RestoreActionType.Database

            restore.Devices.Add(bkDevice)
            restore.Database = dbName
            'build relocation string


            restore.ReplaceDatabase = True
            ' Relocation assumes the backup's logical names are dbName and dbName & "_Log": for
            ' "Stock" they are "Stock" and "Stock_Log", moved to Stock.mdf and Stock.ldf under
            ' StartupPath\Data.
            Dim mName As String = dbName
            Dim location As String = System.Windows.Forms.Application.StartupPath & "\Data\" & dbName & ".mdf"
            Dim relocFile As New RelocateFile(mName, location)

            restore.RelocateFiles.Add(relocFile)
            'now create log location
            mName = dbName & "_Log"
            location = System.Windows.Forms.Application.StartupPath & "\Data\" & dbName & ".ldf"
            relocFile = New RelocateFile(mName, location)
            restore.RelocateFiles.Add(relocFile)


            ' ReplaceDatabase lets this overwrite an existing dbName; any error goes to the Catch,
            ' which yields False.
            restore.SqlRestore(ActiveServer)
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally
            ' Multi-user is set again whether or not the restore succeeded.
            If (bDetach) Then
                Dim altCmd As String = "Use Master Alter Database " & QuoteIdentifier(dbName) & " SET MULTI_USER With ROLLBACK IMMEDIATE "
                Try
                    ActiveServer.Databases("master").ExecuteNonQuery(altCmd)
                Catch ex As Exception

                End Try
            End If
        End Try
    End Function

    'restores a backup as dbName, moving its data and log files (by their logical names) into the Data folder
    Public Function RestoreDataBaseNew(ByVal filePath As String, ByVal dbName As String, ByVal dataLogicalName As String, ByVal logLogicalName As String) As Boolean
        ' The files go where frmRestoreDB records the restored database: the common application data
        ' Data folder, named after dbName.
        Dim dataDir As String = DataFolder & "\"
        ' The caller supplies the logical names, so no naming convention is assumed; with an empty
        ' logLogicalName the log is not relocated and keeps the path recorded in the backup.
        Try
            Dim restore As New Restore
            ActiveServer = New Server(New ServerConnection(CurrSrvName))
            restore.Action = RestoreActionType.Database
            restore.Devices.Add(New BackupDeviceItem(filePath, DeviceType.File))
            restore.Database = dbName
            restore.ReplaceDatabase = True
            restore.RelocateFiles.Add(New RelocateFile(dataLogicalName, dataDir & dbName & ".mdf"))
            If Len(logLogicalName) > 0 Then
                restore.RelocateFiles.Add(New RelocateFile(logLogicalName, dataDir & dbName & ".ldf"))
            End If
            restore.SqlRestore(ActiveServer)
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
            Return False
        End Try
    End Function

    'lists the SQL Server instances that answer on this machine
    Public Shared Function ListServers() As List(Of String)
        Dim servers As New List(Of String)
        ' EnumAvailableSqlServers(True) asks only for local instances, and each row's Name column
        ' holds the instance name, e.g. "PC1\SQLEXPRESS".
        For Each dr As DataRow In SmoApplication.EnumAvailableSqlServers(True).Rows
            servers.Add(CStr(dr("Name")))
        Next
        Return servers
    End Function

    'posts percentage
    Private Sub PostDBPercent(ByVal o As Object, ByVal e As PercentCompleteEventArgs)

        ' Handler for SMO's PercentComplete, added by BackupDatabase; it passes the percentage
        ' unchanged to PostPercentage listeners.
        Try
            'post a percentage
            RaiseEvent PostPercentage(Me, e.Percent)
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        End Try
    End Sub

    'helper routine to determine the colation of a database given the current thread culture
    Private Shared Function GetCollation(ByVal cult As String) As String
        ' The exact "en-US" test comes first because the "en-*" pattern would also match it;
        ' "en-GB" gives Latin1_General_CI_AS, "fr-CA" gives French_CI_AS, and a culture that
        ' matches no branch, such as "ja-JP", gives Latin1_General_BIN.
        If (cult.Equals("en-US")) Then
            Return "SQL_Latin1_General_CP1_CI_AS"
        ElseIf (cult Like "en-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (cult Like "es-*") Then
            Return "Modern_Spanish_CI_AS"
        ElseIf (cult Like "ko-*") Then
            Return "Korean_Wansung_CI_AS"
        ElseIf (cult Like "zh-*") Then
            Return "Chinese_PRC_CI_AS"
        ElseIf (cult Like "it-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (cult Like "de-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (cult Like "fr-*") Then
            Return "French_CI_AS"
        Else
            Return "Latin1_General_BIN"

        End If

    End Function

    'the program's Data folder, where its databases' files are kept
    Private Shared ReadOnly DataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Fenlazo Industries\IMMS\Data"

    'wraps a name in brackets for use as a T-SQL identifier
    Private Shared Function QuoteIdentifier(ByVal name As String) As String
        ' Closing brackets are doubled so that a name cannot end the identifier early: "a]b"
        ' becomes "[a]]b]".
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function

    'doubles single quotes for use inside a T-SQL string literal
    Private Shared Function EscapeLiteral(ByVal value As String) As String
        ' "a'b" becomes "a''b"; the caller adds the surrounding quotes.
        Return Replace(value, "'", "''")
    End Function

    'copies a database from one server instance to another
    Public Function CopyDatabase(ByVal currDBName As String, ByVal targDB As String, ByVal bakToRestore As String) As Boolean

        Try
            ' Acts only when targDB is absent: it creates an empty targDB with its files in
            ' DataFolder, then restores bakToRestore into it; if targDB already exists, no Return
            ' runs and the result is False.
            ActiveServer = New Server(CurrSrvName)
            If ActiveServer Is Nothing Then
                Return False
            End If
            ' Other sessions on the source database are ended by a single-user round trip before
            ' anything else runs.
            Me.AlterSingleUser(currDBName, CurrSrvName)
            Dim dataDir As String
            Dim bdatPath As String
            Dim blogPath As String
            If Not (ActiveServer.Databases.Contains(targDB)) Then
                dataDir = DataFolder
                ' Each path already carries its closing quote and a comma, so "...\Copy1.mdf"
                ' becomes "...\Copy1.mdf', " and the statement goes straight on with SIZE.
                bdatPath = EscapeLiteral(dataDir & "\" & targDB & ".mdf") & "', "
                blogPath = EscapeLiteral(dataDir & "\" & targDB & ".ldf") & "', "
                Dim crTblSQL As String = "CREATE DATABASE " & QuoteIdentifier(targDB) & " ON PRIMARY " & _
                "(NAME = " & QuoteIdentifier(targDB) & ", FILENAME = '" & bdatPath & "SIZE = 10240KB, MAXSIZE = UNLIMITED, FILEGROWTH = 10%) " & _
                "LOG ON (NAME = " & QuoteIdentifier(targDB & "_Log") & ", FILENAME = '" & blogPath & "SIZE = 1280KB, MAXSIZE = 2048GB, FILEGROWTH = 10%) COLLATE " & _
                GetCollation(Thread.CurrentThread.CurrentCulture.ToString)
                ' The logical file names are targDB and targDB_Log, and the collation comes from
                ' the thread culture through GetCollation, so an en-US culture gives
                ' SQL_Latin1_General_CP1_CI_AS.
                ActiveServer.Databases("master").ExecuteNonQuery(crTblSQL)
                ' Once CREATE DATABASE has run, the result of the restore is returned.
                Return Me.RestoreDatabaseTSQL(bakToRestore, targDB)
            End If
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        End Try
    End Function

    'backs up the database to the given file
    Public Function BackupDatabase(ByVal dbName As String, ByVal filePath As String) As Boolean

        ' A fresh Server is made on each call, and any file already at filePath is deleted first
        ' so the backup is written to a new file.
        ActiveServer = New Server(CurrSrvName)
        Dim bkDevice As BackupDeviceItem
        Dim backup As New Backup

        Try
            If ActiveServer Is Nothing Then
                Return False
            End If
            If (True = IO.File.Exists(filePath)) Then
                IO.File.Delete(filePath)
            End If
            Dim db As Database = ActiveServer.Databases(dbName)
            If db Is Nothing Then
                ' Exit Try jumps past the backup to the end of the function, which then returns
                ' False, the Boolean default.
                Exit Try
            End If
            Dim recoveryModel As Integer = db.DatabaseOptions.RecoveryModel


            'set onject properties
            backup.Action = BackupActionType.Database
            backup.BackupSetDescription = "Full backup of " & dbName
            backup.BackupSetName = dbName & " backup"
            backup.Database = dbName
            ' PercentComplete is raised every five percent, and PostDBPercent passes each value on
            ' through PostPercentage.
            backup.PercentCompleteNotification = 5
            AddHandler backup.PercentComplete, New PercentCompleteEventHandler(AddressOf Me.PostDBPercent)
            bkDevice = New BackupDeviceItem(filePath, DeviceType.File)

            Try

                backup.Devices.Add(bkDevice)

                backup.Incremental = False
                Dim chkSum As Boolean = False
                Dim nw As Date = New Date
                nw = Now()

                backup.LogTruncation = BackupTruncateLogType.Truncate

                ' Returns only when the backup has finished; any failure goes to the inner Catch,
                ' which returns False.
                backup.SqlBackup(ActiveServer)
            Catch ex As Exception
                PctHdl.HandleException(ex, True)
                Return False
            Finally
                Try
                    ' Runs whether the backup worked or not, and any error while removing the
                    ' device is ignored.
                    backup.Devices.Remove(bkDevice)
                Catch ex As Exception

                End Try

            End Try

            ' Backup errors are handled by the inner Catch, which returns False, so True is
            ' returned only once the backup has completed.
            Return True
        Catch ex As Exception
            PctHdl.HandleException(ex, True)
        Finally

        End Try

    End Function

    'posts percentage
    Private Sub PostSrvPercent(ByVal o As Object, ByVal e As EventArgs) Handles tmr.Tick

        ' Posts -1 rather than a percentage, so listeners can tell a timer tick from real backup
        ' progress.
        Try
            'post a percentage
            RaiseEvent PostPercentage(Me, -1)
        Catch ex As Exception

        End Try
    End Sub

#Region "Bestiary of disposymbolism"

    'dispose-- just your basic run of the mill framework stuff
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The flag makes the disposing body run only on the first call.
        If Me.IsDisposed = False Then
            Try

            Catch vEx As Exception

            End Try
        End If
        Me.IsDisposed = True
    End Sub 'Dispose


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to finalize this object, since Dispose has already run.
        GC.SuppressFinalize(Me)
    End Sub

#End Region



End Class
