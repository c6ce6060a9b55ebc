' Stands in for SQL Server Management Objects (SMO), Microsoft.SqlServer.Management.Smo:
' only the members SQLMOTools calls, each done with T-SQL over System.Data.SqlClient.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Common

Namespace Microsoft.SqlServer.Management.Smo

    Public Enum AttachOptions
        None = 0
        EnableBroker = 1
        NewBroker = 2
        ErrorBrokerConversations = 3
        RebuildLog = 4
    End Enum

    Public Enum DeviceType
        LogicalDevice = 0
        Tape = 1
        File = 2
        Pipe = 3
        VirtualDevice = 4
        Url = 5
    End Enum

    Public Enum BackupActionType
        Database = 0
        Files = 1
        Log = 2
    End Enum

    Public Enum RestoreActionType
        Database = 0
        Files = 1
        OnlinePage = 2
        OnlineFiles = 3
        Log = 4
    End Enum

    Public Enum BackupTruncateLogType
        TruncateOnly = 0
        NoTruncate = 1
        Truncate = 2
    End Enum

    Public Enum RecoveryModel
        Simple = 3
        BulkLogged = 2
        Full = 1
    End Enum

    Public Class PercentCompleteEventArgs
        Inherits EventArgs
        Private ReadOnly _percent As Integer
        Public Sub New(ByVal percent As Integer)
            _percent = percent
        End Sub
        Public ReadOnly Property Percent() As Integer
            Get
                Return _percent
            End Get
        End Property
    End Class

    Public Delegate Sub PercentCompleteEventHandler(ByVal sender As Object, ByVal e As PercentCompleteEventArgs)

    Public NotInheritable Class SmoApplication
        ' SMO asks the SQL Server Browser service (UDP 1434) for instances; there is none here, so the
        ' table comes back empty, with SMO's columns.
        Public Shared Function EnumAvailableSqlServers(ByVal localOnly As Boolean) As DataTable
            Dim dt As New DataTable
            For Each c As String In {"Name", "Server", "Instance", "IsClustered", "Version", "IsLocal"}
                dt.Columns.Add(c)
            Next
            Return dt
        End Function
    End Class

    Public Class Server
        Friend ReadOnly Conn As ServerConnection

        Public Sub New(ByVal name As String)
            Me.New(New ServerConnection(name))
        End Sub

        Public Sub New(ByVal serverConnection As ServerConnection)
            Conn = serverConnection
        End Sub

        Public ReadOnly Property Databases() As DatabaseCollection
            Get
                Return New DatabaseCollection(Me)
            End Get
        End Property

        ''' <summary>
        ''' Only RebuildLog changes the statement here, and the broker options are dropped without
        ''' notice; SMO adds those options to the attach.
        ''' </summary>
        Public Sub AttachDatabase(ByVal name As String, ByVal files As StringCollection, ByVal attachOptions As AttachOptions)
            Dim fl As New List(Of String)
            For Each f As String In files
                fl.Add("(FILENAME = N'" & Lit(f) & "')")
            Next
            Conn.ExecuteNonQuery("master", "CREATE DATABASE " & Quote(name) & " ON " & String.Join(", ", fl) &
                                 If(attachOptions = AttachOptions.RebuildLog, " FOR ATTACH_REBUILD_LOG", " FOR ATTACH"))
        End Sub

        Public Sub DetachDatabase(ByVal databaseName As String, ByVal updateStatistics As Boolean)
            Conn.ExecuteNonQuery("master", "EXEC master.dbo.sp_detach_db @dbname = @name, @skipchecks = @skip",
                                 New SqlParameter("@name", databaseName), New SqlParameter("@skip", If(updateStatistics, "false", "true")))
        End Sub

        Friend Shared Function Quote(ByVal name As String) As String
            Return "[" & Replace(name, "]", "]]") & "]"
        End Function

        Friend Shared Function Lit(ByVal value As String) As String
            Return Replace(value, "'", "''")
        End Function
    End Class

    Public Class DatabaseCollection
        Implements IEnumerable

        Private ReadOnly _srv As Server

        Friend Sub New(ByVal srv As Server)
            _srv = srv
        End Sub

        Private Function Names() As List(Of String)
            Dim l As New List(Of String)
            For Each r As DataRow In _srv.Conn.ExecuteTable("master", "SELECT name FROM sys.databases").Rows
                l.Add(CStr(r(0)))
            Next
            Return l
        End Function

        Public Function Contains(ByVal name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        ' Nothing for a name the server does not hold, as SMO gives.
        Default Public ReadOnly Property Item(ByVal name As String) As Database
            Get
                For Each n As String In Names()
                    If String.Compare(n, name, True) = 0 Then Return New Database(_srv, n)
                Next
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of Database)
            For Each n As String In Names()
                l.Add(New Database(_srv, n))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    Public Class Database
        Private ReadOnly _srv As Server
        Private ReadOnly _name As String

        Friend Sub New(ByVal srv As Server, ByVal name As String)
            _srv = srv
            _name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Tables() As TableCollection
            Get
                Return New TableCollection(_srv, _name)
            End Get
        End Property

        Public ReadOnly Property DatabaseOptions() As DatabaseOptions
            Get
                Dim dt As DataTable = _srv.Conn.ExecuteTable("master", "SELECT recovery_model FROM sys.databases WHERE name = @name", New SqlParameter("@name", _name))
                Return New DatabaseOptions(CType(CInt(dt.Rows(0)(0)), RecoveryModel))
            End Get
        End Property

        Public Sub ExecuteNonQuery(ByVal sqlCommand As String)
            _srv.Conn.ExecuteNonQuery(_name, sqlCommand)
        End Sub

        Public Sub ExecuteNonQuery(ByVal sqlCommands As StringCollection)
            For Each s As String In sqlCommands
                _srv.Conn.ExecuteNonQuery(_name, s)
            Next
        End Sub

        Public Sub Drop()
            _srv.Conn.ExecuteNonQuery("master", "DROP DATABASE " & Server.Quote(_name))
        End Sub
    End Class

    Public Class DatabaseOptions
        Private ReadOnly _model As RecoveryModel
        Friend Sub New(ByVal model As RecoveryModel)
            _model = model
        End Sub
        ''' <summary>
        ''' The recovery model is read-only in this stub, whereas SMO lets it be set and then
        ''' applied with Alter.
        ''' </summary>
        Public ReadOnly Property RecoveryModel() As RecoveryModel
            Get
                Return _model
            End Get
        End Property
    End Class

    Public Class TableCollection
        Private ReadOnly _srv As Server
        Private ReadOnly _db As String

        Friend Sub New(ByVal srv As Server, ByVal db As String)
            _srv = srv
            _db = db
        End Sub

        Public Function Contains(ByVal name As String) As Boolean
            Return _srv.Conn.ExecuteTable(_db, "SELECT name FROM sys.tables WHERE name = @name", New SqlParameter("@name", name)).Rows.Count > 0
        End Function
    End Class

    Public Class BackupDeviceItem
        Public ReadOnly Name As String
        Public ReadOnly DeviceType As DeviceType
        Public Sub New(ByVal name As String, ByVal deviceType As DeviceType)
            Me.Name = name
            Me.DeviceType = deviceType
        End Sub
    End Class

    Public Class RelocateFile
        Public ReadOnly LogicalFileName As String
        Public ReadOnly PhysicalFileName As String
        Public Sub New(ByVal logicalFileName As String, ByVal physicalFileName As String)
            Me.LogicalFileName = logicalFileName
            Me.PhysicalFileName = physicalFileName
        End Sub
    End Class

    Public MustInherit Class BackupRestoreBase
        Public Database As String
        Public ReadOnly Devices As New List(Of BackupDeviceItem)
        Public PercentCompleteNotification As Integer
        Public Event PercentComplete As PercentCompleteEventHandler

        ''' <summary>
        ''' Every device is written as DISK whatever its DeviceType, unlike SMO, which writes tape,
        ''' URL and other device types as such.
        ''' </summary>
        Protected Function DiskList() As String
            Dim l As New List(Of String)
            For Each d As BackupDeviceItem In Devices
                l.Add("DISK = N'" & Server.Lit(d.Name) & "'")
            Next
            Return String.Join(", ", l)
        End Function

        ''' <summary>
        ''' PercentComplete is raised just once, with 100, after the whole statement has run, and
        ''' PercentCompleteNotification is never read; SMO raises the event at each step of that
        ''' size while the work goes on.
        ''' </summary>
        Protected Sub Run(ByVal srv As Server, ByVal sql As String)
            srv.Conn.ExecuteNonQuery("master", sql)
            RaiseEvent PercentComplete(Me, New PercentCompleteEventArgs(100))
        End Sub
    End Class

    Public Class Backup
        Inherits BackupRestoreBase
        Public Action As BackupActionType
        Public BackupSetDescription As String
        Public BackupSetName As String
        Public Incremental As Boolean
        Public LogTruncation As BackupTruncateLogType

        ''' <summary>
        ''' Action and LogTruncation are not read, so a log backup is still taken as BACKUP
        ''' DATABASE; SMO issues BACKUP LOG for BackupActionType.Log.
        ''' </summary>
        Public Sub SqlBackup(ByVal srv As Server)
            Run(srv, "BACKUP DATABASE " & Server.Quote(Database) & " TO " & DiskList() &
                " WITH NAME = N'" & Server.Lit(BackupSetName) & "', DESCRIPTION = N'" & Server.Lit(BackupSetDescription) & "'" &
                If(Incremental, ", DIFFERENTIAL", ""))
        End Sub
    End Class

    Public Class Restore
        Inherits BackupRestoreBase
        Public Action As RestoreActionType
        Public ReplaceDatabase As Boolean
        Public ReadOnly RelocateFiles As New List(Of RelocateFile)

        ''' <summary>
        ''' Action is not read, so every restore is RESTORE DATABASE, unlike SMO, which restores a
        ''' log for RestoreActionType.Log.
        ''' </summary>
        Public Sub SqlRestore(ByVal srv As Server)
            Dim opts As New List(Of String)
            For Each r As RelocateFile In RelocateFiles
                opts.Add("MOVE N'" & Server.Lit(r.LogicalFileName) & "' TO N'" & Server.Lit(r.PhysicalFileName) & "'")
            Next
            If ReplaceDatabase Then opts.Add("REPLACE")
            Run(srv, "RESTORE DATABASE " & Server.Quote(Database) & " FROM " & DiskList() &
                If(opts.Count > 0, " WITH " & String.Join(", ", opts), ""))
        End Sub
    End Class

End Namespace
