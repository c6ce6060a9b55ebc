Imports System.Data.SqlClient
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports AccServerCore.AccCoreFramework
Imports L337Toolkit
Imports DraraRen
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures

Namespace CoreFramework

    <Serializable()> Partial Public MustInherit Class ControllerBase
        Implements IIMMSCommander, IStationCounter, IETController, IComparable, ISystemDevice, IVerify, ControllerEmulation.SharedLib.IDataObject, ILinkableControllerObject, IMapReference


#Region "Member Variables"

        ''' <summary>
        ''' Backing value for DataStatus. The property setter validates each change and passes it up
        ''' to the system, while SetDataStatus writes this field directly and skips both. WriteToDB
        ''' switches on this field rather than on the property.
        ''' </summary>
        Private enuDS As DataStatus_e

        ''' <summary>
        ''' Error reporter used by instance members such as RunEmulator, GetStationCount,
        ''' GetProgramByID and CompareTo; the shared methods cannot reach it and create their own
        ''' handler instead. Being NonSerialized, it is left out when the controller is serialized.
        ''' </summary>
        <NonSerialized()> Private m_objExceptionHandler As New UnexpectedExceptionHandler("IMMSSystem")

        ''' <summary>
        ''' Delegate that RunEmulator invokes with this controller as its argument. Because the
        ''' constructor binds it to IsaterThreadManager.queueDelegate, an emulator run is handed to
        ''' that manager instead of running inside RunEmulator; assigning another delegate changes
        ''' where every later run goes.
        ''' </summary>
        <NonSerialized()> Public EmulationReactor As IMMSDelegates.ControllerEmulatorDelegate

        ''' <summary>
        ''' Backing field for MapTreeNode, Protected so subclasses can read or replace the node
        ''' without going through the property.
        ''' </summary>
        Protected m_objMapTreeNode As TreeNode
        Protected m_objLinkTag As Object
        ''' <summary>
        ''' Graphic items linked to this controller on maps. LinkStatus is True only while this
        ''' collection holds at least one item, and GraphicObjectRef returns its last object.
        ''' </summary>
        Protected m_colGraphicObjectRefs As New SMKeyedGraphicItemsCollection
        Protected m_blnLinkUpdated As Boolean

        ''' <summary>
        ''' Controller-specific map reference. While it is Nothing, MapReference falls back to the
        ''' site's reference and MapID reports -1, so only an explicit assignment gives the
        ''' controller its own map.
        ''' </summary>
        Private m_objMapReference As SMMapReference
        Public MapIDForStartup As Integer

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Each controller gets its own emulator, starting as NeverRun. Its status messages are
        ''' routed to CallForEmulatorRan. EmulationReactor is bound to
        ''' IsaterThreadManager.queueDelegate, and RunEmulator calls it through that binding.
        ''' </summary>
        Public Sub New()

            MyBase.New()

            ' The emulator is created once per controller here, but RunEmulator still re-points
            ' Emulator.Controller at this instance before every run, so a replaced Emulator object
            ' is repaired on its next run.
            Emulator = New Emulator(Me)
            With Emulator
                .Status = EmulatorStatus_e.NeverRun
                AddHandler .SendStatusMessage, AddressOf Me.CallForEmulatorRan
            End With

            EmulationReactor = New IMMSDelegates.ControllerEmulatorDelegate(AddressOf IsaterThreadManager.queueDelegate)

        End Sub

#End Region

#Region "Abstract members"

        Public MustOverride Sub CreateEmptyPrograms(ByVal priam As IMMSSystem)

        ''' <summary>
        ''' Resets the controller back to its original state.
        ''' </summary>
        ''' <param name="priam">The system the controller belongs to.</param>
        Public MustOverride Sub ResetController(ByVal priam As IMMSSystem)

        ''' <summary>
        ''' FullName feeds ToString, DisplayText, GetFullName, GetName, SitePlusControllerName and
        ''' every ET log header in CalculateValues, and Rules supplies MinStationCount, so the
        ''' overrides must be usable as soon as any of those members is called.
        ''' </summary>
        Public MustOverride ReadOnly Property IsOff() As Boolean
        Public MustOverride ReadOnly Property FullName() As String
        Public MustOverride ReadOnly Property StationDevices() As StationDevices
        Public MustOverride ReadOnly Property Rules() As IControllerRules
        Public MustOverride ReadOnly Property MaxSeasonAdjust() As Integer
        Public MustOverride ReadOnly Property MinSeasonAdjust() As Integer
        Public MustOverride ReadOnly Property SeasonAdjustIncrement() As Integer

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised only through the helpers below: CallForRefreshGUI,
        ''' CallForRefreshGUIForUnitsChange and CallForRefreshActualStarts raise the three refresh
        ''' events, the CommEnabled setter raises CommEnablementChanged, and CallForEmulatorRan,
        ''' wired to the emulator's status messages, raises EmulatorRan.
        ''' </summary>
        Public Event RefreshGui()
        Public Event RefreshGuiForUnitsChange()
        Public Event RefreshProgramStarts()
        Public Event CommEnablementChanged(ByVal sender As Object)
        Public Event EmulatorRan(ByVal sender As Object)

#End Region


        ''' <summary>
        ''' A single LoadStatusManager shared by every controller and exposed through MainDBStatus.
        ''' The setters in this class test LoadStatusManager.IsLoading through the type, not through
        ''' this instance.
        ''' </summary>
        Private Shared m_objMainDBStatus As New LoadStatusManager


#Region "Management"

        ' Scrolled position of the stations grid
        Public Property ColRegionScrollPos() As Integer
            Get
                Return mp_intColRegionScrollPos
            End Get
            Set(ByVal Value As Integer)
                mp_intColRegionScrollPos = Value
            End Set
        End Property
        Private mp_intColRegionScrollPos As Integer

        ''' <summary>
        ''' The setter raises CommEnablementChanged only outside loading and, unlike most setters
        ''' here, leaves DataStatus alone, so switching communication on or off does not by itself
        ''' mark the controller for saving.
        ''' </summary>
        Public Property CommEnabled() As Boolean
            Get
                Return mp_blnCommEnabled
            End Get
            Set(ByVal Value As Boolean)
                mp_blnCommEnabled = Value
                If Not LoadStatusManager.IsLoading Then RaiseEvent CommEnablementChanged(Me)
            End Set
        End Property


        Private mp_blnCommEnabled As Boolean

        ''' <summary>
        ''' Stored exactly as assigned; no member of this class increments, resets or limits the
        ''' count.
        ''' </summary>
        Public Property ConsecutiveTimeouts() As Integer
            Get
                Return mp_intConsecutiveTimeouts
            End Get
            Set(ByVal Value As Integer)
                mp_intConsecutiveTimeouts = Value
            End Set
        End Property
        Private mp_intConsecutiveTimeouts As Integer


#End Region

#Region "Event handling and Shared Calculators"

        'In this method, we look through the historical events (on the server, that are available to the client db to reconcile).
        'If we find events that need reconciliation then we make the appropriate changes to the db and then force a reload of the 
        'programs/runtimes for this controller.
        Public Shared Sub ReconcileHistoricalEvents(ByVal ctlr As ControllerBase)
            Try
                ' A Nothing controller ends the call quietly. Any later failure, including a
                ' database error, goes to the handler in the outer Catch, and rows not yet
                ' processed at that point are left as they were.
                If ctlr Is Nothing Then Exit Sub
                Dim intSSGId As Integer
                Dim intStationId As Integer

                ' The connection is used only to fetch the events; the write-back below goes
                ' through ModifyHistoricalEvent with the controller and the event ID, not through
                ' this connection object.
                Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Dim tabHistoricalEvents As DataTable = IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetETHistoricalEventsByController(conn, ctlr)
                    ' With a Nothing table or no rows, no deficit changes and
                    ' UpdateControllerProgramsForET is not called from here.
                    If Not tabHistoricalEvents Is Nothing AndAlso tabHistoricalEvents.Rows.Count > 0 Then
                        For Each row As DataRow In tabHistoricalEvents.Rows
                            ' A NULL StationID becomes 0, which the test below treats as an event
                            ' with no station, so such rows are not modified and are not written
                            ' back.
                            If Not row.IsNull("StationID") Then
                                intStationId = CType(row("StationID"), Integer)
                            Else
                                intStationId = 0
                            End If
                            If Not row.IsNull("SSGID") Then
                                intSSGId = CType(row("SSGID"), Integer)
                            End If
                            If intStationId > 0 Then
                                Dim Sta As Station = Nothing
                                ' Linear search of this controller's stations by StationID; the
                                ' first match wins, and an ID that belongs to no station here
                                ' leaves Sta as Nothing so the row is skipped.
                                For Each s As Station In ctlr.StationList
                                    If s.StationID = intStationId Then
                                        Sta = s
                                        Exit For
                                    End If
                                Next
                                ' Only stations attached to a program (ProgramIndex above 0) take
                                ' part, the same rule UpdateControllerProgramsForET applies; rows
                                ' for other stations keep their state and are not written back.
                                If Not Sta Is Nothing AndAlso Sta.ProgramIndex > 0 Then
                                    ' A new ETCalc is built for each matching row from that
                                    ' station's plant, soil, slope, sun, maturity, precipitation
                                    ' rate, root depth and efficiency, so the depth conversion
                                    ' below reflects the station that was watered.
                                    Dim objETCalc As New ETCalc.ETCalc

                                    objETCalc.PlantType = Sta.Plant.Type
                                    ' Grass plants use the GRASS_BLUE variety; every other plant
                                    ' type uses the custom variety, which relies on the CustomKc
                                    ' copied a few lines below.
                                    If Sta.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                                        objETCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_BLUE
                                    Else
                                        objETCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                                    End If
                                    objETCalc.Slope = Sta.Slope
                                    objETCalc.SunExposure = Sta.Sun

                                    objETCalc.CustomKc = Sta.Plant.CustomKc
                                    objETCalc.SoilType = Sta.Soil
                                    objETCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.CUSTOM 'so we can use any sprinkler manufacturer and type.
                                    objETCalc.Maturity = Sta.Maturity
                                    objETCalc.CustomPrecipRate = Sta.PrecipRate
                                    objETCalc.CustomRootDepth = Sta.Plant.RootDepth
                                    objETCalc.CustomEfficiency = Sta.Efficiency
                                    ' PctETAdjustment is a percentage, so a value of 80 gives a
                                    ' ScalingFactor of 0.8 and 100 leaves ET unscaled.
                                    objETCalc.ScalingFactor = Sta.PctETAdjustment / 100

                                    ' The duration column is in seconds and is divided by 60
                                    ' before conversion, so 600 seconds becomes
                                    ' ConvertMinutesToDepth(10). A zero or negative duration
                                    ' leaves the deficit alone, but the row is still marked below.
                                    Dim dblDurationInSeconds As Double = CType(row("duration"), Double)
                                    If dblDurationInSeconds > 0 Then
                                        Dim dblWaterAppliedInches As Double = objETCalc.ConvertMinutesToDepth(dblDurationInSeconds / 60)
                                        ' Applied water lowers the stored deficit directly. The
                                        ' result may go below zero here; CalculateValues and
                                        ' CalculateCycleAndSoak clamp negative deficits to 0
                                        ' before using them.
                                        Sta.Deficit -= dblWaterAppliedInches
                                    End If

                                    ' Changing this column moves the row to the Modified state,
                                    ' which is how the GetChanges call after the loop finds the
                                    ' rows to write back.
                                    row("WaterDeficitReconciled") = StationWaterDeficitReconciled.NotApplicable
                                End If
                            End If
                        Next

                        ' we need to update the db with the Modified rows (HistorialEvents no longer need reconciliation).

                        Dim tabModfiedHistoricalEventsToReconcile As DataTable = tabHistoricalEvents.GetChanges(DataRowState.Modified)

                        ' GetChanges returns Nothing when no row was edited, and otherwise a new
                        ' table holding only the edited rows; both cases are checked here before
                        ' anything is written.
                        If Not tabModfiedHistoricalEventsToReconcile Is Nothing AndAlso tabModfiedHistoricalEventsToReconcile.Rows.Count > 0 Then
                            For Each row As DataRow In tabModfiedHistoricalEventsToReconcile.Rows
                                ' Each reconciled row is written back by HistID with the same
                                ' NotApplicable value the loop set in memory. After this loop
                                ' UpdateControllerProgramsForET runs once, recomputing deficits
                                ' and runtimes with the adjusted values and then zeroing the
                                ' controller's ET and rainfall amounts.
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyHistoricalEvent(ctlr, CType(row("HistID"), Integer), StationWaterDeficitReconciled.NotApplicable)
                            Next row
                            'if datatables were updated then we need to redo the programs and runtimes.
                            UpdateControllerProgramsForET(ctlr)

                            ' Disposal errors are reported in this inner block so they cannot
                            ' reach the outer handler; the tables are disposed only on this path,
                            ' where at least one row was modified.
                            Try
                                If Not tabHistoricalEvents Is Nothing Then
                                    tabHistoricalEvents.Dispose()
                                End If
                                If Not tabModfiedHistoricalEventsToReconcile Is Nothing Then
                                    tabModfiedHistoricalEventsToReconcile.Dispose()
                                End If
                            Catch ex As Exception
                                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                                eh.HandleException(ex, True)
                            End Try
                        End If ' If Not tabModfiedHistoricalEventsToReconcile Is Nothing AndAlso tabModfiedHistoricalEventsToReconcile.Rows.Count > 0 
                    End If ' If Not tabHistoricalEvents Is Nothing AndAlso tabHistoricalEvents.Rows.Count > 0 Then
                End Using
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try

        End Sub

        'This method clears the subevents to all the programs for this controller so that we can force the programs to reorder them
        'correctly the next time that they are written to the db.

        Public Sub ClearSubEvents() Implements IETController.ClearSubEvents
            ' An exception from one program stops the loop, so later programs keep their
            ' sub-events; the error goes to the handler instead of reaching the caller.
            Try
                For Each prog As ProgramBase In Me.ProgramsList()
                    prog.ClearAllSubEvents()
                Next
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Convert given value water flow to standard inches.
        ''' </summary>
        ''' <param name="ctlr"></param>
        ''' <param name="valueIn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ConvertToInches(ByVal ctlr As ControllerBase, ByVal valueIn As Double) As Double
            ' Any failure, including a Nothing ctlr, is swallowed and the function then returns 0,
            ' the default for Double.
            Try

                ' With no site or no system the value falls through unchanged, the same result as
                ' a Gallons system.
                If Not ctlr.Site Is Nothing AndAlso _
                ctlr.Site.System IsNot Nothing Then
                    ' Gallons systems keep the value as is; every other flow unit is treated as
                    ' millimetres and multiplied by MillimetersToInches(1), so 25.4 becomes 25.4 ×
                    ' 0.03937 ≈ 1.0.
                    If ctlr.Site.System.WaterFlowUnit = FlowUnit_e.Gallons Then
                        Return 1 * valueIn
                    End If
                    Return valueIn * MillimetersToInches(1)

                End If
                ' Otherwise, assume in Inch
                Return 1 * valueIn
            Catch ex As Exception
                ' Do nothing for conversion error
            End Try

        End Function

        ''' <summary>
        ''' Convert inches to milimeters.
        ''' </summary>
        ''' <param name="inchesIn">The inches.</param>
        ''' <returns>Inches in milimeters.</returns>
        ''' <remarks></remarks>
        Public Shared Function InchesToMillimeters(ByVal inchesIn As Double) As Double
            ' Exact factor: 2 inches gives 50.8 millimetres.
            Return inchesIn * 25.4

        End Function

        ''' <summary>
        ''' Convert millimeters to inches.
        ''' </summary>
        ''' <param name="mmIn"></param>
        ''' <returns>Milimeters in inches.</returns>
        ''' <remarks></remarks>
        Public Shared Function MillimetersToInches(ByVal mmIn As Double) As Double
            ' Rounded factor: 10 mm gives 0.3937 inches, and converting that back with
            ' InchesToMillimeters gives 9.99998, not exactly 10.
            Return mmIn * 0.03937
        End Function

        ''' <summary>
        ''' Convert Farenheit temperature to Celsium.
        ''' </summary>
        ''' <param name="fIn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FahrenheitToCelsium(ByVal fIn As Double) As Double
            ' In VB the / operator always returns a Double, so 5 / 9 is not truncated to 0; 212 °F
            ' gives 100 °C and 32 °F gives 0.
            Return (5 / 9) * (fIn - 32)
        End Function

        ''' <summary>
        ''' Convert miles per hour to kilometers per hour.
        ''' </summary>
        ''' <param name="mph"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function MphToKph(ByVal mph As Double) As Double
            ' 10 mph gives 16.093 kph.
            Return mph * 1.6093
        End Function
        ''' <summary>
        ''' Convert kilometers per hour to miles per hour.
        ''' </summary>
        ''' <param name="kph"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function KphToMph(ByVal kph As Double) As Double
            ' 10 kph gives 6.21388 mph; a round trip through MphToKph and back returns about
            ' 9.999997 for 10, not exactly 10.
            Return kph * 0.621388
        End Function

        ''' <summary>
        ''' Convert Celsium temperature to Farenheit.
        ''' </summary>
        ''' <param name="celsIn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CelsiumToFahrenheit(ByVal celsIn As Double) As Double
            ' 100 °C gives 212 °F, and -40 °C gives -40 °F, the point where both scales agree.
            Return celsIn * (9 / 5) + 32
        End Function


#End Region

#Region "ET Computation"

        ''' <summary>
        ''' Exposed as Object to satisfy the interface; the getter hands back the stored structure
        ''' as an Object.
        ''' </summary>
        Public Property ETSensorReadings() As Object Implements IETController.ETSensorReadings
            Get
                Return Me.m_objETSensorReadings
            End Get
            Set(ByVal Value As Object)
                ' Only a structETSensorReadings is accepted; any other value, including Nothing,
                ' is ignored without error and the stored readings stay as they were.
                If Not TypeOf (Value) Is structETSensorReadings Then
                Else
                    Me.m_objETSensorReadings = CType(Value, structETSensorReadings)
                End If
            End Set
        End Property

        Private m_objETSensorReadings As structETSensorReadings

        ''' <summary>
        ''' Subtracted in full from each deficit by CalculateValues, unlike Rainfall, which counts
        ''' at 80 percent. UpdateControllerProgramsForET resets it to 0 afterwards, and setting it
        ''' does not mark the controller Modified.
        ''' </summary>
        Public Property RainfallExtra() As Double Implements IETController.RainfallExtra
            Get
                Return dblRainfallExtra
            End Get
            Set(ByVal Value As Double)
                dblRainfallExtra = Value

            End Set
        End Property
        Private dblRainfallExtra As Double

        ''' <summary>
        ''' Added to ETAmount before scaling in CalculateValues and reset to 0 with it after each
        ''' update; setting it does not mark the controller Modified.
        ''' </summary>
        Public Property ETExtra() As Double Implements IETController.ETExtra
            Get
                Return dblETExtra
            End Get
            Set(ByVal Value As Double)
                dblETExtra = Value

            End Set
        End Property
        Private dblETExtra As Double


        ''' <summary>
        ''' The reference is stored before the Try, so it changes even if the checks below throw. A
        ''' source in Sensor mode pulls this controller into Sensor mode as well, while a Nothing
        ''' source changes neither the mode nor DataStatus.
        ''' </summary>
        Public Property ETSource() As IETController Implements IETController.ETSource
            Get
                Return eTSrc
            End Get
            Set(ByVal Value As IETController)
                eTSrc = Value
                Try
                    If Not Value Is Nothing Then
                        If Value.ETMode = ETMode.Sensor Then
                            Me.ETMode = ETMode.Sensor
                        End If
                        ' Exit Property here skips only the Modified flag; the new source and any
                        ' mode change are already in place.
                        If IsInitializing Then Exit Property
                        If Not LoadStatusManager.IsLoading Then _
                        DataStatus = DataStatus_e.Modified
                    End If

                Catch ex As Exception

                End Try
            End Set
        End Property
        Private eTSrc As IETController


        ''' <summary>
        ''' Determines if the controller is the ETSource.
        ''' </summary>
        ''' <returns>True if ET Source is the same as this controller (ET Calcs are done for this controller)
        ''' False otherwise.</returns>
        ''' <remarks></remarks>

        Public ReadOnly Property IsETSource() As Boolean Implements IETController.IsETSource
            Get
                ' ETSourceID is 0 when no source is set, so a controller whose ControllerID is
                ' also 0 counts as its own ET source; assigning the controller itself as ETSource
                ' makes this True for any ID.
                Return ETSourceID = ControllerID
            End Get
        End Property

        ''' <summary>
        ''' Calculates the deficit of a station or SSG and sets the duration of its runtime.
        ''' </summary>
        ''' <param name="etCalc"></param>
        ''' <param name="sta"></param>
        ''' <param name="ctlr"></param>
        ''' <param name="waterAppliedDepth"></param>

        Public Shared Sub CalculateValues( _
           ByVal etCalc As ETCalc.ETCalc, _
           ByVal sta As Object, _
           ByVal ctlr As ControllerBase, _
           ByVal waterAppliedDepth As Single _
            )
            ' Debug flag for every log call below; it selects the separate debug file through
            ' WriteToETLog.
            Dim blnDebug As Boolean
            Dim prog As ProgramBase = Nothing
            Dim rtime As RuntimeBase = Nothing
            Dim strHeader As String
            ' This and the name lookups below run before the Try, so a controller without a Site
            ' throws out of this method to its caller instead of reaching the handler at the end.
            Dim intAllowableDepletionPercentage As Integer = ctlr.AllowableDepletionPercentage
            strHeader = ctlr.Site.FullName & ", " & ctlr.FullName & " - "
            blnDebug = ctlr.HasSeparateDebugFile
            Try
                ' sta is typed Object so one method serves stations and SSGs; in the Station
                ' branch the deficit is read and written through late-bound member access. A value
                ' that is neither a Station nor an SSG passes through with nothing changed.
                If TypeOf sta Is Station Then
                    If ctlr.Site.System.IsCommunicating Then
                        GlobalUtility.WriteToETLog(strHeader & CType(sta, Station).FullName & ": " & _
                        "Current Deficit = " & Math.Round(CType(sta, Station).Deficit, 4) & _
                        ": WaterAppliedDepth = " & Math.Round(waterAppliedDepth, 2), False, blnDebug)
                    End If
                    'Then apply our current calculations 
                    sta.deficit -= ctlr.RainfallExtra
                    ' Deficit update: deficit − RainfallExtra + (ETAmount + ETExtra) ×
                    ' ScalingFactor − 0.8 × Rainfall − waterAppliedDepth. Example: deficit 0.5,
                    ' RainfallExtra 0.1, ETAmount 0.2, ETExtra 0.05, ScalingFactor 0.8, Rainfall
                    ' 0.1 and water 0.1 give 0.5 − 0.1 + 0.2 − 0.08 − 0.1 = 0.42.
                    sta.Deficit += ((ctlr.ETAmount + ctlr.ETExtra) * etCalc.ScalingFactor) - (ctlr.Rainfall * 0.8) - (waterAppliedDepth)

                    If ctlr.Site.System.IsCommunicating Then

                        GlobalUtility.WriteToETLog(strHeader & CType(sta, Station).FullName & ": " & _
                                                   "Final Deficit = " & Math.Round(CType(sta, Station).Deficit, 4), False, blnDebug)

                        If ctlr.ETAmount > 0 Then GlobalUtility.WriteToETLog(strHeader & "ETAmount to Add = " & Math.Round(ctlr.ETAmount, 2), False, blnDebug)
                        If ctlr.Rainfall > 0 Then GlobalUtility.WriteToETLog(strHeader & "Rainfall to Subtract = " & Math.Round(ctlr.Rainfall, 2), False, blnDebug)
                    End If


                    'watch out for stations that have a negative deficit.
                    If sta.Deficit < 0 Then sta.Deficit = 0

                    ' The ETCalc receives the clamped deficit and the controller's current
                    ' amounts; its Runtime and TriggerPointInches below combine these with the
                    ' station settings the caller loaded into the same ETCalc.
                    etCalc.WaterDeficit = sta.Deficit
                    etCalc.ETAmount = ctlr.ETAmount
                    etCalc.Rainfall = ctlr.Rainfall
                    Dim prgo As ProgramBase
                    ' The first program whose ProgramIndex equals the station's is used. If none
                    ' matches, prog stays Nothing and no runtime is touched, although the deficit
                    ' has already been updated and stored.
                    For Each prgo In ctlr.ProgramsList
                        If prgo.ProgramIndex = sta.ProgramIndex Then
                            prog = prgo
                            Exit For
                        End If
                    Next 'For Each prgo In ctlr.ProgramsList

                    ' Beware of Nothing, check null condition
                    If Not prog Is Nothing Then
                        ' Only the runtime inside this one program is looked up, so runtimes for
                        ' the same station in other programs keep their durations.
                        rtime = GetRuntime(prog, CType(sta, IStationDevice))
                    End If

                    Dim singleTriggerPoint As Double

                    'Check the deficit and compare it to the trigger point.
                    If etCalc.WaterDeficit > 0 Then
                        If Not rtime Is Nothing Then
                            ' The trigger point is derived from AllowableDepletionPercentage,
                            ' which its setter keeps between 15 and 70. Below that point the
                            ' duration becomes 0 and the deficit keeps building across later
                            ' updates until it is reached.
                            singleTriggerPoint = etCalc.TriggerPointInches(CSng(intAllowableDepletionPercentage))

                            If etCalc.WaterDeficit >= singleTriggerPoint Then

                                ' BController runtimes take etCalc.Runtime unchanged; other
                                ' controllers multiply it by 60, so a Runtime of 12 becomes a
                                ' Duration of 720. The log lines below divide non-B durations by
                                ' 60 again, so both kinds print the etCalc value.
                                If TypeOf ctlr Is BController Then
                                    rtime.Duration = etCalc.Runtime
                                Else
                                    rtime.Duration = etCalc.Runtime * 60
                                End If

                            Else
                                rtime.Duration = 0
                            End If
                        End If 'If Not (rtime) Is Nothing Then

                    Else
                        ' A deficit of 0, including one that was negative and clamped above,
                        ' clears the runtime so no watering is scheduled.
                        If Not rtime Is Nothing Then rtime.Duration = 0
                    End If 'If etCalc.WaterDeficit > 0 Then

                    ' Logging happens only while the system is communicating, and only for a
                    ' runtime that will actually water.
                    If ctlr.Site.System.IsCommunicating Then
                        If Not rtime Is Nothing AndAlso rtime.Duration > 0 Then
                            If TypeOf ctlr Is BController Then
                                GlobalUtility.WriteToETLog(strHeader & "Runtime Duration = " & rtime.Duration, False, blnDebug)
                            Else
                                GlobalUtility.WriteToETLog(strHeader & "Runtime Duration = " & rtime.Duration / 60, False, blnDebug)
                            End If
                        End If
                    End If
                ElseIf TypeOf sta Is SSG Then
                    'SSG
                    Dim objSSG As SSG = CType(sta, SSG)


                    If ctlr.Site.System.IsCommunicating Then
                        GlobalUtility.WriteToETLog(strHeader & CType(sta, SSG).NumberAndName & ": " & _
                                                    "Current Deficit = " & Math.Round(CType(sta, SSG).Deficit, 4) & _
                                                    ": WaterAppliedDepth = " & Math.Round(waterAppliedDepth, 2), False, blnDebug)
                    End If

                    ' Same formula and order of steps as the Station branch, applied through a
                    ' typed SSG reference instead of late binding.
                    objSSG.Deficit -= ctlr.RainfallExtra
                    objSSG.Deficit += ((ctlr.ETAmount + ctlr.ETExtra) * etCalc.ScalingFactor) - (ctlr.Rainfall * 0.8) - (waterAppliedDepth)

                    If ctlr.Site.System.IsCommunicating Then

                        GlobalUtility.WriteToETLog(strHeader & CType(sta, SSG).NumberAndName & ": " & _
                                                    "Final Deficit = " & Math.Round(CType(sta, SSG).Deficit, 4), False, blnDebug)
                        If ctlr.ETAmount > 0 Then GlobalUtility.WriteToETLog(strHeader & "ETAmount to Add = " & Math.Round(ctlr.ETAmount, 2), False, blnDebug)
                        If ctlr.Rainfall > 0 Then GlobalUtility.WriteToETLog(strHeader & "Rainfall to Subtract = " & Math.Round(ctlr.Rainfall, 2), False, blnDebug)
                    End If


                    'watch out for SSGs that have a negative deficit.
                    If objSSG.Deficit < 0 Then objSSG.Deficit = 0

                    etCalc.WaterDeficit = objSSG.Deficit
                    etCalc.ETAmount = ctlr.ETAmount
                    etCalc.Rainfall = ctlr.Rainfall

                    'Here we have to get the corresponding Program and Runtime for the SSG.
                    Dim prgo As ProgramBase
                    For Each prgo In ctlr.ProgramsList
                        If prgo.ProgramIndex = objSSG.ProgramIndex Then
                            prog = prgo
                            Exit For
                        End If
                    Next

                    If Not prog Is Nothing Then
                        rtime = GetRuntime(prog, CType(sta, IStationDevice))
                    End If

                    Dim singleTriggerPoint As Double

                    'Check the deficit and compare it to the trigger point.
                    If etCalc.WaterDeficit > 0 Then
                        If Not rtime Is Nothing Then
                            singleTriggerPoint = etCalc.TriggerPointInches(CSng(intAllowableDepletionPercentage))

                            If etCalc.WaterDeficit >= singleTriggerPoint Then
                                ' Unlike the Station branch, the factor of 60 applies to every
                                ' controller type here, while the log below still divides by 60
                                ' only for non-B controllers.
                                rtime.Duration = etCalc.Runtime * 60 'sets SSG duration to seconds from minutes
                            Else
                                rtime.Duration = 0
                            End If
                        End If
                    Else
                        If Not rtime Is Nothing Then rtime.Duration = 0
                    End If

                    If ctlr.Site.System.IsCommunicating Then
                        If Not rtime Is Nothing AndAlso rtime.Duration > 0 Then
                            If TypeOf ctlr Is BController Then
                                GlobalUtility.WriteToETLog(strHeader & "Runtime Duration = " & rtime.Duration, False, blnDebug)
                            Else
                                GlobalUtility.WriteToETLog(strHeader & "Runtime Duration = " & rtime.Duration / 60, False, blnDebug)
                            End If
                        End If
                    End If
                End If  'If TypeOf sta Is Station Then
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try
        End Sub


        ''' <summary>
        ''' returns Station or SSG runtime by looking into program's runtimes for staDev.StationID
        ''' </summary>
        ''' <param name="prog">ProgramBase object to search</param>
        ''' <param name="staDev">IStationDevice object containing StationID to search for.</param>
        ''' <returns>RuntimeBase object if found, Nothing if not found</returns>
        ''' <remarks>returns Station runtime if staDev.GetType Is GetType(Station)
        ''' Otherwise, returns an SSG runtime if staDev.GetType Is GetType(SSG)
        ''' </remarks>
        Public Shared Function GetRuntime(ByVal prog As ProgramBase, ByVal staDev As IStationDevice) As RuntimeBase
            ' Any exception, such as a program whose runtime collection is Nothing, is swallowed
            ' and the function returns Nothing, the same result as finding no match.
            Try
                If staDev Is Nothing Then Return Nothing


                ' Stations are matched by StationID in prog.Runtimes, SSGs by SSGID in
                ' RuntimesSSGs. The SSG branch casts prog to ACCProgram, so an SSG searched in any
                ' other program type fails inside the Try and yields Nothing.
                If TypeOf (staDev) Is Station Then
                    ' Look for Station runtime
                    Dim rt As RuntimeBase
                    For Each rt In prog.Runtimes
                        ' The first matching runtime is returned; a runtime whose StationDevice is
                        ' Nothing throws here and ends the whole search with Nothing.
                        If rt.StationDevice.StationID = staDev.StationID Then
                            Return rt
                        End If
                    Next
                ElseIf TypeOf (staDev) Is SSG Then
                    ' Look for SSG runtime
                    Dim rt As RuntimeBase
                    For Each rt In CType(prog, ACCProgram).RuntimesSSGs
                        If rt.StationDevice.SSGID = staDev.SSGID Then
                            Return rt
                        End If
                    Next
                End If 'If TypeOf (staDev) Is Station Then
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Recalculates the cycle and soak times of the stations and SSGs in automatic cycle and soak mode.
        ''' </summary>
        ''' <param name="ctlr"></param>
        ''' <remarks></remarks>

        Public Shared Sub UpdateControllerCycleAndSoakForET(ByVal ctlr As ControllerBase)
            Dim intSSGIndex As Integer
            Dim staHasCS As Boolean

            Try


                ' Three guards in turn: no controller, no ETSource, or ET switched off
                ' application-wide each leave every cycle and soak time unchanged.
                If ctlr Is Nothing Then Exit Sub

                If ctlr.ETSource Is Nothing Then
                    Exit Sub 'no Et source
                End If
                If Not ApplicationFeaturesManager.ETEnabled Then Exit Sub

                ' One ETCalc serves every station and SSG; each input is reassigned before each
                ' CalculateCycleAndSoak call, and that method sets the deficit and amounts, so no
                ' device's values carry over to the next.
                Dim objETCalc As New ETCalc.ETCalc

                Dim i As Integer
                'Station Cycle and Soak
                For i = 0 To ctlr.StationList.Count - 1
                    Dim sta As Station = CType(ctlr.StationList(i), Station)

                    ' Is the Station SM Auto Mode?
                    staHasCS = sta.CycleSoadMode = CycleSoakMode.Auto

                    ' Only devices in automatic cycle-and-soak mode and attached to a program are
                    ' recalculated, so manual cycle and soak settings are left as the user set
                    ' them.
                    If staHasCS AndAlso sta.ProgramIndex > 0 Then
                        objETCalc.PlantType = sta.Plant.Type
                        If sta.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                            objETCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_BLUE
                        Else
                            objETCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                        End If
                        objETCalc.Slope = sta.Slope
                        objETCalc.SunExposure = sta.Sun
                        objETCalc.CustomKc = sta.Plant.CustomKc
                        objETCalc.SoilType = sta.Soil
                        ' This routine copies the station's own SprinklerType, whereas the deficit
                        ' routines and the SSG loop below use CUSTOM, so cycle times follow the
                        ' station's sprinkler.
                        objETCalc.SprinklerType = sta.SprinklerType
                        objETCalc.Maturity = sta.Maturity
                        objETCalc.CustomPrecipRate = sta.PrecipRate
                        objETCalc.CustomRootDepth = sta.Plant.RootDepth
                        objETCalc.CustomEfficiency = sta.Efficiency
                        objETCalc.ScalingFactor = sta.PctETAdjustment / 100

                        'Station Cycle and Soak
                        CalculateCycleAndSoak(objETCalc, sta, ctlr)

                    End If 'If staHasCS AndAlso sta.ProgramIndex > 0 Then
                Next 'For i = 0 To ctlr.StationList.Count - 1

                'Handle ssgs if controller is acc
                If TypeOf ctlr Is ACCController Then
                    ' SSGs exist only on ACCController, so every other controller stops after its
                    ' stations.
                    Dim acc As ACCController = CType(ctlr, ACCController)

                    ' SSG Cycle and Soak
                    For intSSGIndex = 0 To acc.SSGList.Count - 1
                        Dim objSSG As SSG = CType(acc.SSGList.Item(intSSGIndex), SSG)

                        ' Is the SSG SM Auto Mode?
                        staHasCS = objSSG.CycleSoadMode = CycleSoakMode.Auto

                        If staHasCS AndAlso objSSG.ProgramIndex > 0 Then
                            objETCalc.PlantType = objSSG.Plant.Type
                            If objSSG.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                                objETCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_BLUE
                            Else
                                objETCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                            End If
                            objETCalc.Slope = objSSG.Slope
                            objETCalc.SunExposure = objSSG.Sun
                            objETCalc.CustomKc = objSSG.Plant.CustomKc
                            objETCalc.SoilType = objSSG.Soil
                            objETCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.CUSTOM 'so we can use any sprinkler manufacturer and type.
                            objETCalc.Maturity = objSSG.Maturity
                            objETCalc.CustomPrecipRate = objSSG.PrecipRate
                            objETCalc.CustomRootDepth = objSSG.Plant.RootDepth
                            objETCalc.CustomEfficiency = objSSG.Efficiency
                            objETCalc.ScalingFactor = objSSG.PctETAdjustment / 100

                            'SSG Cycle and Soak
                            CalculateCycleAndSoak(objETCalc, objSSG, ctlr)

                        End If 'If staHasCS AndAlso objSSG.ProgramIndex > 0 Then

                    Next 'For intSSGIndex = 0 To acc.SSGList.Count - 1
                End If 'If TypeOf Ctlr Is ACCController Then
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Calculates the cycle and soak times of a station or SSG.
        ''' </summary>
        ''' <param name="etCalc"></param>
        ''' <param name="staDev">Station or SSG</param>
        ''' <param name="ctlr"></param>
        ''' <remarks></remarks>
        Public Shared Sub CalculateCycleAndSoak(ByVal etCalc As ETCalc.ETCalc, ByVal staDev As IStationDevice, ByVal ctlr As ControllerBase)
            Try
                ' Negative deficits are clamped to 0 and written back to the device before the
                ' ETCalc is loaded, so calling this also changes the stored deficit.
                If TypeOf staDev Is Station Then
                    Dim sta As Station = CType(staDev, Station)
                    If sta.Deficit < 0 Then sta.Deficit = 0

                    etCalc.WaterDeficit = sta.Deficit
                    etCalc.ETAmount = ctlr.ETAmount
                    etCalc.Rainfall = ctlr.Rainfall

                    ' ProC and SRC controllers get zero cycle and soak times regardless of mode;
                    ' other types take MaxCycleTime and MinSoakTime only in automatic mode. CInt
                    ' rounds halves to even, so a MaxCycleTime of 12.5 is stored as 12.
                    If Not (ctlr.ControllerType = IMMSEnums.ControllerType_e.ProC_Controller) And _
                    Not (ctlr.ControllerType = IMMSEnums.ControllerType_e.SRC_Controller) Then
                        If sta.CycleSoadMode = CycleSoakMode.Auto Then
                            sta.CycleTime = CInt(etCalc.MaxCycleTime)
                            sta.SoakTime = etCalc.MinSoakTime
                        End If
                    Else
                        sta.CycleTime = 0
                        sta.SoakTime = 0
                    End If
                Else
                    ' Any device that is not a Station is cast to SSG, and a device of another
                    ' type fails silently in the empty Catch. SSGs have no controller-type
                    ' exception, so they get automatic times on every controller.
                    Dim objSSG As SSG = CType(staDev, SSG)
                    If objSSG.Deficit < 0 Then objSSG.Deficit = 0

                    etCalc.WaterDeficit = objSSG.Deficit
                    etCalc.ETAmount = ctlr.ETAmount
                    etCalc.Rainfall = ctlr.Rainfall

                    If objSSG.CycleSoadMode = CycleSoakMode.Auto Then
                        objSSG.CycleTime = CInt(etCalc.MaxCycleTime)
                        objSSG.SoakTime = etCalc.MinSoakTime
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Updates the deficits and the runtimes of the stations and SSGs of the controller.
        ''' </summary>
        ''' <param name="ctlr"></param>
        ''' <remarks></remarks>

        Public Shared Sub UpdateControllerProgramsForET(ByVal ctlr As ControllerBase)
            Dim blnDebug As Boolean
            Try

                ' Exit Sub inside the Try still runs the Finally block, so a call without an
                ' ETSource or with ET disabled also resets ETAmount, Rainfall, ETExtra and
                ' RainfallExtra; only a Nothing controller skips that.
                If ctlr Is Nothing Then Exit Sub

                If ctlr.ETSource Is Nothing Then
                    Exit Sub 'no Et source
                End If
                If Not ApplicationFeaturesManager.ETEnabled Then Exit Sub

                Dim waterAppliedDepth As Single
                Dim sta As Station
                Dim objSSG As SSG

                ' One ETCalc is reused for all stations and SSGs, with every station-specific
                ' input reassigned before each CalculateValues call.
                Dim objETCalc As New ETCalc.ETCalc

                Dim i As Integer
                blnDebug = ctlr.HasSeparateDebugFile


                ' Every station and SSG sees the same controller ET and rainfall amounts, because
                ' they are cleared only in the Finally block after both loops finish.
                For i = 0 To ctlr.StationList.Count - 1
                    sta = CType(ctlr.StationList(i), Station)
                    'ET calcs

                    If sta.ProgramIndex > 0 Then
                        ' Inputs mirror those in ReconcileHistoricalEvents, with CUSTOM sprinkler
                        ' type, so the minutes-to-depth conversion here matches the one used when
                        ' history is reconciled.
                        objETCalc.PlantType = sta.Plant.Type
                        If sta.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                            objETCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_BLUE
                        Else
                            objETCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                        End If
                        objETCalc.Slope = sta.Slope
                        objETCalc.SunExposure = sta.Sun
                        objETCalc.CustomKc = sta.Plant.CustomKc
                        objETCalc.SoilType = sta.Soil
                        objETCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.CUSTOM 'so we can use any sprinkler manufacturer and type.
                        objETCalc.Maturity = sta.Maturity
                        objETCalc.CustomPrecipRate = sta.PrecipRate
                        objETCalc.CustomRootDepth = sta.Plant.RootDepth
                        objETCalc.CustomEfficiency = sta.Efficiency
                        objETCalc.ScalingFactor = sta.PctETAdjustment / 100

                        ' Get water applied and convert to ET calc (inches)

                        If sta.WaterAppliedMinutes > 0 Then
                            ' Logged minutes become depth with this station's settings; after
                            ' CalculateValues the minutes are cleared, so each logged minute is
                            ' applied only once.
                            waterAppliedDepth = objETCalc.ConvertMinutesToDepth(sta.WaterAppliedMinutes)

                            If ctlr.Site.System.IsCommunicating Then
                                GlobalUtility.WriteToETLog( _
                                "UpdateControllerProgramsForET: " & sta.FullName & _
                                ": Station Log Minutes = " & sta.WaterAppliedMinutes, False, blnDebug)

                            End If
                        Else : waterAppliedDepth = 0
                        End If


                        ' CalculateValues updates the deficit and sets the duration of the
                        ' matching runtime in the program whose ProgramIndex equals the station's.
                        CalculateValues(objETCalc, sta, ctlr, waterAppliedDepth)

                        'reset the stations Water Applied
                        sta.WaterAppliedMinutes = 0

                    Else
                        'The station is not attached to a program, so the duration of its runtimes
                        'in ET programs is set to 0 seconds.

                        For Each program As ProgramBase In ctlr.ProgramsList
                            ' For a station without a program, its runtime in every ET program is
                            ' set to 0 so no stale duration remains; non-ET programs and programs
                            ' without a runtime for it are left alone.
                            Dim runtime As RuntimeBase = ControllerBase.GetRuntime(program, sta)
                            If Not runtime Is Nothing AndAlso program.IsETProgram Then
                                runtime.Duration = 0
                            End If
                        Next

                        'Reset the stations Water Applied
                        sta.WaterAppliedMinutes = 0

                    End If 'If sta.ProgramIndex > 0 Then

                Next 'For i = 0 To ctlr.StationList.Count - 1
                ' SSGs are processed only on ACCController, after all stations.
                If TypeOf (ctlr) Is ACCController Then
                    Dim acc As ACCController = CType(ctlr, ACCController)

                    For i = 0 To acc.SSGList.Count - 1
                        objSSG = CType(acc.SSGList.Item(i), SSG)

                        ' Same assignment test as for stations; SSGs without a program get zero
                        ' durations in every ET program below.
                        If objSSG.ProgramIndex > 0 Then
                            objETCalc.PlantType = objSSG.Plant.Type
                            If objSSG.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                                objETCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_BLUE
                            Else
                                objETCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                            End If
                            objETCalc.Slope = objSSG.Slope
                            objETCalc.SunExposure = objSSG.Sun
                            objETCalc.CustomKc = objSSG.Plant.CustomKc
                            objETCalc.SoilType = objSSG.Soil
                            objETCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.CUSTOM 'so we can use any sprinkler manufacturer and type.
                            objETCalc.Maturity = objSSG.Maturity
                            objETCalc.CustomPrecipRate = objSSG.PrecipRate
                            objETCalc.CustomRootDepth = objSSG.Plant.RootDepth
                            objETCalc.CustomEfficiency = objSSG.Efficiency
                            objETCalc.ScalingFactor = objSSG.PctETAdjustment / 100

                            If objSSG.WaterAppliedMinutes > 0 Then

                                ' Average water applied for all Stations
                                If objSSG.Count > 0 Then
                                    ' An SSG's logged minutes are averaged over its member count
                                    ' before conversion, so 30 minutes across 3 members becomes
                                    ' ConvertMinutesToDepth(10). An SSG with no members gets a
                                    ' depth of 0.
                                    waterAppliedDepth = objETCalc.ConvertMinutesToDepth(objSSG.WaterAppliedMinutes / objSSG.Count)
                                Else
                                    waterAppliedDepth = 0
                                End If

                                If ctlr.Site.System.IsCommunicating Then
                                    GlobalUtility.WriteToETLog( _
                                    "UpdateControllerProgramsForET: " & objSSG.NumberAndName & _
                                    ": Station Log Minutes = " & objSSG.WaterAppliedMinutes, False, blnDebug)
                                End If
                            Else : waterAppliedDepth = 0
                            End If

                            CalculateValues(objETCalc, objSSG, ctlr, waterAppliedDepth)

                            objSSG.WaterAppliedMinutes = 0
                        Else
                            'The SSG is not attached to a program, so the duration of its runtimes
                            'in ET programs is set to 0 seconds.

                            For Each program As ProgramBase In ctlr.ProgramsList
                                ' GetRuntime searches RuntimesSSGs for SSGs and returns Nothing
                                ' for non-ACC programs, so only ACC ET programs are cleared here.
                                Dim runtime As RuntimeBase = ControllerBase.GetRuntime(program, objSSG)
                                If Not runtime Is Nothing AndAlso program.IsETProgram Then
                                    runtime.Duration = 0
                                End If
                            Next

                            objSSG.WaterAppliedMinutes = 0
                        End If 'If objSSG.ProgramIndex > 0 Then
                    Next 'For i = 0 To acc.SSGList.Count - 1
                End If 'If TypeOf Ctlr Is ACCController Then
                ' Leaving here, or through the Exit Sub in the Catch below, still passes through
                ' the Finally block.
                Exit Sub

            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
                Exit Sub
            Finally
                ' reset these values so they don't keep cycling through
                If ctlr IsNot Nothing Then
                    ' The ETAmount and Rainfall setters mark the controller Modified unless it is
                    ' initializing or loading; the two extra amounts do not. Clearing all four
                    ' keeps the same readings from being added to deficits again on the next call.
                    ctlr.ETAmount = 0
                    ctlr.Rainfall = 0
                    ctlr.ETExtra = 0
                    ctlr.RainfallExtra = 0
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Stored as assigned; setting it does not mark the controller Modified.
        ''' </summary>
        Public Property LockWithETSource() As Boolean Implements IETController.LockWithETSource
            Get
                Return m_blnLockWithETSource
            End Get
            Set(ByVal Value As Boolean)
                m_blnLockWithETSource = Value


            End Set
        End Property
        Private m_blnLockWithETSource As Boolean

        ''' <summary>
        ''' Set when the sensor readings have been collected.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ETandRainRetrieved() As Boolean Implements IETController.ETandRainRetrieved
            Get
                Return m_blnETandRainRetrieved
            End Get
            Set(ByVal value As Boolean)
                m_blnETandRainRetrieved = value
            End Set
        End Property
        Private m_blnETandRainRetrieved As Boolean

        ''' <summary>
        ''' Rainthreshold and Windthreshold accept any value and mark the controller Modified
        ''' outside loading and initialization.
        ''' </summary>
        Public Property Rainthreshold() As Double Implements IETController.Rainthreshold
            Get
                Return mp_dblRainthreshold
            End Get
            Set(ByVal Value As Double)
                mp_dblRainthreshold = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_dblRainthreshold As Double
        Public Property Windthreshold() As Double Implements IETController.Windthreshold
            Get
                Return mp_dblWindthreshold
            End Get
            Set(ByVal Value As Double)
                mp_dblWindthreshold = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_dblWindthreshold As Double
        Public Property Tempthreshold() As Double Implements IETController.Tempthreshold
            Get
                Return mp_dblTempthreshold
            End Get
            Set(ByVal Value As Double)
                ' Tempthreshold is clamped to 25 through 45, so 50 is stored as 45 and 10 as 25;
                ' the clamped value is what is stored and what triggers the Modified flag.
                If Value > 45 Then
                    Value = 45
                End If
                If Value < 25 Then
                    Value = 25
                End If
                mp_dblTempthreshold = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_dblTempthreshold As Double

        Private m_enuETandRainRetrievalPoint As New ACCETandRainRetrievalPoint
        Public Property ETandRainRetrievalPoint() As ACCETandRainRetrievalPoint Implements IETController.ETandRainRetrievalPoint
            Get
                Return m_enuETandRainRetrievalPoint
            End Get
            Set(ByVal Value As ACCETandRainRetrievalPoint)
                m_enuETandRainRetrievalPoint = Value
            End Set
        End Property

        Private enuETMode As ETMode
        ''' <summary>
        ''' Setting the mode does not mark the controller Modified.
        ''' </summary>
        Public Property ETMode() As ETMode Implements IETController.ETMode
            Get
                Return enuETMode
            End Get
            Set(ByVal Value As ETMode)
                ' A controller that follows another source in Sensor mode is forced to Sensor
                ' whatever value is assigned; it can leave Sensor only after the source changes
                ' mode or ETSource is cleared.
                If Me.ETSource IsNot Nothing AndAlso Not Me.IsETSource AndAlso Me.ETSource.ETMode = ETMode.Sensor Then
                    enuETMode = ETMode.Sensor
                Else
                    enuETMode = Value
                End If
            End Set
        End Property

        Private mp_dblETCoast As Double
        Public Property ETCoast() As Double Implements IETController.ETCoast
            Get
                Return mp_dblETCoast
            End Get
            Set(ByVal Value As Double)
                ' Negative values are stored as 0; setting it does not mark the controller
                ' Modified.
                If Value < 0 Then Value = 0
                mp_dblETCoast = Value

            End Set
        End Property

        Private mp_dblETRateAverage As Double
        Public Property ETRate24Hour() As Double Implements IETController.ETRate24Hour
            Get
                Return mp_dblETRateAverage
            End Get
            Set(ByVal Value As Double)
                ' Backed by mp_dblETRateAverage; negative values are stored as 0 and the
                ' controller is not marked Modified.
                If Value < 0 Then Value = 0
                mp_dblETRateAverage = Value

            End Set
        End Property

        Private mp_dblETAmount As Double
        ''' <summary>
        ''' Added to deficits by CalculateValues and reset to 0 at the end of each
        ''' UpdateControllerProgramsForET call; the setter marks the controller Modified outside
        ''' loading and initialization.
        ''' </summary>
        Public Overloads Property ETAmount() As Double Implements IETController.ETAmount
            Get
                Return mp_dblETAmount
            End Get
            Set(ByVal Value As Double)
                mp_dblETAmount = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property

        Private mp_dblRainfall As Double
        ''' <summary>
        ''' Counts at 80 percent in the deficit formula and is reset with ETAmount after each
        ''' update.
        ''' </summary>
        Public Property Rainfall() As Double Implements IETController.Rainfall
            Get
                Return mp_dblRainfall
            End Get
            Set(ByVal Value As Double)
                mp_dblRainfall = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property


        Public ReadOnly Property ETSourceID() As Integer Implements IETController.ETSourceID
            Get
                If ETSource IsNot Nothing Then
                    ' ETSource is cast to IController, so a source that is not also an IController
                    ' throws here.
                    Return CType(ETSource, IController).ControllerID
                Else : Return 0
                End If
            End Get
        End Property

        'Loaded ETSource ID
        Private intETSourceIDLoaded As Integer
        ''' <summary>
        ''' Kept apart from ETSource: ETSourceID is computed from the assigned ETSource object, not
        ''' from this value.
        ''' </summary>
        Public Property ETSourceIDLoaded() As Integer
            Get
                Return intETSourceIDLoaded
            End Get
            Set(ByVal Value As Integer)
                intETSourceIDLoaded = Value
            End Set
        End Property

        Private mp_intFirmwareVersion As Integer
        Public Property FirmwareVersion() As Integer
            Get
                Return mp_intFirmwareVersion
            End Get
            Set(ByVal Value As Integer)
                mp_intFirmwareVersion = Value

            End Set
        End Property
        Private mp_intEngineeringVersion As Integer

        ''' <summary>
        ''' Inserts a dot after the first digit of FirmwareVersion and appends the engineering
        ''' version padded to three digits, so firmware 123 with engineering 7 gives "1.23.007". A
        ''' firmware value of 0 shows "-----" whatever the engineering version.
        ''' </summary>
        Public ReadOnly Property FormattedVersion() As String
            Get
                If FirmwareVersion = 0 Then Return "-----"
                Dim strVersion As String
                strVersion = CStr(mp_intFirmwareVersion)
                strVersion = strVersion.Insert(1, ".")
                strVersion &= "." & Format(mp_intEngineeringVersion, "000")
                Return strVersion
            End Get
        End Property

        Public Property EngineeringVersion() As Integer
            Get
                Return mp_intEngineeringVersion
            End Get
            Set(ByVal Value As Integer)
                mp_intEngineeringVersion = Value
            End Set
        End Property

        Private mp_blnIsETControllerConnected As Boolean
        ''' <summary>
        ''' Marks the controller Modified outside loading and initialization.
        ''' </summary>
        Public Property IsETConnected() As Boolean Implements IETController.IsETConnected
            Get
                Return mp_blnIsETControllerConnected
            End Get
            Set(ByVal Value As Boolean)
                mp_blnIsETControllerConnected = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property

#End Region

#Region "Controller Emulator Dialog"


        Private mp_blnInitializing As Boolean
        ''' <summary>
        ''' While True, the setters that test it skip marking the controller Modified. Setters that
        ''' test only LoadStatusManager.IsLoading, such as Description, PowerState, the dates,
        ''' ValveDelay, SeasonAdjust and Notes, still mark it.
        ''' </summary>
        Public Property IsInitializing() As Boolean
            Get
                Return mp_blnInitializing
            End Get
            Set(ByVal Value As Boolean)
                mp_blnInitializing = Value
            End Set
        End Property

        Private mp_blnDownloadSucceeded As Boolean
        ''' <summary>
        ''' Stored as assigned; nothing in this class sets or reads it.
        ''' </summary>
        Public Property DownloadSucceeded() As Boolean
            Get
                Return mp_blnDownloadSucceeded
            End Get
            Set(ByVal Value As Boolean)
                mp_blnDownloadSucceeded = Value
            End Set
        End Property


        Public Sub CallForRefreshGUIForUnitsChange()
            ' Exceptions thrown by subscribers are swallowed here, unlike CallForRefreshGUI below,
            ' where they reach the caller.
            Try

                RaiseEvent RefreshGuiForUnitsChange()

            Catch ex As Exception
                ' possible error if no handlers and.Net has not shown this control yet.
            End Try

        End Sub

        ''' <summary>
        ''' No Try, so an exception from a RefreshGui subscriber propagates to whoever called this.
        ''' </summary>
        Public Sub CallForRefreshGUI()

            RaiseEvent RefreshGui()

        End Sub

        ''' <summary>
        ''' The constructor attaches this to the emulator's SendStatusMessage, so each status
        ''' message from the emulator is raised again as EmulatorRan with this controller as sender.
        ''' </summary>
        Public Sub CallForEmulatorRan()

            RaiseEvent EmulatorRan(Me)

        End Sub

        Public Property ConvertStationFlowsToGPM() As Boolean
            Get
                Return mp_blnConvertStationFlowsToGPM
            End Get
            Set(ByVal Value As Boolean)
                mp_blnConvertStationFlowsToGPM = Value
            End Set
        End Property
        Private mp_blnConvertStationFlowsToGPM As Boolean

        ''' <summary>
        ''' Shared by every controller, so replacing it affects all instances at once.
        ''' </summary>
        Public Shared Property MainDBStatus() As LoadStatusManager
            Get
                Return m_objMainDBStatus
            End Get
            Set(ByVal Value As LoadStatusManager)
                m_objMainDBStatus = Value
            End Set

        End Property

        ''' <summary>
        ''' The DataStatus setter resets this to False whenever the controller is marked for add,
        ''' delete or modification, so any data change invalidates an earlier emulator run.
        ''' </summary>
        Public Property HasRunEmulator() As Boolean
            Get
                Return mp_blnHasRunEmulator
            End Get
            Set(ByVal Value As Boolean)
                mp_blnHasRunEmulator = Value
            End Set
        End Property
        Private mp_blnHasRunEmulator As Boolean

        Public Sub RunEmulator(Optional ByVal blnRunAsync As Boolean = True)
            ' Emulator.Controller is first pointed back at this instance, then the run is handed
            ' to EmulationReactor unless the emulator status is EmulatorStatus_e.[Nothing]. A
            ' Nothing Emulator throws, and that error goes to the handler.
            Try

                ' If not yet set up, grab reference to the simulator
                If Emulator.Controller Is Nothing Then
                    ' Both branches end with Emulator.Controller equal to Me, so the emulator
                    ' always runs against this controller.
                    Emulator.Controller = Me
                Else
                    If Not Emulator.Controller Is Me Then Emulator.Controller = Me
                End If

                'If the emulator is nothing (i.e., it crashed last time) don't run it again.
                If Not Emulator.Status = EmulatorStatus_e.[Nothing] Then

                    'Raise the controller Emulator event
                    EmulationReactor(Me)

                End If

            Catch ex As Exception
                ' This will occasionally happen when the user closes the form after connecting.
                m_objExceptionHandler.HandleException(ex, True)

            End Try


        End Sub
#End Region

        ''' <summary>
        ''' Subscriber exceptions go to the handler instead of reaching the caller.
        ''' </summary>
        Public Sub CallForRefreshActualStarts()

            Try
                RaiseEvent RefreshProgramStarts()
            Catch ex As Exception
                m_objExceptionHandler.HandleException(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Adds station runtimes to existing programs in the priam system, and set new row status
        ''' </summary>
        ''' <param name="priam">IMMSSystem object for primary key sequence row number</param>
        ''' <param name="ctlr">ControllerBase object for physical Programs collection</param>
        ''' <param name="sta">Station object to be added</param>
        ''' <remarks>priam may be Nothing</remarks>
        Public Shared Sub AddStationRuntimes(ByVal priam As IMMSSystem, ByVal ctlr As ControllerBase, ByVal sta As Station)
            Dim rt As RuntimeBase = Nothing
            Dim sn As Integer

            Try
                ' One runtime per program is added for the new station, so it appears in every
                ' program of the controller.
                For Each prog As ProgramBase In ctlr.ProgramsList

                    If priam IsNot Nothing Then
                        ' The RunTimes counter of priam supplies each runtime's number and is
                        ' advanced after each add: starting at 100 with three programs gives 100,
                        ' 101 and 102 and leaves 103. Without priam every new runtime gets -1.
                        sn = priam(IMMSEnums.TableType.RunTimes_tt_e)
                    Else : sn = -1
                    End If
                    rt = New RuntimeBase(sn, 0, prog, sta)
                    ' New runtimes are marked ReadyToAdd, so the program's save path inserts them.
                    rt.DataStatus = DataStatus_e.ReadyToAdd
                    ' IsInitializing is held True only around the Add call and cleared right after
                    ' it.
                    rt.IsInitializing = True
                    prog.Runtimes.Add(rt)
                    rt.IsInitializing = False

                    If priam IsNot Nothing Then
                        priam(IMMSEnums.TableType.RunTimes_tt_e) += 1
                    End If
                Next
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)

            Finally
                ' If an exception interrupts the loop, this clears IsInitializing on the last
                ' runtime created.
                If rt IsNot Nothing Then rt.IsInitializing = False
            End Try
        End Sub

#Region "Public properties"

        ''' <summary>
        ''' Independent of DataStatus; setting one does not change the other.
        ''' </summary>
        Public Property Modified() As Boolean
            Get
                Return m_blnModified
            End Get
            Set(ByVal Value As Boolean)
                m_blnModified = Value
            End Set
        End Property
        Private m_blnModified As Boolean

        ''' <summary>
        ''' The ACC save paths read this object; ModifyInDB reads its DataStatus, so an ACC
        ''' controller needs a FlowMeter set before saving. The setter marks Modified outside
        ''' loading and initialization.
        ''' </summary>
        Public Property FlowMeter() As FlowMeter
            Get
                Return mp_objFlowMeter
            End Get
            Set(ByVal Value As FlowMeter)
                mp_objFlowMeter = Value

                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property


        Private mp_objFlowMeter As FlowMeter


        ''' <summary>
        ''' This setter and those below through UpdateDate test only LoadStatusManager.IsLoading, so
        ''' they mark the controller Modified even while IsInitializing is True.
        ''' </summary>
        Public Property Description() As String
            Get
                Return mp_strDescription
            End Get
            Set(ByVal Value As String)
                mp_strDescription = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_strDescription As String

        Public Property PowerState() As Boolean
            Get
                Return mp_blnPowerState
            End Get
            Set(ByVal value As Boolean)
                mp_blnPowerState = value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_blnPowerState As Boolean

        Public Property OffDate() As Date
            Get
                Return mp_datOffDate
            End Get
            Set(ByVal Value As Date)
                mp_datOffDate = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_datOffDate As Date

        Public Property UpdateTime() As Date
            Get
                Return mp_datUpdateTime
            End Get
            Set(ByVal Value As Date)
                mp_datUpdateTime = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_datUpdateTime As Date


        Public Property UpdateDate() As Date
            Get
                Return mp_datUpdateDate
            End Get
            Set(ByVal Value As Date)
                mp_datUpdateDate = Value

                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_datUpdateDate As Date


        Public Property ControllerMode() As ControllerMode_e Implements IController.ControllerMode
            Get
                Return cntrlMode
            End Get
            Set(ByVal Value As ControllerMode_e)
                Try
                    Dim intMode As ControllerMode_e = Value

                    ' SSGs are flagged only on an actual switch into SmartStack on an ACC
                    ' controller outside loading and initialization; assigning SmartStack when it
                    ' is already the mode flags nothing.
                    If Not IsInitializing AndAlso _
                    Not LoadStatusManager.IsLoading AndAlso TypeOf Me Is ACCController AndAlso _
                    cntrlMode <> ControllerMode_e.SmartStack AndAlso intMode = ControllerMode_e.SmartStack Then

                        With CType(Me, ACCController)

                            ' Set all existing SSG's to send their params when switching to smart stack mode
                            Dim objSSG As SSG
                            For Each objSSG In .SSGList
                                objSSG.SendSSGParameters = True
                            Next 'For Each objSSG In .SSGList
                        End With

                    End If

                    ' Values above 2 or below 0 are stored as NonStackManual, so 5 becomes
                    ' NonStackManual; the SmartStack test above compared the raw value before this
                    ' correction.
                    If CInt(Value) > 2 Then
                        cntrlMode = ControllerMode_e.NonStackManual
                    ElseIf CInt(Value) < 0 Then
                        cntrlMode = ControllerMode_e.NonStackManual
                    Else
                        cntrlMode = Value
                    End If

                    ' During load or initialization only the mode is stored. Otherwise every
                    ' program is flagged to send its header and runtimes and the controller is
                    ' marked Modified, even when the mode did not change.
                    If IsInitializing OrElse _
                    LoadStatusManager.IsLoading Then Exit Property

                    Dim prog As ProgramBase
                    For Each prog In ProgramsList
                        prog.SendHeader = True
                        prog.SendRuntimes = True
                    Next
                    DataStatus = DataStatus_e.Modified

                Catch ex As Exception
                    Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                    eh.HandleException(ex, True)
                End Try

            End Set
        End Property
        Private cntrlMode As ControllerEmulation.ControllerMode_e

        ''' <summary>
        ''' Overridable, so a subclass can supply its own emulator.
        ''' </summary>
        Public Overridable Property Emulator() As ControllerEmulation.Emulator
            Get
                Return cntrlEmu
            End Get
            Set(ByVal Value As ControllerEmulation.Emulator)
                cntrlEmu = Value
            End Set
        End Property
        ''' <summary>
        ''' NonSerialized, so the emulator is left out when the controller is serialized.
        ''' </summary>
        <NonSerialized()> Private cntrlEmu As ControllerEmulation.Emulator


        Public Function GetStationCount() As Integer

            Try
                ' A Nothing list counts as 0; an exception goes to the handler and the function
                ' then returns 0.
                If Not Me.StationList Is Nothing Then
                    Return Me.StationList.Count

                Else
                    Return 0
                End If

            Catch ex As Exception
                m_objExceptionHandler.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Returns the first program with the given ProgramID, or Nothing when none matches or the
        ''' search throws.
        ''' </summary>
        Public Function GetProgramByID(ByVal id As Integer) As ProgramBase
            Dim prog As ProgramBase

            Try
                For Each prog In Me.ProgramsList
                    If prog.ProgramID = id Then
                        Return prog
                    End If
                Next


            Catch ex As Exception
                m_objExceptionHandler.HandleException(ex, True)
            End Try

        End Function


        ' Searches for a Station by its ID in the StationList
        Public Function GetStationByID(ByVal id As Integer) As Station
            Dim sta As Station

            Try
                ' An empty list returns Nothing at once; a non-empty list without a match also
                ' ends with Nothing after the loop, as does any exception.
                If Me.StationList.Count > 0 Then
                    For Each sta In Me.StationList
                        If sta.StationID = id Then Return sta
                    Next
                Else
                    Return Nothing
                End If

            Catch ex As Exception
            End Try

        End Function

        ' Searches for a Station by its row number in the StationList
        Public Function GetStationByIndex(ByVal index As Integer) As Station

            Try
                Dim sta As Station
                For Each sta In Me.StationList
                    ' Matches on RowNumber, not on the position in the list.
                    If sta.RowNumber = index Then Return sta
                Next
                ' A missing row number is reported to the caller as IndexOutOfRangeException; any
                ' other exception is swallowed and Nothing is returned.
                Throw New IndexOutOfRangeException()
            Catch ex As IndexOutOfRangeException
                Throw ex
            Catch ex As Exception
            End Try

        End Function

#Region "Controller properties"

        ''' <summary>
        ''' Stored without any range check; marks Modified outside loading.
        ''' </summary>
        Public Property ValveDelay() As Integer
            Get
                Return intValveDelay
            End Get
            Set(ByVal Value As Integer)
                intValveDelay = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private intValveDelay As Integer

        ''' <summary>
        ''' Stored without any range check; marks Modified outside loading.
        ''' </summary>
        Public Property RainOffDays() As Short
            Get
                Return mp_ShtRainOffDays
            End Get
            Set(ByVal Value As Short)
                mp_ShtRainOffDays = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set

        End Property

        Private mp_ShtRainOffDays As Short

        Public Property SeasonAdjust() As Integer
            Get
                Return mp_intCurrentSeasonAdjust
            End Get

            Set(ByVal Value As Integer)
                ' ACC values are clamped to 0 through 300 and others to 10 through 150, so 5 on a
                ' non-ACC controller is stored as 10 and 400 on an ACC controller as 300.
                If TypeOf Me Is ACCController Then
                    If Value < 0 Then Value = 0
                    If Value > 300 Then Value = 300
                Else
                    If Value < 10 Then Value = 10
                    If Value > 150 Then Value = 150
                End If
                mp_intCurrentSeasonAdjust = Value

                ' Outside loading the owning system is marked Modified as well, so Site and
                ' Site.System must be set before this setter runs.
                If Not LoadStatusManager.IsLoading Then
                    DataStatus = DataStatus_e.Modified
                    Me.Site.System.DataStatus = DataStatus_e.Modified
                End If
            End Set

        End Property
        Private mp_intCurrentSeasonAdjust As Integer
        ''' <summary>
        ''' Writes the backing field directly, skipping the clamps and every Modified flag, so a
        ''' value outside the ranges above can be stored this way.
        ''' </summary>
        Public Sub SetSeasonAdjust(ByVal sa As Integer)
            Try
                mp_intCurrentSeasonAdjust = sa
            Catch ex As Exception
            End Try

        End Sub


        Public Property GlobalStationDelay() As Integer
            Get
                Return mp_intGlobalStationDelay
            End Get
            Set(ByVal Value As Integer)
                mp_intGlobalStationDelay = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_intGlobalStationDelay As Integer


        Public Property MaxWaterFlow() As Single
            Get
                Return mp_sngMaxWaterFlow
            End Get
            Set(ByVal Value As Single)
                mp_sngMaxWaterFlow = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_sngMaxWaterFlow As Single


        Public Property WaterFlowUnits() As WaterFlowSetting_e
            Get
                Return m_enuWaterFlowUnits
            End Get
            Set(ByVal Value As WaterFlowSetting_e)
                m_enuWaterFlowUnits = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private m_enuWaterFlowUnits As WaterFlowSetting_e

        ''' <summary>
        ''' Overridable; MaxStationCount, StationModuleCount and CalculateCycleAndSoak branch on
        ''' this value.
        ''' </summary>
        Public Overridable Property ControllerType() As IMMSEnums.ControllerType_e
            Get
                Return mp_ControllerType
            End Get
            Set(ByVal Value As IMMSEnums.ControllerType_e)
                mp_ControllerType = Value

                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_ControllerType As IMMSEnums.ControllerType_e


#End Region

        ''' <summary>
        ''' Always returns the simple name of this controller
        ''' to simplify certain display logic
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            Return FullName
        End Function

        ''' <summary>
        ''' The ACC save paths treat every item as SensorACC; DeleteFromDB removes only SensorACC
        ''' items from the in-memory list.
        ''' </summary>
        Public Property Sensors() As Sensors
            Get
                Return m_colContactInfos
            End Get
            Set(ByVal Value As Sensors)
                m_colContactInfos = Value

            End Set
        End Property
        Private m_colContactInfos As New Sensors

#End Region

#Region "IIMMSCommander Members"

        Public ReadOnly Property DisplayText() As String Implements IIMMSCommander.DisplayText
            Get
                Return FullName
            End Get
        End Property

        ''' <summary>
        ''' Every controller reports the Controller command type.
        ''' </summary>
        Public ReadOnly Property IMMSType() As ControllerEmulation.SharedLib.IMMSCommandType_e Implements IIMMSCommander.IMMSType
            Get
                Return IMMSEnums.IMMSCommandType_e.Controller_e
            End Get
        End Property


        ''' <summary>
        ''' Separate from AlarmList and starts as Nothing; only AlarmList is written to the
        ''' database.
        ''' </summary>
        Public Property AlarmListRead() As Alarms
            Get
                Return m_objAlarmListRead
            End Get
            Set(ByVal Value As Alarms)
                m_objAlarmListRead = Value
            End Set

        End Property
        Private m_objAlarmListRead As Alarms


        Private m_objStationLogItem As ACCStationLogItems
        ''' <summary>
        ''' Stored as assigned and starts as Nothing.
        ''' </summary>
        Public Property StationLogItems() As ACCStationLogItems
            Get
                Return m_objStationLogItem
            End Get
            Set(ByVal Value As ACCStationLogItems)
                m_objStationLogItem = Value
            End Set
        End Property


        Private m_objAlarms As New Alarms
        ''' <summary>
        ''' The collection the save paths use: AddToDB adds every alarm, ModifyInDB acts on each
        ''' alarm's status, and DeleteFromDB deletes every alarm row.
        ''' </summary>
        Public Property AlarmList() As Alarms
            Get
                Return m_objAlarms
            End Get
            Set(ByVal Value As Alarms)
                m_objAlarms = Value
            End Set
        End Property


#Region "NonWaterWindows"

        ''' <summary>
        ''' Windows removed from the controller wait here until ModifyInDB writes this collection
        ''' through its own WriteToDB.
        ''' </summary>
        Public Property DeletedControllerNonWaterWindows() As NonWaterWindows
            Get
                Return m_objDeletedControllerNonWaterWindows
            End Get
            Set(ByVal Value As NonWaterWindows)
                m_objDeletedControllerNonWaterWindows = Value
            End Set
        End Property
        Private m_objDeletedControllerNonWaterWindows As New NonWaterWindows

        Public Property ControllerNonWaterWindows() As NonWaterWindows
            Get
                Return m_NonWaterWindows
            End Get
            Set(ByVal Value As NonWaterWindows)
                m_NonWaterWindows = Value
            End Set
        End Property
        Private m_NonWaterWindows As New NonWaterWindows

#End Region

#End Region

#Region "IMMSSQLDBAccess Members"

#Region "CONTROLLER Table"

        ''' <summary>
        ''' Marks Modified outside loading and initialization.
        ''' </summary>
        Public Property ControllerName() As String Implements IController.ControllerName
            Get
                Return mp_strControllerName
            End Get
            Set(ByVal Value As String)
                mp_strControllerName = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_strControllerName As String

        Public Property ControllerAddress() As Integer
            Get
                Return mp_intControllerAddress
            End Get
            Set(ByVal Value As Integer)
                mp_intControllerAddress = Value
                ' For an ACC controller, ResetSyncFlags runs on every assignment made outside
                ' loading and initialization, even when the new address equals the old one.
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then

                    'Forces the flags for the acc controller, so that we can redownload the programs  if the address has changed.
                    If TypeOf Me Is ACCController Then _
                    ACCController.ResetSyncFlags(CType(Me, ACCController))

                    DataStatus = DataStatus_e.Modified
                End If
            End Set
        End Property
        Private mp_intControllerAddress As Integer

#End Region

#Region "PROGRAMS and STATIONS lists"

        ''' <summary>
        ''' ModifyInDB deletes each program here together with its pending deleted start times and
        ''' runtimes, then removes it from this list.
        ''' </summary>
        Public Property DeletedPrograms() As Programs
            Get
                Return mp_objDeletedPrograms
            End Get
            Set(ByVal Value As Programs)
                mp_objDeletedPrograms = Value
            End Set
        End Property
        Private mp_objDeletedPrograms As New Programs

        ''' <summary>
        ''' ModifyInDB marks each station here ReadyToDelete, lets it write itself and then removes
        ''' it from this list.
        ''' </summary>
        Public Property DeletedStationList() As Stations
            Get
                Return mp_objDeletedStationList
            End Get
            Set(ByVal Value As Stations)
                mp_objDeletedStationList = Value
            End Set
        End Property
        Private mp_objDeletedStationList As New Stations

        ''' <summary>
        ''' The ET routines cast every item to Station, and the save paths iterate it directly, so
        ''' it should not be Nothing.
        ''' </summary>
        Public Property StationList() As Stations
            Get
                Return mp_objStationList
            End Get
            Set(ByVal Value As Stations)
                mp_objStationList = Value
            End Set
        End Property
        Private mp_objStationList As New Stations

#End Region

#End Region


#Region "Violation Management"

        ''' <summary>
        ''' Returns Nothing; the violation collection must have been assigned first, because its
        ''' field has no initializer.
        ''' </summary>
        Public Function ClearViolationData() As Object Implements IVerify.ClearViolationData
            m_colVerificationViolations.Clear()
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a violation from the given level, type and time span, stores EntityType as
        ''' EntityName, appends it to Violations and returns it.
        ''' </summary>
        Public Function AddViolation(ByVal EntityType As String, ByVal entityID As Long, ByVal ViolationLevel As ViolationLevel_e, ByVal ViolationType As ViolationType_e, ByVal ViolationStart As Date, ByVal ViolationEnd As Date) As Object Implements IVerify.AddViolation
            Dim v As New VerificationViolation
            v.EntityName = EntityType
            v.ViolationLevel = ViolationLevel
            v.ViolationStart = ViolationStart
            v.ViolationEnd = ViolationEnd
            v.ViolationType = ViolationType
            m_colVerificationViolations.Add(v)
            Return v
        End Function

        Public Property Violations() As VerificationViolations Implements IVerify.Violations
            Get
                Return m_colVerificationViolations
            End Get
            Set(ByVal Value As VerificationViolations)
                m_colVerificationViolations = Value
            End Set
        End Property

        ''' <summary>
        ''' NonSerialized and not created here, so Violations must be assigned before
        ''' ClearViolationData or AddViolation is called.
        ''' </summary>
        <NonSerialized()> Private m_colVerificationViolations As VerificationViolations

#End Region

#Region "ILinkableControllerObject"

        ''' <summary>
        ''' Non-ACC controllers get an empty list, and an ACC controller gets the archived list or
        ''' an empty one if that returns Nothing; an ACC controller without ArchivedFlowDetails
        ''' falls through and returns Nothing.
        ''' </summary>
        Public Function GetHistoricalFlowDetails(ByVal daysBack As Integer) As ICollection Implements IETController.GetHistoricalFlowDetails
            If TypeOf Me Is ACCController Then
                With CType(Me, ACCController)
                    If Not .ArchivedFlowDetails Is Nothing Then
                        Dim al As ArrayList = CType(.ArchivedFlowDetails.GetHistoricalFlowDetails(daysBack), ArrayList)
                        If al IsNot Nothing Then
                            Return al
                        Else : Return New ArrayList
                        End If
                    End If 'If Not .ArchivedFlowDetails Is Nothing Then
                End With 'CType(Me, ACCController)
            Else
                Return New ArrayList
            End If 'If TypeOf Me Is ACCController Then

        End Function


        ''' <summary>
        ''' Gets the historical irrigation events of a controller for the selected day.
        ''' </summary>
        ''' <param name="dtVal">Day for which the data is desired.  Time is ignored.</param>
        ''' <param name="ctlrID">ControllerID for Controller for which the data is desired.</param>
        ''' <param name="conn">Connection for db.</param>
        ''' <param name="blnTopRecord">True to get the first(top) event only.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetHistoricalIrrigationEventsForDay(ByVal dtVal As Date, ByVal ctlrID As Integer, ByVal conn As SqlConnection, Optional ByVal blnTopRecord As Boolean = True) As DataTable
            ' Thin pass-through to the database layer; on an exception the handler is called and
            ' the function returns Nothing.
            Try
                Return IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetControllerHistoricalEvents(dtVal, ctlrID, conn, blnTopRecord)
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' Same rules as GetHistoricalFlowDetails, applied to one month.
        ''' </summary>
        Public Function GetFlowDetailsForMonth(ByVal dtMonth As Date) As ICollection Implements IETController.GetFlowDetailsForMonth
            If TypeOf Me Is ACCController Then
                With CType(Me, ACCController)
                    If Not .ArchivedFlowDetails Is Nothing Then
                        Dim al As ArrayList = CType(.ArchivedFlowDetails.GetFlowDetailsForMonth(dtMonth), ArrayList)
                        If al IsNot Nothing Then
                            Return al
                        Else : Return New ArrayList
                        End If
                    End If 'If Not .ArchivedFlowDetails Is Nothing Then
                End With 'CType(Me, ACCController)
            Else
                Return New ArrayList
            End If 'If TypeOf Me Is ACCController Then
        End Function

#End Region

#Region "IDataObject Members"
        ''' <summary>
        ''' Bypasses the DataStatus setter, so no validity check runs, the system is not marked
        ''' Modified and HasRunEmulator stays as it is.
        ''' </summary>
        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            enuDS = ds
        End Sub

        ''' <summary>
        ''' This flag and SendPMVSettings below mark the controller Modified outside loading and
        ''' initialization.
        ''' </summary>
        Public Property SendContactInfo() As Boolean
            Get
                Return mp_SendContactInfo
            End Get
            Set(ByVal value As Boolean)
                mp_SendContactInfo = value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Protected mp_SendContactInfo As Boolean

        Public Property SendPMVSettings() As Boolean
            Get
                Return mp_SendPMVSettings
            End Get
            Set(ByVal value As Boolean)
                mp_SendPMVSettings = value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Protected mp_SendPMVSettings As Boolean

        Public Property DataStatus() As DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get
                Return enuDS
            End Get
            Set(ByVal Value As DataStatus_e)
                ' IMMSTools.IsNewstatusValid decides whether the change is allowed; a rejected
                ' value is dropped without error. An accepted add, delete or modify status marks
                ' the owning system Modified and clears HasRunEmulator, so every setter that sets
                ' Modified needs Site and Site.System.
                If IMMSTools.IsNewstatusValid(enuDS, Value) Then
                    enuDS = Value
                    Select Case enuDS
                        Case DataStatus_e.ReadyToAdd, DataStatus_e.ReadyToDelete, DataStatus_e.Modified
                            Site.System.DataStatus = DataStatus_e.Modified
                            Me.HasRunEmulator = False
                    End Select
                End If

            End Set
        End Property 'DataStatus()
#End Region

#Region "Convert Units"

        ''' <summary>
        ''' With no Site, or on an error, returns the enum's default value.
        ''' </summary>
        Public Function GetFlowUnits() As FlowUnit_e Implements ISystemDevice.GetFlowUnits
            Try
                If Me.Site IsNot Nothing Then
                    Return Me.Site.System.WaterFlowUnit
                End If
            Catch ex As Exception
            End Try

        End Function

#End Region

#Region "IStationDevice"
        ''' <summary>
        ''' Every controller that is not a BController is reported as ACC.
        ''' </summary>
        Public ReadOnly Property ControllerFamily() As ControllerEmulation.ControllerFamily_e Implements IController.ControllerFamily
            Get
                If TypeOf Me Is BController Then
                    Return ControllerEmulation.ControllerFamily_e.ICC
                Else
                    Return ControllerEmulation.ControllerFamily_e.ACC
                End If
            End Get
        End Property
#End Region

#Region "Database access"

        ''' <summary>
        ''' Both RefreshFromDB overloads return False without reading anything.
        ''' </summary>
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Writes the controller to the database according to its data status.
        ''' </summary>
        ''' <param name="Conn">Provide an open connection</param>
        ''' <remarks></remarks>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
            Try

                ' Normal is handled like Modified, so every save rewrites the controller row and
                ' walks all its children. Only this modify path resets the status to Normal; add
                ' and delete leave the status as it is. Errors on any path make this return False.
                Select Case enuDS


                    ' AddToDB and DeleteFromDB rethrow without reporting, so their failures
                    ' surface only as a False result here.
                    Case DataStatus_e.ReadyToAdd
                        'Add Controller
                        Me.AddToDB(Conn)

                    Case DataStatus_e.ReadyToDelete
                        'Delete Controller
                        DeleteFromDB(Conn)


                    ' Normal is treated like Modified, so every save rewrites the controller row
                    ' and walks its children.
                    Case DataStatus_e.Normal, DataStatus_e.Modified
                        'Update Controller
                        Me.ModifyInDB(Conn)
                        ' The reset goes through the DataStatus setter, so IsNewstatusValid must
                        ' accept Normal; Normal does not propagate to the system.
                        DataStatus = DataStatus_e.Normal

                End Select 'Select Case enuDS
                Return True
            Catch ex As Exception
                ' No error is reported on this path; ModifyInDB has already reported its own error
                ' before rethrowing.
                Return False
            End Try
        End Function
        Private Sub AddToDB(ByRef Conn As System.Data.IDbConnection)
            ' Children are written only when AddController reports success. Every call reuses Conn
            ' cast to SqlConnection, so it must be a SqlConnection, and an exception stops the
            ' sequence with earlier rows already written.
            Try
                'Add Controller
                If CType(IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddController(CType(Conn, SqlConnection), _
                                                                         Me, False), Boolean) Then

                    'Add NonWaterWindows
                    Dim nww As NonWaterWindow
                    ' Controller-level windows, alarms and stations are added before the programs
                    ' that follow.
                    For Each nww In Me.ControllerNonWaterWindows

                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNonWaterWindow(CType( _
                        Conn, SqlConnection), nww, False)
                    Next

                    'Add Alarms
                    Dim a As Alarm
                    For Each a In Me.AlarmList

                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddAlarm(CType( _
                        Conn, SqlConnection), a, False)
                    Next

                    'add stations
                    Dim sta As Station
                    For Each sta In StationList

                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddStation(CType( _
                        Conn, SqlConnection), sta, False)
                    Next


                    Dim prog As ProgramBase

                    For Each prog In Me.ProgramsList
                        ' A program's start times, runtimes and ACC extras are added only when
                        ' AddProgram reports success.
                        If CType(IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddProgram(CType( _
                        Conn, SqlConnection), prog, False), Boolean) Then

                            Dim st As ControllerEmulation.StartTime
                            For Each st In prog.ProgramStartTimes

                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddStartTime(CType( _
                                Conn, SqlConnection), st, False)
                            Next


                            Dim rtime As RuntimeBase
                            For Each rtime In prog.Runtimes

                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNewRunTime(CType( _
                                Conn, SqlConnection), rtime, False)
                            Next

                            If TypeOf prog Is ACCProgram Then
                                With CType(prog, ACCProgram)
                                    'add runtime sSGs
                                    Dim rt As RuntimeBase

                                    ' Only runtimes whose device is an SSG are stored as SSG
                                    ' runtimes.
                                    For Each rt In .RuntimesSSGs
                                        If TypeOf rt.StationDevice Is SSG Then
                                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddRunTimeSSG(CType( _
                                          Conn, SqlConnection), rt, False)
                                        End If
                                    Next


                                    ' Add ACCNonWaterWindow
                                    If .NonWaterWindowACC IsNot Nothing Then
                                        Dim accNww As NonWaterWindowACC = .NonWaterWindowACC
                                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCNonWaterWindow(CType( _
                                        Conn, SqlConnection), accNww, False)
                                    End If

                                    ' Program-level flow history is replaced, not appended: the
                                    ' program's existing rows are deleted before the current ones
                                    ' are added.
                                    If Not .FlowSummary Is Nothing Then
                                        'Delete ACC Program Level FlowHistory(Backlog) for this program.
                                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCProgLevelFlowHistories( _
                                        CType(Conn, SqlConnection), prog)

                                        Dim conn2 As SqlConnection = CType(Conn, SqlConnection)
                                        'Add ACC Program Level FlowHistory(Backlog) for this program.
                                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCProgramLevelFlowHistories(conn2, prog)


                                    End If


                                End With 'CType(prog, ACCProgram)
                            End If ' If TypeOf (prog) Is ACCProgram Then

                        End If
                    Next 'For Each prog in proglist

                    'add sensors , ssgs and customManual and flowsensors
                    If TypeOf Me Is ACCController Then

                        Dim sri As SensorACC
                        For Each sri In Me.Sensors
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSensor( _
                            CType(Conn, SqlConnection), sri, False)

                            Dim acsr As ACCSensorResponse
                            For Each acsr In sri.SensorResponses

                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSensorResponse( _
                                CType(Conn, SqlConnection), acsr, False)
                            Next
                        Next

                        Dim objSSG As SSG
                        ' Each SSG row is added before its members.
                        For Each objSSG In CType(Me, ACCController).SSGList

                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSG(CType( _
                            Conn, SqlConnection), objSSG, False)

                            Dim s As StationACC
                            ' Iterating the SSG yields its member stations, each stored as one
                            ' member row.
                            For Each s In objSSG

                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSGMember(CType( _
                                Conn, SqlConnection), objSSG, s, False)
                            Next
                        Next

                        Dim cm As CustomManual
                        'Add CustomManual and its events
                        For Each cm In CType(Me, ACCController).CustomManualList

                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManual(CType( _
                            Conn, SqlConnection), cm, False)

                            Dim cme As CustomManualEvent
                            For Each cme In cm.CustomManualEvents

                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManualEvent(CType( _
                                Conn, SqlConnection), cme, False)
                            Next
                        Next


                        ' Controller, station and SSG flow histories are written only when the
                        ' last status snapshot holds a flow summary marked ReadyToAdd, and each
                        ' level's old rows are deleted before the new ones are added.
                        Dim fm As FlowMeter = Me.FlowMeter
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCFlowSensor(CType(Conn, SqlConnection), fm, False)

                        'If the controller has a lastcomstatus, and it has a lastflowsummary, that has a status to add then add it to the db.
                        If Not CType(Me, ACCController).LastComStatusSnapshot Is Nothing AndAlso _
                            Not CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary Is Nothing AndAlso _
                            CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.DataStatus = DataStatus_e.ReadyToAdd Then

                            'Delete ACC Controller Level FlowHistory(Backlog) for this Controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCCtlerLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                            'Add ACC Controller Level FlowHistory(Backlog) for this controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCControllerLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                            'Delete ACC Station Level FlowHistory(Backlog) for this Controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCStationLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                            'Add ACC Station Level FlowHistory(Backlog) for this controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCStationLevelFlowHistories(CType(Conn, SqlConnection), Me)

                            'Delete ACC SSG Level FlowHistory(Backlog) for this Controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSSGFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                            'Add ACC SSG Level FlowHistory(Backlog) for this controller
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSSGLevelFlowHistories(CType(Conn, SqlConnection), Me)
                        End If 'if LastComStatusSnapshot.LastFlowSummary.DataStatus = datastatus_e.ReadyToAdd Then

                    End If ' If TypeOf(Me) Is ACCController then 

                End If

            Catch ex As Exception
                ' Rethrows the original exception so WriteToDB can turn it into False.
                Throw
            End Try
        End Sub
        ''' <summary>
        ''' Deletes the controller and everything under it. Children always go before their parents:
        ''' start times and runtimes before programs, sensor responses before sensors, custom manual
        ''' events before custom manuals, SSG members before SSGs, and the controller row last.
        ''' After each database delete, the same items are removed from the in-memory lists. Those
        ''' loops run backwards so a removal does not shift the indexes still to be visited. Any
        ''' exception ends the whole sequence and goes to the caller, possibly after part of the
        ''' rows are already gone.
        ''' </summary>
        Private Sub DeleteFromDB(ByRef Conn As System.Data.IDbConnection)
            Try
                'delete Programs and their starttimes/customManualEvents/runtimes.

                Dim i As Integer

                Dim prog As ProgramBase
                For Each prog In ProgramsList
                    'Delete starttimes from programs
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStartTimes(Conn, prog.ProgramID)
                    ' The loop runs backwards because each ObjectRemoved call shortens the
                    ' collection being indexed.
                    For i = prog.ProgramStartTimes.Count - 1 To 0 Step -1
                        Dim st As ControllerEmulation.StartTime = CType(prog.ProgramStartTimes.Item(i), ControllerEmulation.StartTime)
                        prog.ProgramStartTimes.ObjectRemoved(st)
                    Next

                    'delete runtimes from program
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteRunTimes(Conn, prog.ProgramID)

                    For i = prog.Runtimes.Count - 1 To 0 Step -1
                        Dim rt As RuntimeBase = prog.Runtimes.Item(i)
                        prog.Runtimes.ObjectRemoved(rt)
                    Next
                    If TypeOf (prog) Is ACCProgram Then

                        Dim ssgRt As RuntimeBase
                        With CType(prog, ACCProgram)

                            'delete SSG Runtimes
                            For Each ssgRt In .RuntimesSSGs
                                If TypeOf (ssgRt.StationDevice) Is SSG Then
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteRunTimeSSG(Conn, ssgRt)
                                    ' After its row is deleted, the SSG's SSGID is set to -1 in
                                    ' memory; the runtime itself stays in RuntimesSSGs.
                                    ssgRt.StationDevice.SSGID = -1
                                End If
                            Next


                            'delete ACCNonWaterWindow
                            If Not .NonWaterWindowACC Is Nothing Then
                                Dim accNww As NonWaterWindowACC = .NonWaterWindowACC
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCNonWaterWindow(Conn, accNww)
                            End If


                        End With 'CType(prog, ACCProgram)
                    End If

                Next

                If TypeOf Me Is ACCController Then

                    'delete sensors and responses
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSensorResponses(Conn, Me.ControllerID)
                    ' Responses are deleted before sensors, both for the whole controller in one
                    ' call each.
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSensors(Conn, Me.ControllerID)

                    Dim contact As SensorACC
                    Dim cr As ACCSensorResponse
                    For Each contact In Me.Sensors
                        For i = contact.SensorResponses.Count - 1 To 0 Step -1
                            cr = contact.SensorResponses.Item(i)
                            contact.SensorResponses.Remove(cr)

                        Next

                    Next

                    For i = Me.Sensors.Count - 1 To 0 Step -1

                        ' Only SensorACC items are removed from memory; any other sensor type
                        ' stays in Sensors.
                        If TypeOf Me.Sensors.Item(i) Is SensorACC Then
                            contact = CType(Me.Sensors.Item(i), SensorACC)
                            Me.Sensors.remove(contact)
                        End If

                    Next

                    Dim cm As CustomManual

                    'delete events from Custommanuals
                    For Each cm In CType(Me, ACCController).CustomManualList

                        ' Events are deleted per custom manual by its ID before
                        ' DeleteCustomManuals removes all of the controller's manuals in one call.
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManualEvents( _
                               Conn, cm.ID)
                    Next
                    'delete Custommanuals
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManuals(Conn, Me.ControllerID)

                    For Each cm In CType(Me, ACCController).CustomManualList
                        For i = cm.CustomManualEvents.Count - 1 To 0 Step -1
                            Dim cme As CustomManualEvent = cm.CustomManualEvents.Item(i)
                            cm.CustomManualEvents.ObjectRemoved(cme)
                        Next
                    Next
                    For i = CType(Me, ACCController).CustomManualList.Count - 1 To 0 Step -1
                        cm = CType(Me, ACCController).CustomManualList.Item(i)
                        CType(Me, ACCController).CustomManualList.Remove(cm)

                    Next

                    Dim s As StationACC
                    Dim objSSG As SSG

                    'delete SSGMembers
                    For Each objSSG In CType(Me, ACCController).SSGList
                        For Each s In objSSG

                            ' Members are deleted one station at a time before DeleteSSGs removes
                            ' every SSG of the controller in one call.
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSGMember(Conn, s)
                        Next
                    Next

                    'delete ssgs
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSGs(Conn, Me.ControllerID)

                    ' Backwards loop, so removing each SSG does not skip the next one.
                    For i = CType(Me, ACCController).SSGList.Count - 1 To 0 Step -1
                        objSSG = CType(Me, ACCController).SSGList.Item(i)
                        CType(Me, ACCController).SSGList.remove(objSSG)

                    Next

                End If

                'delete stations
                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStations(Conn, Me.ControllerID)
                Dim sta As Station

                ' Station rows are deleted for the whole controller before the in-memory list is
                ' emptied.
                For i = StationList.Count - 1 To 0 Step -1
                    sta = StationList.Item(i)
                    StationList.ObjectRemoved(sta)

                Next

                ' Delete NonWaterWindows
                Dim nww As NonWaterWindow
                ' Windows and alarms are deleted row by row but their in-memory collections keep
                ' their items.
                For Each nww In Me.ControllerNonWaterWindows
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteNonWaterWindow(Conn, nww)
                Next

                Dim a As Alarm
                For Each a In AlarmList
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteAlarm(Conn, a)
                Next


                'delete flow sensors
                Dim fm As FlowMeter = Me.FlowMeter
                ' Only ACC controllers have a flow meter, as in the write below.
                If TypeOf Me Is ACCController Then IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCFlowSensor(Conn, fm)

                'delete Programs
                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeletePrograms(Conn, Me.ControllerID)

                ' Programs are deleted after every row that belongs to them, and the controller
                ' row after that.
                For i = ProgramsList.Count - 1 To 0 Step -1
                    prog = ProgramsList.Item(i)
                    ProgramsList.ObjectRemoved(prog)

                Next

                'delete the controller itself
                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteController(Conn, Me)

            Catch ex As Exception
                Throw
            End Try

        End Sub
        Private Sub ModifyInDB(ByRef Conn As System.Data.IDbConnection)
            Dim i As Integer
            Dim j As Integer
            Try

                ' The controller row is updated first, then stations, programs and their children,
                ' windows, deleted programs, alarms, and for ACC the sensors, SSGs, custom
                ' manuals, flow histories and flow sensor. Start-time errors are swallowed one at
                ' a time; any other error stops the sequence with earlier writes in place.
                IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyController(Conn, Me)

                'handle Stations added and Deleted
                If StationList.Count > 0 Then
                    ' Each station writes itself according to its own DataStatus.
                    For i = StationList.Count - 1 To 0 Step -1
                        Dim sta As Station = StationList.Item(i)
                        sta.WriteToDB(Conn)
                    Next

                End If

                If DeletedStationList.Count > 0 Then
                    For i = DeletedStationList.Count - 1 To 0 Step -1
                        Dim sta As Station = DeletedStationList.Item(i)
                        ' Stations removed by the user are forced to ReadyToDelete so their own
                        ' WriteToDB deletes them; the backwards loop keeps ObjectRemoved from
                        ' skipping entries.
                        sta.DataStatus = DataStatus_e.ReadyToDelete
                        sta.WriteToDB(Conn)
                        DeletedStationList.ObjectRemoved(sta)
                    Next
                End If


                Dim prog As ProgramBase
                For Each prog In ProgramsList
                    Select Case prog.DataStatus
                        ' A program marked ReadyToDelete is not deleted here; deletions go through
                        ' DeletedPrograms below, and this program's start times and runtimes are
                        ' still processed. Programs in Normal status are not rewritten, but their
                        ' children are checked.
                        Case DataStatus_e.ReadyToDelete
                        Case DataStatus_e.ReadyToAdd
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddProgram(CType(Conn, SqlConnection), prog, False)
                        Case DataStatus_e.Modified
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyProgram(Conn, prog)
                    End Select


                    Dim st As ControllerEmulation.StartTime
                    For Each st In prog.ProgramStartTimes
                        ' This inner Try swallows any start-time error, so one failing start time
                        ' does not stop the rest or the save.
                        Try
                            Select Case st.DataStatus
                                Case DataStatus_e.ReadyToDelete
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStartTime(Conn, st)
                                Case DataStatus_e.ReadyToAdd
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddStartTime(CType(Conn, SqlConnection), st, False)
                                Case DataStatus_e.Modified
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyStartTime(Conn, st)

                            End Select
                        Catch
                        End Try

                    Next


                    If prog.Runtimes.Count > 0 Then
                        ' Each runtime writes itself according to its own status.
                        For i = prog.Runtimes.Count - 1 To 0 Step -1
                            Dim rt As RuntimeBase = prog.Runtimes.Item(i)
                            rt.WriteToDB(Conn)
                        Next
                    End If


                    If prog.DeletedRuntimes.Count > 0 Then
                        ' Runtimes removed from the program are forced to ReadyToDelete, written,
                        ' and dropped from the pending list.
                        For i = prog.DeletedRuntimes.Count - 1 To 0 Step -1
                            Dim rt As RuntimeBase = prog.DeletedRuntimes.Item(i)
                            rt.DataStatus = DataStatus_e.ReadyToDelete
                            rt.WriteToDB(Conn)
                            prog.DeletedRuntimes.ObjectRemoved(rt)
                        Next

                    End If

                    If prog.DeletedStartTimes.Count > 0 Then
                        ' Start times removed from the program are deleted directly and dropped
                        ' from the pending list.
                        For i = prog.DeletedStartTimes.Count - 1 To 0 Step -1
                            Dim delSt As ControllerEmulation.StartTime = CType(prog.DeletedStartTimes.Item(i), ControllerEmulation.StartTime)
                            delSt.DataStatus = DataStatus_e.ReadyToDelete
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStartTime(Conn, delSt)
                            prog.DeletedStartTimes.Remove(delSt)
                        Next
                    End If


                    If TypeOf (prog) Is ACCProgram Then

                        With CType(prog, ACCProgram)

                            Dim rt As RuntimeBase

                            ' Only runtimes whose device is an SSG are written here; each decides
                            ' by its own status.
                            For Each rt In .RuntimesSSGs
                                If TypeOf (rt.StationDevice) Is SSG Then
                                    rt.WriteToDB(Conn)
                                End If
                            Next


                            ' The program's own non-water window writes itself according to its
                            ' status.
                            If Not .NonWaterWindowACC Is Nothing Then
                                Dim nww As NonWaterWindowACC = .NonWaterWindowACC
                                .NonWaterWindowACC.WriteToDB(Conn)
                            End If

                            ' Same delete-then-add replacement of program-level flow history as in
                            ' AddToDB.
                            If Not .FlowSummary Is Nothing Then
                                'Delete ACC Program Level FlowHistory(Backlog) for this program.
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCProgLevelFlowHistories(CType(Conn, SqlConnection), prog)

                                Dim conn2 As SqlConnection = CType(Conn, SqlConnection)
                                'Add ACC Program Level FlowHistory(Backlog) for this program.
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCProgramLevelFlowHistories(conn2, prog)


                            End If

                        End With


                    End If


                Next

                ' The active window collection writes itself only when it is not empty.
                If ControllerNonWaterWindows.Count > 0 Then
                    ControllerNonWaterWindows.WriteToDB(Conn)
                End If

                'delete Programs 
                If DeletedPrograms.Count > 0 Then
                    ' Each deleted program's pending start times and runtimes are removed before
                    ' the program row itself; the program then leaves DeletedPrograms.
                    For i = DeletedPrograms.Count - 1 To 0 Step -1
                        prog = DeletedPrograms.Item(i)
                        If Not prog Is Nothing Then
                            If prog.DeletedStartTimes.Count > 0 Then
                                For j = prog.DeletedStartTimes.Count - 1 To 0 Step -1
                                    Dim st As ControllerEmulation.StartTime = CType(prog.DeletedStartTimes.Item(j), ControllerEmulation.StartTime)
                                    st.DataStatus = DataStatus_e.ReadyToDelete
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStartTime(Conn, st)
                                    prog.DeletedStartTimes.Remove(st)
                                Next
                            End If
                            If prog.DeletedRuntimes.Count > 0 Then
                                For j = prog.DeletedRuntimes.Count - 1 To 0 Step -1
                                    Dim rt As RuntimeBase = prog.DeletedRuntimes.Item(j)
                                    rt.DataStatus = DataStatus_e.ReadyToDelete
                                    rt.WriteToDB(Conn)
                                    prog.DeletedRuntimes.ObjectRemoved(rt)
                                Next
                            End If
                        End If
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteProgram(Conn, prog)
                        DeletedPrograms.Remove(prog)
                    Next
                End If

                ' Windows removed from the controller are written through their collection only
                ' when some are pending.
                If DeletedControllerNonWaterWindows.Count > 0 Then
                    DeletedControllerNonWaterWindows.WriteToDB(Conn)
                End If

                Dim objAlarm As Alarm
                For Each objAlarm In AlarmList
                    ' Alarms in Normal status are left untouched.
                    Select Case objAlarm.DataStatus
                        Case DataStatus_e.ReadyToAdd

                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddAlarm(CType(Conn, SqlConnection), objAlarm, False)
                        Case DataStatus_e.Modified
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyAlarm(Conn, objAlarm)
                        Case DataStatus_e.ReadyToDelete
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteAlarm(Conn, objAlarm)


                    End Select

                Next

                If TypeOf Me Is ACCController Then
                    'Modify,  sensors, responses, ADD or Delete SSG member and customManuals  as needed.  

                    Dim contact As SensorACC
                    ' Sensor responses follow the status of their sensor, not their own.
                    For Each contact In Me.Sensors
                        Select Case contact.DataStatus

                            Case DataStatus_e.Modified
                                'Update contact
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyACCSensor(Conn, contact)
                                Dim cr As ACCSensorResponse
                                For Each cr In contact.SensorResponses
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyACCSensorResponse(Conn, cr)
                                Next

                            Case DataStatus_e.ReadyToAdd
                                'Add contact
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSensor(CType(Conn, SqlConnection), contact, False)
                                Dim cr As ACCSensorResponse
                                For Each cr In contact.SensorResponses
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSensorResponse(CType(Conn, SqlConnection), cr, False)
                                Next


                            ' For a deleted sensor the sensor row goes before its responses, the
                            ' reverse of the order DeleteFromDB uses.
                            Case DataStatus_e.ReadyToDelete
                                'Delete contact
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSensor(Conn, contact)

                                'delete this sensor's responses
                                Dim cr As ACCSensorResponse
                                For Each cr In contact.SensorResponses
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSensorResponse(Conn, cr)
                                Next
                        End Select 'Select Case contact.DataStatus
                    Next 'For Each contact In Me.Sensors

                    'Modify SSGS and ssgmembers as needed

                    Dim objSSG As SSG
                    For Each objSSG In CType(Me, ACCController).SSGList
                        Select Case objSSG.DataStatus

                            ' A modified SSG has every member row deleted and re-added from its
                            ' current members, so membership changes are saved without tracking
                            ' members one by one.
                            Case DataStatus_e.Modified
                                'update ssg
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifySSG(Conn, objSSG)

                                'delete ssgmembers
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSGMembers(Conn, objSSG)
                                Dim s As StationACC
                                'add ssgmembers
                                For Each s In objSSG

                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSGMember(CType( _
                                    Conn, SqlConnection), objSSG, s, False)
                                Next

                            Case DataStatus_e.ReadyToAdd

                                'Add ssgs
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSG(CType( _
                                Conn, SqlConnection), objSSG, False)
                                Dim s As StationACC
                                'add ssgmembers
                                For Each s In objSSG

                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSGMember(CType( _
                                    Conn, SqlConnection), objSSG, s, False)
                                Next

                            ' A deleted SSG row goes before its member rows, the reverse of
                            ' DeleteFromDB's order.
                            Case DataStatus_e.ReadyToDelete

                                'Delete ssg
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSG(Conn, objSSG)

                                '  delete ssgmembers (Members no longer in Group)
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSGMembers(Conn, objSSG)


                            Case Else
                                'no status
                        End Select 'Select Case objSSG.DataStatus
                    Next 'For Each objSSG In CType(Me, ACCController).SSGList

                    'Modify customManuals and their events as needed

                    Dim cm As CustomManual
                    For Each cm In CType(Me, ACCController).CustomManualList
                        Select Case cm.DataStatus


                            ' Only a modified custom manual checks each event's own status; a
                            ' deleted manual removes all its events and a new one adds them all,
                            ' whatever their statuses.
                            Case DataStatus_e.Modified
                                'update customManual
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyCustomManual(Conn, cm)

                                'update customManualEvents
                                Dim cme As CustomManualEvent

                                For Each cme In cm.CustomManualEvents
                                    Select Case cme.DataStatus
                                        Case DataStatus_e.ReadyToDelete
                                            'delete cme
                                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManualEvent(Conn, cme)
                                        Case DataStatus_e.Modified
                                            'update cme
                                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyCustomManualEvent(Conn, cme)
                                        Case DataStatus_e.ReadyToAdd
                                            'add cme
                                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManualEvent(CType( _
                                            Conn, SqlConnection), cme, False)

                                    End Select
                                Next 'For Each cme In cm.CustomManualEvents

                            Case DataStatus_e.ReadyToDelete
                                'delete customManual
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManual(Conn, cm)

                                'delete customManualEvents
                                Dim cme As CustomManualEvent
                                For Each cme In cm.CustomManualEvents
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManualEvent(Conn, cme)
                                Next

                            Case DataStatus_e.ReadyToAdd
                                'add customManual
                                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManual(CType(Conn, SqlConnection), cm, False)

                                'add customManualEvents
                                Dim cme As CustomManualEvent
                                For Each cme In cm.CustomManualEvents
                                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManualEvent(CType(Conn, SqlConnection), cme, False)
                                Next

                        End Select 'Select Case cm.DataStatus
                    Next 'For Each cm In CType(Me, ACCController).CustomManualList

                    'If the controller has a lastcomstatus, and it has a lastflowsummary, that has a status to add then add it to the db.
                    If Not CType(Me, ACCController).LastComStatusSnapshot Is Nothing AndAlso _
                    Not CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary Is Nothing AndAlso _
                    CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.DataStatus = DataStatus_e.ReadyToAdd Then

                        'Delete ACC Controller Level FlowHistory(Backlog) for this Controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCCtlerLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                        'Add ACC Controller Level FlowHistory(Backlog) for this controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCControllerLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                        'Delete ACC Station Level FlowHistory(Backlog) for this Controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCStationLevelFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                        'Add ACC Station Level FlowHistory(Backlog) for this controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCStationLevelFlowHistories(CType(Conn, SqlConnection), Me)

                        'Delete ACC SSG Level FlowHistory(Backlog) for this Controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCSSGFlowHistories(CType(Conn, SqlConnection), CType(Me, ACCController))

                        'Add ACC SSG Level FlowHistory(Backlog) for this controller
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCSSGLevelFlowHistories(CType(Conn, SqlConnection), Me)

                    End If


                End If 'If TypeOf Me Is ACCController Then
                'Modify Or Add or Delete flowsensor as needed
                Dim fm As FlowMeter = Me.FlowMeter

                ' The flow sensor is saved only on ACC controllers; FlowMeter must be set there
                ' because its DataStatus is read.
                If TypeOf Me Is ACCController Then
                    Select Case fm.DataStatus
                        Case DataStatus_e.ReadyToDelete
                            'delete flowsensor
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteACCFlowSensor(Conn, fm)
                        Case DataStatus_e.ReadyToAdd
                            'add flowsensor
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCFlowSensor(CType(Conn, SqlConnection), fm, False)
                        Case DataStatus_e.Modified
                            'update flowsensor
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyACCFlowSensor(Conn, fm)
                    End Select ' Select fm.datastatus
                End If
            Catch ex As Exception

                ' The error is reported here and then rethrown, so WriteToDB returns False after
                ' the handler has already seen it.
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
                Throw
            End Try
        End Sub

#End Region

#Region "IGraphicComponent Members"


        ''' <summary>
        ''' The backing field has a more general graphic type; the getter casts it to
        ''' EmuRectangleGraphic, so any other stored object fails on read.
        ''' </summary>
        Public Property GraphicObject() As ControllerEmulation.EmuRectangleGraphic Implements IDrawableItem.GraphicObject
            Get
                Return CType(m_objGraphicObject, EmuRectangleGraphic)
            End Get
            Set(ByVal Value As EmuRectangleGraphic)
                m_objGraphicObject = Value
            End Set
        End Property
        ''' <summary>
        ''' NonSerialized, so the graphic is left out when the controller is serialized.
        ''' </summary>
        <NonSerialized()> Private m_objGraphicObject As BrivanixGraphicObject

        ''' <summary>
        ''' Without a graphic the position is the default point (0, 0).
        ''' </summary>
        Public Function GetPosition() As PointF Implements IETController.GetPosition
            If Me.m_objGraphicObject IsNot Nothing Then
                Return Me.m_objGraphicObject.GetPosition
            Else : Return New PointF
            End If
        End Function

        ''' <summary>
        ''' Any exception is swallowed and Nothing is returned.
        ''' </summary>
        Public Function GetParentSite() As ControllerEmulation.ISiteObject Implements IETController.GetParentSite
            Try
                Return Me.Site
            Catch ex As Exception
            End Try
        End Function

#End Region

#Region "Verification"

        ''' <summary>
        ''' This and the other Ver_ flags and dates are stored as assigned and do not mark the
        ''' controller Modified.
        ''' </summary>
        Public Property Ver_SimFlow() As Single Implements IVerify.Ver_SimFlow
            Get
                Return m_sngVer_SimFlow
            End Get
            Set(ByVal Value As Single)
                m_sngVer_SimFlow = Value
            End Set
        End Property
        Private m_sngVer_SimFlow As Single

        Public Property Ver_Exclude() As Boolean Implements IVerify.Ver_Exclude
            Get
                Return m_blnVer_Exclude
            End Get
            Set(ByVal Value As Boolean)
                m_blnVer_Exclude = Value

            End Set
        End Property
        Private m_blnVer_Exclude As Boolean

        Public Property Ver_FlowViolation() As Boolean Implements IVerify.Ver_FlowViolation
            Get
                Return m_blnVer_FlowViolation
            End Get
            Set(ByVal Value As Boolean)
                m_blnVer_FlowViolation = Value

            End Set
        End Property
        Private m_blnVer_FlowViolation As Boolean

        Public Property Ver_FlowViolationStart() As Date Implements IVerify.Ver_FlowViolationStart
            Get
                Return m_datVer_FlowViolationStart
            End Get
            Set(ByVal Value As Date)
                m_datVer_FlowViolationStart = Value

            End Set
        End Property
        Private m_datVer_FlowViolationStart As Date

        Public Property Ver_FlowViolationEnd() As Date Implements IVerify.Ver_FlowViolationEnd
            Get
                Return m_datVer_FlowViolationEnd
            End Get
            Set(ByVal Value As Date)
                m_datVer_FlowViolationEnd = Value

            End Set
        End Property
        Private m_datVer_FlowViolationEnd As Date

        ''' <summary>
        ''' MaxWaterFlow scaled by a factor chosen from WaterFlowUnits, with GPM as the reference
        ''' that keeps factor 1. An exception makes the getter return 0.
        ''' </summary>
        Public ReadOnly Property Ver_WaterFlow() As Single Implements IVerify.Ver_WaterFlow

            Get
                Try


                    ' Any setting not listed below keeps this factor of 1.
                    Dim dblMultiplier As Double = 1

                    Select Case WaterFlowUnits

                        Case WaterFlowSetting_e.GPH

                            dblMultiplier = 1.0 / 60.0

                        Case WaterFlowSetting_e.GPM

                        Case WaterFlowSetting_e.LPM

                            dblMultiplier = 1.0 / 3.785

                        Case WaterFlowSetting_e.M3PH

                            ' M3PH uses a fixed multiplier, so 10 becomes about 44.03.
                            dblMultiplier = 4.40286753930247

                    End Select '

                    ' Examples: 120 GPH gives 120 / 60 = 2, and 37.85 LPM gives 37.85 / 3.785 =
                    ' 10.
                    Return CSng(Me.MaxWaterFlow * dblMultiplier)

                Catch ex As Exception
                End Try

            End Get
        End Property
        Public Property Ver_WindowViolation() As Boolean Implements IVerify.Ver_WindowViolation
            Get
                Return m_blnVer_WindowViolation
            End Get
            Set(ByVal Value As Boolean)
                m_blnVer_WindowViolation = Value
            End Set
        End Property
        Private m_blnVer_WindowViolation As Boolean

        Public Property Ver_WindowViolationEnd() As Date Implements IVerify.Ver_WindowViolationEnd
            Get
                Return m_datVer_WindowViolationEnd
            End Get
            Set(ByVal Value As Date)
                m_datVer_WindowViolationEnd = Value
            End Set
        End Property
        Private m_datVer_WindowViolationEnd As Date

        Public Property Ver_WindowViolationStart() As Date Implements IVerify.Ver_WindowViolationStart
            Get
                Return m_datVer_WindowViolationStart
            End Get
            Set(ByVal Value As Date)
                m_datVer_WindowViolationStart = Value
            End Set
        End Property
        Private m_datVer_WindowViolationStart As Date

        Public Property Ver_IsRunning() As Boolean Implements IVerify.Ver_IsRunning
            Get
                Return m_blnVer_IsRunning
            End Get
            Set(ByVal Value As Boolean)

                m_blnVer_IsRunning = Value

            End Set
        End Property
        Private m_blnVer_IsRunning As Boolean

#Region "Program List and Program Searching"
        ''' <summary>
        ''' Returns the programs of the controller as an ArrayList
        ''' </summary>
        ''' <value></value>
        ''' <returns>Nothing if the controller has no programs</returns>
        ''' <remarks></remarks>
        ReadOnly Property EmulatorPrograms() As ArrayList Implements IController.EmulatorPrograms
            Get
                ' A new ArrayList is built on each read, so adding to or removing from it does not
                ' change ProgramsList.
                Dim alNewList As New ArrayList
                For Each prg As ProgramBase In Me.ProgramsList
                    alNewList.Add(prg)
                Next
                If alNewList.Count > 0 Then
                    Try
                        Return alNewList

                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            End Get

        End Property

        ''' <summary>
        ''' ProgramSlots tolerates Nothing, but the ET routines, the save paths and the
        ''' ControllerMode setter iterate this list directly.
        ''' </summary>
        Public Property ProgramsList() As Programs
            Get
                Return mp_objPrograms
            End Get
            Set(ByVal Value As Programs)
                mp_objPrograms = Value
            End Set
        End Property
        Private mp_objPrograms As New Programs


        ''' <summary>
        ''' The text and the raw date are separate fields; setting one does not update the other.
        ''' </summary>
        Public Property LastCommTime() As String
            Get
                Return mp_strLastCommTime
            End Get
            Set(ByVal Value As String)
                mp_strLastCommTime = Value
            End Set
        End Property
        Private mp_strLastCommTime As String
        Public Property LastCommTimeRaw() As Date
            Get
                Return mp_datLastCommTimeRaw
            End Get
            Set(ByVal Value As Date)
                mp_datLastCommTimeRaw = Value
            End Set
        End Property
        Private mp_datLastCommTimeRaw As Date

#End Region


        ''' <summary>
        ''' The site the controller belongs to
        ''' </summary>
        ''' <remarks></remarks>

        Public Overridable Property Site() As SiteBase
            Get
                Return SiteX
            End Get
            Set(ByVal Value As SiteBase)
                SiteX = Value
            End Set
        End Property
        ''' <summary>
        ''' NonSerialized, so the site is left out when the controller is serialized; many members
        ''' dereference Site and Site.System without a check.
        ''' </summary>
        <NonSerialized()> Private SiteX As SiteBase

#End Region

#Region "Commun"
        ''' <summary>
        ''' Marks Modified even while IsInitializing is True, because only loading is tested.
        ''' </summary>
        Public Property Notes() As String
            Get
                Return mp_strNotes
            End Get
            Set(ByVal Value As String)
                mp_strNotes = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_strNotes As String

        ''' <summary>
        ''' Created with the controller and replaced only by assignment.
        ''' </summary>
        Public Property ETManualIrrigationDeficitRules() As ETManualIrrigationDeficitRules
            Get
                Return mp_objETManualIrrigationDeficitRules
            End Get
            Set(ByVal Value As ETManualIrrigationDeficitRules)
                mp_objETManualIrrigationDeficitRules = Value
            End Set
        End Property
        Private mp_objETManualIrrigationDeficitRules As New ETManualIrrigationDeficitRules
#End Region


        ''' <summary>
        ''' Unique Identity of the Controller according to the Database
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ControllerID() As Integer Implements IController.ControllerID
            Get
                ' Used as the ET source ID, the Key suffix, DeviceID and the CompareTo
                ' tie-breaker; setting it does not mark the controller Modified.
                Return mp_intControllerID
            End Get
            Set(ByVal Value As Integer)
                mp_intControllerID = Value
            End Set
        End Property
        Private mp_intControllerID As Integer

#Region "LocalMap"
        ''' <summary>
        ''' Orders controllers within a SiteConventional site in CompareTo; setting it does not mark
        ''' the controller Modified.
        ''' </summary>
        Public Property LocalID() As Integer
            Get
                Return mp_intLocalID
            End Get
            Set(ByVal Value As Integer)
                mp_intLocalID = Value
            End Set
        End Property
        Private mp_intLocalID As Integer
#End Region

#Region "Counts"
        ''' <summary>
        ''' Fixed limits per controller type; any type not listed, including a new one, returns 0,
        ''' the Integer default. Overridable so a subclass can supply its own limit.
        ''' </summary>
        Public Overridable ReadOnly Property MaxStationCount() As Integer Implements IStationCounter.MaxStationCount
            Get
                Select Case ControllerType

                    Case IMMSEnums.ControllerType_e.ACC_Controller
                        Return 42

                    Case IMMSEnums.ControllerType_e.ACCDecoder_Controller
                        Return 200

                    Case IMMSEnums.ControllerType_e.ICC_Controller
                        Return 48

                    Case IMMSEnums.ControllerType_e.ProC_Controller
                        Return 15

                    Case IMMSEnums.ControllerType_e.SRC_Controller
                        Return 9

                End Select
            End Get
        End Property

        ''' <summary>
        ''' Taken from the abstract Rules, so it depends on each subclass's rule set.
        ''' </summary>
        Public ReadOnly Property MinStationCount() As Integer Implements IStationCounter.MinStationCount
            Get
                Return Rules.MinStations
            End Get
        End Property
        ''' <summary>
        ''' ACCDecoder and any other type not listed return 0.
        ''' </summary>
        Public ReadOnly Property StationModuleCount() As Integer Implements IStationCounter.StationModuleCount
            Get
                Select Case ControllerType

                    Case IMMSEnums.ControllerType_e.ACC_Controller
                        Return 6

                    Case IMMSEnums.ControllerType_e.ICC_Controller
                        Return 4

                    Case IMMSEnums.ControllerType_e.ProC_Controller
                        Return 3

                    Case IMMSEnums.ControllerType_e.SRC_Controller
                        Return 6

                End Select
            End Get

        End Property
        Public ReadOnly Property ProgramSlots() As Integer Implements IStationCounter.ProgramSlots, IETController.ProgramSlots
            Get


                ' A Nothing program list gives 0 slots.
                If ProgramsList IsNot Nothing Then _
                Return ProgramsList.Count

            End Get
        End Property


#End Region


#Region "Acc Smart Stack Mode Backing Fields"

#Region "Inclusion"
        Public Property SmartStackProgrammableStations() As Integer
            Get
                Return i_SmartStackProgrammableStations
            End Get
            Set(ByVal Value As Integer)
                ' Clamped to 1 through 5, so 0 is stored as 1 and 8 as 5; GetMaxAvailableSlots
                ' returns this value in StackManual mode.
                If Value < 1 Then Value = 1
                If Value > 5 Then Value = 5

                i_SmartStackProgrammableStations = Value

                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified

            End Set
        End Property
        ' a controller with no stored value has 2, as the database loaders give it
        Private i_SmartStackProgrammableStations As Integer = 2
        Public Property SmartstackSSGMode() As ACCSmartstackSSGMode_e Implements IController.SmartstackSSGMode
            Get
                Return m_enuSmartstackSSGMode
            End Get
            Set(ByVal Value As ACCSmartstackSSGMode_e)
                ' The underlying value is clamped to 0 through 2 before it is stored.
                If Value < 0 Then Value = 0
                If Value > 2 Then Value = 2
                m_enuSmartstackSSGMode = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private m_enuSmartstackSSGMode As ACCSmartstackSSGMode_e
#End Region

#Region "Exclusion"

        Public Function GetMaxAvailableSlots() As Integer Implements IETController.GetMaxAvailableSlots
            ' NonStackManual gives BController one slot and other controllers one per program;
            ' StackManual gives SmartStackProgrammableStations.
            If Me.ControllerMode = ControllerMode_e.NonStackManual Then
                If TypeOf Me Is BController Then
                    Return 1
                Else : Return ProgramsList.Count
                End If

            ElseIf Me.ControllerMode = ControllerMode_e.StackManual Then
                Return Me.SmartStackProgrammableStations

            Else
                ' Any other mode uses the SSG mode: 4 for AllOneSSG, 5 for OneSSGPerAutoProgram, 6
                ' for NoSSGs, and 0 for anything else.
                Select Case Me.SmartstackSSGMode
                    Case ACCSmartstackSSGMode_e.AllOneSSG
                        Return 4
                    Case ACCSmartstackSSGMode_e.OneSSGPerAutoProgram
                        Return 5
                    Case ACCSmartstackSSGMode_e.NoSSGs
                        Return 6
                End Select
            End If

        End Function

#End Region

#End Region

        Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            Try

                ' Controllers on different sites are ordered by SiteID alone; this branch never
                ' returns 0 for them.
                If Me.Site.SiteID = CType(obj, ControllerBase).Site.SiteID Then
                    ' Within one site, SiteConventional sites order by LocalID and others by
                    ' ControllerAddress, with ties broken by the ControllerID difference: equal
                    ' LocalID 3 with IDs 10 and 7 returns 3. Errors such as a non-controller
                    ' argument are reported and 0 is returned.
                    If TypeOf Me.Site Is SiteConventional Then

                        If Me.LocalID < CType(obj, ControllerBase).LocalID Then Return -1
                        If Me.LocalID = CType(obj, ControllerBase).LocalID Then Return Me.ControllerID - CType(obj, ControllerBase).ControllerID
                        Return 1
                    Else
                        If Me.ControllerAddress < CType(obj, ControllerBase).ControllerAddress Then Return -1
                        If Me.ControllerAddress = CType(obj, ControllerBase).ControllerAddress Then Return Me.ControllerID - CType(obj, ControllerBase).ControllerID
                        Return 1
                    End If 'If TypeOf Me.Site Is SiteConventional Then
                Else
                    If Me.Site.SiteID < CType(obj, ControllerBase).Site.SiteID Then Return -1
                    Return 1
                End If
            Catch ex As Exception
                m_objExceptionHandler.HandleException(ex, True)
            End Try


        End Function

        Public ReadOnly Property DeviceID() As Integer Implements ISystemDevice.DeviceID
            Get
                Return Me.ControllerID
            End Get
        End Property

        ''' <summary>
        ''' Subclasses that are neither ACC nor B controllers get the enum's default value.
        ''' </summary>
        Public ReadOnly Property DeviceType() As DeviceType_e Implements ISystemDevice.DeviceType
            Get
                If TypeOf Me Is ACCController Then
                    Return DeviceType_e.IACC
                ElseIf TypeOf Me Is BController Then
                    Return DeviceType_e.IBoost
                Else : Return Nothing
                End If

            End Get
        End Property

#Region "ET settings"

        Public Property AllowableDepletionPercentage() As Integer Implements IETController.AllowableDepletionPercentage
            Get
                Return mp_intAllowableDepletionPercentage
            End Get
            Set(ByVal Value As Integer)
                ' Clamped to 15 through 70, so 10 is stored as 15 and 90 as 70; CalculateValues
                ' passes it to TriggerPointInches.
                If Value > 70 Then Value = 70
                If Value < 15 Then Value = 15
                mp_intAllowableDepletionPercentage = Value
                If Not IsInitializing AndAlso _
                Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_intAllowableDepletionPercentage As Integer

        ''' <summary>
        ''' Inch labels for GPM and GPH, millimetre labels for LPM and M3PH; any other setting
        ''' returns Nothing.
        ''' </summary>
        Public ReadOnly Property ETRateUnitsDisplayText() As String Implements IETController.ETRateUnitsDisplayText
            Get
                Select Case WaterFlowUnits
                    Case WaterFlowSetting_e.GPM, WaterFlowSetting_e.GPH
                        Return "(in/day)"
                    Case WaterFlowSetting_e.LPM, WaterFlowSetting_e.M3PH
                        Return "(mm/day)"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Same unit split as ETRateUnitsDisplayText, without the per-day part.
        ''' </summary>
        Public ReadOnly Property ETUnitsDisplayText() As String Implements IETController.ETUnitsDisplayText
            Get
                Select Case WaterFlowUnits
                    Case WaterFlowSetting_e.GPM, WaterFlowSetting_e.GPH
                        Return "(in)"
                    Case WaterFlowSetting_e.LPM, WaterFlowSetting_e.M3PH
                        Return "(mm)"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Returns the non water windows in use from the system, the site, the controller and its ACC programs.
        ''' </summary>
        Public Function GetNonWaterWindows() As List(Of IIMMSNonWaterWindow) Implements IETController.GetNonWaterWindows
            ' Needs Site and Site.System; any error is reported and the function returns Nothing
            ' instead of a partial list.
            Try
                Dim lstWindows As New List(Of IIMMSNonWaterWindow)

                ' System windows come first, then site, controller and ACC program windows, each
                ' in collection order.
                If Site.System.NonWaterWindows.Count > 0 Then
                    For Each nww As INonWaterWindow In Site.System.NonWaterWindows
                        If nww.InUse Then
                            ' A window whose start and end share the same time of day, such as
                            ' 22:00 to 22:00, is treated as empty and skipped; the dates are not
                            ' compared.
                            If nww.StartTime.TimeOfDay <> nww.EndTime.TimeOfDay Then
                                lstWindows.Add(CType(nww, IIMMSNonWaterWindow))
                            End If
                        End If
                    Next
                End If

                If Site.SiteNonWaterWindows.Count > 0 Then
                    For Each nww As INonWaterWindow In Site.SiteNonWaterWindows
                        If nww.InUse Then
                            If nww.StartTime.TimeOfDay <> nww.EndTime.TimeOfDay Then
                                lstWindows.Add(CType(nww, IIMMSNonWaterWindow))
                            End If
                        End If
                    Next
                End If

                If ControllerNonWaterWindows.Count > 0 Then
                    For Each nww As INonWaterWindow In ControllerNonWaterWindows
                        If nww.InUse Then
                            If nww.StartTime.TimeOfDay <> nww.EndTime.TimeOfDay Then
                                lstWindows.Add(CType(nww, IIMMSNonWaterWindow))
                            End If
                        End If
                    Next
                End If

                If TypeOf Me Is ACCController Then
                    ' Every program of an ACC controller is cast to ACCProgram and must have a
                    ' NonWaterWindowACC, otherwise the whole call fails to the handler.
                    For Each prog As ACCProgram In ProgramsList
                        If prog.NonWaterWindowACC.InUse Then
                            If prog.NonWaterWindowACC.StartTime.TimeOfDay <> prog.NonWaterWindowACC.EndTime.TimeOfDay Then
                                lstWindows.Add(CType(prog.NonWaterWindowACC, IIMMSNonWaterWindow))
                            End If
                        End If
                    Next
                End If

                Return lstWindows
            Catch ex As Exception
                Dim eh As New UnexpectedExceptionHandler("IMMSSystem")
                eh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Stored as assigned; setting it does not mark the controller Modified.
        ''' </summary>
        Public Property RefreshRuntimesCycleAndSoaks() As Boolean Implements IETController.RefreshRuntimesCycleAndSoaks
            Get
                Return m_blnRefreshRuntimesCycleAndSoaks
            End Get
            Set(ByVal value As Boolean)
                m_blnRefreshRuntimesCycleAndSoaks = value
            End Set
        End Property
        Private m_blnRefreshRuntimesCycleAndSoaks As Boolean

        ''' <summary>
        ''' Passed to every WriteToETLog call in CalculateValues and UpdateControllerProgramsForET.
        ''' </summary>
        Public Property HasSeparateDebugFile() As Boolean Implements IETController.HasSeparateDebugFile
            Get
                Return m_blnHasSeparateDebugFile
            End Get
            Set(ByVal value As Boolean)
                m_blnHasSeparateDebugFile = value
            End Set
        End Property
        Private m_blnHasSeparateDebugFile As Boolean

        ''' <summary>
        ''' ETRateMax, ETRateMin and ETRateMinMaxEnforced are stored as given and mark the
        ''' controller Modified outside loading.
        ''' </summary>
        Public Property ETRateMax() As Double Implements IETController.ETRateMax
            Get
                Return mp_dblETRateMax
            End Get
            Set(ByVal value As Double)
                mp_dblETRateMax = value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_dblETRateMax As Double

        Public Property ETRateMin() As Double Implements IETController.ETRateMin
            Get
                Return mp_dblETRateMin
            End Get
            Set(ByVal value As Double)
                mp_dblETRateMin = value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_dblETRateMin As Double

        Public Property ETRateMinMaxEnforced() As Boolean Implements IETController.ETRateMinMaxEnforced
            Get
                Return mp_blnETRateMinMaxEnforced
            End Get
            Set(ByVal value As Boolean)
                mp_blnETRateMinMaxEnforced = value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mp_blnETRateMinMaxEnforced As Boolean

        ''' <summary>
        ''' Same lookup as GetFlowUnits: no Site, or an error, gives the enum's default value.
        ''' </summary>
        Public Function GetSystemWaterFlowUnit() As FlowUnit_e Implements IETController.GetSystemWaterFlowUnit
            Try
                If Me.Site IsNot Nothing Then
                    Return Me.Site.System.WaterFlowUnit
                End If
            Catch ex As Exception
            End Try
        End Function

        Public Function GetFullName() As String Implements IETController.GetFullName
            Return FullName
        End Function

        ''' <summary>
        ''' Returns WaterFlowUnits, or the enum's default if reading it throws.
        ''' </summary>
        Public Function GetControllerWaterFlowSetting() As WaterFlowSetting_e Implements IETController.GetControllerWaterFlowSetting
            Try
                Return WaterFlowUnits
            Catch ex As Exception
            End Try
        End Function

#End Region

#Region "Flow summaries"

        Public Function GetLastMonthFlow() As String Implements IETController.GetLastMonthFlow
            Try
                If TypeOf Me Is ACCController Then
                    ' Non-ACC controllers get an empty string, and a missing snapshot or flow
                    ' summary throws and is turned into an empty string; the flow getters below
                    ' follow the same rules.
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.LastMonth
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetLastWeekFlow() As String Implements IETController.GetLastWeekFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.LastWeek
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetLastYearFlow() As String Implements IETController.GetLastYearFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.LastYear
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetThisMonthFlow() As String Implements IETController.GetThisMonthFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.ThisMonth
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetThisWeekFlow() As String Implements IETController.GetThisWeekFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.ThisWeek
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetThisYearFlow() As String Implements IETController.GetThisYearFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.ThisYear
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetTodayFlow() As String Implements IETController.GetTodayFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.Today
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function GetYesterdayFlow() As String Implements IETController.GetYesterdayFlow
            Try
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastFlowSummary.YesterDay
                End If
                Return ""
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Property LastCheckedFlow() As String Implements ILinkableControllerObject.LastCheckedFlow, IETController.LastCheckedFlow
            Get
                If TypeOf Me Is ACCController Then
                    Return CType(Me, ACCController).LastComStatusSnapshot.LastCheckedCurrentFlow
                End If
            End Get
            Set(ByVal value As String)
                ' Reads and writes the ACC snapshot's LastCheckedCurrentFlow; the getter returns
                ' Nothing for other controller types.
                CType(Me, ACCController).LastComStatusSnapshot.LastCheckedCurrentFlow = value
            End Set
        End Property

#End Region

#Region "Links and maps"

        Public Function GetName() As String Implements ILinkableControllerObject.GetName
            Return FullName
        End Function

        ''' <summary>
        ''' The last linked graphic item, taken from the collection behind GraphicObjectRefs.
        ''' </summary>
        Public ReadOnly Property GraphicObjectRef() As Object Implements ILinkableControllerObject.GraphicObjectRef
            Get
                Return m_colGraphicObjectRefs.LastObject
            End Get
        End Property

        Public Property GraphicObjectRefs() As SMKeyedGraphicItemsCollection Implements ILinkableControllerObject.GraphicObjectRefs
            Get
                Return m_colGraphicObjectRefs
            End Get
            Set(ByVal Value As SMKeyedGraphicItemsCollection)
                m_colGraphicObjectRefs = Value
            End Set
        End Property

        ''' <summary>
        ''' The controller key prefix followed by the ID, so ControllerID 42 gives the prefix
        ''' followed by "42".
        ''' </summary>
        Public ReadOnly Property Key() As String Implements ILinkableControllerObject.Key
            Get
                Return CentralObjectKeys.ControllerKey & CStr(ControllerID)
            End Get
        End Property

        ''' <summary>
        ''' True as soon as one graphic item is linked.
        ''' </summary>
        Public ReadOnly Property LinkStatus() As Boolean Implements ILinkableControllerObject.LinkStatus
            Get
                Return m_colGraphicObjectRefs.Count > 0
            End Get
        End Property

        Public Property MapTreeNode() As TreeNode Implements ILinkableControllerObject.MapTreeNode
            Get
                Return m_objMapTreeNode
            End Get
            Set(ByVal Value As TreeNode)
                m_objMapTreeNode = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only copy of ControllerID for the link interface.
        ''' </summary>
        Public ReadOnly Property ControllerID_Readonly() As Integer Implements ILinkableControllerObject.ControllerID_Readonly
            Get
                Return ControllerID
            End Get
        End Property

        Public Function GetAddress() As Integer Implements ILinkableControllerObject.GetAddress
            Return ControllerAddress
        End Function

        Public Function GetStationsColl() As ArrayList Implements ILinkableControllerObject.GetStationsColl
            Try
                ' A snapshot of the stations as an ArrayList; an error gives Nothing.
                Dim alStations As ArrayList = StationList.ToArray()
                Return alStations
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Joins the site and controller names with a backslash, or returns FullName alone when no
        ''' site is set.
        ''' </summary>
        Public ReadOnly Property SitePlusControllerName() As String Implements ILinkableControllerObject.SitePlusControllerName
            Get
                If Site IsNot Nothing Then
                    Return Site.FullName & "\" & FullName
                Else
                    Return FullName
                End If
            End Get
        End Property

        Public Property MapReference() As SMMapReference
            Get
                ' The site's reference is used only while no controller-specific one is set; that
                ' fallback needs Site. The setter marks the controller Modified outside loading.
                If m_objMapReference Is Nothing Then
                    Return Site.MapReference
                Else
                    Return m_objMapReference
                End If
            End Get
            Set(ByVal Value As SMMapReference)
                m_objMapReference = Value
                If Not LoadStatusManager.IsLoading Then _
                DataStatus = DataStatus_e.Modified
            End Set
        End Property

        ''' <summary>
        ''' Reports only the controller's own reference; -1 means it uses the site's map.
        ''' </summary>
        Public ReadOnly Property MapID() As Integer
            Get
                If m_objMapReference Is Nothing Then
                    Return -1
                Else
                    Return m_objMapReference.MapID
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when neither the controller nor its site provides a map
        ''' reference.
        ''' </summary>
        Public Function GetMapURI() As String Implements IMapReference.GetMapURI
            If MapReference IsNot Nothing Then
                Return MapReference.MapURI
            Else
                Return ""
            End If
        End Function

        Public Function GetMapRef() As SMMapReference Implements IMapReference.GetMapRef
            Return MapReference
        End Function

        ''' <summary>
        ''' Returns FullName through GetName; any exception is swallowed and Nothing is returned.
        ''' </summary>
        Public Function GetMapText() As String Implements ILinkableControllerObject.GetMapText
            Try
                Return GetName()
            Catch ex As Exception
            End Try
        End Function

        Public Function GetCentralObjectType() As SMDeclarations.CentralObjectTypes
            Return SMDeclarations.CentralObjectTypes.Controller
        End Function

#End Region

#Region "Unit Converters"

        ''' <summary>
        ''' Percentage threshold of the water capacity
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared WATERCAPACITY_PERCENTAGE_THRESHOLD As Integer = 50
#End Region

    End Class


End Namespace
