' Builds a fresh in-memory copy of an irrigation controller by reading it over the communication
' link, then carries the stored controller's database IDs and user settings onto that copy.
' RetrieveAll raises the shared loading flag, connects, loads the controller globals, and creates
' an ACCControllerRetrieved whose stations, SSGs, programs, runtimes and custom manuals are
' matched to the stored controller by their one-based LocalID or ProgramIndex. It then runs a
' fixed series of Setup… reads, checking for cancellation and comm errors between steps, and
' optionally reads the ET sensor settings and alarm thresholds. The stored controller holds the
' copy in RetrievedController. The shared _commNumber counter is raised while the reads run, and
' the Finally block always clears the loading flag.
Imports AccServerCore.AccCoreFramework
Imports ControllerEmulation
Imports GenericCommManager.frmCommStatus.ComModes
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSTools
Imports IMSCore.IMMSDiagnostics
Imports L337Toolkit
Imports DraraRen
Imports GenericCommManager
Imports GenericCommManager.I18n

Partial Public Class ACCComManager
    Implements IACCComServer

#Region "Private"

    ''' <summary>
    ''' Returns True only when every stage completes and, at the Programs command level, the
    ''' controller reports no command failures. Any early exit returns False, including the Return
    ''' Nothing exits, because Nothing converts to False for a Boolean. UpdateController set to
    ''' False skips opening the port connection.
    ''' </summary>
    Private Function RetrieveAll(ByVal ComAction As CommAction, ByVal Controller As ACCController, Optional ByVal UpdateController As Boolean = True) As Boolean

        ' Starts as True and is cleared only by the command-failure check near the end.
        Dim FactCodeResult As Boolean

        ' Holds _commNumber as it was before the Setup steps raise it, so the normal return and
        ' the Catch can put it back.
        Dim tRevNum As Integer

        Try
            ' Cleared in Finally, so the flag drops on every exit path, including the early
            ' returns below.
            SharedLib.LoadStatusManager.IsLoading = True

            'ok, just init this
            FactCodeResult = True

            Dim rs As RetrieveAllSummary = New RetrieveAllSummary(True)

            Dim TempAddress As Integer
            ' Captured before the copy is built and written back onto TempController once the copy
            ' is complete.
            TempAddress = Controller.ControllerAddress

            SaveMulti(Controller)
            SetMultiplier(Controller)

            ' Cleared before any early exit, so a retrieve that stops partway leaves this flag
            ' False.
            Controller.RetrieveSucceed = False

            If ComAction Is Nothing Then
                Return False
            End If

            Dim TempPortSettings As PortSettings = GetACCSitePortSettings(Controller)

            Dim NewCType As IMMSEnums.ControllerType_e = IMMSEnums.ControllerType_e.ACC

            ' A True result means the address check failed. Pending window events are pumped so
            ' the failure message shows before the method returns.
            If CheckControllerAddress(ComAction.Action, ComAction, Controller) Then
                'stop because we errored doing this
                ProcessWindowsEvents()
                Return False
            End If

            UpdateGUI(GetString("SYNC_RETRIEV_519"), CommMSGType_e.Normal, Controller.Site, Controller)

            If UpdateController Then
                ' The connection is opened only when UpdateController is True. When it is False,
                ' this method opens no port.
                If Not _connect(TempPortSettings) Then
                    Return False
                End If
            End If

            ' ######retrieve controller all seasonal adjustments (in Mem as RAW_GlobalCON struct #########
            If Not LoadControllerGlobals(Controller, True) Then
                ' Retrieval stops if the controller globals can't be loaded, because the station
                ' count and the shared globals used below depend on them.
                Return False
            End If

            ' ######## create new ACCMemory Controller #########
            Dim Con7RT As Boolean

            ' Read after the globals load. A count of zero means there is nothing to build, so the
            ' retrieve fails with an error message.
            Dim sCount As Integer = Controller.StationCount

            If sCount = 0 Then
                UpdateGUI(GetString("SYNC_FULLRET_521"), CommMSGType_e.Err, Controller.Site, Controller)
                Return False
            End If


            ' Only these two counts select the decoder type. For example, 99 or 198 gives
            ' ACCDecoder, while 48 gives ACC.
            If sCount = 99 Or sCount = 198 Then
                Con7RT = True
            End If

            If Con7RT Then
                NewCType = IMMSEnums.ControllerType_e.ACCDecoder
            Else
                NewCType = IMMSEnums.ControllerType_e.ACC
            End If


            ' The type chosen above is fixed when the object is created.
            Dim TempController As ACCControllerRetrieved = New ACCControllerRetrieved(NewCType)

            '########## complete controller data ##########
            TempController.ReferenceController = Controller
            ' Called after ReferenceController is set and before the other fields are assigned, so
            ' the values copied below are the ones that remain.
            TempController.Reset()
            ' _EventModeGlobals is the shared field that also supplies the metric setting and the
            ' global seasonal adjustment below.
            TempController.RAW_Globals = _EventModeGlobals

            ' The emulator is bound to the new copy, not to the stored controller.
            TempController.Emulator = New Emulator(TempController)
            TempController.EmulationReactor = Controller.EmulationReactor
            TempController.ETSource = Controller.ETSource

            TempController.IsETConnected = Controller.IsETConnected

            TempController.Tempthreshold = Controller.Tempthreshold
            TempController.Windthreshold = Controller.Windthreshold
            TempController.Rainthreshold = Controller.Rainthreshold
            TempController.ControllerName = Controller.ControllerName
            TempController.Site = Controller.Site
            ''##### write controller setup to AccMemoryController #########
            Dim ConWaterFlowUnits As WaterFlowSetting_e

            ' The unit follows the controller's metric setting: GPM when UseMetric is False, LPM
            ' when it is True. The same value is also passed to AddStations_RETRIEVE.
            If Not _EventModeGlobals.UseMetric Then
                ConWaterFlowUnits = WaterFlowSetting_e.GPM
                TempController.WaterFlowUnits = ConWaterFlowUnits
            Else
                ConWaterFlowUnits = WaterFlowSetting_e.LPM
                TempController.WaterFlowUnits = ConWaterFlowUnits
            End If

            ' Marks when this copy was built.
            TempController.RetrievalTime = Now()
            TempController.ControllerID = Controller.ControllerID
            'add all the stations
            ACCController.AddStations_RETRIEVE(TempController, sCount, ConWaterFlowUnits)

            ' ########## complete station data ##########
            For i As Integer = 0 To Controller.StationList.Count - 1
                Try
                    ' Loops over the stored controller's stations but copies only positions that
                    ' exist in the new list. For example, with 32 stored stations and 24 new ones,
                    ' stations 25 to 32 are skipped.
                    If i <= TempController.StationList.Count - 1 Then
                        ' The database IDs come from the stored station at the same position, so
                        ' the new station keeps its identity.
                        TempController.StationList(i).StationID = Controller.StationList(i).StationID
                        TempController.StationList(i).LocalID = Controller.StationList(i).LocalID

                        ' The inner Try lets a failure on one user setting be logged without
                        ' losing the IDs already copied for that station.
                        Try
                            TempController.StationList(i).CycleSoadMode = Controller.StationList(i).CycleSoadMode
                            TempController.StationList(i).Deficit = Controller.StationList(i).Deficit
                            TempController.StationList(i).ProgramIndex = Controller.StationList(i).ProgramIndex
                            TempController.StationList(i).Soil = Controller.StationList(i).Soil
                            TempController.StationList(i).SprinklerType = Controller.StationList(i).SprinklerType
                            TempController.StationList(i).Sun = Controller.StationList(i).Sun
                            TempController.StationList(i).SlopePct = Controller.StationList(i).SlopePct
                            TempController.StationList(i).PrecipRate = Controller.StationList(i).PrecipRate
                            TempController.StationList(i).Maturity = Controller.StationList(i).Maturity
                            TempController.StationList(i).MaturityStartDate = Controller.StationList(i).MaturityStartDate
                            TempController.StationList(i).PctETAdjustment = Controller.StationList(i).PctETAdjustment
                            TempController.StationList(i).Plant = Controller.StationList(i).Plant
                        Catch ex As Exception
                            mUnknownExceptionHandler.HandleException(ex, True)
                        End Try

                    End If
                Catch ex As Exception
                    mUnknownExceptionHandler.HandleException(ex, True)
                End Try
            Next

            ' The SSG list must exist before the loop below can give its entries their IDs and
            ' settings.
            TempController.CreateDefaultSSGs(False)

            If TempController.SSGList.Count > 0 Then
                For ii As Integer = 0 To TempController.SSGList.Count - 1
                    Dim tSSG As SSG = TempController.SSGList(ii)
                    ' **Please note that LocalID is NOT a zero based index**
                    tSSG.SSGID = Controller.SSGList(tSSG.LocalID - 1).SSGID
                    ' Errors here are swallowed, so an SSG missing from the stored list keeps the
                    ' settings it was created with.
                    Try
                        tSSG.CycleSoadMode = Controller.SSGList(ii).CycleSoadMode
                        tSSG.Deficit = Controller.SSGList(ii).Deficit
                        tSSG.ProgramIndex = Controller.SSGList(ii).ProgramIndex
                        tSSG.Soil = Controller.SSGList(ii).Soil
                        tSSG.SprinklerType = Controller.SSGList(ii).SprinklerType
                        tSSG.Sun = Controller.SSGList(ii).Sun
                        tSSG.SlopePct = Controller.SSGList(ii).SlopePct
                        tSSG.PrecipRate = Controller.SSGList(ii).PrecipRate
                        tSSG.Maturity = Controller.SSGList(ii).Maturity
                        tSSG.MaturityStartDate = Controller.SSGList(ii).MaturityStartDate
                        tSSG.PctETAdjustment = Controller.SSGList(ii).PctETAdjustment
                        tSSG.Plant = Controller.SSGList(ii).Plant
                    Catch ex As Exception

                    End Try

                Next
            End If

            ' Applies the seasonal adjustment held in the shared globals to the copy.
            TempController.SetSeasonAdjust(_EventModeGlobals.GlobalSeasonalAdjust)

            ' ########## allocate programms in controller and retrieve informations ##########
            TempController.CreateEmptyPrograms_RETRIEVE()
            ' Runtimes are added after the empty programs exist, and SSG runtimes after station
            ' runtimes, because the loops below expect both lists on every program.
            ACCController.AddRuntimes_RETRIEVE(TempController)
            ACCController.AddSSGRuntimes(TempController, False)
            ' end program allocation ################################
            If TempController.ProgramsList.Count > 0 Then
                For i As Integer = 0 To TempController.ProgramsList.Count - 1
                    ' Each program is matched to its stored program by ProgramIndex - 1. For
                    ' example, ProgramIndex 2 reads Controller.ProgramsList(1).
                    Dim tProg As ACCProgram = CType(TempController.ProgramsList(i), ACCProgram)


                    ' The ET flag is raised only when the stored program is both enabled for ET
                    ' and an ET program. Any lookup error leaves the flag as it was.
                    Try
                        If Controller.ProgramsList(i).IsEnabledForET AndAlso Controller.ProgramsList(i).IsETProgram Then
                            tProg.IsETProgram = True
                        End If

                    Catch
                    End Try

                    ' Only a program that has no ID yet (0 or below) takes the stored program's
                    ' ID.
                    If tProg.ProgramID <= 0 Then
                        tProg.ProgramID = Controller.ProgramsList(tProg.ProgramIndex - 1).ProgramID
                    End If

                    Dim ss As Integer
                    ' Stored runtime IDs are placed by station LocalID. For example, a stored
                    ' runtime on station LocalID 5 sets tProg.Runtimes(4).ID. Runtimes with no
                    ' station, or with a LocalID past the new list, are skipped.
                    For ss = 0 To Controller.ProgramsList(tProg.ProgramIndex - 1).Runtimes.Count - 1

                        Dim t As RuntimeBase = Controller.ProgramsList(tProg.ProgramIndex - 1).Runtimes(ss)

                        If t.StationDevice IsNot Nothing AndAlso t.StationDevice.LocalID <= tProg.Runtimes.Count Then
                            tProg.Runtimes(t.StationDevice.LocalID - 1).ID = t.ID
                        End If

                    Next

                    ' Any runtime still at -1 had no stored match and gets a new ID from the site
                    ' counter.
                    For RuntimeCounter = 0 To tProg.Runtimes.Count - 1
                        Dim t As RuntimeBase = tProg.Runtimes(RuntimeCounter)

                        'giving a unique ID for unselected runtime
                        If t.ID = -1 Then
                            ' TempController.Site was set from Controller.Site above, so this line
                            ' and the next read and then advance the same counter. For example, a
                            ' counter at 500 and two unmatched runtimes give IDs 500 and 501,
                            ' leaving the counter at 502.
                            t.ID = Controller.Site.System.NextID(IMMSEnums.TableType.OverviewRuntimes)
                            TempController.Site.System.NextID(IMMSEnums.TableType.OverviewRuntimes) += 1
                        End If
                    Next

                    ' Same LocalID matching as above, applied to the SSG runtimes.
                    For ss = 0 To CType(Controller.ProgramsList(tProg.ProgramIndex - 1), ACCProgram).RuntimesSSGs.Count - 1

                        Dim t As RuntimeBase = CType(Controller.ProgramsList(tProg.ProgramIndex - 1), ACCProgram).RuntimesSSGs(ss)

                        If t.StationDevice IsNot Nothing AndAlso t.StationDevice.LocalID <= tProg.RuntimesSSGs.Count Then
                            tProg.RuntimesSSGs(t.StationDevice.LocalID - 1).ID = t.ID
                        End If
                    Next

                    For RuntimeCounter = 0 To tProg.RuntimesSSGs.Count - 1
                        Dim t As RuntimeBase = tProg.RuntimesSSGs(RuntimeCounter)

                        'giving a unique ID for unselected runtime
                        If t.ID = -1 Then
                            ' SSG runtimes draw from their own counter table, separate from
                            ' station runtimes.
                            t.ID = Controller.Site.System.NextID(IMMSEnums.TableType.SSGRuntimes)
                            TempController.Site.System.NextID(IMMSEnums.TableType.SSGRuntimes) += 1
                        End If
                    Next

                Next
            End If

            ' Default custom manuals are created so their IDs can be matched below before the
            ' settings are read.
            TempController.CreateDefaultCustomManuals_RETRIEVE()

            ' ######## retrieve and examine custom manual data ########
            For i As Integer = 0 To TempController.CustomManualList.Count - 1
                Dim tManual As CustomManual = TempController.CustomManualList(i)

                ' Both manuals and their events are matched by their one-based LocalID.
                tManual.ID = Controller.CustomManualList(tManual.LocalID - 1).ID

                Dim ii As Integer
                For ii = 0 To tManual.CustomManualEvents.Count - 1

                    Dim tCMEvents As CustomManualEvent = tManual.CustomManualEvents(ii)

                    ' The event's ID comes from the stored manual's event at the same LocalID.
                    tCMEvents.EventID = Controller.CustomManualList(tManual.LocalID - 1).CustomManualEvents(tCMEvents.LocalID - 1).EventID

                Next

            Next

            TempController.CreateDefaultFlowSensor_RETRIEVE()
            TempController.CreateDefaultNonWaterWindows_RETRIEVE()

            ' Sensor defaults are built with the stored controller passed in, unlike the
            ' parameterless defaults just above.
            TempController.CreateDefaultSensors_NEW(Controller)

            ' Restores the address captured at entry.
            TempController.ControllerAddress = TempAddress

            ' Attached before the Setup reads so that those steps, which receive only Controller,
            ' can work on the new copy.
            Controller.RetrievedController = TempController

            ' _commNumber runs two higher for the steps that follow. It is set back before the normal
            ' return and in the Catch.
            tRevNum = _commNumber
            _commNumber += 2

            ' Passes both the new copy and the stored controller to this step.
            InformTransfered(TempController, Controller)

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            ' Cancellation ends the retrieve. Return Nothing yields False here.
            If ComCancelled Then Return Nothing

            ' A comm error ends the retrieve with False. The Finally block makes
            ' the same test and reports it.
            If CommErrorOccurred() Then
                Return False
            End If

            SetupACCContactInfo(TempController, Controller)

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            ' From here on, the Setup steps receive only the stored controller, whose
            ' RetrievedController is the new copy.
            SetupACCProgramNames(Controller)

            If ComCancelled Then Return Nothing

            If CommErrorOccurred() Then
                Return Nothing
            End If

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupACCTXStationParameters(Controller)

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            If ComCancelled Then Return Nothing

            If CommErrorOccurred() Then
                Return Nothing
            End If

            SetupACCSSGParameters(Controller)

            If ComCancelled Then Return Nothing

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupACCMasterValveSetting(Controller)

            If ComCancelled Then Return Nothing

            If CommErrorOccurred() Then
                Return Nothing
            End If

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupStartControllerTimeSettings(Controller)

            If ComCancelled Then Return Nothing

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupControllerFlowSensorSettings(Controller)

            If ComCancelled Then Return Nothing

            If CommErrorOccurred() Then
                Return Nothing
            End If

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupControllerSensorConfiguration(Controller)

            If ComCancelled Then Return Nothing

            If CommErrorOccurred() Then
                Return Nothing
            End If

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            SetupControllerSensorOperation(Controller)

            If ComCancelled Then Return Nothing

            UpdateGUI("- - - - - - - - - -", CommMSGType_e.Debug, Nothing, Nothing)

            ' The message is fetched but not shown.
            If Not rs.Programs Then
                Dim StringMsg As String = GetString("SYNC_RETRIEV_522")
            End If

            ' All three flags start False, so each is True only if its command passes in this run.
            ' They stay False when ET is disabled or the controller isn't an ET source.
            TempController.RAW_ETUsage.HardwareCheckCMDPassed = False
            TempController.RAW_ETUsage.UseSensorCMDPassed = False
            TempController.RAW_ETUsage.AlarmThresholdsCMDPassed = False

            If ApplicationFeaturesManager.ETEnabled Then

                Dim tETResult As ETRetrievalResult

                Dim ETCheck As ETCapabilityCheck

                ' The version check runs whenever ET is enabled, but its result is used only when
                ' the controller is an ET source.
                tETResult = READACCETVERSION(ActiveCommand, Controller, ETCheck)

                If (Controller.ETSource IsNot Nothing AndAlso Controller.IsETSource) Then

                    Try

                        TempController.ETSource = Controller.ETSource

                    Catch ex As Exception

                    End Try

                    ' Only a successful version read marks the hardware check as passed and moves
                    ' on to the usage and alarm reads.
                    If tETResult = ETRetrievalResult.OK Then

                        TempController.RAW_ETUsage.HardwareCheckCMDPassed = True

                        Dim ETuse As Boolean
                        Dim CommError As AccCore.CommErrors
                        ' The usage setting counts only if the call succeeds and reports NoError.
                        ' Either failure shows the same attention message.
                        If CommServer.GetETUsageSettings(Controller.ControllerAddress, ETuse, CommError) Then
                            If CommError = AccCore.CommErrors.NoError Then

                                TempController.RAW_ETUsage.UseSensorCMDPassed = True

                                UpdateGUI(GetString("SYNC_RETRIEV_523"), CommMSGType_e.Settings, Controller.Site, Controller)

                                If ETuse = True Then
                                    UpdateGUI(GetString("SYNC_USESENS_524"), CommMSGType_e.Settings, Controller.Site, Controller)
                                Else
                                    UpdateGUI(GetString("SYNC_USESENS_525"), CommMSGType_e.Settings, Controller.Site, Controller)
                                End If

                                ' The retrieved value replaces the copy's ET connection flag,
                                ' which was taken from the stored controller earlier.
                                TempController.RAW_ETUsage.UseETSensor = ETuse
                                TempController.IsETConnected = ETuse

                                ' A mismatch with the stored value is reported as an emulation
                                ' difference.
                                If Controller.IsETConnected <> ETuse Then
                                    UpdateGUI(GetString("SYNC_VALUEIN_526"), CommMSGType_e.Emulation)
                                End If


                            Else

                                UpdateGUI(GetString("SYNC_RETRIEV_527"), CommMSGType_e.ErrAttention, Controller.Site, Controller)

                            End If
                        Else
                            UpdateGUI(GetString("SYNC_RETRIEV_527"), CommMSGType_e.ErrAttention, Controller.Site, Controller)

                        End If

                        ' Reset so an error from the usage read doesn't carry into the alarm read.
                        CommError = AccCore.CommErrors.NoError

                        Dim Rain As Single
                        Dim Temp As Byte
                        Dim Wind As Byte

                        If CommServer.GetETSensorAlarms(Controller.ControllerAddress, Rain, Temp, Wind, CommError) Then

                            If CommError = AccCore.CommErrors.NoError Then

                                ' Each threshold is written both to the raw ET record and to the
                                ' copy's own threshold property.
                                TempController.RAW_ETUsage.AlarmThresholdsCMDPassed = True
                                TempController.RAW_ETUsage.RainThreshold = Rain
                                TempController.Rainthreshold = Rain

                                TempController.RAW_ETUsage.TempThreshold = Temp
                                TempController.Tempthreshold = Temp

                                TempController.RAW_ETUsage.WindThreshold = Wind
                                TempController.Windthreshold = Wind

                                UpdateGUI(GetString("SYNC_RETRIEV_528"), CommMSGType_e.Settings, Controller.Site, Controller)

                                UpdateGUI(GetString("SYNC_ETSENSO_529"), CommMSGType_e.Settings, Controller.Site, Controller)

                                ' The rain values are compared as Single and shown rounded to two
                                ' places. For example, a retrieved 0.25 against a stored 0.2 shows
                                ' both values as emulation messages.
                                If CSng(Rain) <> CSng(Controller.Rainthreshold) Then
                                    UpdateGUI(String.Format(GetString("SYNC_RAINALA_530"), Math.Round(CDbl(Rain), 2)), CommMSGType_e.Emulation, Controller.Site, Controller)
                                    UpdateGUI(String.Format(GetString("SYNC_VALUEIN_531"), Math.Round(Controller.Rainthreshold, 2)), CommMSGType_e.Emulation)
                                Else
                                    UpdateGUI(String.Format(GetString("SYNC_RAINALA_530"), Math.Round(CDbl(Rain), 2)), CommMSGType_e.Settings, Controller.Site, Controller)
                                End If

                                Try
                                    ' Converting the stored threshold to Byte throws an overflow
                                    ' outside 0 to 255. The Try logs that error and still lets the
                                    ' wind check run.
                                    If CType(Temp, Byte) <> CType(Controller.Tempthreshold, Byte) Then
                                        UpdateGUI(String.Format(GetString("SYNC_TEMPALA_532"), Temp), CommMSGType_e.Emulation, Controller.Site, Controller)
                                        UpdateGUI(String.Format(GetString("SYNC_VALUEIN_531"), Controller.Tempthreshold), CommMSGType_e.Emulation)
                                    Else
                                        UpdateGUI(String.Format(GetString("SYNC_TEMPALA_532"), Temp), CommMSGType_e.Settings, Controller.Site, Controller)
                                    End If
                                Catch ex As Exception
                                    mUnknownExceptionHandler.HandleException(ex, True)
                                End Try

                                Try
                                    If CType(Wind, Byte) <> CType(Controller.Windthreshold, Byte) Then
                                        UpdateGUI(String.Format(GetString("SYNC_WINDALA_533"), Wind), CommMSGType_e.Emulation, Controller.Site, Controller)
                                        UpdateGUI(String.Format(GetString("SYNC_VALUEIN_531"), Controller.Windthreshold), CommMSGType_e.Emulation)
                                    Else
                                        UpdateGUI(String.Format(GetString("SYNC_WINDALA_535"), Wind), CommMSGType_e.Settings, Controller.Site, Controller)
                                    End If
                                Catch ex As Exception
                                    mUnknownExceptionHandler.HandleException(ex, True)
                                End Try

                            End If

                        Else
                            UpdateGUI(GetString("SYNC_RETRIEV_536"), CommMSGType_e.ErrAttention, Controller.Site, Controller)
                        End If
                    Else

                        ' A failed version read marks the ET hardware as an emulation difference
                        ' and skips the usage and alarm reads.
                        UpdateGUI(GetString("SYNC_ETHARDW_537"), CommMSGType_e.Emulation, Controller.Site, Controller)
                        TempController.RAW_ETUsage.HardwareCheckCMDPassed = False

                    End If

                End If

            End If

            If ComCancelled Then Return Nothing

            Try

                ' The generated manuals are replaced by the stored controller's manual items, and
                ' each one's Controller is repointed to the copy.
                TempController.CustomManualList.Clear()

                For i As Integer = 0 To Controller.CustomManualList.Count - 1

                    TempController.CustomManualList.Add(Controller.CustomManualList.Item(i))
                    TempController.CustomManualList.Item(i).Controller = TempController

                Next

                For i As Integer = 0 To TempController.CustomManualList.Count - 1
                    For ii As Integer = 0 To TempController.CustomManualList(i).CustomManualEvents.Count - 1
                        Dim tCMEvents As CustomManualEvent = TempController.CustomManualList(i).CustomManualEvents(ii)

                        ' Each event's device is rebound by LocalID to the matching station or SSG
                        ' in the copy. For example, station LocalID 4 becomes
                        ' TempController.StationList(3). A failed lookup keeps the old device
                        ' reference.
                        If tCMEvents.StationDevice IsNot Nothing Then
                            If TypeOf (tCMEvents.StationDevice) Is Station Then
                                Try
                                    tCMEvents.StationDevice = TempController.StationList(tCMEvents.StationDevice.LocalID - 1)
                                Catch
                                End Try
                            ElseIf TypeOf (tCMEvents.StationDevice) Is SSG Then
                                Try
                                    tCMEvents.StationDevice = TempController.SSGList(tCMEvents.StationDevice.LocalID - 1)
                                Catch
                                End Try
                            End If
                        End If

                    Next
                Next

            Catch ex As Exception

            End Try


            ' A failure reported by the summary for custom manuals ends the retrieve with False
            ' after showing a message. Finally still clears the loading flag.
            If Not rs.CustomManuals Then
                Dim StringMsg As String = GetString("SYNC_RETRIEV_538")
                UpdateGUI(CommActionType_e.CustomManuals, Controller, Controller.Site, Controller, StringMsg)
                Return False

            End If

            ' The controller's command failures are checked only at the Programs command level.
            ' Any failure turns the result False, but the remaining finishing steps still run.
            If Parent.ActiveCommand.CommandLevel = CommandLevel_e.Programs Then
                ' ########### check controller reaction ##############################################
                CheckControllerCommandFailures(Controller)
                If Controller.CommandFailures.Count > 0 Then
                    FactCodeResult = False
                End If

            End If

            ' ########### complete controller data #################################################
            _commNumber = tRevNum

            ' Records the station count read from the controller. For example, a decoder
            ' controller gives 99 or 198.
            TempController.TrueStationSize = sCount

            TempController.FlowColumnLocked = True

            ' Reaches here only when no earlier stage exited, so the result depends on the
            ' command-failure check alone.
            Return FactCodeResult

        Catch ex As Exception
            ' After logging, control leaves the Try without a Return, so the function returns the
            ' default False.
            _commNumber = tRevNum
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every exit path, successful or not, and reports any comm error that is still
            ' pending.
            If CommErrorOccurred() Then
                UpdateGUI(GetString("SYNC_CONTROL_539"), CommMSGType_e.ErrAttention, Controller.Site, Controller)
            End If
            SharedLib.LoadStatusManager.IsLoading = False
        End Try

    End Function

#End Region


End Class
