' Builds and tears down the in-memory tree of an irrigation system: sites, their controllers,
' controller stations and SSGs, and the runtime entries that tie each program to a station or an
' SSG. A typical path starts with AddSite, which gives a conventional site a default controller.
' CreateController then builds or reuses a controller and hands it to
' InitializeControllerRuntimes, which sizes the station list and creates runtimes. The removal
' helpers take stations away together with their runtimes, SSG memberships and custom manual
' targets. IDs come from two sources: the system's per-table NextID counters, which are read and
' then advanced, and scans that return one past the highest ID already present. NewItem holds the
' last site or controller created, and each Sub and Function routes its exceptions to a handler
' instead of rethrowing, so a failed call returns the default value of its return type.
Imports IMMSGUI
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports GenericCommManager

Namespace Global.App.Irrigation
Module SiteControllerBuilder

    ''' <summary>
    ''' Holds the site or controller most recently created by AddSite, AddController or
    ''' CreateController. It is untyped and exposed through NewItem.
    ''' </summary>
    Private _newItem
    ''' <summary>
    ''' One exception handler serves every method of the module except CreateDefaultController,
    ''' which creates its own. Each method catches its own exceptions and passes them here.
    ''' </summary>
    Private uehSystemEditor As New UnexpectedExceptionHandler("SystemEditor")

#Region "Properities"

    Public Property NewItem() As Object
        Get
            Return _newItem
        End Get

        Set(ByVal value As Object)
            _newItem = value
        End Set
    End Property

#End Region

#Region "Methods"


    ''' <summary>
    ''' Standard is 0, ACCMaster is 1 and SiteInterface is 2. CreateController treats ACCMaster and
    ''' SiteInterface alike and sends every other value down the standard path.
    ''' </summary>
    Public Enum ControllerDesignation_e
        Standard = 0
        ACCMaster
        SiteInterface
    End Enum

    ''' <summary>
    ''' Returns a format pattern rather than padding, and callers pass it to Format with the same
    ''' number. 7 gives "07" and 42 gives "42". At 100 and above the pattern is "000", so 150 stays
    ''' "150" and 1234 stays "1234".
    ''' </summary>
    Function ZeroPadPrefix(ByVal miNum As Integer) As String
        Try
            If miNum < 100 Then
                Return "00"
            Else
                Return "000"
            End If
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Only the site's controller list changes. The controller object keeps its own programs,
    ''' stations and runtimes.
    ''' </summary>
    Public Sub RemoveControllerFromSite(ByVal controller As ControllerBase, _
                                ByVal site As SiteBase, ByRef immsSystem As IMMSSystem)
        Try
            site.SiteControllers.Remove(controller)

        Catch exp As Exception
            uehSystemEditor.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the given site itself from the system's site list and leaves the site's own
    ''' controller list as it is. When the system list is empty, nothing happens.
    ''' </summary>
    Public Sub RemoveSiteControllers(ByVal site As SiteBase, ByRef immsSystem As IMMSSystem)
        Try
            If immsSystem.SystemSites.Count > 0 Then
                immsSystem.SystemSites.Remove(site)
            End If

        Catch exp As Exception
            uehSystemEditor.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes, from every program of the controller, the runtimes bound to the station. Matching
    ''' is by StationID rather than by object, so any Station instance with the same ID counts.
    ''' </summary>
    Private Sub RemoveStationRuntime(ByVal station As Station, ByVal controller As ControllerBase)
        Try
            For Each program As ProgramBase In controller.ProgramsList
                If program.Runtimes.Count >= 1 Then
                    ' Every runtime of each program is checked, and those that point at this
                    ' station are removed. Programs with no runtimes are skipped.
                    For rtIdx As Integer = program.Runtimes.Count - 1 To 0 Step -1
                        ' The walk runs from the last index down, so removing an entry does not
                        ' shift the entries still to be visited. A forward walk would skip the
                        ' runtime that follows each removed one.
                        Dim rt As RuntimeBase = program.Runtimes(rtIdx)
                        ' Runtimes with no device, or with a device that is not a Station, stay in
                        ' place.
                        If rt.StationDevice IsNot Nothing AndAlso TypeOf rt.StationDevice Is Station AndAlso CType(rt.StationDevice, Station).StationID = station.StationID Then
                            program.Runtimes.Remove(rt)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the last qtyToRemove stations of the controller together with what refers to them,
    ''' and returns True when it ran. An empty station list or a quantity of 0 or less returns False
    ''' with no change. A handled exception also returns False, because the function then falls
    ''' through to its Boolean default.
    ''' </summary>
    Public Function RemoveStations(ByRef controller As ControllerBase, ByVal qtyToRemove As Short, ByVal mctrIMMS As IMMSSystem) As Boolean

        Try
            Dim lStartIdx As Integer
            Dim lstationCount As Integer
            Dim lEndIdx As Integer
            Dim iSSGStationRemoveCount As Integer

            If controller.StationList.Count = 0 Then
                Return False
            End If

            If qtyToRemove <= 0 Then
                Return False
            End If

            lstationCount = controller.StationList.Count

            ' The range covers the tail of the list. With 10 stations and qtyToRemove 3, the start
            ' is 7 and the end is 9, so indexes 9, 8 and 7 are removed.
            lStartIdx = controller.StationList.Count - qtyToRemove
            lEndIdx = controller.StationList.Count - 1

            Dim lStaIdx As Integer

            ' Stepping down means each removal only shortens the list beyond the indexes still to
            ' be read.
            For lStaIdx = lEndIdx To lStartIdx Step -1
                Dim sta As Station = controller.StationList.Item(lStaIdx)

                ' Only ACC controllers carry SSG memberships and custom manuals, so only they need
                ' this extra cleanup before the station goes.
                If TypeOf controller Is ACCController Then
                    For Each ssgItem As SSG In CType(controller, ACCController).SSGList
                        ' Membership is looked up by StationID. The station is taken out of every
                        ' SSG that holds it, not just the first, and each removal is counted.
                        Dim staSSG As Station = ssgItem.GetStationMemberByStaID(sta.StationID)
                        If staSSG IsNot Nothing Then
                            ssgItem.Remove(staSSG)
                            iSSGStationRemoveCount += 1
                        End If
                    Next

                    For Each cm As CustomManual In CType(controller, ACCController).CustomManualList
                        For Each cme As CustomManualEvent In cm.CustomManualEvents
                            ' Events aimed at an SSG are left alone. An event aimed at the removed
                            ' station loses its target and has its runtime reset to 0, while the
                            ' custom manual itself stays.
                            If cme.StationDevice IsNot Nothing Then
                                If TypeOf cme.StationDevice Is SSG Then
                                    Continue For
                                ElseIf TypeOf cme.StationDevice Is Station Then
                                    If (CType(cme.StationDevice, Station)).StationID = sta.StationID Then
                                        cme.StationDevice = Nothing
                                        cme.Runtime = 0
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                ' The runtimes are cleared before the station leaves the list, while sta still
                ' names it, so no program runtime is left pointing at a removed station.
                RemoveStationRuntime(sta, controller)
                controller.StationList.Remove(sta)
            Next

            Return True

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Gives each program of the ACC controller one runtime with value 0 for a newly added station.
    ''' The IDs are consecutive values drawn from the system's runtime counter.
    ''' </summary>
    Public Sub AddStationRuntimes(ByVal immsSystem As IMMSSystem, ByVal acc As ACCController, ByVal controllerSta As StationACC)
        Try
            For Each program As ProgramBase In acc.ProgramsList
                Dim runtimeID As Integer = immsSystem.NextID(TableType.eRuntime)
                Dim rtBase As New RuntimeBase(runtimeID, 0, program, controllerSta)
                ' The insert index places the new runtime ahead of the last SSGList.Count entries,
                ' which keeps it with the station runtimes when the SSG runtimes sit at the end.
                ' For example, 5 station runtimes and 2 SSG runtimes make 7 entries, and the
                ' insert goes at index 5.
                Dim rtIdx As Integer = program.Runtimes.Count - acc.SSGList.Count
                program.Runtimes.Insert(rtIdx, rtBase)
                ' The counter advances only after the runtime is built, so each program takes the
                ' next unused ID. With the counter at 40 and three programs, the IDs are 40, 41
                ' and 42, and the counter ends at 43.
                immsSystem.NextID(TableType.eRuntime) += 1
            Next
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Gives each program of the controller one runtime with value 0 bound to the SSG, appended
    ''' through AddRuntime. The IDs come from the separate SSG runtime counter, read and then
    ''' advanced in the same way as for station runtimes.
    ''' </summary>
    Public Sub AddSsgRuntimes(ByVal immsSystem As IMMSSystem, ByVal controller As ControllerBase, ByVal ssgItem As SSG)
        Try
            For Each program As ProgramBase In controller.ProgramsList
                Dim runtimeID As Integer = immsSystem.NextID(TableType.eSSGRuntime)
                Dim rtBase As New RuntimeBase(runtimeID, 0, program, ssgItem)
                program.AddRuntime(rtBase)
                immsSystem.NextID(TableType.eSSGRuntime) += 1
            Next
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing SSG is skipped without error. No runtimes are created here, so the station's
    ''' existing runtimes are unchanged.
    ''' </summary>
    Public Function AddStationToSsg(ByVal ssgItem As SSG, ByVal controllerSta As Station)
        Try
            If ssgItem IsNot Nothing Then
                ssgItem.Add(controllerSta)
            End If
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Appends one SSG to the controller and returns True. It returns False for a Nothing
    ''' controller or for a controller that already holds 20 SSGs.
    ''' </summary>
    Public Function AddSsg(ByVal controller As ACCController, ByVal immsSystem As IMMSSystem, _
                                       ByVal waterFlowSetting As WaterFlowSetting_e) As Boolean
        Try
            Dim bRetVal As Boolean = False

            If controller IsNot Nothing Then
                Dim ssgItem As New SSG
                Dim ssgCount As Short

                If controller.SSGList.Count = 20 Then
                    Return bRetVal
                End If


                ' The local ID and name follow the list position: a controller with 2 SSGs gets
                ' local ID 3 and the name "SSG 03".
                ssgCount = controller.SSGList.Count + 1

                ssgItem.Controller = controller
                ssgItem.LocalID = ssgCount
                ssgItem.SSGID = immsSystem.NextID(TableType.eSSG)
                ssgItem.Name = "SSG " + Format(ssgCount, "00")
                ssgItem.WaterFlowSetting = waterFlowSetting
                ' Runtimes are created for the SSG before it joins SSGList. The SSG counter
                ' advances only after its ID has been taken.
                AddSsgRuntimes(immsSystem, controller, ssgItem)
                immsSystem.NextID(TableType.eSSG) += 1

                controller.SSGList.Add(ssgItem)
                bRetVal = True
            End If

            Return bRetVal

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Appends up to quantity stations and stops as soon as the controller reaches
    ''' Rules.MaxStations. Nothing happens for a Nothing controller or a quantity of 0 or less. Each
    ''' station gets the given water flow setting and an ID from the system's station counter, but
    ''' no runtimes.
    ''' </summary>
    Public Sub AddStations(ByVal controller As ControllerBase, ByVal quantity As Integer, ByVal immsSystem As IMMSSystem, ByVal waterFlowSetting As WaterFlowSetting_e)
        Try
            If controller IsNot Nothing AndAlso quantity > 0 Then
                Dim sta As Station
                Dim lNewIdx As Integer
                Dim lNewSta As Integer
                Dim lStaName As String

                ' Local IDs continue from the current count. A controller with 8 stations and a
                ' maximum of 10 that is asked for 5 gets stations 9 and 10, and then the loop
                ' exits.
                lNewIdx = controller.StationList.Count + 1

                For lNewSta = 1 To quantity
                    If controller.StationList.Count < controller.Rules.MaxStations Then
                        'create a new station and add it to the
                        'station definitions
                        If TypeOf controller Is ACCController Then
                            ' IsInitializing stays set while the fields are filled and is cleared
                            ' just before the station joins the list.
                            sta = New StationACC
                            sta.IsInitializing = True
                        Else
                            sta = New Station
                            sta.IsInitializing = True
                        End If


                        'assign the station to the station list
                        sta.Controller = controller
                        sta.StationID = immsSystem.NextID(TableType.eStation)
                        ' Names below 100 use two digits and the rest use three, so local ID 9
                        ' gives "STATION 09" and 120 gives "STATION 120". Name carries the
                        ' localized prefix, while SafeName always uses the fixed word "STATION".
                        If lNewIdx < 100 Then
                            lStaName = I18n.GetString("SYST_STATION_2201") + " " &
                                Format$(lNewIdx, "00")
                            sta.Name = lStaName
                            sta.SafeName = "STATION " + Format$(lNewIdx, "00")
                        Else
                            sta.Name = I18n.GetString("SYST_STATION_2201") + " " &
                                Format$(lNewIdx, "000")
                            sta.SafeName = "STATION " + Format$(lNewIdx, "000")
                        End If
                        sta.WaterFlowSetting = waterFlowSetting
                        immsSystem.NextID(TableType.eStation) += 1
                        sta.LocalID = lNewIdx
                        sta.IsInitializing = False
                        controller.StationList.Add(sta)

                        lNewIdx += 1        'assign a new local ID
                    Else
                        Exit For
                    End If
                Next 'lNewSta
            End If
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        Finally
        End Try
    End Sub

    'Create default entries for a controller
    Public Sub InitializeControllerRuntimes(immsSystem As IMMSSystem, site As SiteBase, c As ControllerBase, ct As ControllerType_e, _
                                              ccd As ControllerDesignation_e, Optional data As IMMSAddData = Nothing, _
                                              Optional SkipControllerAdd As Boolean = False)
        ' Prepares a controller for a site in four steps. It attaches the controller and creates
        ' empty programs, then moves the station count toward data's target within
        ' Rules.MaxStations. Next it builds one runtime per program and station, plus one per
        ' program and SSG on ACC controllers. Finally it adds the controller to the site unless
        ' SkipControllerAdd is set.
        Try
            ' When data is Nothing none of this runs, so the controller stays unattached and
            ' outside the site list.
            If data IsNot Nothing Then
                c.Site = site
                c.CreateEmptyPrograms(immsSystem)

                ' Only a BController gets empty sensors and the system's emulation delegate at
                ' this point.
                If TypeOf c Is BController Then
                    CType(c, BController).CreateEmptySensors()
                    c.EmulationReactor = immsSystem.ControllerEmuDelegate
                End If

                ' Stations are added only while the count is below both the maximum and
                ' stationsToAdd, and AddStations also stops at the maximum. With a target of 30, a
                ' maximum of 24 and 20 stations, 10 are requested and 4 are received.
                If c.StationList.Count < c.Rules.MaxStations Then
                    If data IsNot Nothing Then
                        If c.StationList.Count < data.ControllerData.stationsToAdd Then
                            AddStations(c, data.ControllerData.stationsToAdd - c.StationList.Count, immsSystem, c.WaterFlowUnits)
                        End If
                    End If
                ElseIf c.StationList.Count > c.Rules.MaxStations Then
                    ' A controller already above its maximum loses the excess from the end of its
                    ' list. For example, 30 stations with a maximum of 24 loses 6, together with
                    ' their SSG memberships and runtimes.
                    Dim lNumStations As Integer
                    lNumStations = c.StationList.Count - c.Rules.MaxStations
                    RemoveStations(c, lNumStations, c.Site.System)
                End If

                For Each program As ProgramBase In c.ProgramsList
                    ' Each program is marked Unchanged and then receives one runtime of value 0
                    ' for every station now in the list, existing stations included.
                    program.DataStatus = SharedLib.DataStatus_e.Unchanged
                    For Each sta As Station In c.StationList
                        ' IDs are read from the runtime counter and then advanced. With the
                        ' counter at 40, two programs and three stations get IDs 40 to 45, and the
                        ' counter ends at 46.
                        Dim rtBase As New RuntimeBase(immsSystem.NextID(TableType.eRuntime), 0, program, sta)
                        program.AddRuntime(rtBase)
                        immsSystem.NextID(TableType.eRuntime) += 1
                    Next

                    If TypeOf c Is ACCController Then
                        ' SSG runtimes go straight into the program's RuntimesSSGs list rather
                        ' than through AddRuntime, with IDs from the SSG runtime counter. The cast
                        ' requires ACC controllers to hold ACCProgram programs.
                        For Each ssgItem As SSG In CType(c, ACCController).SSGList
                            Dim ssgrtBase As New RuntimeBase(immsSystem.NextID(TableType.eSSGRuntime), 0, program, ssgItem)
                            CType(program, ACCProgram).RuntimesSSGs.Add(ssgrtBase)
                            immsSystem.NextID(TableType.eSSGRuntime) += 1
                        Next
                    End If
                Next

                ' Callers that work on a controller already in the site pass True so it is not
                ' listed twice.
                If SkipControllerAdd = False Then
                    site.SiteControllers.Add(c)
                End If
            End If

        Catch exp As Exception
            uehSystemEditor.HandleException(exp, True)
        End Try
    End Sub

    'Add the new controllers entries to the system
    Public Function AddController(immsSystem As IMMSSystem, site As SiteBase, c As ControllerBase,
                                 cdd As ControllerDesignation_e,
                                 Optional data As IMMSAddData = Nothing, _
                                 Optional controllerAddress As Integer = 0, _
                                 Optional controllerType As ControllerType_e = Nothing) As ControllerBase
        ' Completes a controller that already belongs to a site. The site argument is replaced by
        ' c.Site, and a controller without a site yields Nothing.
        Try
            site = c.Site
            If site Is Nothing Then
                Return Nothing
            End If


            If c IsNot Nothing Then
                ' The address defaults to 0. When controllerType is omitted, it defaults to the
                ' zero value of ControllerType_e.
                c.ControllerAddress = controllerAddress
                c.ControllerType = controllerType

                ' An ACC controller is set as master here. Any other controller is swapped for the
                ' site's first controller, which gets local ID 1, so the passed object is not the
                ' one that is initialized and returned.
                If TypeOf c Is ACCController Then
                    CType(c, ACCController).IsMasterController = True
                    ' SkipControllerAdd is True in both branches, so this method never adds to the
                    ' site's controller list; that is left to the caller.
                    InitializeControllerRuntimes(immsSystem, site, c, c.ControllerType, CType(CInt(CType(c, ACCController).IsMasterController), ControllerDesignation_e), data, True)
                Else
                    c = site.SiteControllers(0)
                    c.LocalID = 1
                    InitializeControllerRuntimes(immsSystem, site, c, c.ControllerType, cdd, data, True)
                    If TypeOf site Is SiteConventional Then
                        CType(c, BController).CreateEmptySensors()
                    End If
                End If

                If TypeOf c Is ACCController Then
                    Dim iMaxSensor As Integer
                    Dim iMaxAlarmSensor As Integer
                    ' Sensor and sensor-response IDs come from scans of every ACC site, one past
                    ' the highest in use. They are handed to CreateDefaultSensors, and the default
                    ' windows, custom manuals and flow sensor are created alongside.
                    iMaxSensor = NextSensorId(site.System.SystemSites)
                    iMaxAlarmSensor = NextSensorResponseId(site.System.SystemSites)

                    CType(c, ACCController).CreateDefaultNonWaterWindows()

                    CType(c, ACCController).CreateDefaultCustomManuals()
                    CType(c, ACCController).CreateDefaultSensors(iMaxSensor, iMaxAlarmSensor)
                    CType(c, ACCController).CreateDefaultFlowSensor()
                End If

                ' The site's list is left in the order that Controllers.Sort defines, and the
                ' result is also kept in NewItem.
                site.SiteControllers.Sort()

                _newItem = c
                Return c
            Else
                Return Nothing
            End If

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    'Create a new controller and add it
    Public Function CreateController(ByVal immsSystem As IMMSSystem, ByVal site As SiteBase, ByVal controllerType As ControllerType_e, ByVal ccd As ControllerDesignation_e, _
                                             Optional data As IMMSAddData = Nothing, Optional controllerAddress As Integer = 0, _
                                             Optional name As String = "", Optional localID As Integer = -1) As ControllerBase
        ' c and bExisting are declared outside the Try so that the Finally block can clear
        ' IsInitializing on whatever controller was reached.
        Dim c As ControllerBase = Nothing
        Dim bExisting As Boolean = False
        Try
            If site Is Nothing Then
                Return Nothing
            End If

            ' Any call with a site marks the whole system as Added before anything is built.
            site.System.DataStatus = SharedLib.DataStatus_e.Added
            ' Master and site-interface designations take this branch, and every other designation
            ' takes the standard branch below.
            If ccd = ControllerDesignation_e.ACCMaster Or ccd = ControllerDesignation_e.SiteInterface Then
                ' On an ACC site both designations build a new master ACC controller. Its local ID
                ' is the one given, or the next free one when localID is -1.
                If TypeOf site Is SiteACC Then
                    c = New ACCController(controllerType)
                    c.IsInitializing = True

                    'Establish the controllers basics
                    c.ControllerType = controllerType

                    If localID <> -1 Then
                        c.LocalID = localID
                    Else
                        c.LocalID = NextControllerLocalId(site.SiteControllers, False)
                    End If

                    ' The name is the localized controller prefix plus the address formatted with
                    ' ZeroPadPrefix, so address 5 gives "05" and address 120 gives "120". A
                    ' non-empty name argument replaces it.
                    Dim lControllerName As String = ZeroPadPrefix(controllerAddress)
                    If name = "" Then
                        c.ControllerName = I18n.GetString("SYST_CONTROL_2213") + " " + Format(controllerAddress, lControllerName)
                    Else
                        c.ControllerName = name
                    End If
                    c.ControllerAddress = controllerAddress
                    CType(c, ACCController).IsMasterController = True
                Else
                    ' On a non-ACC site the master designations reuse the site's first controller
                    ' when one exists and record this in bExisting. A new BController is built
                    ' only for an empty site, and either way the local ID becomes 1.
                    If site.SiteControllers.Count = 0 Then
                        c = New BController(controllerType)
                    Else
                        c = site.SiteControllers(0)
                        bExisting = True
                    End If

                    c.IsInitializing = True


                    'Establish the controllers basics
                    CType(c, BController).CreateEmptySensors()
                    c.LocalID = 1

                    Dim lControllerName As String = ZeroPadPrefix(controllerAddress)
                    If name = "" Then
                        c.ControllerName = I18n.GetString("SYST_CONTROL_2213") + " " + Format(controllerAddress, lControllerName)
                    Else
                        c.ControllerName = name
                    End If
                    c.ControllerAddress = controllerAddress

                    If c IsNot Nothing Then
                        c.ControllerType = controllerType
                    End If

                    If TypeOf site Is SiteConventional Then
                        CType(c, BController).CreateEmptySensors()
                    End If
                End If

            Else
                ' Under the standard designation an ACC site gets a new non-master ACC controller,
                ' following the same local ID, name and address rules as above.
                If TypeOf site Is SiteACC Then
                    c = New ACCController(controllerType)
                    c.IsInitializing = True

                    'Establish the controllers basics
                    c.ControllerType = controllerType
                    If localID <> -1 Then
                        c.LocalID = localID
                    Else
                        c.LocalID = NextControllerLocalId(site.SiteControllers, False)
                    End If

                    Dim lControllerName As String = ZeroPadPrefix(controllerAddress)
                    If name = "" Then
                        c.ControllerName = I18n.GetString("SYST_CONTROL_2213") + " " + Format(controllerAddress, lControllerName)
                    Else
                        c.ControllerName = name
                    End If
                    c.ControllerAddress = controllerAddress
                    CType(c, ACCController).IsMasterController = False

                ElseIf TypeOf site Is SiteConventional Then
                    'Add the controller data
                    c = New BController(controllerType)
                    c.IsInitializing = True
                    CType(c, BController).CreateEmptySensors()
                    ' Starts where a loaded one does: SeasonAdjust raises the 0 it would store to the minimum.
                    c.SetSeasonAdjust(c.MinSeasonAdjust)

                    'Establish the controllers basics
                    If localID <> -1 Then
                        c.LocalID = localID
                    Else
                        ' Conventional sites ask for the next local ID with bConventional True. A
                        ' site holding only a None controller at local ID 1 therefore gets 2
                        ' rather than 1.
                        c.LocalID = NextControllerLocalId(site.SiteControllers, True)
                    End If

                    ' On this path both the name and the address follow the local ID: local ID 3
                    ' gives the name suffix "03" and address 3.
                    Dim lControllerName As String = ZeroPadPrefix(c.LocalID)
                    If name = "" Then
                        c.ControllerName = I18n.GetString("SYST_CONTROL_2213") + " " + Format(c.LocalID, lControllerName)
                    Else
                        c.ControllerName = name
                    End If
                    c.ControllerAddress = c.LocalID
                End If
            End If

            ' Every controller built or reused here is linked to the system's emulation delegate.
            c.EmulationReactor = immsSystem.ControllerEmuDelegate
            ' The new ID is one past the highest in the system. The site's first controller, when
            ' reused, keeps its ID and is not added to the site's list a second time.
            If Not bExisting Then
                c.ControllerID = NextControllerId(immsSystem.SystemSites)
            End If
            ' bExisting doubles as SkipControllerAdd, so only a new controller is added to the
            ' site. data decides whether any of the initialization runs at all.
            InitializeControllerRuntimes(immsSystem, site, c, controllerType, ccd, data, bExisting)
            ' A new controller is written with an insert at the next save; the site's first controller,
            ' when reused, keeps its status (a loaded or changed one can't turn into an added one).
            c.DataStatus = SharedLib.DataStatus_e.Added

            If TypeOf c Is ACCController Then
                Dim iMaxSensor As Integer
                Dim iMaxAlarmSensor As Integer
                ' Sensor IDs are scanned before the defaults are created. The system's sensor and
                ' alarm-sensor counters are then set to the values that were passed in.
                iMaxSensor = NextSensorId(site.System.SystemSites)
                iMaxAlarmSensor = NextSensorResponseId(site.System.SystemSites)

                CType(c, ACCController).CreateDefaultNonWaterWindows()

                CType(c, ACCController).CreateDefaultCustomManuals()
                CType(c, ACCController).CreateDefaultSensors(iMaxSensor, iMaxAlarmSensor)
                site.System.NextID(TableType.eSensor) = iMaxSensor
                site.System.NextID(TableType.eAlarmSensor) = iMaxAlarmSensor


                CType(c, ACCController).CreateDefaultFlowSensor()
                ' AddSSGRuntimes runs after CreateDefaultSSGs, so the default SSGs already exist
                ' when it is called.
                CType(c, ACCController).CreateDefaultSSGs(True)
                ACCController.AddSSGRuntimes(c, True)
            End If

            If Not bExisting Then
                ' The controller counter is set to one past the ID just assigned. A reused
                ' controller leaves the counter unchanged.
                immsSystem.NextID(TableType.eController) = c.ControllerID + 1
            End If
            ' The system's plant is copied to every station and, on ACC controllers, to every SSG.
            ' When no plant is found, their plants stay as they were. Each station assignment has
            ' its own handler, so one failure does not stop the others.
            Dim plt As Plant = c.Site.System.GetFULLETPlant()
            For Each sta As Station In c.StationList
                Try
                    If plt IsNot Nothing Then
                        sta.Plant = plt
                    End If
                Catch ex As Exception
                    uehSystemEditor.HandleException(ex, True)
                End Try
            Next
            If TypeOf c Is ACCController Then
                For Each ssgItem As SSG In CType(c, ACCController).SSGList
                    If plt IsNot Nothing Then
                        ssgItem.Plant = plt
                    End If
                Next
            End If

            ' Only Liters, CubicMeters and GPM set the units. Any other system unit leaves the controller's
            ' units as they were.
            Select Case immsSystem.WaterFlowUnit
                Case FlowUnit_e.Liters
                    c.WaterFlowUnits = WaterFlowSetting_e.LPM
                Case FlowUnit_e.CubicMeters
                    c.WaterFlowUnits = WaterFlowSetting_e.M3PH
                Case FlowUnit_e.GPM
                    c.WaterFlowUnits = WaterFlowSetting_e.GPM
            End Select

            ' On a handled exception the function returns Nothing.
            site.SiteControllers.Sort()

            _newItem = c
            Return c

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        Finally
            ' This runs on success and failure alike, so once c has been assigned the controller
            ' never stays flagged as initializing.
            If c IsNot Nothing Then
                c.IsInitializing = False
            End If
        End Try
    End Function

    Public Sub AddSite(ByVal immsSystem As IMMSSystem, ByVal site As SiteType_e)
        Dim NewSite As SiteBase = Nothing

        Try
            Dim lNewSiteID As Integer
            Dim bMasterSiteDef As Boolean
            Dim commType As CommType_e

            lNewSiteID = immsSystem.NextID(TableType.eSite)

            ' At Sites.MaxNumSites the call returns without creating anything, and NewItem keeps
            ' its old value.
            If immsSystem.SystemSites.Count >= Sites.MaxNumSites Then
                Exit Sub
            End If

            bMasterSiteDef = False

            ' The new site is Hardwire if any existing site already uses Modem, and Modem
            ' otherwise. An empty system therefore gets a Modem site, and the next site is
            ' Hardwire.
            For Each siteTest As SiteBase In immsSystem.SystemSites
                If siteTest.CommType = CommType_e.Modem Then
                    bMasterSiteDef = True
                End If
            Next

            commType = CommType_e.Hardwire
            If bMasterSiteDef = True Then
            Else
                commType = CommType_e.Modem
            End If

            If site = SiteType_e.SiteACC Then
                NewSite = New SiteACC
                NewSite.IsInitializing = True
            Else
                NewSite = New SiteConventional
                NewSite.IsInitializing = True
            End If

            ' The site ID is one past the highest in the system. The local ID is the next free one
            ' and also drives the name, so local ID 4 gives "SITE 04".
            NewSite.SiteID = NextSiteId(immsSystem.SystemSites)
            NewSite.CommType = commType
            NewSite.System = immsSystem
            ' A new site is written with an insert at the next save.
            NewSite.DataStatus = SharedLib.DataStatus_e.Added
            NewSite.LocalID = NextSiteLocalId(immsSystem.SystemSites)
            NewSite.SiteName = FormatSiteName(NewSite.LocalID)

            ' Only Liters, CubicMeters and GPM set the site's units. Any other system unit leaves
            ' the site's units as the new object has them.
            Select Case immsSystem.WaterFlowUnit
                Case FlowUnit_e.Liters
                    NewSite.WaterFlowUnits = WaterFlowSetting_e.LPM
                Case FlowUnit_e.CubicMeters
                    NewSite.WaterFlowUnits = WaterFlowSetting_e.M3PH
                Case FlowUnit_e.GPM
                    NewSite.WaterFlowUnits = WaterFlowSetting_e.GPM
            End Select

            immsSystem.SystemSites.Add(NewSite)

            ' The site counter advances by one for each site added.
            immsSystem.NextID(TableType.eSite) = immsSystem.NextID(TableType.eSite) + 1

            ' A conventional site gets its default None controller at once; an ACC site starts with
            ' no controllers.
            If Not (TypeOf (NewSite) Is SiteACC) Then
                ' The site is already in SystemSites with System set, which
                ' CreateDefaultController needs because it reads site.System.SystemSites to pick
                ' the controller ID.
                CreateDefaultController(NewSite.SiteControllers, immsSystem.NextID(TableType.eController), NewSite, ControllerType_e.None)
            End If

            immsSystem.SystemSites.Sort()

            _newItem = NewSite

        Catch exp As Exception
            uehSystemEditor.HandleException(exp, True)
        Finally
            ' This runs on success and failure alike once the site object exists.
            If NewSite IsNot Nothing Then
                NewSite.IsInitializing = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a controller that matches the site kind: a BController with empty sensors for a
    ''' conventional site, or an ACCController for an ACC site. It fills in default settings and
    ''' appends the controller to controllerList, reporting errors through its own handler rather
    ''' than the module's shared one.
    ''' </summary>
    Public Function CreateDefaultController(ByRef controllerList As Controllers, ByVal iControllers As Long, ByVal site As SiteBase, ByVal conType As ControllerType_e) As ControllerBase

        Try
            Dim Controller As ControllerBase

            If TypeOf site Is SiteConventional Then
                Controller = New BController(conType)
                CType(Controller, BController).CreateEmptySensors()
            ElseIf TypeOf site Is SiteACC Then
                Controller = New ACCController(conType)
            End If

            ' The ID is one past the highest controller ID in the whole system, and the local ID
            ' is always 1.
            Controller.ControllerID = NextControllerId(site.System.SystemSites)
            Controller.Site = site
            Controller.DataStatus = SharedLib.DataStatus_e.Added
            Controller.LocalID = 1
            Controller.ControllerType = conType

            Dim iMaxSensor As Integer
            Dim iMaxAlarmSensor As Integer
            ' Sensor IDs are scanned for every controller but used only for ACC controllers, whose
            ' default sensors are numbered from them.
            iMaxSensor = NextSensorId(site.System.SystemSites)
            iMaxAlarmSensor = NextSensorResponseId(site.System.SystemSites)
            If TypeOf Controller Is ACCController Then
                CType(Controller, ACCController).CreateDefaultSensors(iMaxSensor, iMaxAlarmSensor)
            End If


            Dim NewName As String = I18n.GetString("SYST_CONTROL_2213") + " "
            Dim lCount As String

            ' The name suffix is the list count plus one, in two digits while the list holds fewer
            ' than 100. An empty list gives "01", and a list of 120 gives "121".
            If controllerList.Count < 100 Then
                lCount = Format(controllerList.Count + 1, "00")
            Else
                lCount = CStr(controllerList.Count + 1)
            End If

            Controller.ControllerName = NewName + lCount
            Controller.MaxWaterFlow = 0
            ' The default is LPM regardless of the system's flow unit.
            Controller.WaterFlowUnits = WaterFlowSetting_e.LPM
            ' SeasonAdjust is set to 100 here, whereas CreateController starts conventional
            ' controllers at MinSeasonAdjust.
            Controller.SeasonAdjust = 100
            Controller.ValveDelay = 0
            Controller.RainOffDays = 0
            ' DateValue(Now) keeps only today's date, so all these fields, DamagedTime and
            ' UpdateTime included, get today at midnight.
            If TypeOf Controller Is BController Then
                CType(Controller, BController).Description = ""
                CType(Controller, BController).RepairFlag = False
                CType(Controller, BController).DamagedDate = DateValue(Now)
                CType(Controller, BController).DamagedTime = DateValue(Now)
                CType(Controller, BController).PowerState = True
                CType(Controller, BController).OffDate = DateValue(Now)
                CType(Controller, BController).UpdateDate = DateValue(Now)
                CType(Controller, BController).UpdateTime = DateValue(Now)
                CType(Controller, BController).KillFlag = False
                CType(Controller, BController).ModifiedFlag = True
                CType(Controller, BController).NewICCFlag = False
            End If

            controllerList.Add(Controller)

        Catch exp As Exception
            Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
            ueh.HandleException(exp, True)
        End Try

    End Function

    ''' <summary>
    ''' Values below 100 get two digits and others are printed as they are, so 7 gives "SITE 07" and
    ''' 123 gives "SITE 123". AddSite passes the site's local ID.
    ''' </summary>
    Public Function FormatSiteName(ByVal SiteID As Integer) As String
        Try
            ' Get new site name.
            If SiteID < 100 Then
                Return "SITE " & Format(SiteID, "00")
            Else
                Return "SITE " & CType(SiteID, String)
            End If
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sorts the caller's list in place and then walks it once, advancing the candidate whenever
    ''' the current controller holds it. With local IDs 1, 2 and 4 in that order the result is 3,
    ''' and an empty list gives 1. The result depends on the order that Sort leaves.
    ''' </summary>
    Public Function NextControllerLocalId(ByRef controllerList As Controllers, Optional bConventional As Boolean = False) As Integer
        Try
            Dim lLocalID As Integer = 1

            controllerList.Sort()

            ' A list holding just one None controller yields 1 unless bConventional is set,
            ' whatever local ID that controller has.
            If controllerList.Count = 1 AndAlso controllerList(0).ControllerType = ControllerType_e.None AndAlso bConventional = False Then
                Return 1
            End If

            For Each controller As ControllerBase In controllerList
                If controller.LocalID = lLocalID Then
                    lLocalID += 1
                End If
            Next

            Return lLocalID


        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Scans every controller of every site and returns one past the highest ControllerID. IDs 3, 7
    ''' and 5 give 8, and no controllers gives 1. IDs below 0 never raise the result.
    ''' </summary>
    Public Function NextControllerId(ByRef siteList As Sites) As Integer
        Try
            Dim lNextID As Integer
            Dim lControllerID As Integer = 0

            For Each site As SiteBase In siteList
                For Each controller As ControllerBase In site.SiteControllers
                    If controller.ControllerID >= lControllerID Then
                        lControllerID = controller.ControllerID
                    End If
                Next
            Next

            lNextID = lControllerID + 1
            Return lNextID

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Does the same max-plus-one scan over the sensors of controllers on ACC sites only, skipping
    ''' conventional sites. Each controller of an ACC site is read as an ACCController.
    ''' </summary>
    Public Function NextSensorId(ByRef siteList As Sites) As Integer
        Try
            Dim lNextID As Integer
            Dim lSensorID As Integer = 0

            For Each site As SiteBase In siteList
                If TypeOf site Is SiteACC Then
                    For Each controller As ACCController In CType(site, SiteACC).SiteControllers
                        For Each sensor As SensorACC In controller.Sensors
                            If sensor.SensorID >= lSensorID Then
                                lSensorID = sensor.SensorID
                            End If
                        Next
                    Next
                End If
            Next

            lNextID = lSensorID + 1
            Return lNextID
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Does the same scan one level deeper, over the responses of every sensor on ACC sites.
    ''' Response IDs 2 and 9 give 10, and no responses gives 1.
    ''' </summary>
    Public Function NextSensorResponseId(ByRef siteList As Sites) As Integer
        Try
            Dim lNextID As Integer
            Dim lResponseID As Integer = 0

            For Each site As SiteBase In siteList
                If TypeOf site Is SiteACC Then
                    For Each controller As ACCController In CType(site, SiteACC).SiteControllers
                        For Each sensor As SensorACC In controller.Sensors
                            For Each resp As ACCSensorResponse In sensor.SensorResponses
                                If resp.ID >= lResponseID Then
                                    lResponseID = resp.ID
                                End If
                            Next
                        Next
                    Next
                End If
            Next

            lNextID = lResponseID + 1
            Return lNextID
        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns one past the highest SiteID, or 1 for an empty list.
    ''' </summary>
    Public Function NextSiteId(ByVal siteList As Sites) As Integer
        Try
            Dim lNextID As Integer
            Dim lSiteID As Integer = 0

            For Each site As SiteBase In siteList
                If site.SiteID >= lSiteID Then
                    lSiteID = site.SiteID
                End If
            Next

            lNextID = lSiteID + 1
            Return lNextID

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Makes a single pass in list order without sorting, advancing the candidate whenever the
    ''' current site holds it. Local IDs 1, 2 and 4 give 3, and an empty list gives 1.
    ''' </summary>
    Public Function NextSiteLocalId(ByRef siteList As Sites) As Integer
        Try
            Dim lLocalID As Integer = 1

            For Each site As SiteBase In siteList
                If site.LocalID = lLocalID Then
                    lLocalID += 1
                End If
            Next

            Return lLocalID

        Catch ex As Exception
            uehSystemEditor.HandleException(ex, True)
        End Try

    End Function
#End Region

End Module

End Namespace
