' Holds process-wide application settings in the shared fields of one class: the user type, the
' current screen, feature switches, proxy settings, culture and the active database connection.
' Connection state comes in through InitSQLConnectionString or InitConnectionString. Their private
' builder setters copy the catalog, server and full string into the cached fields that
' ActiveDatabase, DataSource, CurrentConnectionString and MapDataFolderPath read later. The
' connection-string helpers build SQL Server strings from a fixed default with the shared SALOGIN
' and SAPASS credentials. On failure they pass the exception to a handler and return Nothing.
Imports System.Globalization

Public Module mdlApplicationFeatures
    ''' <summary>
    ''' Members without an explicit value are numbered from 0 (eNormalUser) to 9 (ReadOnlyUser), and
    ''' the later names reuse those numbers, so Administrator, AccessUser_e and clsImmsAdministrator
    ''' all equal eAdminUser (2) and compare equal to it.
    ''' </summary>
    Public Enum EnumUserType
        eNormalUser
        eProgramUser
        eAdminUser
        Developer
        Etech
        LimitedFunctionalityUser
        Maintenance
        [Operator]
        PostRetrievalUser
        ReadOnlyUser
        ' Other spellings the other parts use for the same values
        AccessUser_e = eAdminUser
        Administrator = eAdminUser
        CommissionUser_e = eProgramUser
        Normal = eNormalUser
        ProgramUser = eProgramUser
        User = eProgramUser
        VIEW_ONLY = ReadOnlyUser
        clsImmsAdministrator = eAdminUser
        clsImmsUser = eProgramUser
        ctUsrRegular = eNormalUser
    End Enum
    <Serializable()> Public Class ApplicationFeaturesManager

        ''' <summary>
        ''' Graphics start enabled, and the user type starts as eNormalUser until something sets it.
        ''' </summary>
        Private Shared _graphicsEnabled As Boolean = True
        Private Shared _userType As EnumUserType = EnumUserType.eNormalUser

        ''' <summary>
        ''' Starts at 7; writes through ACCFlowDetailDays keep it within 1 to 31, but a direct write
        ''' to this field would not.
        ''' </summary>
        Private Shared _accFlowDetailDays As Integer = 7
        Private Shared _applicationScreen As ApplicationScreen_e = ApplicationScreen_e.Home
        Private Shared _applicationSubScreen As ApplicationSubScreen_e = ApplicationSubScreen_e.Programming_ControllerScheduling

        ''' <summary>
        ''' Created empty at load, so the getter returns Nothing only if a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Private Shared _etColumnVisibilities As New System.Collections.Specialized.StringCollection

        Public Shared ReadOnly DefaultDataBaseName As String = "IMSData"

        ''' <summary>
        ''' Public backing store of ActiveDatabase; each successful builder initialisation
        ''' overwrites it, so a value written here or through the property lasts only until the next
        ''' one.
        ''' </summary>
        Public Shared _ActiveDatabase As String = ""
        ''' <summary>
        ''' Starts at the local default server and is replaced by the SQL builder setter or the
        ''' DataSource property; the OLE DB path leaves it unchanged.
        ''' </summary>
        Private Shared _dataSource As String = "(local)\IMMS"
        Public Shared ArchivingDB As Boolean = False

        ''' <summary>
        ''' These credentials go into every string made by ConvertConnString and GetConnString, and
        ''' by GetSQLConnStringBuilder when SSPI is off; changing them affects only strings built
        ''' afterwards.
        ''' </summary>
        Public Shared SALOGIN As String = "sa"
        Public Shared SAPASS As String = "YOUR_SA_PASSWORD"

        Private Shared _ResetSync As Boolean = False
        Public Shared Property ResetSync() As Boolean
            Get
                Return _ResetSync
            End Get
            Set(ByVal blnValue As Boolean)
                _ResetSync = blnValue
            End Set
        End Property

        ''' <summary>
        ''' The proxy settings have no defaults: the port starts at 0 and the IP and URL at Nothing
        ''' until set.
        ''' </summary>
        Public Shared Property GPRSProxyPort() As Integer
            Get
                Return _GPRSProxyPort
            End Get
            Set(ByVal value As Integer)
                _GPRSProxyPort = value
            End Set
        End Property
        Private Shared _GPRSProxyPort As Integer
        Public Shared Property GPRSProxyIP() As Net.IPAddress
            Get
                Return _GPRSProxyIP
            End Get
            Set(ByVal value As Net.IPAddress)
                _GPRSProxyIP = value
            End Set
        End Property
        Private Shared _GPRSProxyIP As Net.IPAddress
        Public Shared Property GPRSProxyURL() As String
            Get
                Return _GPRSProxyURL
            End Get
            Set(ByVal value As String)
                _GPRSProxyURL = value
            End Set
        End Property
        Private Shared _GPRSProxyURL As String
        Public Shared Property ActiveDatabase() As String
            Get
                Return _ActiveDatabase
            End Get
            Set(ByVal value As String)
                _ActiveDatabase = value
            End Set
        End Property
        ''' <summary>
        ''' Built by plain concatenation onto the machine-wide application data folder, so the
        ''' result has no trailing separator.
        ''' </summary>
        Public Shared ReadOnly Property CommonApplicationDataFolderPath() As String
            Get
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS"
            End Get
        End Property
        ''' <summary>
        ''' Ends with the current ActiveDatabase, so an empty ActiveDatabase leaves a path ending at
        ''' the Maps folder with a trailing backslash; after an OLE DB initialisation the appended
        ''' part is that string's file name.
        ''' </summary>
        Public Shared ReadOnly Property MapDataFolderPath() As String
            Get
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS\Data\Maps\" + ActiveDatabase
            End Get
        End Property
        Public Shared ReadOnly Property StartupPath() As String
            Get
                Return My.Application.Info.DirectoryPath
            End Get
        End Property
        ''' <summary>
        ''' These pattern getters read CurrentUICulture rather than CurrentCulture of the calling
        ''' thread, so they follow the display language and can differ from thread to thread.
        ''' </summary>
        Public Shared Function GetShortDateFormatString() As String
            Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern
        End Function
        Public Shared Function GetShortTimeFormatString() As String
            Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortTimePattern
        End Function
        Public Shared Function GetLongDateFormatString() As String
            Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.LongDatePattern
        End Function
        Public Shared Function GetLongTimeFormatString() As String
            Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.LongTimePattern
        End Function
        Public Shared Function GetSortableDateTimeFormatString() As String
            Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern
        End Function

        ''' <summary>
        ''' A fixed pattern that does not depend on culture: a four-digit year with two-digit month
        ''' and day, separated by hyphens, so the results sort correctly as plain text.
        ''' </summary>
        Public Shared Function Get_yyyyMMdd_FormatString() As String
            Return "yyyy-MM-dd"
        End Function

        ''' <summary>
        ''' Formats the given date with the fixed pattern; the overload below does the same with the
        ''' current local time.
        ''' </summary>
        Public Shared Function GetDateAs_yyyMMdd(ByVal dtVal As Date) As String
            Return Format(dtVal, Get_yyyyMMdd_FormatString())
        End Function

        Public Shared Function GetDateAs_yyyMMdd() As String
            Return Format(Now, Get_yyyyMMdd_FormatString())
        End Function
        ''' <summary>
        ''' Write-only. A builder that is not Nothing also copies its catalog, server and full
        ''' string into the cached fields, while Nothing only clears the stored builder and leaves
        ''' those cached values as they were.
        ''' </summary>
        Private Shared WriteOnly Property SQLConnStringBuilder() As System.Data.SqlClient.SqlConnectionStringBuilder
            Set(ByVal value As System.Data.SqlClient.SqlConnectionStringBuilder)
                _SqlConnectionStringBuilder = value
                If (value IsNot Nothing) Then
                    _ActiveDatabase = value.InitialCatalog
                    _dataSource = value.DataSource
                    _currentConnectionString = value.ConnectionString
                End If
            End Set
        End Property
        ''' <summary>
        ''' Works like the SQL setter, but the catalog slot takes the OLE DB file name and the
        ''' server field is not touched.
        ''' </summary>
        Private Shared WriteOnly Property OLEDBConnStringBuilder() As System.Data.OleDb.OleDbConnectionStringBuilder
            Set(ByVal value As System.Data.OleDb.OleDbConnectionStringBuilder)
                _OLEDBConnectionStringBuilder = value
                If (value IsNot Nothing) Then
                    _ActiveDatabase = value.FileName
                    _currentConnectionString = value.ConnectionString
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sets the SQL builder first and then clears the OLE DB one; because clearing leaves the
        ''' cached strings alone, the values just copied from strConn remain. A string the builder
        ''' cannot parse throws out of this method before any state changes.
        ''' </summary>
        Public Shared Sub InitSQLConnectionString(ByVal strConn As String)
            SQLConnStringBuilder = New System.Data.SqlClient.SqlConnectionStringBuilder(strConn)
            OLEDBConnStringBuilder = Nothing
        End Sub
        ''' <summary>
        ''' Picks the builder by the runtime type of dbCon and clears the other one, so
        ''' IsSQLConnection then reports which kind was set last. A dbCon of any other type changes
        ''' nothing, and a parse failure is swallowed by the empty handler, so earlier state stays
        ''' in place.
        ''' </summary>
        Public Shared Sub InitConnectionString(ByVal dbCon As System.Data.IDbConnection, ByVal connString As String)
            Try
                If TypeOf dbCon Is System.Data.OleDb.OleDbConnection Then
                    OLEDBConnStringBuilder = New System.Data.OleDb.OleDbConnectionStringBuilder(connString)
                    SQLConnStringBuilder = Nothing
                ElseIf TypeOf dbCon Is System.Data.SqlClient.SqlConnection Then
                    SQLConnStringBuilder = New System.Data.SqlClient.SqlConnectionStringBuilder(connString)
                    OLEDBConnStringBuilder = Nothing
                End If
            Catch ex As Exception

            End Try

        End Sub
        Private Shared _SqlConnectionStringBuilder As System.Data.SqlClient.SqlConnectionStringBuilder
        Private Shared _OLEDBConnectionStringBuilder As System.Data.OleDb.OleDbConnectionStringBuilder
        ''' <summary>
        ''' True only while an SQL builder is stored, that is, after InitSQLConnectionString or an
        ''' InitConnectionString call with an SqlConnection; an OLE DB initialisation makes it
        ''' False.
        ''' </summary>
        Public Shared Function IsSQLConnection() As Boolean
            Try
                If _SqlConnectionStringBuilder IsNot Nothing Then

                    Return True
                Else

                    Return False
                End If
            Catch ex As Exception

            End Try
        End Function
        Public Shared Property DataSource() As String
            Get
                Return _dataSource
            End Get
            Set(ByVal value As String)
                _dataSource = value
            End Set
        End Property
        Public Shared Property WriteToETCommLog() As Boolean
            Get
                Return _writeToETCommLog
            End Get
            Set(ByVal value As Boolean)
                _writeToETCommLog = value
            End Set
        End Property
        Private Shared _writeToETCommLog As Boolean
        Public Shared Property ETSettingsColumnVisibility() As System.Collections.Specialized.StringCollection
            Get
                Return _etColumnVisibilities
            End Get
            Set(ByVal value As System.Collections.Specialized.StringCollection)
                _etColumnVisibilities = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at Home, while the sub-screen starts at Programming_ControllerScheduling; the two
        ''' are stored separately, so setting one does not reset the other.
        ''' </summary>
        Public Shared Property ApplicationScreen() As ApplicationScreen_e
            Get
                Return _applicationScreen
            End Get
            Set(ByVal value As ApplicationScreen_e)
                _applicationScreen = value
            End Set
        End Property
        Public Shared Property ApplicationSubScreen() As ApplicationSubScreen_e
            Get
                Return _applicationSubScreen
            End Get
            Set(ByVal value As ApplicationSubScreen_e)
                _applicationSubScreen = value
            End Set
        End Property
        ''' <summary>
        ''' Also overwritten by each successful builder initialisation, so a value set here lasts
        ''' only until the next one.
        ''' </summary>
        Public Shared Property CurrentConnectionString() As String
            Get
                Return _currentConnectionString
            End Get
            Set(ByVal value As String)
                _currentConnectionString = value
            End Set
        End Property
        Private Shared _currentConnectionString As String
        ''' <summary>
        ''' Out-of-range values are clamped rather than rejected: 45 is stored as 31, 0 or -3 as 1,
        ''' and 15 stays 15.
        ''' </summary>
        Public Shared Property ACCFlowDetailDays() As Integer
            Get
                Return _accFlowDetailDays
            End Get
            Set(ByVal value As Integer)
                If value > 31 Then
                    value = 31
                ElseIf value <= 0 Then
                    value = 1
                End If
                _accFlowDetailDays = value
            End Set
        End Property
        ''' <summary>
        ''' Both builder helpers below start from this string and then overwrite its server and
        ''' catalog, so those two parts only give the parser a valid starting value.
        ''' </summary>
        Public Shared ReadOnly CONNSTRING_DEFAULT As String = "Data Source=(local)\IMMS;Initial Catalog=master;"

        ''' <summary>
        ''' Keeps the server and catalog from connStr but always replaces the login with SALOGIN and
        ''' SAPASS, switches to SQL authentication and turns on MARS and async processing. If connStr
        ''' fails to parse, the handler runs and the function returns Nothing.
        ''' </summary>
        Public Shared Function ConvertConnString(ByVal connStr As String) As String
            Try
                Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder(connStr)

                Dim strDataSource As String = builder.DataSource

                builder.IntegratedSecurity = False
                builder.MultipleActiveResultSets = True
                builder.UserID = SALOGIN
                builder.Password = SAPASS
                builder.AsynchronousProcessing = True
                Return builder.ConnectionString

            Catch ex As Exception
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("mdlApplicationFeatures")
                handler.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Unlike ConvertConnString, it starts from the fixed default instead of a caller's string
        ''' and sets Pooling explicitly. On failure the handler runs and the function ends without a
        ''' Return, so the caller gets Nothing.
        ''' </summary>
        Public Shared Function GetConnString(ByVal sserver As String, ByVal initCatalog As String) As String
            Try
                Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder(CONNSTRING_DEFAULT)
                builder.DataSource = sserver
                builder.InitialCatalog = initCatalog
                builder.IntegratedSecurity = False
                builder.MultipleActiveResultSets = True
                builder.Pooling = True
                builder.UserID = SALOGIN
                builder.Password = SAPASS
                builder.AsynchronousProcessing = True
                Return builder.ConnectionString
            Catch ex As Exception
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("mdlApplicationFeatures")
                handler.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Returns the builder itself, so callers can adjust it further. With blnSSPI True it uses
        ''' Windows authentication and writes no user or password; with False it sets the shared
        ''' credentials. Unlike GetConnString, it leaves Pooling at the builder default, and on
        ''' failure it returns Nothing.
        ''' </summary>
        Public Shared Function GetSQLConnStringBuilder(ByVal sserver As String, ByVal initCatalog As String, ByVal blnSSPI As Boolean) As System.Data.SqlClient.SqlConnectionStringBuilder
            Try
                Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder(CONNSTRING_DEFAULT)
                builder.DataSource = sserver
                builder.InitialCatalog = initCatalog
                builder.IntegratedSecurity = blnSSPI
                builder.MultipleActiveResultSets = True
                builder.AsynchronousProcessing = True

                If Not blnSSPI Then
                    builder.UserID = SALOGIN
                    builder.Password = SAPASS
                End If
                Return builder
            Catch ex As Exception
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("mdlApplicationFeatures")
                handler.HandleException(ex, True)
            End Try
        End Function

        Private Shared _retrieveMode As Boolean
        Public Shared Property RetrieveMode() As Boolean
            Get
                Return _retrieveMode
            End Get
            Set(ByVal value As Boolean)
                _retrieveMode = value
            End Set
        End Property

        ''' <summary>
        ''' Both flags start False, as the default for Boolean fields, until they are set.
        ''' </summary>
        Private Shared _eTEnabled As Boolean
        Private Shared _isDemo As Boolean
        Public Shared Property ETEnabled() As Boolean
            Get
                Return _eTEnabled
            End Get
            Set(ByVal value As Boolean)
                _eTEnabled = value
            End Set
        End Property

        Public Shared Property GraphicsEnabled() As Boolean
            Get
                Return _graphicsEnabled
            End Get
            Set(ByVal value As Boolean)
                _graphicsEnabled = value
            End Set
        End Property
        Public Shared Property IsDemo() As Boolean
            Get
                Return _isDemo
            End Get
            Set(ByVal value As Boolean)
                _isDemo = value
            End Set
        End Property
        Public Shared Property UserType() As EnumUserType
            Get
                Return _userType
            End Get
            Set(ByVal value As EnumUserType)
                _userType = value
            End Set
        End Property

        ''' <summary>
        ''' Public backing field for Culture; it starts as Nothing, which the getter treats as
        ''' unset.
        ''' </summary>
        Public Shared _cultureThread As String
        Public Shared Property Culture() As String
            Get
                ' While the field is Nothing, the Equals call throws NullReferenceException, and
                ' the catch stores and returns the current culture name, so the first read caches
                ' it. An empty string instead returns the current culture name on every read
                ' without caching it.
                Try
                    If _cultureThread.Equals("") Then
                        Return CultureInfo.CurrentCulture.Name
                    Else
                        Return _cultureThread
                    End If
                Catch ex As Exception
                    _cultureThread = System.Globalization.CultureInfo.CurrentCulture.Name
                    Return System.Globalization.CultureInfo.CurrentCulture.Name
                End Try
            End Get
            Set(ByVal value As String)
                _cultureThread = value
            End Set
        End Property

        Public Shared Language As ITranslation.translationLanguage
    End Class
End Module
