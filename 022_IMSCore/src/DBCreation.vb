' Creates a new SQL Server database for the application and fills it with its tables, procedures
' and system values. DoesSQLDBExist lets a caller tell a database the server knows apart from data
' files that only sit in the common application data folder. CreateDB runs a CREATE DATABASE built
' from the data folder, the name and the current culture's collation, and switches the
' application-wide connection string to the new database. It then hands an SMO object to
' CreateInitDatabaseObjectsNew, which runs the embedded script batches and then AddSystemValues to
' seed defaults and apply version updates. If initialisation reports failure, the earlier
' connection string is put back.
Imports System.Data.SqlClient

Public Class DBCreation
    Private ueh As New L337Toolkit.UnexpectedExceptionHandler("DBCreation")
    Public FileName As String
    ''' <summary>
    ''' Holds the last CREATE DATABASE command built by CreateDB and is replaced on each call.
    ''' </summary>
    Private _command As SqlCommand = Nothing
    Private _NewMDFPath As String
    Private _connString As String

    Public Sub New(ByVal connString As String)
        Try
            _connString = connString

        Catch ex As Exception

        End Try
    End Sub

    Public Property ConnectionString() As String
        Get
            Return _connString
        End Get
        Set(ByVal Value As String)
            _connString = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks the server first, so a database the server has reports Exists whatever the folder
    ''' holds. Only when the server lacks it are the .mdf and the .ldf under the Data subfolder of
    ''' the common data folder checked, and one file alone gives DoesNotExist. Any exception, such
    ''' as an unreachable server, gives ServerError.
    ''' </summary>
    Public Function DoesSQLDBExist(ByVal dbname As String, ByVal serverName As String) As SQLMOTools.SMODeclarations.DBExistsEnum

        Try
            Dim retval As Boolean
            Dim smo As New SQLMOTools.SQLSMOFramework(serverName)
            retval = smo.DatabaseExists(dbname)
            If retval = True Then
                Return SQLMOTools.SMODeclarations.DBExistsEnum.Exists
            Else
                Dim mdf As String
                Dim ldf As String
                mdf = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".mdf"
                ldf = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".ldf"
                If IO.File.Exists(mdf) = True And IO.File.Exists(ldf) = True Then
                    Return SQLMOTools.SMODeclarations.DBExistsEnum.DataFileExist
                Else
                    Return SQLMOTools.SMODeclarations.DBExistsEnum.DoesNotExist
                End If
            End If


        Catch ex As Exception
            Return SQLMOTools.SMODeclarations.DBExistsEnum.ServerError
        End Try



    End Function

    Public Property NewMDFPath() As String
        Get
            Return _NewMDFPath
        End Get
        Set(ByVal Value As String)
            _NewMDFPath = Value
        End Set
    End Property

    ''' <summary>
    ''' NewMDFPath is set to the new data file's path before any work starts and is cleared only if
    ''' an exception reaches the outer handler, so a False result from the later steps keeps the
    ''' path.
    ''' </summary>
    Public Function CreateDB(ByVal dataDir As String, ByRef dbName As String) As Boolean

        NewMDFPath = ""
        Try
            ' Names are bracket-quoted with any closing bracket doubled; dbName a]b gives [a]]b]
            ' for the data file and [a]]b_Log] for the log.
            Dim quotedName As String = "[" & Replace(dbName, "]", "]]") & "]"
            Dim quotedLogName As String = "[" & Replace(dbName & "_Log", "]", "]]") & "]"
            ' Paths become string literals with single quotes doubled, and each already ends with
            ' the closing quote, a comma and a space, so the command adds only the opening quote;
            ' dataDir C:\O'D with dbName Inv gives C:\O''D\Inv.mdf followed by a quote, comma and
            ' space.
            Dim mdf As String = Replace(dataDir & "\" & dbName & ".mdf", "'", "''") & "', "
            Dim ldf As String = Replace(dataDir & "\" & dbName & ".ldf", "'", "''") & "', "
            Me.NewMDFPath = dataDir & "\" & dbName & ".mdf"

            ' The primary file starts at 10240 KB with no upper limit and the log at 1280 KB
            ' capped at 2048 GB, both growing by 10%; the collation is looked up from the current
            ' thread's culture name.
            Dim strCommand As String = "CREATE DATABASE " & quotedName & " " & _
                "ON PRIMARY " & _
                    "(NAME = " & quotedName & ", " & _
                    "FILENAME = '" & mdf & _
                    "SIZE = 10240KB, " & _
                    "MAXSIZE = UNLIMITED, " & _
                    "FILEGROWTH = 10%) " & _
                "LOG ON " & _
                    "(NAME = " & quotedLogName & ", " & _
                    "FILENAME = '" & ldf & _
                    "SIZE = 1280KB, " & _
                    "MAXSIZE = 2048GB, " & _
                    "FILEGROWTH = 10%) " & _
                "COLLATE " & GenericCommManager.I18n.GetMSSQLCollationForCulture(System.Threading.Thread.CurrentThread.CurrentCulture.ToString)
            Using conn As New SqlClient.SqlConnection(ConnectionString)
                Try
                    conn.Open()

                Catch ex As Exception

                End Try
                ' A failed Open above is swallowed, so a connection problem shows up here as an
                ' ExecuteNonQuery exception, which is handled without stopping the steps that
                ' follow.
                _command = New SqlCommand(strCommand, conn)
                _command.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                Try
                    _command.ExecuteNonQuery()
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End Using

            Dim smoconn As SQLMOTools.SQLSMOFramework = Nothing
            ' Kept so the shared connection string can be restored if initialisation of the new
            ' database fails.
            Dim activeConn As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
            Try
                ' Points the application-wide connection string at the new database on the same
                ' data source; the seeding step later opens its connection from
                ' CurrentConnectionString.
                GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource, dbName))
                smoconn = New SQLMOTools.SQLSMOFramework(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource)
                If smoconn.DatabaseExists(dbName) = True Then
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
            DraraRen.GlobalUtility.delay_ms(3000)
            Windows.Forms.Application.DoEvents()
            ' If the SMO step failed, smoconn is Nothing and the call below throws inside its own
            ' Try, so the result is False. A database not made leaves the shared connection string
            ' where it was.
            If CreateInitDatabaseObjectsNew(smoconn) Then Return True
            GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(activeConn)
            Return False

        Catch ex As Exception
            Dim exname As String = ex.ToString
            Try
            Catch ex2 As Exception
            End Try
            ueh.HandleException(ex, True)
            NewMDFPath = ""
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Works only when the SMO object finds the active database; all script pieces go to it as one
    ''' collection, then system values are seeded and the result is True.
    ''' </summary>
    Public Function CreateInitDatabaseObjectsNew(ByVal smo As SQLMOTools.SQLSMOFramework) As Boolean

        Try


            ' Splits at every occurrence of the text GO and drops zero-length pieces; a piece
            ' holding only whitespace becomes an empty string after Trim and is still added. For
            ' example, CREATE TABLE T, a line GO, then CREATE PROC P yields two batches.
            Dim scripts0() As String = My.Resources.CreateTablesProcedures.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
            Dim scripts As New System.Collections.Specialized.StringCollection
            Dim counter As Integer = 0
            If smo.DatabaseExists(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase) = True Then
                For Each s As String In scripts0
                    s = Trim(s)
                    Try
                        scripts.Add(s)
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                    counter += 1
                Next

                smo.ExecuteSQL(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase, scripts)

                ' A fresh connection on the string CreateDB switched to, disposed once seeding
                ' ends; the Boolean from AddSystemValues does not change the True returned here.
                Using sConn As New System.Data.SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    AddSystemValues(sConn)
                End Using
                Return True
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Exceptions are passed to the caller; the result is True only when UpdateLoop reports an update.
    ''' </summary>
    Private Function AddSystemValues(ByVal conn As SqlClient.SqlConnection) As Boolean
        Try
            Dim dbupdate As New SQLVersionUpdate.DBVersionUpdate
            dbupdate.DBConn = conn
            'Need to add default values to System table before adding the update scripts
            IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSystemValuesDefaults(conn)
            ' A database with no stored version reads back as Nothing and is treated as "0"; that
            ' value is published in IMMSTools._currentDBVersion and passed to UpdateLoop.
            Dim userDBVersion As String = dbupdate.GetCurrentVersionInDB(conn)
            If userDBVersion Is Nothing Then
                userDBVersion = "0"
            End If
            IMMSTools._currentDBVersion = userDBVersion
            Dim updated As Boolean = dbupdate.UpdateLoop(userDBVersion, conn)
            'End update database
            If updated = True Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
