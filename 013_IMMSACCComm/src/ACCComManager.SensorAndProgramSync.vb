' Converts sensors, sensor responses, programs and custom manual programs of a controller into
' comm server structures and sends each kind with a single CommServer call at the controller
' address, cast to Short. After a call succeeds, the sync functions clear the matching pending
' flags on the source objects (SendSensor, SendSensorOperation, SendRuntimes and SendHeader), so
' those flags mark what still has to go out. Any exception goes to mUnknownExceptionHandler, and
' the function then ends without a Return, so Visual Basic hands back the default False. The file
' also reads module and controller versions for display and forwards modem tests to CommServer.
Imports IMMSACCComm.modDeclarations
Imports IMSCore
Imports IMSCore.CoreFramework
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager.mdlApplicationFeatures
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports DraraRen.Fenlazo
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Collections

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer


    ''' <summary>
    ''' All sensors of the controller go into one shared structure, which is sent in a single call.
    ''' The call is made even when the controller has no sensors, so the structure is then sent as
    ''' it was initialised. SendSensor is cleared on every sensor only when the server reports
    ''' success; a failed call leaves all flags set for a retry.
    ''' </summary>
    Private Function SyncSensorConfiguration(ByVal ctConfig As IMSCore.CoreFramework.ACCController) As Boolean
        Try
            Dim eError As AccCore.CommErrors
            Dim structHWConfig As AccCoreFramework.structControllerSensorConfiguration = Nothing
            Dim i As Integer


            If ctConfig.Sensors.Count > 0 Then

                For i = 0 To ctConfig.Sensors.Count - 1
                    Dim sn As SensorACC
                    ' The cast fails for an item that is not a SensorACC, and the handler then
                    ' makes the function return False before anything is sent.
                    sn = CType(ctConfig.Sensors.Item(i), SensorACC)
                    ' The sensor is linked back to its owning controller before its data is
                    ' copied.
                    sn.Controller = ctConfig

                    'check if sn.SensorLocation = SensorNOSelectable

                    If ctConfig.ControllerType = IMMSEnums.ControllerType_e.ACC Then
                        ' This remapping only applies when the controller type is ACC, and it
                        ' changes the sensor object itself, not just the value that is sent.
                        If sn.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.ADM2 Then
                            'this seems sketchy in corefra
                            sn.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.Controller
                        End If
                    End If

                    ' The same structHWConfig is passed for every sensor, so each sensor's data
                    ' lands in the one structure sent below.
                    FillSensorConfiguration(sn, structHWConfig)

                Next

            End If

            ' eError is passed to the server but is not read afterwards; the Boolean result alone
            ' decides the outcome.
            Dim bolResult As Boolean = CommServer.SetControllerSensorConfiguration(CType(ctConfig.ControllerAddress, Short), structHWConfig, eError)

            If bolResult Then

                If ctConfig.Sensors.Count > 0 Then

                    For i = 0 To ctConfig.Sensors.Count - 1
                        Dim sn As SensorACC
                        sn = CType(ctConfig.Sensors.Item(i), SensorACC)
                        sn.SendSensor = False
                    Next

                End If
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Builds one sensor operation table with one row per program. Each row holds the action of
    ''' each of the four sensor inputs for that program. It is sent in one call, and
    ''' SendSensorOperation is cleared on every response only after success.
    ''' </summary>
    Private Function SyncSensorDefinitions(ByVal ctConfig As IMSCore.CoreFramework.ACCController) As Boolean
        Try
            Dim eError As AccCore.CommErrors
            Dim sensDef As AccCoreFramework.structSensorOperation
            Dim i As Integer


            ' Six slots, indices 0 to 5, so only ProgramIndex values 1 to 6 fit. Any other index
            ' throws, and the function returns False through the handler. Slots that no response
            ' touches keep their default values.
            ReDim sensDef.SensorAction(5)

            If ctConfig.Sensors.Count > 0 Then

                For i = 0 To ctConfig.Sensors.Count - 1
                    Dim sn As SensorACC
                    sn = CType(ctConfig.Sensors.Item(i), SensorACC)

                    ' The row is picked by the program index and not by where the response sits in
                    ' the collection. For example, a response for program 3 always writes slot 2.
                    ' A later response for the same program and input overwrites an earlier one.
                    For Each SR As ACCSensorResponse In sn.SensorResponses
                        'it is possible for something to get scrambled in the SensorsResponses
                        'we will always write to SensorAction based on the program 



                        sensDef.SensorAction(SR.Program.ProgramIndex - 1).ProgramNumber = CByte(SR.Program.ProgramIndex)

                        ' Only inputs 1 to 4 set an action. Any other input value still writes the
                        ' ProgramNumber of its row but sets no action.
                        Select Case SR.SensorInput
                            Case 1
                                sensDef.SensorAction(SR.Program.ProgramIndex - 1).Sensor1_Action = SR.ProgramResponse
                            Case 2
                                sensDef.SensorAction(SR.Program.ProgramIndex - 1).Sensor2_Action = SR.ProgramResponse
                            Case 3
                                sensDef.SensorAction(SR.Program.ProgramIndex - 1).Sensor3_Action = SR.ProgramResponse
                            Case 4
                                sensDef.SensorAction(SR.Program.ProgramIndex - 1).Sensor4_Action = SR.ProgramResponse
                        End Select


                    Next
                Next

            End If


            Dim bolResult As Boolean = CommServer.SetControllerSensorOperation(CType(ctConfig.ControllerAddress, Short), sensDef, eError)

            If bolResult Then

                If ctConfig.Sensors.Count > 0 Then

                    For i = 0 To ctConfig.Sensors.Count - 1
                        Dim sn As SensorACC
                        sn = CType(ctConfig.Sensors.Item(i), SensorACC)

                        For Each secondGuess As ACCSensorResponse In sn.SensorResponses
                            secondGuess.SendSensorOperation = False
                        Next

                    Next

                End If
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Builds the full program structure: header mode, schedule, no-water window, start times,
    ''' seasonal adjust, station runtimes and delay. It sends the structure with SetFCPProgram and
    ''' marks the program as Synchronized on success. The runtimes come from
    ''' Prg.GetAllRuntimesForMode(True), and their count sizes the runtime array.
    ''' </summary>
    Private Function SyncProgramData(ByVal Prg As IMSCore.CoreFramework.ACCProgram) As Boolean
        Try

            Dim aRuntimes As Runtimes
            Dim fcpPrg As AccCoreFramework.structFCPProgram
            ' intIndex starts at 0 and advances together with i in the start-time loop, so start
            ' time n goes to slot n.
            Dim i As Integer, intIndex As Integer
            Dim ct As CoreFramework.RuntimeBase

            aRuntimes = Prg.GetAllRuntimesForMode(True)

            If aRuntimes.Count > 0 Then
                ' With no runtimes, the array is still sized to one so that slot 0 can carry the
                ' placeholder entry written further down.
                fcpPrg = New AccCoreFramework.structFCPProgram(aRuntimes.Count)
            Else
                fcpPrg = New AccCoreFramework.structFCPProgram(1)
            End If


            fcpPrg.ProgramNo = CShort(Prg.ProgramIndex)

            ' Only Standard mode always sends the program's own overlap setting. In the other
            ' modes, the setting is sent unchanged only for program 6, and in some cases not even
            ' then. Every other case, including unknown modes, sends disabled.
            Select Case Prg.Controller.ControllerMode

                Case ControllerEmulation.ControllerMode_e.Standard

                    fcpPrg.Mode = Prg.ProgramStackOverlapSetting


                Case ControllerEmulation.ControllerMode_e.SmartstackProgram

                    ' In SmartstackProgram mode only program 6 keeps its overlap setting; programs
                    ' 1 to 5 are sent as disabled.
                    If Prg.ProgramIndex = 6 Then
                        fcpPrg.Mode = Prg.ProgramStackOverlapSetting
                    Else
                        fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.disabled
                    End If

                Case ControllerEmulation.ControllerMode_e.Smartstack

                    Select Case Prg.Controller.SmartstackSSGMode

                        Case ControllerEmulation.ACCSmartstackSSGMode_e.disabled, ControllerEmulation.ACCSmartstackSSGMode_e.SSGProgramParallel
                            'ssg is always last scheduled program
                            fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.disabled

                        ' For example, program 6 with overlap setting 0 is sent as disabled, and
                        ' with any other value it is sent as overlap, regardless of which nonzero
                        ' value it is.
                        Case ControllerEmulation.ACCSmartstackSSGMode_e.SSGProgramSerial

                            ' actually in this case 'Program6 is the SSG program
                            'it's last scheduled program with overlap

                            If Prg.ProgramIndex = 6 Then
                                If Prg.ProgramStackOverlapSetting = 0 Then
                                    fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.disabled
                                Else
                                    fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.overlap
                                End If
                            Else
                                'all other programs will behave like the base mode
                                fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.disabled
                            End If

                    End Select

                Case Else

                    fcpPrg.Mode = AccServerCore.AccCoreFramework.enumProgramMode.disabled

            End Select


            fcpPrg.IntervalLength = Prg.ProgramSchedule.IntervalLength
            fcpPrg.IntervalNextWater = Prg.ProgramSchedule.RemainingDay


            Select Case Prg.ProgramSchedule.SchedMode

                ' dayOfWeek is read with index 0 as Sunday through index 6 as Saturday, matching
                ' the seven day flags of the structure.
                Case IMMSEnums.ScheduleMode.Weekday
                    fcpPrg.SchedType = AccCoreFramework.enumScheduleType.DayOfWeek

                    fcpPrg.Sunday = Prg.ProgramSchedule.dayOfWeek(0)
                    fcpPrg.Monday = Prg.ProgramSchedule.dayOfWeek(1)
                    fcpPrg.Tuesday = Prg.ProgramSchedule.dayOfWeek(2)
                    fcpPrg.Wednesday = Prg.ProgramSchedule.dayOfWeek(3)
                    fcpPrg.Thursday = Prg.ProgramSchedule.dayOfWeek(4)
                    fcpPrg.Friday = Prg.ProgramSchedule.dayOfWeek(5)
                    fcpPrg.Saturday = Prg.ProgramSchedule.dayOfWeek(6)


                ' Both odd/even schedule modes share the day flags, which come from the first
                ' seven bits of the on/off pattern. The odd or even choice is then made from the
                ' mode itself.
                Case IMMSEnums.ScheduleMode.OddEvenXDay, IMMSEnums.ScheduleMode.OddEvenDay

                    fcpPrg.SchedType = AccCoreFramework.enumScheduleType.OddEven

                    Dim bitPattern As BitArray
                    bitPattern = Schedule.GetOnOffPatternAsBitArray(Prg.ProgramSchedule.OddEvenOnOffPattern)

                    fcpPrg.Sunday = bitPattern(0)
                    fcpPrg.Monday = bitPattern(1)
                    fcpPrg.Tuesday = bitPattern(2)
                    fcpPrg.Wednesday = bitPattern(3)
                    fcpPrg.Thursday = bitPattern(4)
                    fcpPrg.Friday = bitPattern(5)
                    fcpPrg.Saturday = bitPattern(6)

                    If Prg.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.OddEvenDay Then
                        fcpPrg.OddEven = AccCoreFramework.enumOddEvenType.EvenDays
                    ElseIf Prg.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.OddEvenXDay Then
                        fcpPrg.OddEven = AccCoreFramework.enumOddEvenType.OddDays
                    End If

                ' A schedule mode not listed in this Select leaves SchedType, the day flags and
                ' OddEven at their defaults.
                Case IMMSEnums.ScheduleMode.Interval

                    fcpPrg.SchedType = AccCoreFramework.enumScheduleType.Interval

                    Dim bitPattern As BitArray
                    ' Interval schedules use their own on/off pattern, not the odd/even one, and
                    ' the bits are read in the same Sunday-to-Saturday order.
                    bitPattern = Schedule.GetOnOffPatternAsBitArray(Prg.ProgramSchedule.IntervalOnOffPattern)

                    fcpPrg.Sunday = bitPattern(0)
                    fcpPrg.Monday = bitPattern(1)
                    fcpPrg.Tuesday = bitPattern(2)
                    fcpPrg.Wednesday = bitPattern(3)
                    fcpPrg.Thursday = bitPattern(4)
                    fcpPrg.Friday = bitPattern(5)
                    fcpPrg.Saturday = bitPattern(6)
                    'for interval also set the 
                    Select Case Prg.ProgramSchedule.IntervalOddEvenExclusion
                        ' An exclusion value not matched here leaves OddEven at its default.
                        Case IMMSEnums.OddEvenDayExclusion.UseNoCalendar
                            fcpPrg.OddEven = AccServerCore.AccCoreFramework.enumOddEvenType.None
                        Case IMMSEnums.OddEvenDayExclusion.UseEvenDays
                            fcpPrg.OddEven = AccServerCore.AccCoreFramework.enumOddEvenType.EvenDays
                        Case IMMSEnums.OddEvenDayExclusion.UseOddDays
                            fcpPrg.OddEven = AccServerCore.AccCoreFramework.enumOddEvenType.OddDays
                    End Select


            End Select

            ' Window times are sent as minutes after midnight; for example, 22:30 becomes 1350.
            ' When the window is not in use, both ends are sent as 65535.
            If Prg.NonWaterWindowACC.InUse Then
                fcpPrg.NoWaterWindowEnd = Prg.NonWaterWindowACC.EndTime.TimeOfDay.TotalMinutes
                fcpPrg.NoWaterWindowStart = Prg.NonWaterWindowACC.StartTime.TimeOfDay.TotalMinutes
            Else
                fcpPrg.NoWaterWindowEnd = 65535
                fcpPrg.NoWaterWindowStart = 65535
            End If

            For i = 0 To Prg.ProgramStartTimes.Count - 1
                Dim st As ControllerEmulation.StartTime
                st = CType(Prg.ProgramStartTimes(i), ControllerEmulation.StartTime)

                ' TimeValue parses the start time string, so a value such as 6:15 AM is sent as
                ' 375. An OFF start is sent with its flag set and time 0, and it still takes up
                ' its slot.
                If Not st.IsOFF Then
                    fcpPrg.ProgramStarts(intIndex).StartIsOff = False
                    fcpPrg.ProgramStarts(intIndex).StartTime = TimeValue(st.StartTime).TimeOfDay.TotalMinutes
                Else
                    fcpPrg.ProgramStarts(intIndex).StartIsOff = True
                    fcpPrg.ProgramStarts(intIndex).StartTime = 0
                End If
                intIndex += 1
            Next

            ' When the program follows the global setting, 999 is sent in place of a percentage.
            ' Otherwise the program's own value is converted to an integer.
            fcpPrg.UseGlobalSeasonalAdjust = Prg.SeasonAdjustMode = IMMSEnums.ACCSeasonAdjustMode.GlobalSetting

            If fcpPrg.UseGlobalSeasonalAdjust Then
                fcpPrg.SeasonAdjust = 999
            Else
                fcpPrg.SeasonAdjust = CInt(Prg.SeasonAdjust)
            End If

            If aRuntimes.Count > 0 Then
                'there are runtimes
                For i = 0 To aRuntimes.Count - 1
                    ct = aRuntimes.Item(i)
                    'mod proxy do we send objs or runtimes
                    'sync on the 484 side sends objects
                    If TypeOf ct.StationDevice Is CoreFramework.SSG Then
                        fcpPrg.ProgramRuntimes(i).Number = ct.StationDevice.LocalID
                        If ct.Duration > 21600 Then
                            fcpPrg.ProgramRuntimes(i).Runtime = 21600
                        Else
                            fcpPrg.ProgramRuntimes(i).Runtime = ct.Duration
                        End If
                        fcpPrg.ProgramRuntimes(i).IsSSG = True

                    Else
                        fcpPrg.ProgramRuntimes(i).Number = ct.StationDevice.LocalID
                        If ct.Duration > 21600 Then
                            fcpPrg.ProgramRuntimes(i).Runtime = 21600
                        Else
                            fcpPrg.ProgramRuntimes(i).Runtime = ct.Duration
                        End If
                        fcpPrg.ProgramRuntimes(i).IsSSG = False
                    End If
                Next
            Else
                'there is no device no 0  the controller will take it as no data
                fcpPrg.ProgramRuntimes(0).Number = 1
                fcpPrg.ProgramRuntimes(0).Runtime = 0
                fcpPrg.ProgramRuntimes(0).IsSSG = False

            End If

            fcpPrg.StationAdvanceDelay = Prg.StationDelay

            ' The error argument is passed as Nothing, so only the Boolean result is checked.
            Dim bolResult As Boolean = CommServer.SetFCPProgram(CType(Prg.Controller.ControllerAddress, Short), fcpPrg, Nothing)

            If bolResult Then
                ' Clearing both send flags and setting the status to Synchronized happens only on
                ' success, so a failed send keeps the program pending.
                Prg.SendRuntimes = False
                Prg.SendHeader = False
                Prg.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Synchronized
                Return True
            Else
                Return False

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends a custom manual program as an event list. The program slot on the controller is first
    ''' reset to defaults and then rewritten with SetCustomManual. Without events, only the reset is
    ''' done.
    ''' </summary>
    Private Function SyncCustomManualProgramData(ByVal cmProgram As IMSCore.CoreFramework.CustomManual) As Boolean
        Try

            Dim cpEvent As CoreFramework.CustomManualEvent
            Dim i As Integer
            Dim hwProgram As AccServerCore.AccCoreFramework.structCustomManual
            Dim stnNo As Short

            ' The hardware program number is the LocalID converted to a byte, so it must fit the
            ' range 0 to 255.
            hwProgram.ProgramNo = CByte(cmProgram.LocalID)
            hwProgram.UseCycleSoak = cmProgram.UseStationCycleAndSoak
            ' Left is applied before Trim, so the name is cut to 12 characters first and trimmed
            ' after. For example, "  Front Lawn Zone" becomes "Front Lawn".
            hwProgram.Name = Trim(Left(cmProgram.Name, 12))
            hwProgram.SafeName = cmProgram.SafeName

            If cmProgram.CustomManualEvents.Count > 0 Then
                ReDim hwProgram.EventData(cmProgram.CustomManualEvents.Count - 1)
            Else
                ' The slot number is 20 plus the zero-based program number. For example, LocalID 1
                ' resets slot 20 and LocalID 3 resets slot 22. The result of this reset alone is
                ' returned, and no event data is sent.
                If CommServer.ResetProgramDefaults(CType(cmProgram.Controller.ControllerAddress, Short), CByte(20 + (cmProgram.LocalID - 1)), Nothing) Then
                    Return True
                Else
                    Return False
                End If

            End If

            If cmProgram.CustomManualEvents.Count > 0 Then
                For i = 0 To cmProgram.CustomManualEvents.Count - 1
                    cpEvent = cmProgram.CustomManualEvents.Item(i)

                    ' A Nothing event is skipped, and its entry keeps the default values of the
                    ' structure.
                    If cpEvent IsNot Nothing Then
                        'be sure the HW program delay flag reflects the DTD delay flag
                        hwProgram.EventData(i).IsDelay = cpEvent.EventType = CustomManualEvent.EnumCustomManualEventType.cmetDelay
                        hwProgram.EventData(i).IsSSG = cpEvent.EventType = CustomManualEvent.EnumCustomManualEventType.cmetSSG
                        hwProgram.EventData(i).RunTime = cpEvent.Runtime

                        ' Station numbers are sent zero-based, so station LocalID 5 is sent as 4.
                        ' An event with a runtime but no station is sent as 245 if it is a delay.
                        ' Otherwise it is sent as 255 with its runtime forced to 0, the same as
                        ' any event whose runtime is zero or negative.
                        If cpEvent.Runtime > 0 Then
                            If cpEvent.StationDevice IsNot Nothing Then
                                stnNo = CShort(cpEvent.StationDevice.LocalID - 1)
                            Else
                                If hwProgram.EventData(i).IsDelay = True Then
                                    stnNo = 245
                                Else
                                    stnNo = 255
                                    hwProgram.EventData(i).RunTime = 0
                                End If
                            End If
                        Else
                            stnNo = 255
                            hwProgram.EventData(i).RunTime = 0
                        End If
                        hwProgram.EventData(i).StationNo = stnNo


                    End If
                Next
            End If

            'turn off custommanual event
            If CommServer.ResetProgramDefaults(CType(cmProgram.Controller.ControllerAddress, Short), CByte(20 + (cmProgram.LocalID - 1)), Nothing) Then

                ' SetCustomManual is only tried after the reset succeeds, and a failure of either
                ' call returns False.
                If CommServer.SetCustomManual(CType(cmProgram.Controller.ControllerAddress, Short), hwProgram, Nothing) Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False

            End If


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    Private Function SyncControllerAlarmConfig(ByVal ctConfig As IMSCore.CoreFramework.ACCController) As Boolean
        Try

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads the communication module version and then the controller version into tVersion,
    ''' showing both when bShowMSG is True. It returns True only when both reads succeed, except in
    ''' the early exits for demo and direct mode.
    ''' </summary>
    Private Function SyncVersion(ByVal cAddress As Integer, ByRef tVersion As AccCoreFramework.structVersion, Optional ByVal bShowMSG As Boolean = True) As Boolean
        Try
            Dim blnSuccess As Boolean
            Dim sModel As String
            Dim bolResult As Boolean
            Dim strHardwareVersion As String
            Dim strEngineeringRevision As String
            Dim strCombinedVersion As String
            Dim comVersion As AccCoreFramework.structVersion

            ' In demo mode every address other than 1 is refused with a message and returns False.
            If ApplicationFeaturesManager.IsDemo Then
                'demo does not have a communication module
                If Not cAddress = 1 Then
                    UpdateGUI(GenericCommManager.I18n.GetString("SYNC_DEMOMOD_757"), GenericCommManager.mdlDeclarations.CommMSGType_e.Communication, Nothing, Nothing, True)
                    Return False
                End If
            End If

            ' In direct mode the function returns True before any query, so tVersion is left as
            ' the caller passed it.
            If DirectMode Then Return True

            bolResult = CommServer.GetComModuleVersion(CType(cAddress, Short), comVersion)

            ' When the module read fails, blnSuccess is still False, so the function skips the
            ' controller read and returns False.
            If Not bolResult Then
                If Not CommServer.LoopBackDeviceDetected Then
                    'don't send this message if a loopback device is detected.
                    UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_COMMMOD_759"), cAddress), GenericCommManager.mdlDeclarations.CommMSGType_e.Communication, Nothing, Nothing, False)
                End If
            Else
                If bShowMSG Then
                    ' A dot goes after the first digit, so firmware 215 is shown as "2.15" and a
                    ' single digit such as 5 is shown as "5.".
                    strHardwareVersion = CStr(comVersion.FirmwareVersion)

                    strHardwareVersion = strHardwareVersion.Insert(1, ".")
                    ' The hardware parts are zero-padded to two and three digits; for example, 1,
                    ' 2 and 7 give "1.02.007".
                    strCombinedVersion = CStr(comVersion.HVerH) & "." & Format(comVersion.HVerL, "00") & "." & Format(comVersion.HEng, "000")
                    ' The revision is divided by 1000, formatted with three decimals, and only the
                    ' last three characters are kept. For example, 45 gives "0.045" and then
                    ' "045".
                    strEngineeringRevision = Right(Format(comVersion.EngineeringRevision / 1000, "N3"), 3)

                    ' Models 0 to 9 map to fixed labels padded to 16 characters; any other model
                    ' leaves sModel as Nothing in the message.
                    Select Case comVersion.Model
                        Case 0
                            sModel = "ACC-COM-HWR     "
                        Case 1
                            sModel = "ACC-COM-POTS    "
                        Case 2
                            sModel = "ACC-COM-GSM     "
                        Case 3
                            sModel = "ACC-COM-GSM-E   "
                        Case 4
                            sModel = "ACC-COM-GPRS    "
                        Case 5
                            sModel = "ACC-COM-GPRS-E  "
                        Case 6
                            sModel = "ACC-COM-LAN-II  "
                        Case 7
                            sModel = "ACC-COM-LAN-I   "
                        Case 8
                            sModel = "ACC-P2P-GPRS    "
                        Case 9
                            sModel = "ACC-P2P-GPRS-E  "
                    End Select

                    UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_0VERSIO_762"), sModel, strHardwareVersion, strEngineeringRevision), GenericCommManager.mdlDeclarations.CommMSGType_e.Information, Nothing, Nothing, False)

                    ' A hardware version of all zeros is reported with its own message instead of
                    ' a formatted version.
                    If (comVersion.HVerH = 0 And comVersion.HVerL = 0 And comVersion.HEng = 0) Then
                        UpdateGUI(GenericCommManager.I18n.GetString("SYNC_ACCHWIM_761"), GenericCommManager.mdlDeclarations.CommMSGType_e.Information, Nothing, Nothing, False)
                    Else
                        UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_ACCHWIM_766"), strCombinedVersion), GenericCommManager.mdlDeclarations.CommMSGType_e.Information, Nothing, Nothing, False)
                    End If
                End If


                ' tVersion is filled by the server here, ByRef, and is shown through SYNC_VERSION
                ' only after a successful read and only when bShowMSG is True.
                If CommServer.GetVersion(CType(cAddress, Short), tVersion, Nothing) Then
                    blnSuccess = True
                Else
                    blnSuccess = False
                End If

                If Not blnSuccess Then
                    UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_COMMMOD_759"), cAddress), GenericCommManager.mdlDeclarations.CommMSGType_e.Communication, Nothing, Nothing, False)
                    Return False
                End If

                If bShowMSG Then
                    SYNC_VERSION(tVersion)
                End If

            End If
            Return blnSuccess
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function


    Public Function MuteController(ByVal cAddress As Integer, Optional ByRef errStatus As AccCoreFramework.AccCore.CommErrors = Nothing) As Boolean
        Try
            Return True

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Private Function IsValidSiteForUpload(ByVal ct As IMSCore.CoreFramework.ControllerBase) As Boolean
        Try

            ' Only a controller of no type is refused; any other type passes, and a null controller
            ' throws and returns False.
            If ct.ControllerType = IMMSEnums.ControllerType_e.None Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Passes the test straight to CommServer and returns its result along with the ByRef port and
    ''' modem states. When CommServer is Nothing, the function ends without a Return and gives
    ''' False, and the ByRef values are left unchanged.
    ''' </summary>
    Public Function ModemTest(ByVal intPortNum As Integer, ByRef ePortState As ComPortResponse, ByRef eModemResponse As ModemResponses, Optional ByVal blnClosePort As Boolean = True, Optional ByVal iBaudRate As Integer = 19200) As Boolean
        Try

            If CommServer IsNot Nothing Then
                Return CommServer.ModemTest(intPortNum, ePortState, eModemResponse, blnClosePort, iBaudRate)
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

End Class
