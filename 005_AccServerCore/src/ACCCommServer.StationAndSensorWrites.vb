' Converts station, station-group, pump/master-valve and sensor settings into fixed byte layouts
' and sends each layout to the controller at CAddress through ACore.SendMessage. Each setter
' returns True only when the send succeeds. Station and station-group lists are split into
' messages of at most seven records, and each message starts with a record-count byte. The
' flow-sensor and sensor-configuration setters first read the controller globals with
' GetSystemGlobals and choose a layout from FirmwareVersion. Every setter catches exceptions,
' passes them to eh.HandleException and returns False.
Imports L337Toolkit

Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region " GET / SET Commands "

    ''' <summary>
    ''' Each station becomes a 27-byte record: 0-1 zero-based number (hi/lo), 2-13 name, 14 pump
    ''' flags, 15-16 cycle time, 17-18 soak time, 19-20 learned flow or the flow mode, 21-22 max
    ''' overflow, 23-24 flow delay, 25-26 reserved. Message byte 0 holds the record count.
    ''' </summary>
    Public Function SetStationParameters(ByVal CAddress As Short, ByVal SParms As AccCoreFramework.structStationParameters, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try

            Dim StationCount As Integer = SParms.Station.Length
            ' Seven records plus the count byte need 1 + 7 * 27 = 190 bytes, so UNUSED_STATION
            ' must be at least 190. Otherwise CopyTo throws and the method returns False.
            Dim Message(UNUSED_STATION - 1) As Byte
            Dim MessagePointer As Integer = 1
            Dim StationPointer As Integer
            Dim MessageSent As Boolean

            ' With an empty Station array the loop never runs, nothing is sent, and the method
            ' returns True.
            For StationPointer = 0 To StationCount - 1
                ' Station numbers are 1-based in SParms but sent 0-based, so station 1 goes out as
                ' 0.
                ACore.ConvertValueToHiLoByte(SParms.Station(StationPointer).Number - 1).CopyTo(Message, MessagePointer)
                ACore.ConvertStringToBytes(CType(GetHardwareSafeName(SParms.Station(StationPointer).Name, SParms.Station(StationPointer).SafeName), String), 12).CopyTo(Message, MessagePointer + 2)
                ' Pump 1 sets bit 0 and pump 2 sets bit 1, so a station using both pumps sends 3.
                Message(MessagePointer + 14) = CType(IIf(SParms.Station(StationPointer).UsePump1, 1, 0) + _
                   IIf(SParms.Station(StationPointer).UsePump2, 2, 0), Byte)
                ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).CycleTime, Integer)).CopyTo(Message, MessagePointer + 15)
                ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).SoakTime, Integer)).CopyTo(Message, MessagePointer + 17)
                If SParms.Station(StationPointer).UseLearnedFlow = AccCoreFramework.enumLearnedFlow.UseLearnedFlow Then
                    ' In learned-flow mode, a learned flow below 1 is raised to 1 before it is
                    ' encoded.
                    If SParms.Station(StationPointer).LearnedFlow < 1 Then SParms.Station(StationPointer).LearnedFlow = 1
                    ACore.ConvertValueToHiLoByte(SParms.Station(StationPointer).LearnedFlow).CopyTo(Message, MessagePointer + 19)
                Else
                    ' When learned flow is not used, the same two bytes carry the numeric value of
                    ' the UseLearnedFlow setting.
                    ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).UseLearnedFlow, Integer)).CopyTo(Message, MessagePointer + 19)
                End If
                ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).MaxOverflowPercentage, Integer)).CopyTo(Message, MessagePointer + 21)
                ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).FlowDelay, Integer)).CopyTo(Message, MessagePointer + 23)
                ACore.ConvertValueToHiLoByte(CType(SParms.Station(StationPointer).Reserved, Integer)).CopyTo(Message, MessagePointer + 25)

                ' A chunk is sent after every seventh record and after the last one. For 10
                ' stations, index 6 sends 7 records and index 9 sends the remaining 3.
                If StationPointer = StationCount - 1 Or ((StationPointer + 1) Mod 7 = 0) Then
                    ' Trims the buffer to exactly the records written. At index 6 MessagePointer
                    ' is 1 + 6 * 27 = 163, so the bound becomes 189 and the length 190. For 3
                    ' trailing records the pointer is 55 and the length 82.
                    ReDim Preserve Message(MessagePointer - 1 + 27)
                    ' Without the IIf, a full chunk would give 7 Mod 7 = 0, so a full chunk is
                    ' forced to 7.
                    Message(0) = CType(IIf((StationPointer + 1) Mod 7 = 0, 7, (StationPointer + 1) Mod 7), Byte)
                    MessageSent = ACore.SendMessage(eACCcommands.SET_STA_PARAMETERS_13H, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
                    ' A non-NoError AccStatus stops the remaining chunks even when MessageSent is
                    ' True. Chunks already sent are not undone.
                    If AccStatus <> AccCoreFramework.AccCore.CommErrors.NoError Then Return False
                    If MessageSent Then
                        ' A fresh buffer is needed because ReDim Preserve shrank the array.
                        ' Re-creating it also clears bytes left by the previous chunk.
                        ReDim Message(UNUSED_STATION - 1)
                        MessagePointer = 1
                    Else : Return False
                    End If
                Else
                    MessagePointer += 27
                End If
            Next

            Return True

        Catch ex As Exception
            ' Any exception is handed to eh and reported as False. AccStatus is not changed
            ' here.
            eh.HandleException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each station group becomes a 33-byte record: 0 zero-based group number (one byte), 1-12
    ''' name, 13-28 eight zero-based station numbers (hi/lo), 29-30 cycle time, 31-32 soak time.
    ''' Seven records need 1 + 7 * 33 = 232 bytes in the UNUSED_STATION-sized buffer.
    ''' </summary>
    Public Function SetSSGParameters(ByVal CAddress As Short, ByVal SSGParms As AccCoreFramework.structSSGParameters, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try
            ' The loop bound comes from SSGParms.Count, not from the SSG array length. A Count
            ' larger than the array throws and the method returns False.
            Dim SSGCount As Integer = SSGParms.Count
            Dim Message(UNUSED_STATION - 1) As Byte
            Dim MessagePointer As Integer = 1
            Dim SSGPointer As Integer
            Dim MessageSent As Boolean

            For SSGPointer = 0 To SSGCount - 1
                Message(MessagePointer) = CType(SSGParms.SSG(SSGPointer).Number - 1, Byte)
                ACore.ConvertStringToBytes(CType(GetHardwareSafeName(SSGParms.SSG(SSGPointer).Name, SSGParms.SSG(SSGPointer).SafeName), String), 12).CopyTo(Message, MessagePointer + 1)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station1 - 1).CopyTo(Message, MessagePointer + 13)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station2 - 1).CopyTo(Message, MessagePointer + 15)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station3 - 1).CopyTo(Message, MessagePointer + 17)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station4 - 1).CopyTo(Message, MessagePointer + 19)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station5 - 1).CopyTo(Message, MessagePointer + 21)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station6 - 1).CopyTo(Message, MessagePointer + 23)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station7 - 1).CopyTo(Message, MessagePointer + 25)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).Station8 - 1).CopyTo(Message, MessagePointer + 27)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).CycleTime).CopyTo(Message, MessagePointer + 29)
                ACore.ConvertValueToHiLoByte(SSGParms.SSG(SSGPointer).SoakTime).CopyTo(Message, MessagePointer + 31)

                ' Chunking and the count byte work as in SetStationParameters, using 33-byte
                ' steps. Twelve groups send 7 records, then 5.
                If SSGPointer = SSGCount - 1 Or ((SSGPointer + 1) Mod 7 = 0) Then
                    ' For a full chunk MessagePointer is 1 + 6 * 33 = 199, so the new bound is 231
                    ' and the length 232.
                    ReDim Preserve Message(MessagePointer - 1 + 33)
                    Message(0) = CType(IIf((SSGPointer + 1) Mod 7 = 0, 7, (SSGPointer + 1) Mod 7), Byte)
                    MessageSent = ACore.SendMessage(eACCcommands.SET_SSG_NAMES_14H, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
                    ' The buffer is reset before AccStatus is checked. Either a failed send or a
                    ' non-NoError status still ends the method with False.
                    If MessageSent Then
                        ReDim Message(UNUSED_STATION - 1)
                        MessagePointer = 1
                        If AccStatus <> AccCoreFramework.AccCore.CommErrors.NoError Then Return False
                    Else : Return False
                    End If
                Else
                    MessagePointer += 33
                End If
            Next

            Return True
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a single 16-byte message with four 4-byte groups, PMV1 through PMV4 in that order.
    ''' Each group is module number, location, address, state. The result is whatever SendMessage
    ''' reports.
    ''' </summary>
    Public Function SetPumpMasterValve(ByVal CAddress As Short, ByVal PMV As AccCoreFramework.structPMVOperation, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Message(15) As Byte
        Dim MessageSent As Boolean
        Try

            Message(0) = PMV.PMV1ModuleNumber
            Message(1) = CType(PMV.PMV1Location, Byte)
            Message(2) = PMV.PMV1Address
            Message(3) = CType(PMV.PMV1State, Byte)

            Message(4) = PMV.PMV2ModuleNumber
            Message(5) = CType(PMV.PMV2Location, Byte)
            Message(6) = PMV.PMV2Address
            Message(7) = CType(PMV.PMV2State, Byte)

            Message(8) = PMV.PMV3ModuleNumber
            Message(9) = CType(PMV.PMV3Location, Byte)
            Message(10) = PMV.PMV3Address
            Message(11) = CType(PMV.PMV3State, Byte)

            Message(12) = PMV.PMV4ModuleNumber
            Message(13) = CType(PMV.PMV4Location, Byte)
            Message(14) = PMV.PMV4Address
            Message(15) = CType(PMV.PMV4State, Byte)

            MessageSent = ACore.SendMessage(eACCcommands.SET_PMV_16H, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
            Return MessageSent

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the controller globals first; if that read fails, nothing is sent and the method
    ''' returns False. FirmwareVersion 310 or above gets a 9-byte payload that ends with a port
    ''' byte. Older firmware gets 8 bytes.
    ''' </summary>
    Public Function SetControllerFlowSensor(ByVal CAddress As Short, ByVal CFS As AccCoreFramework.structControllerFlowSensor, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try

            Dim GlobalParameters As AccCoreFramework.structEventModeGlobals
            Dim MessageSent As Boolean

            If Not GetSystemGlobals(CAddress, GlobalParameters) Then Return False

            Dim Message() As Byte
            Dim TemporaryBytes() As Byte, TemporaryBytesPointer As Integer
            Dim SensorAddress As Byte = CFS.Address
            ' Addresses above 5 are logged and replaced by 0, so the controller never receives an
            ' address outside 0-5.
            If SensorAddress > 5 Then
                WriteToLog("Flow Sensor address was greater than allowed maximum of 5.  Zero will be sent instead.", False)
                SensorAddress = 0
            End If

            If GlobalParameters.FirmwareVersion >= 310 Then

                ReDim Message(9)
                Message(0) = CType(IIf(CFS.OnDecoder, 1, 0), Byte)
                Message(1) = SensorAddress
                Message(2) = CType(CFS.Type, Byte)
                If CFS.Type = AccCoreFramework.enumSensorType.OTHER Then
                    ' For the OTHER sensor type, KFactor and Offset are scaled by 100 and rounded
                    ' by CInt, so a KFactor of 1.5 is sent as 150. KFactor bytes start at index 3.
                    TemporaryBytes = ACore.ConvertValueToHiLoByte(CInt(CFS.KFactor * 100))
                    For TemporaryBytesPointer = 0 To TemporaryBytes.Length - 1
                        ' Each byte is written in its own Try, so a byte that would fall past the
                        ' array end is dropped instead of aborting the send.
                        Try : Message(3 + TemporaryBytesPointer) = TemporaryBytes(TemporaryBytesPointer)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Offset bytes start at index 6. The bounds check keeps them within the array,
                    ' and index 5 stays 0.
                    TemporaryBytes = ACore.ConvertValueToHiLoByte(CInt(CFS.Offset * 100))
                    For TemporaryBytesPointer = 0 To TemporaryBytes.Length - 1
                        Try : If 6 + TemporaryBytesPointer <= Message.Length - 1 Then Message(6 + TemporaryBytesPointer) = TemporaryBytes(TemporaryBytesPointer)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    ' For non-OTHER types, indices 3 to 7 are zeroed, although the new array
                    ' already holds zeros.
                    Message(3) = 0
                    Message(4) = 0
                    Message(5) = 0
                    Message(6) = 0
                    Message(7) = 0
                End If

                ' The port byte at index 8 is 3 only when PortNotSet is True. Every other case
                ' leaves it 0.
                If CFS.PortNotSet Then
                    Message(8) = 3
                ElseIf CFS.OnDecoder Then
                    If CFS.PortNotSet Then
                        Message(8) = 3
                    Else
                        Message(8) = 0
                    End If
                    Message(8) = 0
                Else
                    Message(8) = 0
                End If
                ' Keeps the payload at nine bytes, indices 0 to 8.
                ReDim Preserve Message(8)

            Else
                ' In the older layout the OTHER branch first grows the array to index 8 so the
                ' offset writes at 6 and above fit. A later ReDim trims it back to indices 0-7.
                ReDim Message(7)
                Message(0) = CType(IIf(CFS.OnDecoder, 1, 0), Byte)
                Message(1) = SensorAddress
                Message(2) = CType(CFS.Type, Byte)
                If CFS.Type = AccCoreFramework.enumSensorType.OTHER Then
                    ReDim Preserve Message(8)
                    TemporaryBytes = ACore.ConvertValueToHiLoByte(CInt(CFS.KFactor * 100))
                    For TemporaryBytesPointer = 0 To TemporaryBytes.Length - 1
                        Try : Message(3 + TemporaryBytesPointer) = TemporaryBytes(TemporaryBytesPointer)
                        Catch ex As Exception
                        End Try
                    Next
                    TemporaryBytes = ACore.ConvertValueToHiLoByte(CInt(CFS.Offset * 100))
                    For TemporaryBytesPointer = 0 To TemporaryBytes.Length - 1
                        Try : If 6 + TemporaryBytesPointer <= Message.Length - 1 Then Message(6 + TemporaryBytesPointer) = TemporaryBytes(TemporaryBytesPointer)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    ' Only indices 3 and 6 are cleared here; the other bytes are already zero from
                    ' the ReDim.
                    Message(3) = 0
                    Message(6) = 0
                End If
                ' Anything written at index 8 is discarded, so older firmware always receives
                ' eight bytes.
                ReDim Preserve Message(7)
            End If

            MessageSent = ACore.SendMessage(eACCcommands.SET_FLOW_SENSOR_1BH, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
            If MessageSent Then Return True
            Return False

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a 12-byte payload of three bytes per sensor, for four sensors: location code, address
    ''' byte, flag byte. If GetSystemGlobals fails, the method returns False without sending.
    ''' FirmwareVersion 320 or above uses the coded layout; older firmware uses raw DOM_ID values.
    ''' </summary>
    Public Function SetControllerSensorConfiguration(ByVal CAddress As Short, ByVal CSC As AccCoreFramework.structControllerSensorConfiguration, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Message(11) As Byte
        Try

            Dim ConfigurationChar As Integer
            Dim GlobalParameters As AccCoreFramework.structEventModeGlobals
            Dim Sensloc As AccCoreFramework.enumSensorLocationType
            Dim MessageSent As Boolean

            If GetSystemGlobals(CAddress, GlobalParameters) Then

                If GlobalParameters.FirmwareVersion >= 320 Then

                    'Sensor 1
                    Sensloc = CSC.Sensor1_Location
                    ' Controller maps to &HFF, ADM1 or ADM2 to DOM_ID * 2, and the ET and
                    ' SolarSync sources to fixed codes. A location not listed leaves
                    ' ConfigurationChar at its previous value: 0 for sensor 1, the prior sensor's
                    ' code for the others.
                    Select Case Sensloc
                        Case AccCoreFramework.enumSensorLocationType.Controller : ConfigurationChar = &HFF
                        Case AccCoreFramework.enumSensorLocationType.ADM1, AccCoreFramework.enumSensorLocationType.ADM2 : ConfigurationChar = CSC.Sensor1_DOM_ID * 2
                        Case AccCoreFramework.enumSensorLocationType.ETRain : ConfigurationChar = 16
                        Case AccCoreFramework.enumSensorLocationType.ETTemp : ConfigurationChar = 17
                        Case AccCoreFramework.enumSensorLocationType.ETWind : ConfigurationChar = 18
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncRain : ConfigurationChar = 35
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncTemp : ConfigurationChar = 36
                    End Select
                    Message(0) = CType(ConfigurationChar, Byte)
                    If CSC.Sensor1_PortNotSet Then
                        ' Address byte: PortNotSet adds 192, port B adds 64 and port A adds 0.
                        ' Address 5 on port B sends 69; with the port not set it sends 197.
                        Message(1) = CType(CSC.Sensor1_Address + 192, Byte)
                    Else
                        Message(1) = CType(CSC.Sensor1_Address + IIf(CSC.Sensor1_IsPortA, 0, 64), Byte)
                    End If
                    ' Flag byte: 128 when the sensor is not a click type, plus 64 when it is not
                    ' on the controller. A non-click sensor on an ADM sends 192.
                    Message(2) = CType(IIf(CSC.Sensor1_IsClick, 0, 128) + _
                       IIf(CSC.Sensor1_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)

                    'Sensor 2
                    Sensloc = CSC.Sensor2_Location
                    Select Case Sensloc
                        Case AccCoreFramework.enumSensorLocationType.Controller : ConfigurationChar = &HFF
                        Case AccCoreFramework.enumSensorLocationType.ADM1, AccCoreFramework.enumSensorLocationType.ADM2 : ConfigurationChar = CSC.Sensor2_DOM_ID * 2
                        Case AccCoreFramework.enumSensorLocationType.ETRain : ConfigurationChar = 16
                        Case AccCoreFramework.enumSensorLocationType.ETTemp : ConfigurationChar = 17
                        Case AccCoreFramework.enumSensorLocationType.ETWind : ConfigurationChar = 18
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncRain : ConfigurationChar = 35
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncTemp : ConfigurationChar = 36
                    End Select
                    Message(3) = CType(ConfigurationChar, Byte)
                    If CSC.Sensor2_PortNotSet Then
                        Message(4) = CType(CSC.Sensor2_Address + 192, Byte)
                    Else
                        Message(4) = CType(CSC.Sensor2_Address + IIf(CSC.Sensor2_IsPortA, 0, 64), Byte)
                    End If
                    Message(5) = CType(IIf(CSC.Sensor2_IsClick, 0, 128) + _
                       IIf(CSC.Sensor2_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)

                    'Sensor 3
                    Sensloc = CSC.Sensor3_Location
                    Select Case Sensloc
                        Case AccCoreFramework.enumSensorLocationType.Controller : ConfigurationChar = &HFF
                        Case AccCoreFramework.enumSensorLocationType.ADM1, AccCoreFramework.enumSensorLocationType.ADM2 : ConfigurationChar = CSC.Sensor3_DOM_ID * 2
                        Case AccCoreFramework.enumSensorLocationType.ETRain : ConfigurationChar = 16
                        Case AccCoreFramework.enumSensorLocationType.ETTemp : ConfigurationChar = 17
                        Case AccCoreFramework.enumSensorLocationType.ETWind : ConfigurationChar = 18
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncRain : ConfigurationChar = 35
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncTemp : ConfigurationChar = 36
                    End Select
                    Message(6) = CType(ConfigurationChar, Byte)
                    If CSC.Sensor3_PortNotSet Then
                        Message(7) = CType(CSC.Sensor3_Address + 192, Byte)
                    Else
                        Message(7) = CType(CSC.Sensor3_Address + IIf(CSC.Sensor3_IsPortA, 0, 64), Byte)
                    End If
                    Message(8) = CType(IIf(CSC.Sensor3_IsClick, 0, 128) + _
                       IIf(CSC.Sensor3_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)

                    'Sensor 4
                    Sensloc = CSC.Sensor4_Location
                    Select Case Sensloc
                        Case AccCoreFramework.enumSensorLocationType.Controller : ConfigurationChar = &HFF
                        Case AccCoreFramework.enumSensorLocationType.ADM1, AccCoreFramework.enumSensorLocationType.ADM2 : ConfigurationChar = CSC.Sensor4_DOM_ID * 2
                        Case AccCoreFramework.enumSensorLocationType.ETRain : ConfigurationChar = 16
                        Case AccCoreFramework.enumSensorLocationType.ETTemp : ConfigurationChar = 17
                        Case AccCoreFramework.enumSensorLocationType.ETWind : ConfigurationChar = 18
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncRain : ConfigurationChar = 35
                        Case AccCoreFramework.enumSensorLocationType.SolarSyncTemp : ConfigurationChar = 36
                    End Select
                    Message(9) = CType(ConfigurationChar, Byte)
                    If CSC.Sensor4_PortNotSet Then
                        Message(10) = CType(CSC.Sensor4_Address + 192, Byte)
                    Else
                        Message(10) = CType(CSC.Sensor4_Address + IIf(CSC.Sensor4_IsPortA, 0, 64), Byte)
                    End If
                    Message(11) = CType(IIf(CSC.Sensor4_IsClick, 0, 128) + _
                       IIf(CSC.Sensor4_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)

                Else

                    ' The older layout sends DOM_ID unchanged, marks port B with 128 instead of
                    ' 64, and has no port-not-set encoding. The flag byte is built the same way as
                    ' in the newer layout.
                    Message(0) = CSC.Sensor1_DOM_ID
                    Message(1) = CType(CSC.Sensor1_Address + IIf(CSC.Sensor1_IsPortA, 0, 128), Byte)
                    Message(2) = CType(IIf(CSC.Sensor1_IsClick, 0, 128) + _
                       IIf(CSC.Sensor1_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)
                    Message(3) = CSC.Sensor2_DOM_ID
                    Message(4) = CType(CSC.Sensor2_Address + IIf(CSC.Sensor2_IsPortA, 0, 128), Byte)
                    Message(5) = CType(IIf(CSC.Sensor2_IsClick, 0, 128) + _
                       IIf(CSC.Sensor2_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)
                    Message(6) = CSC.Sensor3_DOM_ID
                    Message(7) = CType(CSC.Sensor3_Address + IIf(CSC.Sensor3_IsPortA, 0, 128), Byte)
                    Message(8) = CType(IIf(CSC.Sensor3_IsClick, 0, 128) + _
                       IIf(CSC.Sensor3_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)
                    Message(9) = CSC.Sensor4_DOM_ID
                    Message(10) = CType(CSC.Sensor4_Address + IIf(CSC.Sensor4_IsPortA, 0, 128), Byte)
                    Message(11) = CType(IIf(CSC.Sensor4_IsClick, 0, 128) + _
                       IIf(CSC.Sensor4_Location = AccCoreFramework.enumSensorLocationType.Controller, 0, 64), Byte)

                End If

            Else
                Return False
            End If

            MessageSent = ACore.SendMessage(eACCcommands.SET_SENSOR_CONFIG_1CH, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
            If MessageSent Then Return True
            Return False

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills an 18-byte payload with up to six 3-byte entries, one per SensorAction element. Each
    ''' entry is the zero-based program number followed by two bytes, each packing two sensor
    ''' actions. More than six elements index past the array, which throws and returns False.
    ''' </summary>
    Public Function SetControllerSensorOperation(ByVal CAddress As Short, ByVal CSO As AccCoreFramework.structSensorOperation, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Message(17) As Byte
        Try

            Dim Number As Integer
            Dim MessageSent As Boolean

            For Number = 1 To CSO.SensorAction.Length
                ' Entries with ProgramNumber 0 or below are skipped and their three bytes stay
                ' zero.
                If CSO.SensorAction(Number - 1).ProgramNumber > 0 Then

                    Message((Number - 1) * 3) = CType(CSO.SensorAction(Number - 1).ProgramNumber - 1, Byte)
                    ' The first action goes in the high nibble and the second in the low nibble:
                    ' actions 2 and 3 give 2 * 16 + 3 = 35. Actions above 15 spill into the high
                    ' nibble, and a result above 255 throws.
                    Message((Number - 1) * 3 + 1) = CType(CSO.SensorAction(Number - 1).Sensor1_Action * 16 + CSO.SensorAction(Number - 1).Sensor2_Action, Byte)
                    Message((Number - 1) * 3 + 2) = CType(CSO.SensorAction(Number - 1).Sensor3_Action * 16 + CSO.SensorAction(Number - 1).Sensor4_Action, Byte)

                End If
            Next

            ' The full 18 bytes are always sent, even when no entry has a program.
            MessageSent = ACore.SendMessage(eACCcommands.SET_SENSOR_OP_1DH, CAddress, blnIsSpecificStation(CAddress), Message.Length + 1, Message, Nothing, AccStatus, False, ePHXcommands.None, False)
            If MessageSent Then Return True
            Return False

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

#End Region

End Class
