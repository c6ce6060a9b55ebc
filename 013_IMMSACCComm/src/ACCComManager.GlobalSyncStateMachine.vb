' Pushes the PC's copy of an ACC controller's configuration to the controller through CommServer,
' one command per kind of setting: system globals with the PC clock, contact lines, station
' groups, station parameters, program names, pump and master valve settings, seasonal adjust and
' the flow sensor. Each sending routine builds a framework struct from the ACCController object
' and sends it to ControllerAddress. On success it clears the matching Send flag, so the same data
' is not sent again; on failure the flag stays set. The ControllerHas/With functions scan those
' same flags so a caller can tell whether anything is pending. Every routine's outer Catch passes
' the exception to mUnknownExceptionHandler, and the function then returns its type's default
' value.
Imports System.Text
Imports System.Net.Sockets
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSTools
Imports IMSCore.CoreFramework

Partial Public Class ACCComManager
    Implements IACCComServer

#Region "Member Variables"
    ''' <summary>
    ''' Server firmware version read by GlobalSYNCStateMachine; its FirmwareVersion decides whether
    ''' the time-window and clock-shift rules apply.
    ''' </summary>
    Private _accServerFWVer As AccServerCore.AccCoreFramework.structVersion
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Sends the system globals with the current PC time, making up to three attempts. Each attempt
    ''' rebuilds the struct from a fresh Now. The result is OK on the first NoError reply,
    ''' InvalidTimeForFPVer when the clock falls in a blocked window, and Failed on a
    ''' hardware/firmware mismatch or after three failed attempts.
    ''' </summary>
    Private Function GlobalSYNCStateMachine(ByVal acc As ACCController) As SendGlobalsResult
        Dim globalParams As AccServerCore.AccCoreFramework.structEventModeGlobals
        Dim retCode As AccServerCore.AccCoreFramework.AccCore.CommErrors
        Dim returnResult As Boolean = False
        Dim i As Integer
        Dim dtPCTime As Date = Nothing

        ' CommServer's own retry count is saved here and forced to 1 inside the loop, so the three
        ' iterations are the only retries; Finally restores it on every exit path, including early
        ' Returns and exceptions.
        Dim retryCountOld As Integer = CommServer.CommRetries
        Dim minute As Integer
        Dim second As Integer

        Try
            CommServer.CommRetries = 1
            For i = 1 To 3

                Dim nowPCTime As Date = Now

                With nowPCTime
                    Dim nowTime2 As TimeSpan = nowPCTime.TimeOfDay

                    ' The two windows are inclusive: 09:58:59 to 10:59:59 and 19:58:59 to
                    ' 20:59:59. For example, 10:30:00 is 37800 s, which lies between 35939 s and
                    ' 39599 s and so is rejected.
                    Dim invalidStartTime As TimeSpan = New TimeSpan(9, 58, 59)
                    Dim invalidStopTime As TimeSpan = New TimeSpan(10, 59, 59)
                    Dim invalidStart2Time As TimeSpan = New TimeSpan(19, 58, 59)
                    Dim invalidStop2Time As TimeSpan = New TimeSpan(20, 59, 59)

                    dtPCTime = nowPCTime

                    globalParams = New AccServerCore.AccCoreFramework.structEventModeGlobals

                    Select Case _accServerFWVer.FirmwareVersion

                        ' The window check and the clock shifts below apply only to these four
                        ' firmware versions; any other version sends the unmodified PC time.
                        Case 300, 301, 310, 311

                            If ((nowTime2.TotalSeconds >= invalidStartTime.TotalSeconds And nowTime2.TotalSeconds <= invalidStopTime.TotalSeconds) Or (nowTime2.TotalSeconds >= invalidStart2Time.TotalSeconds And nowTime2.TotalSeconds <= invalidStop2Time.TotalSeconds)) Then
                                ' This returns at once without further attempts. returnResult is
                                ' still False here, so Finally posts no sync message.
                                Return SendGlobalsResult.InvalidTimeForFPVer
                            Else
                                minute = .TimeOfDay.Minutes
                                second = .TimeOfDay.Seconds

                                ' Both shifts build on each other: the minute shift starts from
                                ' nowPCTime, and the second shift starts from its result. For
                                ' example, 14:26:42 becomes 14:27:42 for minute 26, then 14:27:43
                                ' for second 42.
                                Select Case minute
                                    Case 10, 26, 42, 58
                                        dtPCTime = .AddMinutes(1)
                                End Select

                                Select Case second
                                    Case 10, 26, 42, 58
                                        dtPCTime = dtPCTime.AddSeconds(1)
                                End Select
                            End If
                    End Select

                    'Update the PC times
                    globalParams.CurrentDate = dtPCTime

                    ' Everything from here to the send is rebuilt on every attempt; only
                    ' CurrentDate and TwentyFourHourMode come from the PC, and the remaining
                    ' values come from the controller object or are fixed.
                    globalParams.DayChangeHour = 0
                    globalParams.FCPDayChangeHour = 0
                    globalParams.TwentyFourHourMode = Is24HourFormat()

                    ' Units outside these four leave UseMetric at the value the fresh struct
                    ' starts with.
                    Select Case acc.WaterFlowUnits
                        Case WaterFlowSetting_e.GPM, WaterFlowSetting_e.GPH
                            globalParams.UseMetric = False    'Flow units are imperial
                        Case WaterFlowSetting_e.LPM, WaterFlowSetting_e.M3PH
                            globalParams.UseMetric = True     'Flow units are metric
                    End Select

                    globalParams.UseDaylightSaving = acc.UseDaylightSavings

                    'Always switch off event mode flag when GLBS is sent.
                    globalParams.UseEventMode = False
                    globalParams.CurrentETAPDay = 1
                    globalParams.MaxETAPDay = 3
                    globalParams.ResponseMode = AccServerCore.AccCoreFramework.enumResponseMode.ModeFixThenFix
                    globalParams.ReportInterval = 3

                    globalParams.GlobalSeasonalAdjust = acc.SeasonAdjust

                    'Smartstack
                    globalParams.SSGThreshold = acc.SmartstackSSGMode 'SSG threshold to be used when station is in cross mode
                    globalParams.StackThreshold = acc.SmartStackProgrammableStations 'Programmable Stations threshold to be used when station is in cross mode
                    'Mode to be used when station is in cross mode
                    Select Case acc.ControllerMode
                        ' The controller mode is mapped number for number (0, 1, 2) into the
                        ' framework enum; any other mode leaves StackMode at the struct's starting
                        ' value.
                        Case CType(0, ControllerMode_e)
                            globalParams.StackMode = CType(0, AccServerCore.AccCoreFramework.enumControllerMode)
                        Case CType(1, ControllerMode_e)
                            globalParams.StackMode = CType(1, AccServerCore.AccCoreFramework.enumControllerMode)
                        Case CType(2, ControllerMode_e)
                            globalParams.StackMode = CType(2, AccServerCore.AccCoreFramework.enumControllerMode)
                    End Select
                    ' retCode is reset before each call, so a code left from an earlier attempt
                    ' cannot be read as this attempt's reply.
                    retCode = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError

                    ' The Boolean result and retCode are judged separately. A True call with a
                    ' non-NoError code counts as a failed attempt and lets the loop try again. A
                    ' False call ends with Failed only on the third attempt.
                    If CommServer.SetSystemGlobals(acc.ControllerAddress, globalParams, retCode) Then
                        Select Case retCode
                            Case AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError
                                returnResult = True
                            Case AccServerCore.AccCoreFramework.AccCore.CommErrors.HW_FW_Mismatch
                                Return SendGlobalsResult.Failed
                            Case Else
                                returnResult = False
                        End Select
                    Else
                        Select Case retCode
                            Case AccServerCore.AccCoreFramework.AccCore.CommErrors.HW_FW_Mismatch
                                Return SendGlobalsResult.Failed
                        End Select
                        returnResult = False

                        If i = 3 Then
                            Return SendGlobalsResult.Failed
                        End If
                    End If

                    If returnResult Then
                        Return SendGlobalsResult.OK
                    End If

                End With
            Next i
            ' This is reached when all three calls returned True but never with NoError.
            Return SendGlobalsResult.Failed
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            CommServer.CommRetries = retryCountOld

            ' The sync message is posted only on the OK path and shows dtPCTime, which is the
            ' possibly shifted time that was actually sent.
            If returnResult = True Then
                UpdateGUI(String.Format(I18n.GetString("SYNC_PCTIMES_751"), dtPCTime.ToString), CommMSGType_e.Operation, Nothing, Nothing, False)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sends the four contact lines only when SendContactInfo is set; otherwise it reports success
    ''' without contacting the controller. The flag is cleared only after a successful send.
    ''' </summary>
    Private Function SendContactsState(ByVal o As ACCController) As Boolean
        Try
            If Not o.SendContactInfo Then
                Return True
            End If

            Dim contactInfo As New AccServerCore.AccCoreFramework.structContactInformation
            ' Each line is cut to its first 20 characters before it goes into the struct.
            contactInfo.Line1 = Left(o.ContactInfo(0), 20)
            contactInfo.Line2 = Left(o.ContactInfo(1), 20)
            contactInfo.Line3 = Left(o.ContactInfo(2), 20)
            contactInfo.Line4 = Left(o.ContactInfo(3), 20)

            If CommServer.SetContactInformation(o.ControllerAddress, contactInfo, 0) Then
                o.SendContactInfo = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends every station group of a SmartStack controller in one command. For any other
    ''' controller mode, Exit Function returns False, the Boolean default, without sending. With no
    ''' groups it returns True and sends nothing.
    ''' </summary>
    Private Function GetSSG(ByVal o As ACCController, Optional ByVal immediateSend As Boolean = False) As Boolean
        Try
            If o.ControllerMode <> ControllerMode_e.SmartStack Then
                Exit Function
            End If

            Dim ssgParams As AccServerCore.AccCoreFramework.structSSGParameters
            ssgParams = New AccServerCore.AccCoreFramework.structSSGParameters
            Dim i As Integer
            ' The untyped SSGList is copied into a typed list, so the same groups are both sent
            ' and later have their flags cleared.
            Dim sc As New List(Of SSG)
            For i = 0 To o.SSGList.Count - 1
                Dim scs As SSG = CType(o.SSGList.Item(i), SSG)
                sc.Add(scs)
            Next

            Dim arrayIndex As Short = 0
            Dim stationIndex As Short = 1

            If sc.Count >= 1 Then
                ssgParams.SSG = New AccServerCore.AccCoreFramework.structSingleSSG(sc.Count - 1) {}
                ' CByte limits the count to 255; more groups overflow, and the outer Catch handles
                ' the exception.
                ssgParams.Count = CByte(ssgParams.SSG.Length)

                For Each ssg As SSG In sc

                    ssgParams.SSG(arrayIndex).Name = ssg.Name
                    ' SafeName pads LocalID to three digits; for example, LocalID 7 gives "SSG
                    ' 007".
                    ssgParams.SSG(arrayIndex).SafeName = "SSG " & Format(ssg.LocalID, "000")
                    ssgParams.SSG(arrayIndex).Number = CByte(ssg.LocalID)
                    ssgParams.SSG(arrayIndex).CycleTime = ssg.CycleTime
                    ssgParams.SSG(arrayIndex).SoakTime = ssg.SoakTime

                    ' Every slot starts at 256. Only Station1 to Station4 are filled from the
                    ' group: an ACC station group runs at most four stations together (the station
                    ' settings screen refuses a fifth, the read-back takes four), so Station5 to
                    ' Station8 stay 256.
                    ssgParams.SSG(arrayIndex).Station1 = 256
                    ssgParams.SSG(arrayIndex).Station2 = 256
                    ssgParams.SSG(arrayIndex).Station3 = 256
                    ssgParams.SSG(arrayIndex).Station4 = 256
                    ssgParams.SSG(arrayIndex).Station5 = 256
                    ssgParams.SSG(arrayIndex).Station6 = 256
                    ssgParams.SSG(arrayIndex).Station7 = 256
                    ssgParams.SSG(arrayIndex).Station8 = 256

                    stationIndex = 1
                    If ssg.Count > 0 Then
                        ' Member stations fill the slots in order with their LocalID. A fifth or
                        ' later member matches no Case and is skipped, but stationIndex still
                        ' advances.
                        For i = 0 To ssg.Count - 1
                            Dim s As Station
                            s = ssg.Item(i)
                            Select Case stationIndex
                                Case 1

                                    ssgParams.SSG(arrayIndex).Station1 = s.LocalID
                                Case 2

                                    ssgParams.SSG(arrayIndex).Station2 = s.LocalID
                                Case 3

                                    ssgParams.SSG(arrayIndex).Station3 = s.LocalID
                                Case 4

                                    ssgParams.SSG(arrayIndex).Station4 = s.LocalID
                            End Select
                            stationIndex += 1
                        Next i
                    End If
                    arrayIndex += 1
                Next

                Dim ssgRetCode As AccServerCore.AccCoreFramework.AccCore.CommErrors

                ' This inner Try turns any exception from the send into a plain False without
                ' reporting it, so it never reaches the outer handler.
                Try
                    Dim bRet As Boolean = CommServer.SetSSGParameters(o.ControllerAddress, ssgParams, ssgRetCode)
                    If bRet Then
                        ' A True reply carrying a non-zero error code is still a failure: it is
                        ' shown as a warning and the flags stay set.
                        If ssgRetCode <> 0 Then
                            UpdateGUI(String.Format(I18n.GetString("SYNC_ERRORSE_752"), ssgRetCode.ToString), CommMSGType_e.Warning, o.Site, o, False)
                            Return False
                        End If

                        ' The SendSSGParameters flags are cleared only after a clean reply, so a
                        ' failed send leaves every group pending.
                        For Each ssg As SSG In sc
                            ssg.SendSSGParameters = False
                        Next
                        Return True
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends, in a single command, only those stations that have SendStationParameters set. It
    ''' returns True without sending when none are flagged, and returns the send result otherwise.
    ''' </summary>
    Private Function SetStationParametersCommand(ByVal o As ACCController, Optional ByVal immediateSend As Boolean = False) As Boolean

        'Create a station parameters record for the entire controller in one hit and send
        Try
            Dim stParams As AccServerCore.AccCoreFramework.structStationParameters
            stParams = New AccServerCore.AccCoreFramework.structStationParameters

            Dim arrayIndex As Integer

            Dim i As Integer
            Dim sc As New List(Of StationACC)
            Dim stationsInController As Int16 = CType(o.StationCount, Short)

            ' A mismatch between the controller's station count and the list length is only logged
            ' at debug level. The loop then uses the smaller of the two, so it never indexes past
            ' the list.
            If stationsInController <> o.StationList.Count Then
                UpdateGUI(String.Format(I18n.GetString("SYNC_STATION_753"), stationsInController), CommMSGType_e.Debug, o.Site, o, False)
                UpdateGUI(String.Format(I18n.GetString("SYNC_STATION_754"), o.StationList.Count), CommMSGType_e.Debug, o.Site, o, False)
            End If

            If stationsInController > o.StationList.Count Then stationsInController = CType(o.StationList.Count, Short)

            For i = 0 To stationsInController - 1
                Dim s As StationACC = CType(o.StationList.Item(i), StationACC)

                If s.SendStationParameters Then
                    sc.Add(s)
                End If
            Next

            If sc.Count >= 1 Then
                stParams.Station = New AccServerCore.AccCoreFramework.structSingleStationParameters(sc.Count - 1) {}
                For Each s As StationACC In sc

                    ' arrayIndex starts at 0 and rises once per collected station, so this guard
                    ' keeps writes inside the array sized from sc.Count.
                    If Not arrayIndex <= sc.Count - 1 Then
                        Exit For
                    End If

                    stParams.Station(arrayIndex).CycleTime = CType(s.CycleTime, Short)
                    stParams.Station(arrayIndex).SoakTime = CType(s.SoakTime, Short)

                    'ACC sometimes can't handle large flowSensingDelay values
                    Dim max_SFDelay As Integer

                    ' The delay limit depends on the firmware reported in ControllerGlobals: 5999
                    ' for version 400 and above, 599 otherwise or when no globals have been read
                    ' yet.
                    If Not o.ControllerGlobals Is Nothing Then
                        Dim master As AccServerCore.AccCoreFramework.structEventModeGlobals = CType(o.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals)

                        If master.FirmwareVersion >= 400 Then
                            'for station delay time that higher FW version can support.
                            max_SFDelay = 5999
                        Else
                            max_SFDelay = 599
                        End If
                    Else
                        max_SFDelay = 599
                    End If

                    ' The clamp is written back to the station object, so the PC model keeps the
                    ' value actually sent. For example, 700 on firmware 350 becomes 599.
                    If s.FlowAlarmDelay > max_SFDelay Then
                        s.FlowAlarmDelay = max_SFDelay
                    End If

                    stParams.Station(arrayIndex).FlowDelay = CType(s.FlowAlarmDelay, Short)
                    stParams.Station(arrayIndex).IsFlowLearned = True

                    ' With the flow column locked, each station is sent as LearnUnDef with a fixed
                    ' flow of 10 instead of its own figures.
                    If o.FlowColumnLocked Then
                        stParams.Station(arrayIndex).UseLearnedFlow = AccServerCore.AccCoreFramework.enumLearnedFlow.LearnUnDef
                        stParams.Station(arrayIndex).LearnedFlow = 10
                    Else
                        ' Flow is sent in tenths: a WaterFlow of 2.5 goes as 25.
                        stParams.Station(arrayIndex).LearnedFlow = CInt(s.WaterFlow * 10)
                        stParams.Station(arrayIndex).UseLearnedFlow = CType(s.FlowDesignation, AccServerCore.AccCoreFramework.enumLearnedFlow)

                        ' A LearnNormal station must not carry a zero or negative flow. It is
                        ' raised to 1, and the model is set to 0.1 so that it still equals one
                        ' tenth of the sent value.
                        If stParams.Station(arrayIndex).UseLearnedFlow = AccServerCore.AccCoreFramework.enumLearnedFlow.LearnNormal AndAlso stParams.Station(arrayIndex).LearnedFlow <= 0 Then
                            stParams.Station(arrayIndex).LearnedFlow = 1
                            s.WaterFlow = 0.1F
                        End If
                    End If

                    stParams.Station(arrayIndex).MaxOverflowPercentage = CType(s.FlowLimitPercentage, Short)

                    stParams.Station(arrayIndex).Name = s.Name
                    stParams.Station(arrayIndex).SafeName = "STATION " & Format(CType(s.LocalID, Int32), "000")
                    stParams.Station(arrayIndex).Number = CType(s.LocalID, Int32)
                    ' UsePump1 follows MasterValve, and UsePump2 follows MasterValve2.
                    stParams.Station(arrayIndex).UsePump1 = IIf(s.MasterValve = False, False, True)
                    stParams.Station(arrayIndex).UsePump2 = s.MasterValve2

                    arrayIndex += 1
                Next

                Dim retCode As AccServerCore.AccCoreFramework.AccCore.CommErrors

                Dim bRet As Boolean = CommServer.SetStationParameters(o.ControllerAddress, stParams, retCode)
                ' A non-zero retCode overrides a True reply, so the stations stay flagged and are
                ' warned about.
                If retCode <> 0 Then
                    UpdateGUI(String.Format(I18n.GetString("SYNC_STATION_755"), retCode.ToString), CommMSGType_e.Warning, o.Site, o, False)
                    bRet = False
                End If

                If bRet Then
                    'Mark stations as done
                    UpdateGUI(I18n.GetString("SYNC_STATION_756"), CommMSGType_e.Operation, o.Site, o, False)

                    For Each s As StationACC In sc
                        s.SendStationParameters = False
                    Next
                End If
                Return bRet
            Else
                Return True
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True at the first program that needs its runtimes or header sent, and False for an
    ''' empty list or when none do.
    ''' </summary>
    Private Function ControllerHasProgramsToSend(ByVal o As ControllerBase) As Boolean
        Try
            Dim p As ProgramBase
            For Each p In o.ProgramsList
                If (p.SendRuntimes Or p.SendHeader) Then Return True
            Next
            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns True at the first station still flagged for a parameter send, and False when none
    ''' are.
    ''' </summary>
    Private Function ControllerWithStationsToSend(ByVal o As ControllerBase) As Boolean
        Try
            Dim s As Station
            For Each s In o.StationList
                If s.SendStationParameters Then Return True
            Next
            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True at the first station group still flagged for sending, and False when none are.
    ''' </summary>
    Private Function ControllerWithSSGSToSend(ByVal o As ACCController) As Boolean
        Try
            Dim ssg As SSG
            For Each ssg In o.SSGList
                If ssg.SendSSGParameters Then Return True
            Next
            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends the names of all programs in one command, whatever their flags. An empty program list
    ''' still sends a zero count with a zero-length array.
    ''' </summary>
    Private Function SetProgramNamesCommand(ByVal o As ACCController) As Boolean
        Try
            Dim progNames As AccServerCore.AccCoreFramework.structProgramNames
            progNames = New AccServerCore.AccCoreFramework.structProgramNames

            Dim arrayIndex As Integer
            Dim p As ACCProgram
            Dim i As Integer
            ' CByte limits the count to 255 programs; more overflow into the outer Catch.
            progNames.Count = CByte(o.ProgramsList.Count)
            progNames.ProgNames = New AccServerCore.AccCoreFramework.structProgName(o.ProgramsList.Count - 1) {}
            If o.ProgramsList.Count > 0 Then
                For i = 0 To o.ProgramsList.Count - 1
                    p = CType(o.ProgramsList.Item(i), ACCProgram)
                    progNames.ProgNames(arrayIndex).ProgName = p.ProgramName
                    progNames.ProgNames(arrayIndex).SafeName = p.SafeName
                    ' ProgramIndex is 1-based and the controller number 0-based; program 1 is sent
                    ' as 0.
                    progNames.ProgNames(arrayIndex).ProgNo = p.ProgramIndex - 1
                    arrayIndex += 1
                Next
            End If

            Dim bRet As Boolean = CommServer.SetProgramNames(o.ControllerAddress, progNames, 0)
            If bRet Then
                ' On success every program has its name flag cleared and is marked Retrieving, so
                ' its data is expected to be read back afterwards.
                For Each prog As ProgramBase In o.ProgramsList
                    prog.SendProgramName = False
                    prog.DataStatus = SharedLib.DataStatus_e.Retrieving
                Next prog
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Sends both pump/master valve settings only when SendPMVSettings is set; otherwise it returns
    ''' True without sending. The flag is cleared only on success.
    ''' </summary>
    Private Function SetPumpMasterValveCommand(ByVal o As ACCController) As Boolean
        Try
            If o.SendPMVSettings = False Then
                Return True
            End If

            Dim pmv As AccServerCore.AccCoreFramework.structPMVOperation
            pmv.PMV1Location = CType(o.PMV1LocationType, AccServerCore.AccCoreFramework.enumPMVLocation)
            pmv.PMV1Address = CType(0, Short) : 'not needed here as its not on a decoder
            pmv.PMV1State = CType(o.PMV1SettingType, AccServerCore.AccCoreFramework.enumPMVState)
            pmv.PMV2Location = CType(o.PMV2LocationType, AccServerCore.AccCoreFramework.enumPMVLocation)
            pmv.PMV2Address = CType(0, Short) : 'not needed here as its not on a decoder
            pmv.PMV2State = CType(o.PMV2SettingType, AccServerCore.AccCoreFramework.enumPMVState)

            Dim bRet As Boolean = CommServer.SetPumpMasterValve(CType(o.ControllerAddress, Short), pmv, 0)
            If bRet Then
                o.SendPMVSettings = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Sends the controller's seasonal adjust on its own, with no flag to check or clear.
    ''' GlobalSYNCStateMachine also carries this value as GlobalSeasonalAdjust.
    ''' </summary>
    Private Function SetGlobalSeasonalAdjust(ByVal o As ACCController) As Boolean
        Try
            If CommServer.SetGlobalSeasonalAdjust(o.ControllerAddress, o.SeasonAdjust, 0) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Sends the flow meter settings and clears SendFlowSensor only when the send succeeds.
    ''' </summary>
    Private Function SetControllerFlowSensor(ByVal o As ACCController) As Boolean

        Try
            'This is always sent regardless of the ai count at the controller
            Dim ctrlFlow As AccServerCore.AccCoreFramework.structControllerFlowSensor
            ctrlFlow = New AccServerCore.AccCoreFramework.structControllerFlowSensor

            ' CType to Byte overflows for addresses above 255, and the outer Catch handles it.
            ctrlFlow.Address = CType(o.FlowMeter.Address, Byte)
            ' OnDecoder is True only for the ADM1 sensor location.
            ctrlFlow.OnDecoder = CBool(IIf(o.FlowMeter.SensorLocation = SharedLib.SensorLocationType.ADM1, True, False))

            If (ctrlFlow.Address = CType(0, Byte)) Then
                'addres must have this port state when the address is 0
                ctrlFlow.PortNotSet = True
            Else
                ' With a non-zero address, PortNotSet is copied from the flow meter.
                If o.FlowMeter.PortNotSet = True Then
                    ctrlFlow.PortNotSet = True
                Else
                    ctrlFlow.PortNotSet = False
                End If
            End If

            ctrlFlow.Type = o.FlowMeter.FlowMeterType
            'To ensure K-Factor and Offset values are ok
            If o.FlowMeter.FlowMeterType = FlowMeterType_e.OTHER Then
                ' K-factor and offset are copied only for the OTHER meter type; other types send
                ' the fresh struct's starting values for both.
                ctrlFlow.KFactor = o.FlowMeter.KFactor
                ctrlFlow.Offset = o.FlowMeter.Offset
            End If

            Dim retVal As Boolean = CommServer.SetControllerFlowSensor(o.ControllerAddress, ctrlFlow, 0)

            If retVal = True Then
                o.FlowMeter.SendFlowSensor = False
            End If

            Return retVal
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region

End Class
