' Reads a controller's sensor setup, sensor actions and a scheduled program's header and station
' runtimes, and starts a custom manual program, all over ACore.SendMessage. Each public call sends
' one command and decodes fixed byte offsets of the reply, starting at index 8, into a
' caller-supplied structure. The result is True only when the exchange and decoding succeed;
' exceptions are passed to eh.HandleException and give False. GetFCPProgram reads the header
' first, then calls GetFCPRuntimes twice: once from station 0 and once from 512 for station-group
' entries, which it appends to the runtime array.
Option Strict On
Option Explicit On

Imports L337Toolkit
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region "Read commands"

#Region "Getting Controller Sensor Config and Sensor Operation"

    ''' <summary>
    ''' Gets a Controller's sensor configuration
    ''' </summary>
    ''' <param name="CAddress">The controller address</param>
    ''' <param name="CSC">A structControllerSensorConfiguration (see data types)</param>
    ''' <param name="AccStatus">AccStatus (optional), reports the comm error incurred</param>
    ''' <returns>True if successful, false if failure</returns>
    ''' <remarks>You can determine the cause of failure by checking AccStatus</remarks>
    Public Function GetControllerSensorConfiguration(ByVal CAddress As Short, ByRef CSC As structControllerSensorConfiguration, _
                                                     Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' Calls GetSystemGlobals to learn the firmware version, then sends one
        ' GET_SENSOR_CONFIG_3CH request and decodes four 3-byte sensor records at reply bytes
        ' 8-10, 11-13, 14-16 and 17-19. It returns False if the globals read fails, the send fails
        ' or an exception is raised.
        Try
            Dim EventMode As structEventModeGlobals
            Dim bytRet() As Byte = New Byte(0) {}
            Dim bAccStatus, IsDualPort As Boolean
            Dim [type] As enumSensorLocationType
            Dim port As Integer
            ' The result of blnIsSpecificStation is passed as the third SendMessage argument, as
            ' in the other calls in this file.
            bAccStatus = blnIsSpecificStation(CAddress)
            If GetSystemGlobals(CAddress, EventMode) Then 'this will give us the Controller Type
                ' Firmware 320 and above packs location type and port state into the record bytes.
                ' Older firmware uses the simpler layout in the Else branch.
                If EventMode.FirmwareVersion >= 320 Then
                    If ACore.SendMessage(eACCcommands.GET_SENSOR_CONFIG_3CH, CAddress, bAccStatus, 1, , bytRet, AccStatus) Then
                        'Sensor 1
                        CSC.Sensor1_DOM_ID = CByte(bytRet(8) And 15S)
                        ' The address is the low nibble of the record's second byte. For example,
                        ' byte 9 = 197 (&HC5) gives 197 And 15 = 5.
                        CSC.Sensor1_Address = CByte(bytRet(9) And 15S)
                        'Port Bit
                        port = (bytRet(9) And 192S) \ 64S
                        If port = 0 Then
                            CSC.Sensor1_IsPortA = True
                        ElseIf port = 1 Then
                            CSC.Sensor1_IsPortA = False
                        ElseIf port = 3 Then
                            CSC.Sensor1_IsPortA = False
                            CSC.Sensor1_PortNotSet = True
                        End If
                        ' The flag is inverted on the wire. A clear bit 7 in the third record byte
                        ' means click, so byte 10 = 64 gives IsClick True and byte 10 = 192 gives
                        ' False.
                        CSC.Sensor1_IsClick = (((bytRet(10) And 128S) = 128S) = False)
                        ' A clear bit 6 in the third record byte marks the sensor as sitting on
                        ' the controller itself. In that case the ET/SolarSync decoding is
                        ' skipped.
                        IsDualPort = (((bytRet(10) And 64S) = 64S) = False)
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            ' For sensor 1 only, the dual-port case replaces the low-nibble DOM_ID
                            ' set above with the whole byte 8.
                            CSC.Sensor1_DOM_ID = bytRet(8)
                            CSC.Sensor1_Location = enumSensorLocationType.Controller
                        Else
                            ' The high nibble of the record's first byte picks the family: 0 is
                            ' ADM1, 1 is ET and 2 is SolarSync. For example, byte 8 = 18 (&H12)
                            ' gives (18 And 240) \ 16 = 1, which is ET.
                            Select Case (bytRet(8) And 240S) \ 16S 'this is NOT using the address, but an internally calculated address
                                Case 0
                                    CSC.Sensor1_Location = enumSensorLocationType.ADM1
                                Case 1
                                    ' The low nibble selects the ET sensor: 0 rain, 1 temp, 2
                                    ' wind. Continuing the example, 18 And 15 = 2 gives ETWind.
                                    ' Any other nibble leaves ETSensor and Location as they
                                    ' already were.
                                    Select Case bytRet(8) And 15S
                                        Case 0
                                            CSC.Sensor1_ETSensor = enumETSensorType.ETRain
                                            CSC.Sensor1_Location = enumSensorLocationType.ETRain
                                        Case 1
                                            CSC.Sensor1_ETSensor = enumETSensorType.ETTemp
                                            CSC.Sensor1_Location = enumSensorLocationType.ETTemp
                                        Case 2
                                            CSC.Sensor1_ETSensor = enumETSensorType.ETWind
                                            CSC.Sensor1_Location = enumSensorLocationType.ETWind
                                    End Select
                                Case 2
                                    ' SolarSync uses low-nibble values 3 (rain) and 4 (temp).
                                    ' Other values leave the fields as they were.
                                    Select Case bytRet(8) And 15S
                                        Case 3
                                            CSC.Sensor1_SolarSync = enumSolarSyncType.SolarSyncRain
                                            CSC.Sensor1_Location = enumSensorLocationType.SolarSyncRain
                                        Case 4
                                            CSC.Sensor1_SolarSync = enumSolarSyncType.SolarSyncTemp
                                            CSC.Sensor1_Location = enumSensorLocationType.SolarSyncTemp
                                    End Select
                            End Select
                        End If
                        'end sensor 1

                        'Sensor 2
                        IsDualPort = (((bytRet(13) And 64S) = 64S) = False)
                        ' Sensor 2 takes its dual-port and click bits from byte 13, the third byte
                        ' of its record at 11-13. The decoding then mirrors sensor 1.
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor2_Location = enumSensorLocationType.Controller
                        Else
                            'ET/SolarSync
                            Select Case (bytRet(11) And 240S) \ 16S 'this is NOT using the address, but an internally calculated address
                                Case 0
                                    CSC.Sensor2_Location = enumSensorLocationType.ADM1
                                Case 1
                                    Select Case bytRet(11) And 15S
                                        Case 0
                                            CSC.Sensor2_ETSensor = enumETSensorType.ETRain
                                            CSC.Sensor2_Location = enumSensorLocationType.ETRain
                                        Case 1
                                            CSC.Sensor2_ETSensor = enumETSensorType.ETTemp
                                            CSC.Sensor2_Location = enumSensorLocationType.ETTemp
                                        Case 2
                                            CSC.Sensor2_ETSensor = enumETSensorType.ETWind
                                            CSC.Sensor2_Location = enumSensorLocationType.ETWind
                                    End Select
                                Case 2
                                    Select Case bytRet(11) And 15S
                                        Case 3
                                            CSC.Sensor2_SolarSync = enumSolarSyncType.SolarSyncRain
                                            CSC.Sensor2_Location = enumSensorLocationType.SolarSyncRain
                                        Case 4
                                            CSC.Sensor2_SolarSync = enumSolarSyncType.SolarSyncTemp
                                            CSC.Sensor2_Location = enumSensorLocationType.SolarSyncTemp
                                    End Select
                            End Select
                        End If
                        ' For sensors 2-4, DOM_ID is always the low nibble of the record's first
                        ' byte and is set after the location block. There is no whole-byte
                        ' override as there is for sensor 1.
                        CSC.Sensor2_DOM_ID = CByte(bytRet(11) And 15S)
                        CSC.Sensor2_Address = CByte(bytRet(12) And 15S)
                        'Port Bit
                        port = (bytRet(12) And 192S) \ 64S
                        ' The port value comes from bits 6-7 of byte 12, decoded as for sensor 1.
                        If port = 0 Then
                            CSC.Sensor2_IsPortA = True
                        ElseIf port = 1 Then
                            CSC.Sensor2_IsPortA = False
                        ElseIf port = 3 Then
                            CSC.Sensor2_IsPortA = False
                            CSC.Sensor2_PortNotSet = True
                        End If
                        ' Byte 13 bit 7 clear means click.
                        CSC.Sensor2_IsClick = (((bytRet(13) And 128S) = 128S) = False)
                        'end sensor 2

                        'sensor 3
                        IsDualPort = (((bytRet(16) And 64S) = 64S) = False)
                        ' Sensor 3 uses the record at bytes 14-16. Its dual-port and click bits
                        ' are in byte 16.
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor3_Location = enumSensorLocationType.Controller
                        Else
                            'ET/SolarSync
                            Select Case (bytRet(14) And 240S) \ 16S 'this is NOT using the address, but an internally calculated address
                                Case 0
                                    CSC.Sensor3_Location = enumSensorLocationType.ADM1
                                Case 1
                                    Select Case bytRet(14) And 15S
                                        Case 0
                                            CSC.Sensor3_ETSensor = enumETSensorType.ETRain
                                            CSC.Sensor3_Location = enumSensorLocationType.ETRain
                                        Case 1
                                            CSC.Sensor3_ETSensor = enumETSensorType.ETTemp
                                            CSC.Sensor3_Location = enumSensorLocationType.ETTemp
                                        Case 2
                                            CSC.Sensor3_ETSensor = enumETSensorType.ETWind
                                            CSC.Sensor3_Location = enumSensorLocationType.ETWind
                                    End Select
                                Case 2
                                    Select Case bytRet(14) And 15S
                                        Case 3
                                            CSC.Sensor3_SolarSync = enumSolarSyncType.SolarSyncRain
                                            CSC.Sensor3_Location = enumSensorLocationType.SolarSyncRain
                                        Case 4
                                            CSC.Sensor3_SolarSync = enumSolarSyncType.SolarSyncTemp
                                            CSC.Sensor3_Location = enumSensorLocationType.SolarSyncTemp
                                    End Select
                            End Select
                        End If
                        CSC.Sensor3_DOM_ID = CByte(bytRet(14) And 15S)
                        CSC.Sensor3_Address = CByte(bytRet(15) And 15S)
                        'Port Bit
                        port = (bytRet(15) And 192S) \ 64S
                        If port = 0 Then
                            CSC.Sensor3_IsPortA = True
                        ElseIf port = 1 Then
                            CSC.Sensor3_IsPortA = False
                        ElseIf port = 3 Then
                            CSC.Sensor3_IsPortA = False
                            CSC.Sensor3_PortNotSet = True
                        End If
                        CSC.Sensor3_IsClick = (((bytRet(16) And 128S) = 128S) = False)
                        'End Sensor 3


                        'Sensor 4
                        IsDualPort = (((bytRet(19) And 64S) = 64S) = False)
                        ' Sensor 4 uses the record at bytes 17-19. Its dual-port and click bits
                        ' are in byte 19.
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor4_Location = enumSensorLocationType.Controller
                        Else
                            'ET/SolarSync
                            Select Case (bytRet(17) And 240S) \ 16S 'this is NOT using the address, but an internally calculated address
                                Case 0
                                    CSC.Sensor4_Location = enumSensorLocationType.ADM1
                                Case 1
                                    Select Case bytRet(17) And 15S
                                        Case 0
                                            CSC.Sensor4_ETSensor = enumETSensorType.ETRain
                                            CSC.Sensor4_Location = enumSensorLocationType.ETRain
                                        Case 1
                                            CSC.Sensor4_ETSensor = enumETSensorType.ETTemp
                                            CSC.Sensor4_Location = enumSensorLocationType.ETTemp
                                        Case 2
                                            CSC.Sensor4_ETSensor = enumETSensorType.ETWind
                                            CSC.Sensor4_Location = enumSensorLocationType.ETWind
                                    End Select
                                Case 2
                                    Select Case bytRet(17) And 15S
                                        Case 3
                                            CSC.Sensor4_SolarSync = enumSolarSyncType.SolarSyncRain
                                            CSC.Sensor4_Location = enumSensorLocationType.SolarSyncRain
                                        Case 4
                                            CSC.Sensor4_SolarSync = enumSolarSyncType.SolarSyncTemp
                                            CSC.Sensor4_Location = enumSensorLocationType.SolarSyncTemp
                                    End Select
                            End Select
                        End If
                        CSC.Sensor4_DOM_ID = CByte(bytRet(17) And 15S)
                        CSC.Sensor4_Address = CByte(bytRet(18) And 15S)
                        'Port Bit
                        port = (bytRet(18) And 192S) \ 64S
                        If port = 0 Then
                            CSC.Sensor4_IsPortA = True
                        ElseIf port = 1 Then
                            CSC.Sensor4_IsPortA = False
                        ElseIf port = 3 Then
                            CSC.Sensor4_IsPortA = False
                            CSC.Sensor4_PortNotSet = True
                        End If
                        CSC.Sensor4_IsClick = (((bytRet(19) And 128S) = 128S) = False)
                        'end sensor 4

                        Return True
                    End If
                Else
                    ' Firmware below 320 uses the same command, but the reply carries no
                    ' ET/SolarSync codes and no "port not set" state.
                    If ACore.SendMessage(eACCcommands.GET_SENSOR_CONFIG_3CH, CAddress, bAccStatus, 1, , bytRet, AccStatus) Then
                        ' In this layout DOM_ID is the whole first record byte rather than its low
                        ' nibble.
                        CSC.Sensor1_DOM_ID = bytRet(8)
                        CSC.Sensor1_Address = CByte(bytRet(9) And 15S)
                        ' Only bit 7 selects the port here. For example, byte 9 = 131 (&H83) gives
                        ' address 3 and, since bit 7 is set, IsPortA False.
                        If ((bytRet(9) And 128S) \ 128S) = 0 Then
                            CSC.Sensor1_IsPortA = True
                        Else
                            CSC.Sensor1_IsPortA = False
                        End If
                        CSC.Sensor1_IsClick = (((bytRet(10) And 128S) = 128S) = False)
                        ' Location can only be Controller (bit 6 clear) or ADM1 (bit 6 set) in
                        ' this layout.
                        IsDualPort = (((bytRet(10) And 64S) = 64S) = False)
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor1_Location = enumSensorLocationType.Controller
                        Else
                            CSC.Sensor1_Location = enumSensorLocationType.ADM1
                        End If
                        IsDualPort = (((bytRet(13) And 64S) = 64S) = False)
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor2_Location = enumSensorLocationType.Controller
                        Else
                            CSC.Sensor2_Location = enumSensorLocationType.ADM1
                        End If
                        CSC.Sensor2_DOM_ID = bytRet(11)
                        CSC.Sensor2_Address = CByte(bytRet(12) And 15S)
                        If ((bytRet(12) And 128S) \ 128S) = 0 Then
                            CSC.Sensor2_IsPortA = True
                        Else
                            CSC.Sensor2_IsPortA = False
                        End If
                        CSC.Sensor2_IsClick = (((bytRet(13) And 128S) = 128S) = False)

                        IsDualPort = (((bytRet(16) And 64S) = 64S) = False)
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor3_Location = enumSensorLocationType.Controller
                        Else
                            CSC.Sensor3_Location = enumSensorLocationType.ADM1
                        End If
                        CSC.Sensor3_DOM_ID = bytRet(14)
                        CSC.Sensor3_Address = CByte(bytRet(15) And 15S)
                        If ((bytRet(15) And 128S) \ 128S) = 0 Then
                            CSC.Sensor3_IsPortA = True
                        Else
                            CSC.Sensor3_IsPortA = False
                        End If
                        CSC.Sensor3_IsClick = (((bytRet(16) And 128S) = 128S) = False)

                        IsDualPort = (((bytRet(19) And 64S) = 64S) = False)
                        If IsDualPort Then
                            [type] = enumSensorLocationType.Controller
                            CSC.Sensor4_Location = enumSensorLocationType.Controller
                        Else
                            CSC.Sensor4_Location = enumSensorLocationType.ADM1
                        End If
                        CSC.Sensor4_DOM_ID = bytRet(17)
                        CSC.Sensor4_Address = CByte(bytRet(18) And 15S)
                        If ((bytRet(18) And 128S) \ 128S) = 0 Then
                            CSC.Sensor4_IsPortA = True
                        Else
                            CSC.Sensor4_IsPortA = False
                        End If
                        CSC.Sensor4_IsClick = (((bytRet(19) And 128S) = 128S) = False)
                        Return True
                    End If
                End If
            End If
            ' This is reached when GetSystemGlobals or either SendMessage call fails. AccStatus
            ' was handed to SendMessage and holds the comm error the remarks refer to.
            Return False
        Catch ex As Exception
            ' Any exception, including an index out of range on a short reply, is reported through
            ' eh.HandleException and turned into False.
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets a Controller's sensor operation
    ''' </summary>
    ''' <param name="CAddress">The controller address</param>
    ''' <param name="CSO">A structSensorOperation (see data types)</param>
    ''' <param name="AccStatus">AccStatus (optional), reports the comm error incurred</param>
    ''' <returns>True if successful, false if failure</returns>
    ''' <remarks>You can determine the cause of failure by checking AccStatus</remarks>
    Public Function GetControllerSensorOperation(ByVal CAddress As Short, ByRef CSO As structSensorOperation, _
                                                 Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' Sends one GET_SENSOR_OP_3DH request and decodes six 3-byte entries starting at reply
        ' byte 8. Each entry is a program number followed by four 4-bit sensor actions.
        Try
            Dim count As Integer
            Dim bytRet() As Byte = New Byte(0) {}
            Dim bAccStatus As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(eACCcommands.GET_SENSOR_OP_3DH, CAddress, bAccStatus, 1, , bytRet, AccStatus) Then
                ' The array is reallocated to indices 0-5, so anything the caller had in
                ' SensorAction is replaced.
                ReDim CSO.SensorAction(5)
                For count = 0 To 5
                    ' Entry k starts at 8 + 3k. For k = 2 that is bytes 14, 15 and 16, and the
                    ' last entry ends at byte 25.
                    CSO.SensorAction(count).ProgramNumber = bytRet((8 + (count * 3)))
                    ' Each action byte holds two sensors: the high nibble is the first sensor and
                    ' the low nibble the second. For example, byte 15 = 49 (&H31) gives Sensor1
                    ' action 3 and Sensor2 action 1.
                    CSO.SensorAction(count).Sensor1_Action = CType(bytRet((8 + (count * 3) + 1)) \ 16S, enumSensorOperation)
                    CSO.SensorAction(count).Sensor2_Action = CType(bytRet((8 + (count * 3) + 1)) And 15S, enumSensorOperation)
                    CSO.SensorAction(count).Sensor3_Action = CType(bytRet((8 + (count * 3) + 2)) \ 16S, enumSensorOperation)
                    CSO.SensorAction(count).Sensor4_Action = CType(bytRet((8 + (count * 3) + 2)) And 15S, enumSensorOperation)
                Next
                Return True
            End If

            Return False
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

#End Region
#End Region

#Region "Custom Manual Start"

    ''' <summary>
    ''' Custom Manual Start
    ''' </summary>
    ''' <param name="CAddress">The address of the controller</param>
    ''' <param name="Program">The program to start the manual start for</param>
    ''' <param name="EventNo">Manual Starts have events, too...  Most common Event Number is 1</param>
    ''' <param name="AccStatus">The error that may have occured as a result of using this function</param>
    ''' <returns>True or false based on if the Manual Start was successful or not.</returns>
    ''' <remarks>Event Numbers are 1 (for most)</remarks>
    Public Function CustomManualStart(ByVal CAddress As Short, ByVal Program As Byte, ByVal EventNo As Byte, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' Builds a two-byte payload of zero-based program and event numbers and sends
        ' START_CUST_MAN_PRG_5DH. It returns SendMessage's result, or False on an exception.
        Dim bytMSTInfo(1) As Byte
        Try
            ' Program is 1-based for the caller and 0-based on the wire, so program 1 is sent as
            ' 0. Program 0 gives -1, which CByte rejects with an overflow that the Catch turns
            ' into False.
            bytMSTInfo(0) = CByte(Program - 1S)
            ' An event number of 0 is sent the same as event 1, so the subtraction never
            ' underflows.
            If EventNo <= 0 Then
                bytMSTInfo(1) = 0S
            Else
                bytMSTInfo(1) = CByte(EventNo - 1S)
            End If
            ' The length argument is the payload size plus one (here 3), the same convention every
            ' send in this file uses.
            If ACore.SendMessage(eACCcommands.START_CUST_MAN_PRG_5DH, CAddress, blnIsSpecificStation(CAddress), bytMSTInfo.Length + 1, bytMSTInfo, , AccStatus) Then Return True
            Return False
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

#End Region

#Region "Read Commands (FCP)"
    ''' <summary>
    ''' Gets a program from the Controller
    ''' </summary>
    ''' <param name="FCP">A structFCPProgram for the program we want to retrieve</param>
    ''' <returns>True or false upon success of fetching the FCP program</returns>
    ''' <remarks>As always, AccStatus is optional, if you need error detection for comms of get.</remarks>
    Public Function GetFCPProgram(ByVal CAddress As Short, ByRef FCP As structFCPProgram, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' Sends GET_PROG_HDR_3EH for one program and decodes its start times, schedule, seasonal
        ' adjust, no-water window and station delay. It then fills ProgramRuntimes through
        ' GetFCPRuntimes. Every failing step returns False.
        Dim Send(0) As Byte
        Dim Recv(0) As Byte
        Try
            ' The caller must set FCP.ProgramNo before the call. It is sent 0-based and then
            ' overwritten from the reply.
            Send(0) = CByte(FCP.ProgramNo - 1S)
            Dim bAccStatus As Boolean = blnIsSpecificStation(CAddress)
            'get the bytes
            If ACore.SendMessage(eACCcommands.GET_PROG_HDR_3EH, CAddress, bAccStatus, Send.Length + 1, Send, Recv, AccStatus) Then
                Dim i, TW As Integer

                ' Reply byte 8 echoes the zero-based program number, so adding 1 restores the
                ' caller's numbering.
                FCP.ProgramNo = CShort(Recv(8) + 1S)
                FCP.Mode = CType(Recv(9S), enumProgramMode)
                'Get the starts
                For i = 0 To 9
                    ' Ten two-byte start times occupy bytes 10-29. Start i is read at offset 10 +
                    ' 2i, so start 9 is at 28-29.
                    Dim temp As Integer = ACore.TwoBytesToInt(Recv, ((i * 2) + 10))
                    ' SET_OFF marks an unused start. StartTime is then left as the caller had it,
                    ' and only StartIsOff is set.
                    If temp = SET_OFF Then
                        FCP.ProgramStarts(i).StartIsOff = True
                    Else
                        FCP.ProgramStarts(i).StartTime = temp
                        FCP.ProgramStarts(i).StartIsOff = False
                    End If
                Next
                ' Byte 30 is the schedule type. It decides below how bits 7 and 8 of the day mask
                ' are read.
                FCP.SchedType = CType(Recv(30S), enumScheduleType)
                ' Bytes 31-32 form a mask in which bits 0-6 are Monday to Sunday. For example, TW
                ' = 133 (128 + 4 + 1) sets Monday and Wednesday and leaves bit 7 for the odd/even
                ' decision.
                TW = ACore.TwoBytesToInt(Recv, 31S) 'temporarily holds last 2 bytes
                FCP.Monday = (TW And 1) = 1
                FCP.Tuesday = (TW And 2) = 2
                FCP.Wednesday = (TW And 4) = 4
                FCP.Thursday = (TW And 8) = 8
                FCP.Friday = (TW And 16) = 16
                FCP.Saturday = (TW And 32) = 32
                FCP.Sunday = (TW And 64) = 64
                ' For an OddEven schedule, bit 7 means odd days and bit 8 means even days, with
                ' bit 7 checked first. In the TW = 133 example the result is OddDays. Schedule
                ' types other than OddEven and Interval leave FCP.OddEven unchanged.
                If FCP.SchedType = enumScheduleType.OddEven Then
                    If (TW And 128) = 128 Then
                        FCP.OddEven = enumOddEvenType.OddDays
                    ElseIf (TW And 256) = 256 Then
                        FCP.OddEven = enumOddEvenType.EvenDays
                    Else
                        FCP.OddEven = enumOddEvenType.None
                    End If
                ElseIf FCP.SchedType = enumScheduleType.Interval Then
                    ' Interval schedules read the two bits the other way round: bit 7 gives
                    ' EvenDays and bit 8 gives OddDays. When both are set, the result is None.
                    If (TW And 128) = 128 And (TW And 256) = 256 Then
                        FCP.OddEven = enumOddEvenType.None  'bit error
                    ElseIf (TW And 128) = 128 Then
                        FCP.OddEven = enumOddEvenType.EvenDays
                    ElseIf (TW And 256) = 256 Then
                        FCP.OddEven = enumOddEvenType.OddDays
                    Else
                        FCP.OddEven = enumOddEvenType.None
                    End If
                End If
                'End Odd/Even Stuff
                FCP.IntervalLength = Recv(33S)
                ' Bytes 33 and 34 are single-byte values: the interval length and the next-water
                ' value.
                FCP.IntervalNextWater = Recv(34S)
                ' Bytes 35-36 hold either one of two sentinels, selecting the global or SolarSync
                ' adjust, or a plain percentage-style value. Only the plain case stores the number
                ' in SeasonAdjust.
                TW = ACore.TwoBytesToInt(Recv, 35)
                If TW = GLOBAL_SEASONAL_ADJUST Then
                    FCP.UseGlobalSeasonalAdjust = True
                    FCP.SeasonAdjustType = enumSeasonAdjustType.GlobalSeasonAdjust
                ElseIf TW = SOLARSYNC_SEASONAL_ADJUST Then
                    FCP.UseGlobalSeasonalAdjust = False
                    FCP.SeasonAdjustType = enumSeasonAdjustType.SolarSyncSeasonAdjust

                Else

                    FCP.UseGlobalSeasonalAdjust = False
                    FCP.SeasonAdjustType = enumSeasonAdjustType.Normal
                    FCP.SeasonAdjust = TW
                End If
                ' The no-water window start and end are in bytes 37-38 and 39-40. When a value
                ' equals SET_OFF, only the matching IsOff flag is set and the time field keeps its
                ' previous value.
                TW = ACore.TwoBytesToInt(Recv, 37S)
                If TW = SET_OFF Then
                    FCP.NoWaterWindowStartIsOff = True
                Else
                    FCP.NoWaterWindowStart = TW
                End If
                TW = ACore.TwoBytesToInt(Recv, 39S)

                If TW = SET_OFF Then
                    FCP.NoWaterWindowEndIsOff = True
                Else
                    FCP.NoWaterWindowEnd = TW
                End If
                ' Bytes 41-42 hold the station advance delay, with SET_OFF handled the same way as
                ' the window times.
                TW = ACore.TwoBytesToInt(Recv, 41S)
                If TW = SET_OFF Then
                    FCP.StationAdvanceDelayIsOff = True
                Else
                    FCP.StationAdvanceDelay = TW
                End If

                ' The first runtime pass starts at station 0 and writes straight into
                ' ProgramRuntimes. The second pass starts at 512 and collects station-group
                ' entries, which are then appended.
                If GetFCPRuntimes(CAddress, CByte(FCP.ProgramNo), FCP.ProgramRuntimes) Then 'this finds the general runtimes
                    Dim ssgPos As Integer
                    Dim ssgIndex As Integer
                    Dim ssg() As structFCPRuntime

                    ' Passing 512 as the starting station makes the device return entries from the
                    ' station-group range. GetFCPRuntimes strips the 512 offset from those
                    ' numbers.
                    If GetFCPRuntimes(CAddress, CByte(FCP.ProgramNo), ssg, 512) Then
                        ' ssg stays Nothing when the very first reply reports zero links, because
                        ' GetFCPRuntimes returns before resizing the array.
                        If ssg IsNot Nothing AndAlso ssg.Length > 0 Then 'must have some ssg
                            ' The group entries are appended after the general runtimes. For
                            ' example, 10 general entries plus 3 group entries gives a length of
                            ' 13, ssgPos = 10, and slots 10-12 receive ssg(0) to ssg(2) flagged as
                            ' IsSSG.
                            ReDim Preserve FCP.ProgramRuntimes(FCP.ProgramRuntimes.Length + ssg.Length - 1)
                            ssgPos = FCP.ProgramRuntimes.Length - ssg.Length
                            For i = ssgPos To FCP.ProgramRuntimes.Length - 1
                                FCP.ProgramRuntimes(i).IsSSG = True
                                FCP.ProgramRuntimes(i).Runtime = ssg(ssgIndex).Runtime
                                FCP.ProgramRuntimes(i).Number = ssg(ssgIndex).Number
                                ssgIndex += 1
                            Next
                        End If
                        Return True
                    Else
                        Return False
                    End If
                Else : Return False
                End If


            Else
                Return False
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fetches a program's runtimes with repeated GET_STA_RUNTIME_3FH requests. Each request
    ''' resumes at the station after the last one received, and the loop ends when a reply has no
    ''' links or the next start reaches 532. It returns False on a send failure or a non-NoError
    ''' status. Each runtime entry is 4 bytes: a 2-byte zero-based station number followed by a
    ''' 2-byte runtime.
    ''' </summary>
    Private Function GetFCPRuntimes(ByVal CAddress As Short, ByVal ProgramNo As Byte, ByRef runtimes() As structFCPRuntime, Optional ByVal FirstStationofStationGroupAsZero As Integer = 0) As Boolean
        Try
            Dim bytSend(2) As Byte
            Dim bytRecv(0) As Byte
            ' The entry offsets are 7 + 2 + 4i + 1 = 10 + 4i for the station number and 12 + 4i
            ' for the runtime. Byte 8 is the link count and byte 9 precedes the entries.
            Const STARTING_INT As Byte = 2S
            Dim firStart As Boolean = True
            Dim base As Integer = 0
            Dim i, j As Integer
            Dim Status As AccCore.CommErrors
            Dim Links As Integer
            ' The program number is sent 0-based in byte 0. Bytes 1-2 carry the two-byte start
            ' station, which is rewritten on each pass.
            bytSend(0) = CByte(ProgramNo - 1S)  'GetFCPRuntimes
            Do
                ACore.ConvertValueToHiLoByte(FirstStationofStationGroupAsZero).CopyTo(bytSend, 1)
                If ACore.SendMessage(eACCcommands.GET_STA_RUNTIME_3FH, CAddress, blnIsSpecificStation(CAddress), bytSend.Length + 1, bytSend, bytRecv, Status) Then
                    ' The comm status is kept in a local variable, so the caller only sees True or
                    ' False.
                    If Status = AccCore.CommErrors.NoError Then
                        Links = bytRecv(8)
                        ' A reply with zero links ends the fetch successfully. On the first pass
                        ' this leaves runtimes exactly as the caller passed it.
                        If Links = 0 Then Return True
                        j = bytRecv(9)

                        ' The first pass sizes the array to this reply's link count and writes
                        ' from index 0. Any entries the caller had beyond that count are dropped.
                        If firStart = True Then
                            'first run -- must re-size the array to fit the firstsent bytbcnt
                            ReDim Preserve runtimes((Links - 1))
                            firStart = False 'don't do this again
                        Else
                            ' Later passes grow the array and write after the existing entries.
                            ' For example, 3 entries followed by a reply with 2 links gives a
                            ' length of 5 and base = 3.
                            ReDim Preserve runtimes(runtimes.Length + Links - 1)
                            base = runtimes.Length - Links
                        End If
                        'save the number of links to base
                        For i = 0 To Links - 1
                            ' Adding 1 turns the zero-based station into a real station number.
                            ' For example, entries for stations 4 and 5 become 5 and 6.
                            runtimes(base + i).Number = TwoBytesToInt(bytRecv, (7 + STARTING_INT + (i * 4) + 1)) + 1 ' +1 sets StartAsZero to REAL Station #
                            ' The next request starts at the last returned number, which is the
                            ' next zero-based station (6 in the example). This value is taken
                            ' before the 512 offset is removed, so continuation stays in the group
                            ' range.
                            FirstStationofStationGroupAsZero = runtimes(base + i).Number
                            ' Numbers of 512 and above mark station-group entries. They are stored
                            ' without the offset and flagged IsSSG, so 515 becomes group 3.
                            If runtimes(base + i).Number >= 512 Then
                                runtimes(base + i).Number -= 512
                                runtimes(base + i).IsSSG = True
                            End If
                            ' Each entry's runtime is the two bytes that follow its station
                            ' number.
                            runtimes(base + i).Runtime = TwoBytesToInt(bytRecv, (7 + STARTING_INT + (i * 4) + 3))
                        Next
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
                ' Paging stops once the next start reaches 532, that is, 20 past the 512 group
                ' offset. Otherwise the loop asks again from the new start.
                If FirstStationofStationGroupAsZero >= 532 Then Return True
            Loop
        Catch ex As Exception
            ' After the exception is reported, the function falls through without a Return and so
            ' yields the Boolean default, False.
            eh.HandleException(ex, True)
        End Try
    End Function
#End Region
End Class
