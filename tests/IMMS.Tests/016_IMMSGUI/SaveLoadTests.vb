Imports ControllerEmulation
Imports DraraRen.GlobalUtility
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSSQLDBAccess
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' What the Add dialog and the program screens make is saved with File>Save and loads back, on the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class SaveLoadTests

    ''' <summary>
    ''' This is the fixture shared by the "IMSCore database" collection. It supplies the server, the
    ''' data folder and the Load, Scalar, Use and WriteNewSystem helpers used here.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    ''' <summary>
    ''' xUnit passes the collection's single DbJobs instance into each test class's constructor.
    ''' </summary>
    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    Private Function Save(ByVal db As String, ByVal sys As IMMSSystem) As IMMSSystem
        ' The database file is the data folder plus the name plus ".mdf". For example, db
        ' "Save1a2b3c" gives DataDir\Save1a2b3c.mdf.
        Dim settings As New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabasePath = _j.DataDir & "\" & db & ".mdf"}
        ' SaveSQLDB must report success before anything is loaded.
        Assert.True(DatabaseFunctions.SaveSQLDB(settings, sys))
        ' The result is a fresh load, so the callers' assertions see what the database holds
        ' rather than the objects they edited.
        Return _j.Load(db)
    End Function

    ''' <summary>A new database holding an ACC site with one two-station ACC controller, saved and loaded back.</summary>
    Private Function SavedAccController(ByVal db As String) As IMMSSystem
        ' CreateDB gets a connection string for the master database, because the new database does
        ' not exist yet.
        Assert.True(New DBCreation(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(_j.Srv.ServerName, "master")).CreateDB(_j.DataDir, db))
        _j.WriteNewSystem(db)
        ' WriteNewSystem and then Load give a system read back from the new database, which the
        ' builder then extends.
        Dim sys As IMMSSystem = _j.Load(db)
        B.AddSite(sys, SiteType_e.AccSite_e)
        ' One ACC master with two stations is created as controller 1 on the site just added.
        B.CreateController(sys, CType(B.NewItem, SiteBase), ControllerType_e.ACC, B.ControllerDesignation_e.ACCMaster, Data(ControllerType_e.ACC, 2), 1)
        Return Save(db, sys)
    End Function

    ''' <summary>
    ''' Builds the Add dialog's data for one controller, with stations passed as
    ''' ControllerData_Add's second argument.
    ''' </summary>
    Private Shared Function Data(ByVal ct As ControllerType_e, ByVal stations As Short) As IMMSAddData
        Return New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMMSStructures.ControllerData_Add(ct, stations, "", 1)}
    End Function

    <Fact>
    Public Sub SitesControllersStationsProgramsAndAWindowAreSavedAndLoadBackWithTheirEdits()
        ' Six hex characters of a new GUID give each run its own database name.
        Dim db As String = "Save" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Assert.True(New DBCreation(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(_j.Srv.ServerName, "master")).CreateDB(_j.DataDir, db))
        _j.WriteNewSystem(db)
        Dim sys As IMMSSystem = _j.Load(db)

        ' as the Add dialog's data reaches the builder (CommandHandlers.AddToSystem)
        B.AddSite(sys, SiteType_e.AccSite_e)
        Dim acc As SiteBase = CType(B.NewItem, SiteBase)
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim conv As SiteBase = CType(B.NewItem, SiteBase)
        Dim master As ControllerBase = B.CreateController(sys, acc, ControllerType_e.ACC, B.ControllerDesignation_e.ACCMaster, Data(ControllerType_e.ACC, 4), 5)
        ' The ICC is added against the conventional site's first controller entry as it stands
        ' after AddSite. After the reload, the site holds exactly two controllers, the ICC and the
        ' SRC.
        Dim icc As ControllerBase = B.AddController(sys, conv, conv.SiteControllers(0), B.ControllerDesignation_e.SiteInterface, Data(ControllerType_e.ICC, 3), 1, ControllerType_e.ICC)
        B.CreateController(sys, conv, ControllerType_e.SRC, B.ControllerDesignation_e.Standard, Data(ControllerType_e.SRC, 2), 2)
        master.ProgramsList(0).Runtimes(0).Duration = 600
        icc.ProgramsList(0).Runtimes(1).Duration = 300
        icc.ProgramsList(0).ProgramStartTimes(0).StartTime = "06:30"
        Dim nww As New NonWaterWindow With {.InUse = True, .DeviceRef = conv, .StartTime = Today.AddHours(8), .EndTime = Today.AddHours(9), .Note = "mowing"}
        ' The window's ID is taken from the system's NextId for the NonWaterWindow table before
        ' the window is added to the site.
        nww.NonWaterWindowID = sys.NextId(TableType.NonWaterWindow)
        conv.SiteNonWaterWindows.Add(nww)

        ' sys is replaced by the loaded copy, so every check and the second round of edits work on
        ' objects read from the database.
        sys = Save(db, sys)
        Assert.Equal(2, sys.SystemSites.Count)
        ' Sites are found by type with Single, not by position, so the test does not depend on
        ' load order and fails if a type appears twice.
        Dim acc2 As SiteBase = sys.SystemSites.Cast(Of SiteBase).Single(Function(s) TypeOf s Is SiteACC)
        Dim conv2 As SiteBase = sys.SystemSites.Cast(Of SiteBase).Single(Function(s) TypeOf s Is SiteConventional)
        Dim master2 As ControllerBase = acc2.SiteControllers(0)
        Assert.Equal(master.ControllerName, master2.ControllerName)
        Assert.Equal(4, master2.StationList.Count)
        Assert.Equal(600, master2.ProgramsList(0).Runtimes(0).Duration)
        Assert.Equal(2, conv2.SiteControllers.Count)
        Dim icc2 As ControllerBase = conv2.SiteControllers.Cast(Of ControllerBase).Single(Function(c) c.ControllerType = ControllerType_e.ICC)
        Assert.Equal(3, icc2.StationList.Count)
        Assert.Equal(300, icc2.ProgramsList(0).Runtimes(1).Duration)
        ' Both sides go through CDate, so the start time only has to round-trip as a time, not as
        ' the exact text "06:30".
        Assert.Equal(CDate("06:30"), CDate(icc2.ProgramsList(0).ProgramStartTimes(0).StartTime))
        Assert.Equal(2, conv2.SiteControllers.Cast(Of ControllerBase).Single(Function(c) c.ControllerType = ControllerType_e.SRC).StationList.Count)
        Assert.Equal("mowing", conv2.SiteNonWaterWindows.Cast(Of NonWaterWindow).Single().Note)

        ' an edit of each, saved again
        acc2.SiteName = "North"
        master2.ControllerName = "Pump House"
        icc2.StationList(0).Name = "Roses"
        icc2.ProgramsList(0).Runtimes(1).Duration = 420
        icc2.ValveDelay = 15
        ' The edited objects are saved again into the same database, and then each one is looked
        ' up anew in the reloaded system.
        sys = Save(db, sys)
        acc2 = sys.SystemSites.Cast(Of SiteBase).Single(Function(s) TypeOf s Is SiteACC)
        Assert.Equal("North", acc2.SiteName)
        Assert.Equal("Pump House", acc2.SiteControllers(0).ControllerName)
        icc2 = sys.SystemSites.Cast(Of SiteBase).Single(Function(s) TypeOf s Is SiteConventional).SiteControllers.Cast(Of ControllerBase).Single(Function(c) c.ControllerType = ControllerType_e.ICC)
        Assert.Equal("Roses", icc2.StationList(0).Name)
        Assert.Equal(420, icc2.ProgramsList(0).Runtimes(1).Duration)
        Assert.Equal(15, icc2.ValveDelay)
        ' The test's database is dropped once all assertions have passed.
        Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(db)
    End Sub

    <Fact>
    Public Sub StoredAlarmsLoadWithTheirControllerForTheAlarmWindow()
        Dim db As String = "Alm" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim sys As IMMSSystem = SavedAccController(db)
        ' The ID is read from the loaded controller, so the inserted alarm rows carry the ID that
        ' the database gave it.
        Dim id As Integer = sys.SystemSites(0).SiteControllers(0).ControllerID
        For i As Integer = 1 To 2
            ' Two alarm rows are written, with LocalID 1 and 2, for that one controller.
            _j.Scalar(db, "INSERT INTO Alarms (LocalID, ControllerID, Type, Date, StartTime, Duration, NotReadFlag, ACCProgramID, ACCDescriptionCode, ACCReasonCode, ACCModeCode) VALUES (" & i & ", " & id & ", 0, '2026-03-10 07:00:00.000', '2026-03-10 07:00:00.000', 0, 1, -1, 1, 1, 1)")
        Next

        ' the alarm window lists the loaded controller's alarm list
        Assert.Equal(2, _j.Load(db).SystemSites(0).SiteControllers(0).AlarmList.Count)
        Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(db)
    End Sub

    <Fact>
    Public Sub AFlowMeterSetOnTheSensorsTabIsSavedAndLoadsBack()
        Dim db As String = "Flow" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim sys As IMMSSystem = SavedAccController(db)

        ' as the Sensors tab sets them on the loaded controller's flow meter
        Dim fm As FlowMeter = sys.SystemSites(0).SiteControllers(0).FlowMeter
        fm.FlowMeterType = FlowMeterType_e.OTHER
        fm.KFactor = 1.25
        fm.Offset = 0.5
        ' Save returns a reloaded system, so fm is now the flow meter read back from the database.
        fm = Save(db, sys).SystemSites(0).SiteControllers(0).FlowMeter
        Assert.Equal(FlowMeterType_e.OTHER, fm.FlowMeterType)
        Assert.Equal(1.25, fm.KFactor)
        Assert.Equal(0.5, fm.Offset)
        Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(db)
    End Sub

    <Fact>
    Public Sub StoredGroupsKeepTheirLocalIDsWhenOneIsMissing()
        ' a database of its own, so the other tests' sites stay first in theirs
        Dim db As String = "Ssg" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Use opens master and is disposed at once. CreateDB below then takes
        ' CurrentConnectionString, which this call is relied on to leave pointing at master.
        _j.Use("master").Dispose()
        Assert.True(New DBCreation(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString).CreateDB(_j.DataDir, db))
        Try
            _j.WriteNewSystem(db)
            ' The site, its controller and three groups are written straight with SQL. The groups
            ' have LocalIDs 1, 2 and 5, which leaves 3 and 4 unused.
            _j.Scalar(db, "EXEC spInsert_Site @LocalID = 1, @SystemID = 1, @LocationName = 'North', @SiteType = 1" & vbCrLf &
                "EXEC spInsert_Controller @LocalID = 1, @LocationID = 1, @ControllerName = 'Pump House', @Type = 4, @NumberOfStations = 2" & vbCrLf &
                "INSERT INTO SSGs (LocalID, ControllerID, SSGName) VALUES (1, 1, 'Lawn')" & vbCrLf &
                "INSERT INTO SSGs (LocalID, ControllerID, SSGName) VALUES (2, 1, 'Beds')" & vbCrLf &
                "INSERT INTO SSGs (LocalID, ControllerID, SSGName) VALUES (5, 1, 'Trees')")

            Dim c As ACCController = CType(_j.Load(db).SystemSites(0).SiteControllers(0), ACCController)
            Dim groups = c.SSGList.Cast(Of SSG)()
            ' "Trees" must keep LocalID 5 and not be renumbered into the gap.
            Assert.Equal(5, groups.Single(Function(g) g.Name = "Trees").LocalID)
            ' the default group 3 stays the only one numbered 3
            Assert.Equal(1, groups.Count(Function(g) g.LocalID = 3))
        Finally
            ' The Finally block drops the database and removes the maps folder named after it,
            ' whether or not the assertions passed.
            Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(db)
            Dim maps As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & db
            If IO.Directory.Exists(maps) Then IO.Directory.Delete(maps, True)
        End Try
    End Sub
End Class
