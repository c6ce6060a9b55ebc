Imports System.Data.SqlClient
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' One stand-in server for the database job tests, and one database made on it the way a new
' database is made (DBCreation.CreateDB: schema script, system values, version updates).
Public Class DbJobs
    Implements IDisposable

    Public ReadOnly Srv As New SqlServerStandIn
    Public DbName As String = "Jobs" & Guid.NewGuid().ToString("N").Substring(0, 6)
    ' a Data folder beside the EXE (here the runner's) for the job databases' files
    Public ReadOnly DataDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location), "Data")
    Public ReadOnly Created As Boolean
    Private ReadOnly HadSettings As Boolean = IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml")

    Public Sub New()
        ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(Srv.ServerName, "master"))
        Created = New DBCreation(ApplicationFeaturesManager.CurrentConnectionString).CreateDB(DataDir, DbName)
    End Sub

    ' Points the program's shared connection at the given database, as opening one does.
    Public Function Use(ByVal db As String) As SqlConnection
        ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(Srv.ServerName, db))
        Return New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
    End Function

    ' The system row as a new database gets it (CreateSQLDB).
    Public Sub WriteNewSystem(ByVal db As String)
        Dim blank As New IMMSSystem With {.SystemID = 1, .WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM, .SystemName = "Park", .PlantsObj = New Plants, .SystemSites = New Sites,
            .HistoricalEventsConverted = New HistoricalEventsColl, .NonWaterWindows = New NonWaterWindows, .NotesList = New Notes, .Maps = New SMMapReferences}
        Using cn = Use(db)
            IMMSSQLDBAccess.IMMSSQL2005DBAccess.SaveDataToEmptySQLDB(cn, blank)
        End Using
    End Sub

    ' The system as the main screen opens a database (frmMainGUI.OpenSQLDB).
    Public Function Load(ByVal db As String) As IMMSSystem
        Dim sys As New IMMSSystem
        ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True
        Try
            Using cn = Use(db)
                Assert.True(IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetSystem(cn, sys))
            End Using
        Finally
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False
        End Try
        Return sys
    End Function

    Public Function Scalar(ByVal db As String, ByVal sql As String) As Object
        Using cn As SqlConnection = Use(db)
            cn.Open()
            Return New SqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New SQLMOTools.SQLSMOFramework(Srv.ServerName).DropDB(DbName)
        Srv.Dispose()
        ' the other tests run with no database set
        ApplicationFeaturesManager.InitSQLConnectionString("")
        ' what loading and saving leave in the machine-wide folder: the database's map folder, the settings
        Dim common As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath
        If IO.Directory.Exists(common & "\Data\Maps\" & DbName) Then IO.Directory.Delete(common & "\Data\Maps\" & DbName, True)
        If Not HadSettings Then IO.File.Delete(common & "\Settings.xml")
    End Sub
End Class

' The job tests share the server, the database and the program's shared connection setting, so they run one at a time.
<CollectionDefinition("IMSCore database")>
Public Class DbJobsCollection
    Implements ICollectionFixture(Of DbJobs)
End Class
