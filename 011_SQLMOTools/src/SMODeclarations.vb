' Shared declarations for database tooling: a settings class that holds one connection's database,
' server, connection string and provider type, two module-wide flags, and enums for database
' existence checks, schema choice and default-database load results.
Option Strict On
Option Explicit On

Public Module SMODeclarations

    Enum DBConnectionType As Byte
        NotSet
        SQLDB
        OLEDB
    End Enum
    ''' <summary>
    ''' Until changed, an instance points at the master database on the local named instance, uses
    ''' OLE DB, and has no connection string.
    ''' </summary>
    Class DBConnectionInfo
        Private _DatabaseName As String = "master"
        Private _ServerName As String = "(local)\IMMS"
        Private _ConnectionString As String
        ''' <summary>
        ''' The default here is OLEDB, not NotSet, even though NotSet is the enum's zero value.
        ''' </summary>
        Private _ConnectionType As DBConnectionType = DBConnectionType.OLEDB

        Property DatabaseName() As String
            Get
                Return _DatabaseName
            End Get
            Set(ByVal value As String)
                _DatabaseName = value
            End Set
        End Property
        Property ServerName() As String
            Get
                Return _ServerName
            End Get
            Set(ByVal value As String)
                _ServerName = value
            End Set
        End Property
        Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property
        Property ConnectionType() As DBConnectionType
            Get
                Return _ConnectionType
            End Get
            Set(ByVal value As DBConnectionType)
                _ConnectionType = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Public module fields, so any code in the program can read and change them.
    ''' </summary>
    Public ShowSQLServerErrorMessage As Boolean = True
    Public SQLServerConnectError As Boolean = False

    ''' <summary>
    ''' Values are set explicitly, so DataFileExist (3) can be told apart from Exists (1).
    ''' </summary>
    Enum DBExistsEnum As Integer
        DoesNotExist = 0
        Exists = 1
        ServerError = 2
        DataFileExist = 3
    End Enum

    Enum DBSchemaFilter As Integer
        IMMS = 0
        Survoyer = 1
    End Enum

    Enum LoadDefaultDBResults As Integer
        DBLoaded
        DBCreated
    End Enum
End Module
