' Moves sensor settings both ways between a controller's SensorACC objects and the four-slot
' structControllerSensorConfiguration, adds stations to an SSG, and reads controller status.
' ApplySensorConfiguration copies struct values onto every matching sensor, and
' FillSensorConfiguration writes one sensor back into the struct. RefreshSystemGlobals and
' LoadControllerGlobals fill the shared _EventModeGlobals through CommServer.GetSystemGlobals, and
' GetModeAlarms reads that same field, so a controller's globals should be loaded before its
' alarms are read. GetModeAlarms can sync flow settings first, then fetches active stations and
' mode alarms, stores the total flow and refreshes the controller's status snapshot. Exceptions go
' to mUnknownExceptionHandler, and the Boolean functions then return False.
Option Explicit On 
Option Strict On

Imports System.Threading
Imports System.Globalization
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports GenericCommManager
Imports System.Runtime.InteropServices
Imports GenericCommManager.mdlDeclarations
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports IMMSACCComm.ACCComManager
Imports System.Data.SqlClient
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports L337Toolkit

Partial Public Class ACCComManager
    Implements IACCComServer


    ''' <summary>
    ''' Raw total flow from the last successful GetModeAlarms read, in the controller's base unit
    ''' before FlowFactor scaling. It is shared across controllers, so it holds whichever controller
    ''' was read last.
    ''' </summary>
    Private CurrentTotalFlow As Single


    ''' <summary>
    ''' ConfigData is passed ByRef but only read here. Only sensors numbered 1 to 4 are changed, and
    ''' any other SensorNumber is skipped.
    ''' </summary>
    Private Sub ApplySensorConfiguration(ByVal CurrentController As ACCController, ByRef ConfigData As structControllerSensorConfiguration)

        Try

            ' An empty sensor list returns at once, leaving every sensor untouched.
            If CurrentController.Sensors.Count <= 0 Then Exit Sub

            For X As Integer = 0 To CurrentController.Sensors.Count - 1
                ' If a sensor throws partway through, the Catch ends the whole loop. Sensors
                ' handled before it keep their new values and later ones keep their old values.
                Dim CurrentSensor As SensorACC = CType(CurrentController.Sensors.Item(X), SensorACC)

                Select Case CurrentSensor.SensorNumber

                    Case 1
                        CurrentSensor.Address = ConfigData.Sensor1_Address
                        CurrentSensor.IsFilterOn = ConfigData.Sensor1_ISFilterOn
                        CurrentSensor.IsClickType = ConfigData.Sensor1_IsClick
                        ' Only sensors 3 and 4 take a 4-20 mA loop setting from the struct, so
                        ' sensors 1 and 2 always have it cleared.
                        CurrentSensor.IsFor20MALoop = False

                        ' An unset port also forces IsPortA to True, so the struct's IsPortA value
                        ' is ignored in that case.
                        If ConfigData.Sensor1_PortNotSet = True Then
                            CurrentSensor.PortNotSet = True
                            CurrentSensor.IsPortA = True
                        Else
                            CurrentSensor.IsPortA = ConfigData.Sensor1_IsPortA
                            CurrentSensor.PortNotSet = False
                        End If
                        CurrentSensor.DOM_ID = ConfigData.Sensor1_DOM_ID

                        ' Off overrides the port and address set above: the sensor is marked unset
                        ' with address 0, even if ConfigData gave a port. Generic and HighFlow
                        ' both map to ADM1. A location value outside these cases leaves
                        ' SensorLocation as it was.
                        Select Case ConfigData.Sensor1_Location

                            Case enumSensorLocationType.enumSensorLocationType_Off
                                CurrentSensor.SensorLocation = SensorLocationType.Controller
                                CurrentSensor.PortNotSet = True
                                CurrentSensor.Address = 0

                            Case enumSensorLocationType.enumSensorLocationType_Generic, enumSensorLocationType.enumSensorLocationType_HighFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ADM1

                            Case enumSensorLocationType.enumSensorLocationType_FlowSensor
                                CurrentSensor.SensorLocation = SensorLocationType.ETRain
                            Case enumSensorLocationType.enumSensorLocationType_LowFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ETTemp
                            Case enumSensorLocationType.enumSensorLocationType_Moisture
                                CurrentSensor.SensorLocation = SensorLocationType.ETWind
                        End Select

                    Case 2
                        CurrentSensor.Address = ConfigData.Sensor2_Address
                        CurrentSensor.IsFilterOn = ConfigData.Sensor2_ISFilterOn
                        CurrentSensor.IsClickType = ConfigData.Sensor2_IsClick
                        CurrentSensor.IsFor20MALoop = False

                        If ConfigData.Sensor2_PortNotSet = True Then
                            CurrentSensor.PortNotSet = True
                            CurrentSensor.IsPortA = True
                        Else
                            CurrentSensor.IsPortA = ConfigData.Sensor2_IsPortA
                            CurrentSensor.PortNotSet = False
                        End If

                        CurrentSensor.DOM_ID = ConfigData.Sensor2_DOM_ID

                        Select Case ConfigData.Sensor2_Location

                            Case enumSensorLocationType.enumSensorLocationType_Off
                                CurrentSensor.SensorLocation = SensorLocationType.Controller
                                CurrentSensor.PortNotSet = True
                                CurrentSensor.Address = 0

                            Case enumSensorLocationType.enumSensorLocationType_Generic, enumSensorLocationType.enumSensorLocationType_HighFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ADM1

                            Case enumSensorLocationType.enumSensorLocationType_FlowSensor
                                CurrentSensor.SensorLocation = SensorLocationType.ETRain

                            Case enumSensorLocationType.enumSensorLocationType_LowFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ETTemp

                            Case enumSensorLocationType.enumSensorLocationType_Moisture
                                CurrentSensor.SensorLocation = SensorLocationType.ETWind
                        End Select
                    Case 3
                        CurrentSensor.Address = ConfigData.Sensor3_Address
                        CurrentSensor.IsFilterOn = ConfigData.Sensor3_ISFilterOn
                        CurrentSensor.IsClickType = ConfigData.Sensor3_IsClick
                        ' From slot 3 on, the 4-20 mA loop flag is read from the struct rather
                        ' than forced off.
                        CurrentSensor.IsFor20MALoop = ConfigData.Sensor3_Is4_20MALoop

                        If ConfigData.Sensor3_PortNotSet = True Then
                            CurrentSensor.PortNotSet = True
                            CurrentSensor.IsPortA = True
                        Else
                            CurrentSensor.IsPortA = ConfigData.Sensor3_IsPortA
                            CurrentSensor.PortNotSet = False
                        End If

                        CurrentSensor.DOM_ID = ConfigData.Sensor3_DOM_ID

                        Select Case ConfigData.Sensor3_Location

                            Case enumSensorLocationType.enumSensorLocationType_Off
                                CurrentSensor.SensorLocation = SensorLocationType.Controller
                                CurrentSensor.PortNotSet = True
                                CurrentSensor.Address = 0

                            Case enumSensorLocationType.enumSensorLocationType_Generic, enumSensorLocationType.enumSensorLocationType_HighFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ADM1

                            Case enumSensorLocationType.enumSensorLocationType_FlowSensor
                                CurrentSensor.SensorLocation = SensorLocationType.ETRain

                            Case enumSensorLocationType.enumSensorLocationType_LowFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ETTemp

                            Case enumSensorLocationType.enumSensorLocationType_Moisture
                                CurrentSensor.SensorLocation = SensorLocationType.ETWind
                        End Select
                    Case 4
                        CurrentSensor.Address = ConfigData.Sensor4_Address
                        ' Slot 4 has no filter setting in the struct, so its filter is always
                        ' turned off.
                        CurrentSensor.IsFilterOn = False
                        CurrentSensor.IsClickType = ConfigData.Sensor4_IsClick
                        CurrentSensor.IsFor20MALoop = ConfigData.Sensor4_Is4_20MALoop

                        If ConfigData.Sensor4_PortNotSet = True Then
                            CurrentSensor.PortNotSet = True
                            CurrentSensor.IsPortA = True
                        Else
                            CurrentSensor.IsPortA = ConfigData.Sensor4_IsPortA
                            CurrentSensor.PortNotSet = False
                        End If


                        CurrentSensor.DOM_ID = ConfigData.Sensor4_DOM_ID
                        Select Case ConfigData.Sensor4_Location

                            Case enumSensorLocationType.enumSensorLocationType_Off
                                CurrentSensor.SensorLocation = SensorLocationType.Controller
                                CurrentSensor.PortNotSet = True
                                CurrentSensor.Address = 0

                            Case enumSensorLocationType.enumSensorLocationType_Generic, enumSensorLocationType.enumSensorLocationType_HighFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ADM1

                            Case enumSensorLocationType.enumSensorLocationType_FlowSensor
                                CurrentSensor.SensorLocation = SensorLocationType.ETRain

                            Case enumSensorLocationType.enumSensorLocationType_LowFlow
                                CurrentSensor.SensorLocation = SensorLocationType.ETTemp

                            Case enumSensorLocationType.enumSensorLocationType_Moisture
                                CurrentSensor.SensorLocation = SensorLocationType.ETWind
                        End Select
                End Select

            Next
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' This is the reverse of ApplySensorConfiguration for a single sensor. Only address, location,
    ''' click flag and port fields are written. DOM_ID, the filter flag and the 4-20 mA flag in
    ''' ConfigData keep whatever they held.
    ''' </summary>
    Private Sub FillSensorConfiguration(ByVal CurrentSensor As SensorACC, ByRef ConfigData As structControllerSensorConfiguration)

        Try

            Select Case CurrentSensor.SensorNumber
                Case 1
                    ' CByte raises an overflow for an address outside 0 to 255. The Catch then
                    ' leaves the location, click and port fields of this slot unwritten.
                    ConfigData.Sensor1_Address = CByte(CurrentSensor.Address)
                    ' This CType converts the underlying enum value as it is and does not run
                    ' through the location mapping used in ApplySensorConfiguration. The round
                    ' trip is therefore exact only where those numeric values line up.
                    ConfigData.Sensor1_Location = CType(CurrentSensor.SensorLocation, enumSensorLocationType)

                    Select Case CurrentSensor.SensorType
                        Case SensorTypes_e.Rain_Clik
                            ConfigData.Sensor1_IsClick = True
                        Case SensorTypes_e.MWS
                            ConfigData.Sensor1_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor1_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor1_IsClick = True
                        Case Else
                            ConfigData.Sensor1_IsClick = True
                    End Select

                    ' When the port is unset, Sensor1_IsPortA is not written, so it keeps its
                    ' earlier value in ConfigData.
                    If CurrentSensor.PortNotSet = True Then
                        ConfigData.Sensor1_PortNotSet = True
                    Else
                        ' IIf returns Object, so under Option Strict the result has to be cast
                        ' back to Boolean.
                        ConfigData.Sensor1_IsPortA = CType(IIf(CurrentSensor.IsPortA = True, True, False), Boolean)
                        ConfigData.Sensor1_PortNotSet = False
                    End If
                Case 2
                    ConfigData.Sensor2_Address = CByte(CurrentSensor.Address)
                    ConfigData.Sensor2_Location = CType(CurrentSensor.SensorLocation, enumSensorLocationType)

                    Select Case CurrentSensor.SensorType
                        Case SensorTypes_e.Rain_Clik
                            ConfigData.Sensor2_IsClick = True
                        Case SensorTypes_e.MWS
                            ConfigData.Sensor2_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor2_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor2_IsClick = True
                        Case Else
                            ConfigData.Sensor2_IsClick = True
                    End Select

                    If CurrentSensor.PortNotSet = True Then
                        ConfigData.Sensor2_PortNotSet = True
                    Else
                        ConfigData.Sensor2_IsPortA = CType(IIf(CurrentSensor.IsPortA = True, True, False), Boolean)
                        ConfigData.Sensor2_PortNotSet = False
                    End If

                Case 3
                    ConfigData.Sensor3_Address = CByte(CurrentSensor.Address)
                    ConfigData.Sensor3_Location = CType(CurrentSensor.SensorLocation, enumSensorLocationType)

                    Select Case CurrentSensor.SensorType
                        Case SensorTypes_e.Rain_Clik
                            ConfigData.Sensor3_IsClick = True
                        Case SensorTypes_e.MWS
                            ConfigData.Sensor3_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor3_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor3_IsClick = True
                        Case Else
                            ConfigData.Sensor3_IsClick = True
                    End Select

                    If CurrentSensor.PortNotSet = True Then
                        ConfigData.Sensor3_PortNotSet = True
                    Else
                        ConfigData.Sensor3_IsPortA = CType(IIf(CurrentSensor.IsPortA = True, True, False), Boolean)
                        ConfigData.Sensor3_PortNotSet = False
                    End If

                Case 4
                    ' The same slot-by-slot copy applies here. The CByte overflow and the numeric
                    ' location cast behave as they do for sensor 1.
                    ConfigData.Sensor4_Address = CByte(CurrentSensor.Address)
                    ConfigData.Sensor4_Location = CType(CurrentSensor.SensorLocation, enumSensorLocationType)

                    Select Case CurrentSensor.SensorType
                        Case SensorTypes_e.Rain_Clik
                            ConfigData.Sensor4_IsClick = True
                        Case SensorTypes_e.MWS
                            ConfigData.Sensor4_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor4_IsClick = True
                        Case SensorTypes_e.Flow_Clik
                            ConfigData.Sensor4_IsClick = True
                        Case Else
                            ConfigData.Sensor4_IsClick = True
                    End Select

                    If CurrentSensor.PortNotSet = True Then
                        ConfigData.Sensor4_PortNotSet = True
                        Exit Sub
                    Else
                        ConfigData.Sensor4_IsPortA = CType(IIf(CurrentSensor.IsPortA = True, True, False), Boolean)
                        ConfigData.Sensor4_PortNotSet = False
                    End If
            End Select
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the station was found and added. A null controller or SSG, a LocalID
    ''' of 240 or more, a missing station or an exception all return False. For example, 239 reaches
    ''' the lookup and 240 does not. A negative ID passes the guard and goes to StationFromLocalID.
    ''' </summary>
    Private Function AddStationToSSG(ByVal CurrentController As ACCController, ByVal LocalID As Integer, ByVal BuildSSG As SSG) As Boolean

        Try
            If CurrentController Is Nothing Then Return False
            If BuildSSG Is Nothing Then Return False
            Dim blnSuccess As Boolean
            ' Exit Function returns the default of False, the same as an explicit Return False.
            If LocalID >= 240 Then Exit Function
            Dim CurStation = CurrentController.StationList.StationFromLocalID(LocalID)
            If CurStation Is Nothing Then Exit Function

            BuildSSG.Add(CurStation)
            blnSuccess = True
            Return blnSuccess
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Reads the controller's system globals into _EventModeGlobals, replacing whatever another
    ''' controller left there. A nonzero errCode counts as failure even if the call itself returned
    ''' True.
    ''' </summary>
    Private Function RefreshSystemGlobals(ByVal ControllerAddress As Integer) As Boolean
        Dim errCode As AccCore.CommErrors
        Try
            ' CShort raises an overflow for an address above 32767, and the Catch then makes the
            ' function return False.
            Dim blnSuccess As Boolean = CommServer.GetSystemGlobals(CShort(ControllerAddress), _EventModeGlobals, errCode)
            If errCode <> 0 Then
                blnSuccess = False
                ' No site or controller is passed to the GUI here because only the address is
                ' known.
                UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_ERRORRE_780"), errCode.ToString()), CommMSGType_e.Error_Red, Nothing, Nothing, False)
            End If
            Return blnSuccess
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Unlike RefreshSystemGlobals, this also writes the globals onto the controller. On success it
    ''' stores NumberOfStations as a string in TrueStationSize and assigns _EventModeGlobals to
    ''' ControllerGlobals.
    ''' </summary>
    Private Function LoadControllerGlobals(ByVal CurrentController As ACCController) As Boolean
        Dim errCode As AccCore.CommErrors
        Try
            Dim blnSuccess As Boolean = CommServer.GetSystemGlobals(CShort(CurrentController.ControllerAddress), _EventModeGlobals, errCode)
            ' The controller is updated whenever errCode is zero, even if the call itself returned
            ' False, and that False is still returned.
            If errCode = 0 Then
                CurrentController.TrueStationSize = CStr(_EventModeGlobals.NumberOfStations)
                CurrentController.ControllerGlobals = _EventModeGlobals
            Else
                blnSuccess = False
                UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_ERRORRE_780"), errCode.ToString()), CommMSGType_e.Error_Red, CurrentController.Site, CurrentController, False)
            End If
            Return blnSuccess
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when both the optional flow sync and the active-station read succeed. A
    ''' flow failure is reported but does not stop the active-station read. ModeAlarmData is
    ''' overwritten only when the read succeeds.
    ''' </summary>
    Private Function GetModeAlarms(ByVal CurrentController As ACCController, ByRef ModeAlarmData As structModeAlarms, ByVal UpdateDisplay As Boolean, Optional ByVal IncludeFlowTotals As Boolean = False, Optional ByVal FlowParams As FlowTotalsParameters = Nothing, Optional ByVal IsRetry As Boolean = False) As Boolean
        Dim blnGotAlarms As Boolean
        Dim ActiveData As structActiveStations
        Try
            Dim blnFlowOK As Boolean = True
            ' The same action object is passed to the flow sync and then to the active-station
            ' read.
            Dim CurrentAction As New CommAction()
            CurrentAction.DevRef = CurrentController
            CurrentAction.PortSettings = IMMSTools.GetACCSitePortSettings(CurrentController)
            CurrentAction.Action = CommActionType_e.GetActiveStations
            ' Taken from the shared _EventModeGlobals, so the globals for this same controller must
            ' have been loaded first, or the values belong to whichever controller was read last.
            CurrentController.ProgrammableOffDays = _EventModeGlobals.ProgrammedShutdownDays

            ' The factor scales only the displayed flow. For example, a raw 10 shows as 37.85
            ' under LPM and as about 2.27 under cubic meters. GPM and any unlisted unit keep a
            ' factor of 1.
            Dim FlowFactor As Single = 1.0F
            Dim FlowUnitName As String
            Select Case CurrentController.Site.System.WaterFlowUnit
                Case FlowUnit_e.GPM
                    FlowUnitName = GenericCommManager.I18n.GetString("FRMD_GPM_333")
                Case FlowUnit_e.LPM
                    FlowFactor = 3.785F
                    FlowUnitName = GenericCommManager.I18n.GetString("MDLD_LPM_382")
                Case FlowUnit_e.CubicMeters
                    FlowFactor = 0.2271247F
                    FlowUnitName = CStr(UNITS_M3PH)
            End Select

            ' With no flow meter, or a meter of type None, the sync is skipped and blnFlowOK stays
            ' True.
            If CurrentController.FlowMeter IsNot Nothing AndAlso CurrentController.FlowMeter.FlowMeterType <> FlowMeterType_e.None Then
                blnFlowOK = SyncSettingsSingleController(CurrentController, CurrentAction, IncludeFlowTotals, FlowParams)
                If Not blnFlowOK Then
                    UpdateGUI(GenericCommManager.I18n.GetString("SYNC_GETFLOW_781"), CommMSGType_e.Error_Red, CurrentController.Site, CurrentController, False)
                    UpdateGUI(CommActionType_e.SyncError, CurrentController, CurrentController.Site, CurrentController, Nothing, GenericCommManager.I18n.GetString("SYNC_GETFLOW_781"))
                End If
            End If

            Dim blnGotActive As Boolean = RetrieveControllerActiveStations(CurrentAction, ActiveData)
            If blnGotActive Then
                ' The new alarm object and the flow value are built from the same ActiveData read.
                Dim NewAlarms As New ACCModeAlarms()
                blnGotAlarms = True
                ModeAlarmData = ActiveData.ModeAlarm
                NewAlarms = ConvertModeAlarms(ModeAlarmData)
                NewAlarms.Controller = CurrentController
                CurrentController.ModeAlarms = NewAlarms
                ' The event is raised before CurrentTotalFlow and the snapshot's flow are updated,
                ' so handlers still see the previous flow value.
                RaiseEvent ControllerModeAlarmsRetrieved(Me, CurrentController)
                CurrentTotalFlow = ActiveData.CurrentTotalFlow
                ' The snapshot keeps the unscaled flow, while the GUI line below shows the scaled
                ' one.
                CurrentController.LastComStatusSnapshot.LastCheckedCurrentFlow = CStr(CurrentTotalFlow)
                Dim CurCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
                ' The "N" format uses the current thread culture. For example, 1234.5 shows as
                ' "1,234.50" under en-US.
                Me.UpdateGUI("ACTUAL FLOW = " & (CurrentTotalFlow * FlowFactor).ToString("N", CurCulture), CommMSGType_e.Info_Blue, CurrentController.Site, CurrentController, True)
            Else
                UpdateGUI(GenericCommManager.I18n.GetString("SYNC_GETACTI_782"), CommMSGType_e.Error_Red, CurrentController.Site, CurrentController, False)
                UpdateGUI(CommActionType_e.SyncError, CurrentController, CurrentController.Site, CurrentController, Nothing, GenericCommManager.I18n.GetString("SYNC_GETACTI_782"))
            End If

            ' The list is cleared whatever the outcome, so a failed read leaves it empty unless
            ' ActiveData still carries an array.
            CurrentController.LastComStatusSnapshot.ActiveList.Clear()
            If ActiveData.ActiveStations IsNot Nothing Then
                For X As Integer = 0 To ActiveData.ActiveStations.Length - 1
                    Try
                        ' Format with "000" pads to at least three digits, so 7 gives "007" and
                        ' 1234 stays "1234".
                        Dim StationNum As Integer = ActiveData.ActiveStations(X)
                        Dim ActiveItem As New ActiveStationSSGItem()
                        ActiveItem.Name = GenericCommManager.I18n.GetString("FRMA_STATION_871") & " " & Format(StationNum, "000")
                        ' SafeName always uses the fixed English word, while Name uses the
                        ' localized one.
                        ActiveItem.SafeName = "STATION " & Format(StationNum, "000")
                        ActiveItem.Number = StationNum
                        ' The per-item Catch skips only a failing entry, and the rest of the
                        ' stations are still listed.
                        CurrentController.LastComStatusSnapshot.ActiveList.Add(ActiveItem)
                    Catch exStation As Exception
                    End Try
                Next
            End If

            ' TrueStationSize is refreshed from the shared globals whether or not the alarms were
            ' read.
            CurrentController.TrueStationSize = CStr(_EventModeGlobals.NumberOfStations)
            ' Or is not short-circuiting, so both flags are evaluated, and either failure makes
            ' the result False.
            If Not blnGotAlarms Or Not blnFlowOK Then
                Return False
            End If
            Return True
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

End Class
