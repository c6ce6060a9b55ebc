Imports ControllerEmulation
Imports DraraRen.GlobalUtility
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSSQLDBAccess
Imports Xunit

' 022's database jobs through its own classes, against the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class DbJobsTests

    ''' <summary>
    ''' The collection fixture, shared by every test in the "IMSCore database" collection. They all
    ''' use the same server, the same database and the program-wide connection string, so rows one
    ''' test writes stay visible to the tests after it.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    ''' <summary>
    ''' xUnit passes the one collection fixture in through this constructor, and the same instance
    ''' serves every test class in the collection.
    ''' </summary>
    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    <Fact>
    Public Sub NewDatabaseIsCreatedWithItsSystemValuesAndListsInSysDatabases()
        ' Created holds the result of CreateDB from the fixture's constructor. The two queries
        ' then show that the server lists exactly one database of that name and that its
        ' SystemValues hold WaterCost as "1.00".
        Assert.True(_j.Created)
        Assert.Equal(1, CInt(_j.Scalar("master", "select count(*) from sys.databases where name = '" & _j.DbName & "'")))
        Assert.Equal("1.00", CStr(_j.Scalar(_j.DbName, "select ItemValue from SystemValues where ItemKey = 'WaterCost'")))
    End Sub

    ' An older database upgraded from 1.45 whose Stations columns fail to be added (here the ALTER
    ' meets a CycleSoadMode already there) stays at 1.45, so the step runs again at the next load.
    <Fact>
    Public Sub StationsColumnsThatFailToBeAddedLeaveTheDatabaseAt145()
        ' This is a separate throwaway database, so the broken schema below never touches the
        ' fixture's one. The first six hex digits of a new Guid keep names apart between runs.
        Dim db As String = "Old" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' CREATE DATABASE goes through Scalar on master only for its effect, and the returned
        ' value is ignored.
        _j.Scalar("master", "CREATE DATABASE " & db)
        Try
            ' Builds just enough of an older schema: Stations already holds CycleSoadMode, so the
            ' upgrade's ALTER that adds it fails, and DBVERSION starts at 1.45.
            _j.Scalar(db, "CREATE TABLE Stations (StationID int, CycleSoadMode int NULL)" & vbCrLf &
                "CREATE TABLE SystemValues (ItemKey nvarchar(50), ItemValue nvarchar(50))" & vbCrLf &
                "INSERT INTO SystemValues VALUES ('DBVERSION', '1.45')")
            Dim ver As String = "1.45"
            Using cn = _j.Use(db)
                ' The connection from Use also points the program's shared connection string at
                ' the throwaway database before DoUpdate runs.
                Call New SQLVersionUpdate.DBVersionUpdate With {.DBConn = cn}.DoUpdate(ver)
            End Using
            ' The stored DBVERSION is read back, not the ver variable, so this checks what the
            ' database itself records after the failed step.
            Assert.Equal("1.45", CStr(_j.Scalar(db, "select ItemValue from SystemValues where ItemKey = 'DBVERSION'")))
        Finally
            ' The drop sits in Finally, so the throwaway database is removed even when an assert
            ' above fails.
            Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(db)
        End Try
    End Sub

    ''' <summary>
    ''' Each call reads the fixture database afresh through DbJobs.Load, which sets the loading flag
    ''' around GetSystem.
    ''' </summary>
    Private Function Load() As IMMSSystem
        Return _j.Load(_j.DbName)
    End Function

    <Fact>
    Public Sub SystemLoadsWithItsSiteControllerStationsAndProgramsAndASavedChangeLoadsBack()
        ' the system row as a new database gets it, the rest as the program's procedures write them
        _j.WriteNewSystem(_j.DbName)
        ' One batch through the program's own procedures. It adds one site under system 1, one
        ' controller under that site, two stations with LocalID 1 and 2, and one program, each
        ' linked to its parent by ID.
        _j.Scalar(_j.DbName, "EXEC spInsert_Site @LocalID = 1, @SystemID = 1, @LocationName = 'North', @SiteType = 0" & vbCrLf &
            "EXEC spInsert_Controller @LocalID = 1, @LocationID = 1, @ControllerName = 'Pump House', @Type = 2, @NumberOfStations = 2" & vbCrLf &
            "EXEC spInsert_Station @LocalID = 1, @ControllerID = 1, @StationName = 'Bed 1'" & vbCrLf &
            "EXEC spInsert_Station @LocalID = 2, @ControllerID = 1, @StationName = 'Bed 2'" & vbCrLf &
            "EXEC spInsert_Program @LocalID = 1, @ControllerID = 1, @Name = 'A', @WeekDay = 1")

        Dim sys As IMMSSystem = Load()
        Assert.Equal("Park", sys.SystemName)
        ' The rows above give exactly one site and one controller, so index 0 reaches both.
        Dim c As ControllerBase = sys.SystemSites(0).SiteControllers(0)
        Assert.Equal("North", c.Site.SiteName)
        Assert.Equal("Pump House", c.ControllerName)
        ' Station names are expected in insertion order.
        Assert.Equal({"Bed 1", "Bed 2"}, c.StationList.Cast(Of Station).Select(Function(s) s.Name).ToArray())
        Assert.Equal(1, c.ProgramsList.Count)

        ' Renames the second station on the loaded object only. The settings name the fixture's
        ' server and its .mdf in the Data folder so SaveSQLDB can find the database.
        c.StationList(1).Name = "Roses"
        Dim settings As New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabasePath = _j.DataDir & "\" & _j.DbName & ".mdf"}
        Assert.True(DatabaseFunctions.SaveSQLDB(settings, sys))
        ' A second Load reads from the tables again, so "Roses" here shows that the save reached
        ' the Stations row.
        Assert.Equal("Roses", Load().SystemSites(0).SiteControllers(0).StationList(1).Name)
    End Sub

    ' The system row, saved or written into an empty database, keeps the last full sync's date and
    ' time apart from the last alarm check's.
    <Fact>
    Public Sub SystemRowKeepsItsLastSyncApartFromItsLastAlarmSync()
        ' Starts from the system row a new database gets, so the sync columns hold nothing from
        ' earlier tests.
        _j.WriteNewSystem(_j.DbName)
        Dim settings As New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabasePath = _j.DataDir & "\" & _j.DbName & ".mdf"}
        ' The second writer calls SaveIMMSObj on a connection from Use. This checks the same
        ' columns through the path that writes into an empty database.
        Dim writeIntoEmpty As Func(Of IMMSSystem, Boolean) = Function(sys)
                                                                 Using cn = _j.Use(_j.DbName)
                                                                     Return IMMSSQL2005DBAccess.SaveIMMSObj(cn, sys)
                                                                 End Using
                                                             End Function
        ' Each pass loads, gives full sync and alarm sync different dates and times, writes, and
        ' reads back. A writer that mixed the two would store the alarm values.
        For Each write As Func(Of IMMSSystem, Boolean) In {Function(sys) DatabaseFunctions.SaveSQLDB(settings, sys), writeIntoEmpty}
            Dim sys As IMMSSystem = Load()
            sys.LastSyncDate = #1/2/2024#
            sys.LastSyncTime = #1/2/2024 6:00:00 AM#
            sys.LastAlarmSyncDate = #3/4/2024#
            sys.LastAlarmSyncTime = #3/4/2024 7:00:00 PM#
            Assert.True(write(sys))
            Assert.Equal(#1/2/2024#, Load().LastSyncDate)
            ' LastSyncTime is read straight from the column, so the check does not depend on the
            ' loader.
            Assert.Equal(#1/2/2024 6:00:00 AM#, CDate(_j.Scalar(_j.DbName, "select LastSyncTime from Systems")))
            ' Clears both sync columns so the second writer cannot pass on values left by the
            ' first.
            _j.Scalar(_j.DbName, "update Systems set LastSyncDate = null, LastSyncTime = null")
        Next
    End Sub

    ' The last full sync's time loads from its own column, not from the sync start time.
    <Fact>
    Public Sub SystemLoadsItsLastSyncTime()
        _j.WriteNewSystem(_j.DbName)
        ' Sync start at 01:00 and last sync at 06:00 differ, so reading the wrong column would
        ' give one hour instead of six.
        _j.Scalar(_j.DbName, "update Systems set SyncStartTime = '2024-01-01 01:00', LastSyncTime = '2024-01-02 06:00'")
        Assert.Equal(New TimeSpan(6, 0, 0), Load().LastSyncTime.TimeOfDay)
    End Sub

    ' A saved ACC controller (ID 90, no other rows of it) with a stored response on sensors 1 and 2;
    ' sensor 1 is deleted and the controller saved.
    <Fact>
    Public Sub DeletingOneAccSensorKeepsTheOtherSensorsResponses()
        ' Two response rows for controller 90, on sensor inputs 1 and 2. Their generated
        ' ACCSensorResponseID keys are read back below to tie each in-memory response to its row.
        _j.Scalar(_j.DbName, "INSERT INTO ACCSensorResponses (LocalID, ControllerID, SensorInput) VALUES (1, 90, 1)" & vbCrLf &
            "INSERT INTO ACCSensorResponses (LocalID, ControllerID, SensorInput) VALUES (1, 90, 2)")
        ' A minimal object tree: the site carries a System and a controller list, and the
        ' controller a FlowMeter. The controller is marked Modified and each sensor Clean, so only
        ' sensor 1 differs from what is stored.
        Dim site As New SiteACC With {.System = New IMMSSystem, .SiteControllers = New Controllers}
        Dim ctlr As New ACCController With {.Site = site, .ControllerID = 90, .FlowMeter = New FlowMeter}
        ctlr.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
        For i As Integer = 1 To 2
            Dim sen As New SensorACC With {.Controller = ctlr, .SensorNumber = i, .SensorResponses = New ACCSensorResponses}
            ' Each response takes the row's generated key, found by controller and sensor input.
            sen.SensorResponses.add(New ACCSensorResponse With {.SensorInput = i,
                .ID = CInt(_j.Scalar(_j.DbName, "select ACCSensorResponseID from ACCSensorResponses where ControllerID = 90 and SensorInput = " & i))})
            sen.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Clean)
            ctlr.Sensors.add(sen)
        Next
        ' Sensors(0) is sensor 1, the first one added in the loop.
        ctlr.Sensors(0).SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.ReadyToDelete)

        Using cn = _j.Use(_j.DbName)
            Assert.True(ctlr.WriteToDB(cn))
        End Using

        Assert.Equal(0, CInt(_j.Scalar(_j.DbName, "select count(*) from ACCSensorResponses where ControllerID = 90 and SensorInput = 1")))
        Assert.Equal(1, CInt(_j.Scalar(_j.DbName, "select count(*) from ACCSensorResponses where ControllerID = 90 and SensorInput = 2")))
        ' Removes the row that is left, so later tests see no responses for controller 90.
        _j.Scalar(_j.DbName, "DELETE FROM ACCSensorResponses WHERE ControllerID = 90")
    End Sub

    ' A save whose server cannot be reached reports its failure, so the jobs that save first stop.
    <Fact>
    Public Sub SaveThatCannotReachTheServerReportsFailure()
        Dim sys As New IMMSSystem With {.SystemID = 1, .SystemName = "Park", .PlantsObj = New Plants, .SystemSites = New Sites, .NonWaterWindows = New NonWaterWindows, .NotesList = New Notes, .Maps = New SMMapReferences}
        ' Port 1 on the loopback address has nothing listening, so every connection attempt fails.
        Dim settings As New ImmsSettings With {.SQLServerName = "127.0.0.1,1", .ActiveDatabasePath = _j.DataDir & "\" & _j.DbName & ".mdf"}
        Try
            ' The shared connection string is pointed at the unreachable address as well, so the
            ' save finds no reachable server through the settings or the shared string.
            GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString("127.0.0.1,1", _j.DbName))
            Assert.False(DatabaseFunctions.SaveSQLDB(settings, sys))
        Finally
            ' Use is called only to point the shared connection string back at the fixture's
            ' server. The connection it returns is disposed unopened.
            _j.Use(_j.DbName).Dispose()
        End Try
    End Sub

    ' Opening a database whose server cannot be reached fails, and the failure is logged under the load.
    <Fact>
    Public Sub LoadThatCannotReachTheServerIsLogged()
        Dim log As String = IO.Path.Combine(Windows.Forms.Application.StartupPath, "UnexpectedException.log")
        ' The log's length before the call marks where this test's entries begin, or 0 when there
        ' is no log yet.
        Dim before As Long = If(IO.File.Exists(log), New IO.FileInfo(log).Length, 0)
        Using cn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString("127.0.0.1,1", _j.DbName))
            Assert.False(IMMSSQL2005DBAccess.GetSystem(cn, New IMMSSystem))
        End Using
        Dim logged As String
        Using r As New IO.StreamReader(log)
            ' Seeking past the old length skips entries left by earlier tests or runs, so only
            ' this load's entries are searched.
            r.BaseStream.Seek(before, IO.SeekOrigin.Begin)
            logged = r.ReadToEnd()
        End Using
        Assert.Contains("Module: GetSystem", logged)
    End Sub

    <Fact>
    Public Sub SaveAsCopiesTheOpenDatabaseUnderTheNewName()
        Dim copy As String = "Copy" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim settings As New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabaseName = _j.DbName}
        ' Only resets the shared connection string to the fixture database before copying.
        _j.Use(_j.DbName).Dispose()
        ' Besides copying, CopySQLDB must move settings.ActiveDatabaseName to the new name, as the
        ' next line checks.
        Assert.True(DatabaseFunctions.CopySQLDB(copy, _j.DbName, settings, New IMMSSystem, True))
        Assert.Equal(copy, settings.ActiveDatabaseName)
        ' its files in the program's Data folder, where File>Open lists them
        Assert.True(IO.File.Exists(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & copy & ".mdf"))
        Const q As String = "select ItemValue from SystemValues where ItemKey = 'DBVERSION'"
        ' The same DBVERSION in source and copy shows that the copy carries the source's
        ' SystemValues.
        Assert.Equal(CStr(_j.Scalar(_j.DbName, q)), CStr(_j.Scalar(copy, q)))
        Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(copy)
    End Sub

    <Fact>
    Public Sub ReaderReportsWhetherItHoldsAColumn()
        Using cn = _j.Use(_j.DbName)
            Using rdr = IMMSSQL2005DBAccess.GetDataReader(cn, "select * from Systems")
                ' Both a real column and an absent one are checked against the same open reader.
                Assert.True(IMMSSQL2005DBAccess.DoesReaderHaveColumn(rdr, "SystemName"))
                Assert.False(IMMSSQL2005DBAccess.DoesReaderHaveColumn(rdr, "NoSuchColumn"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub QueryOnAMissingTableEndsInTheReadersErrorPath()
        Using cn = _j.Use(_j.DbName)
            ' A query on a missing table fails, and GetDataReader hands back Nothing instead of a
            ' reader.
            Assert.Null(IMMSSQL2005DBAccess.GetDataReader(cn, "select * from NoSuchTable"))
        End Using
    End Sub
End Class
