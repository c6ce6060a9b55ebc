Public Class ControllerInterface

    'This module handles the packetizing/de-packetizing of the data sent to and
    'from the classic OBREVIO material handling controllers.  It talks to the actual hardware
    'via reads/writes to the copy buffers.

    'Program Buffer
    ''''''''''''''''
    Dim dataBufRAW(0 To 3500) As Byte            'Enough to make 1400 bytes worth of PACKETS
    Dim dataBufRAWIndex As Integer              'current index into the data bufArr
    Private Const MAX_PROGRAM_PACKET_ARR_SIZE = 2500
    Private Const mMinNumOfCommands = 1     'minimum number of commands allowed in an IF message.
    Dim dataBufPKT(0 To 3500) As Byte                'Buffer for the outgoing packets
    Dim dataBufRawLen As Integer                'current length of the data bufRawArr
    Dim dataBufPktLen As Integer                  'current length of the data portion of the packets (for filling up a parent hub's bufRaw).

    Dim hexVal() As String                      'Used to speed up checksum calcs
    ''' <summary>
    ''' Only entries 0 to 255 are filled, and the checksum only indexes 0 to 255.
    ''' </summary>
    Dim hexValAsInt(256) As Integer

    'Command Buffer
    '''''''''''''''
    Dim cmdBufPKT(100) As Byte                    'Buffer for the outgoing command packets
    Dim cmdBufPktLen As Integer                  'current length of the data portion of the packets (for filling up a parent hub's bufRaw).


    Dim controllerDestAddress As Byte           'This refers only to the parent address.
    Dim hubNumFrameConstant As Byte             'High Byte of the controller Destination address
    Dim hubNumConstant As Byte                  'Low Byte of the controller Destination address
    Dim mParentHubID As Integer


#Region "Property Procedures"

    ''' <summary>
    ''' mTx_IFNum is the destination byte for message types 1 and 4 built in SetCommands.
    ''' </summary>
    Public Property IF_Num() As Byte                    'Uniquely identifies this IF as slave of a hub
        Get
            Return mTx_IFNum
        End Get
        Set(ByVal value As Byte)
            mTx_IFNum = value
        End Set
    End Property

#End Region

#Region "Public Subs"

    'Generic Exception Handler for this class
    Dim mExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("clsIF")

    '********************************************************************************
    Public Sub New()
        'Checksum table
        hexVal = New String() {0, 4129, 8258, 12387, 16516, 20645, 24774, 28903, 33032, 37161, 41290, 45419, 49548, 53677, 57806, 61935, _
                               4657, 528, 12915, 8786, 21173, 17044, 29431, 25302, 37689, 33560, 45947, 41818, 54205, 50076, 62463, 58334, _
                               9314, 13379, 1056, 5121, 25830, 29895, 17572, 21637, 42346, 46411, 34088, 38153, 58862, 62927, 50604, 54669, _
                               13907, 9842, 5649, 1584, 30423, 26358, 22165, 18100, 46939, 42874, 38681, 34616, 63455, 59390, 55197, 51132, _
                               18628, 22757, 26758, 30887, 2112, 6241, 10242, 14371, 51660, 55789, 59790, 63919, 35144, 39273, 43274, 47403, _
                               23285, 19156, 31415, 27286, 6769, 2640, 14899, 10770, 56317, 52188, 64447, 60318, 39801, 35672, 47931, 43802, _
                               27814, 31879, 19684, 23749, 11298, 15363, 3168, 7233, 60846, 64911, 52716, 56781, 44330, 48395, 36200, 40265, _
                               32407, 28342, 24277, 20212, 15891, 11826, 7761, 3696, 65439, 61374, 57309, 53244, 48923, 44858, 40793, 36728, _
                               37256, 33193, 45514, 41451, 53516, 49453, 61774, 57711, 4224, 161, 12482, 8419, 20484, 16421, 28742, 24679, _
                               33721, 37784, 41979, 46042, 49981, 54044, 58239, 62302, 689, 4752, 8947, 13010, 16949, 21012, 25207, 29270, _
                               46570, 42443, 38312, 34185, 62830, 58703, 54572, 50445, 13538, 9411, 5280, 1153, 29798, 25671, 21540, 17413, _
                               42971, 47098, 34713, 38840, 59231, 63358, 50973, 55100, 9939, 14066, 1681, 5808, 26199, 30326, 17941, 22068, _
                               55628, 51565, 63758, 59695, 39368, 35305, 47498, 43435, 22596, 18533, 30726, 26663, 6336, 2273, 14466, 10403, _
                               52093, 56156, 60223, 64286, 35833, 39896, 43963, 48026, 19061, 23124, 27191, 31254, 2801, 6864, 10931, 14994, _
                               64814, 60687, 56684, 52557, 48554, 44427, 40424, 36297, 31782, 27655, 23652, 19525, 15522, 11395, 7392, 3265, _
                               61215, 65342, 53085, 57212, 44955, 49082, 36825, 40952, 28183, 32310, 20053, 24180, 11923, 16050, 3793, 7920}
        Dim i As Integer
        For i = 0 To 255
            ' hexVal holds the table as strings. The sum loop reads only these Integer copies.
            hexValAsInt(i) = CInt(hexVal(i))
        Next
        ' mParentHubID is still 0 here, so both address bytes stay 0 until LoadHub is called.
        assgnAddr(mParentHubID)
        dataBufRAWIndex = 0
        dataBufPktLen = 0
        dataBufRawLen = 0
        cmdBufPktLen = 0
        controllerDestAddress = 1
    End Sub

    '********************************************************************************
    Public Sub LoadHub(ByVal ParentHubID As Integer)
        ' Only packets built after this call carry the new address. Bytes already in dataBufPKT or
        ' cmdBufPKT keep the old one.
        mParentHubID = ParentHubID
        assgnAddr(mParentHubID)
    End Sub

    '********************************************************************************
    Public Sub WriteData(ByVal dataToWrite As Integer)
        ' The low byte is stored first, then the high byte. Example: 1000 is stored as 232, 3.
        Try


            Dim bfr0 As Byte, bfr1 As Byte
            bfr1 = convertLowByte(dataToWrite)
            dataBufRAW(dataBufRAWIndex) = bfr1
            dataBufRAWIndex += 1
            bfr0 = convertHighByte(dataToWrite)
            dataBufRAW(dataBufRAWIndex) = bfr0
            dataBufRAWIndex += 1
            If dataBufRAWIndex > MAX_PROGRAM_PACKET_ARR_SIZE Then
                'Something's not right.  Catch this here.
            End If

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    '********************************************************************************
    Public Sub WriteByte(ByVal dataToWrite As Byte)
        ' There is no Try here, so writing past index 3500 throws to the caller.
        dataBufRAW(dataBufRAWIndex) = dataToWrite
        dataBufRAWIndex += 1
    End Sub

    '********************************************************************************
    Public Function GetBuffer(ByVal BufferIndex As Byte) As Integer
        ' BufferIndex is a Byte, so only raw bytes 0 to 255 can be read back through this.
        Return dataBufRAW(BufferIndex)
    End Function

    '********************************************************************************
    Public Function GetPacketBuffer(ByVal PktBufferIndex As Short) As Byte
        Return dataBufPKT(PktBufferIndex)
    End Function

    '********************************************************************************
    Public Function GetPktBufSize() As Integer
        Return dataBufPktLen
    End Function

    '********************************************************************************
    Public Sub ResetProgramBuf()

        Try
            'clearing out the program packet buffer
            Dim i As Integer

            For i = 0 To dataBufRAWIndex
                dataBufPKT(i) = 0
            Next
            ' Raw bytes 0 to 2 are kept as they are. PacketizePG sends them alone in the first
            ' packet, and later program data starts at index 3.
            dataBufRAWIndex = 3  'Start prog array at the index after the commands
            dataBufPktLen = 0

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '********************************************************************************
    Public Sub PacketizePG()
        Dim mDoEvents As New GenericCommManager.mdlShared.clsDoEvents

        Try

            'Loops through bufRAW array and places the data into packets in the bufPKT array.
            'Each packet starts with a constant '01' byte, the frame number, the inverse
            'frame number, the two hub address bytes and a length byte.
            'The first packet carries the first 3 bytes of bufRAW, each following packet
            'up to 32 bytes.  At the end of each packet are 2 checksum bytes.

            Dim j As Integer
            Dim lenVal As Integer = 3
            Dim InvFrNum As Byte, frNum As Byte
            Dim firstTime As Boolean = True
            Dim checkSum0 As Byte, checkSum1 As Byte


            frNum = 1                             'Seq NUM OF FIRST FRAME=1
            j = 0                                 'j is index for data from bufRaw (which contains NO HANDSHAKES,
            'NO LENGTH BYTES, NO CHECKSUM BYTES (inserted by hardware).

            dataBufRawLen = dataBufRAWIndex
            ' Packets are appended at dataBufPktLen, which is not reset here. ResetProgramBuf must
            ' run first, or the new packets follow the old ones. With nothing written (index 0),
            ' no packet is built.
            While j < dataBufRawLen               'loop until EOBuf data array
                dataBufPKT(dataBufPktLen) = 1                 'First outgoing byte is a 01
                Dim sumStart As Integer = dataBufPktLen
                dataBufPktLen += 1
                dataBufPKT(dataBufPktLen) = frNum              'Transmit the frame number (not to be confused with IF number)
                dataBufPktLen += 1
                ' Not on a Byte flips all eight bits, so frame 1 is followed by 254 and frame 2 by
                ' 253. The pair always sums to 255.
                InvFrNum = Not frNum                  'Inverse of above...
                dataBufPKT(dataBufPktLen) = InvFrNum           'transmit the INVERSE framenumber
                dataBufPktLen += 1
                frNum += 1

                dataBufPKT(dataBufPktLen) = hubNumFrameConstant
                dataBufPktLen += 1

                dataBufPKT(dataBufPktLen) = hubNumConstant
                dataBufPktLen += 1

                'remember where the length byte goes
                Dim LenLoc As Integer = dataBufPktLen
                'the length byte is preset to a 4
                dataBufPKT(LenLoc) = 4
                dataBufPktLen += 1
                Dim numHexVal As Integer = 0

                If Not firstTime Then GoTo LoadPacket     'First pass adds defaults for all motors. Those put us here.
                '***FIRST PASS FIRST 3 BYTES ********
                While j < 3
                    dataBufPkt(dataBufPktLen) = dataBufRAW(j)
                    dataBufPktLen = dataBufPktLen + 1       'prepare to add a byte
                    j += 1                                  'move to next byte
                    numHexVal += 1                          'increment byte count
                End While

                'set firsttime to false since first pass did default settings
                firstTime = False

                GoTo CalcSum
LoadPacket:
                ' numHexVal <= 31 caps each later packet at 32 data bytes. Example: 67 raw bytes
                ' give packets of 3, 32 and 32 bytes in frames 1 to 3, for 11 + 40 + 40 = 91
                ' packet bytes.
                While j < dataBufRawLen And numHexVal <= 31
                    dataBufPkt(dataBufPktLen) = dataBufRAW(j)
                    dataBufPktLen = dataBufPktLen + 1       'prepare to add a byte.
                    j += 1                                  'move to next byte
                    numHexVal += 1                          'increment byte count
                End While
CalcSum:
                ' The checksum runs from the 01 byte through the last data byte. That takes in all
                ' six header bytes but not the checksum bytes themselves.
                Dim sumEnd As Integer = dataBufPktLen - 1
                lenVal = numHexVal        'This is the number of bytes to be transfered.
                ' The length byte must be final before the checksum is taken, because the sum
                ' covers it. The preset 4 is always overwritten here.
                dataBufPkt(LenLoc) = CByte(lenVal)

                'Now calculate sum of bytes in message:

                Call ModbusCheckSum(dataBufPkt, sumStart, sumEnd, checkSum0, checkSum1)

                ' The call above passes checkSum0 into ChkSumByte1, so checkSum0 holds the high
                ' byte. The high byte is sent first, then the low byte.
                dataBufPkt(dataBufPktLen) = checkSum0
                dataBufPktLen += 1
                dataBufPkt(dataBufPktLen) = checkSum1
                dataBufPktLen += 1
                mDoEvents.GetInputState()
            End While
        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '********************************************************************************
    Public Sub SetCommands(ByVal cmdBits As Byte, ByVal SensorNum As Byte, ByVal SensorType As Byte, Optional ByVal DelayType As Byte = 0, Optional ByVal DelayVal As Byte = 0)
        'when callled all the settings are already put in place in the buffer (except hub and frame to master)
        'set to master used when a new parent is added, when a parent is read for changes after broadcast has finished, and
        'finally... When the state of sensors are read from the master controller when opening a buffle file...

        Try

            Dim byte1 As Byte, byte2 As Byte

            'Only first 2 bytes matter...
            'Make sure inputs are correct...
            If cmdBits > 9 Then
                ' Err.Raise throws, so the Catch below gets it before any byte is added to
                ' cmdBufPKT.
                Err.Raise(9) 'Out of bounds
            End If
            If SensorNum > 100 Then
                Err.Raise(9) 'Out of bounds
            End If

            'Here we are ignoring the sensor type and for the moment assuming the following...
            'Don't want to deal with different types right now, so we simply assume...

            '           cmdBits    SensorType
            '            3 - Ln3     8
            '            4 - Ln4    12
            '            9 - LnB      3

            Dim msgType As Byte

            Dim byteDestination As Byte
            Dim byteCommandBits As Byte

            If cmdBits = 9 Then                 'Set to master
                'Message Type
                msgType = 3                     '3 - Set LNVal (To Master Only)
                ' 254 addresses the master. The other message types go to mTx_IFNum.
                byteDestination = 254

                ' SensorNum is sent as it is, without a mask, so any value up to 100 passes
                ' through.
                byteCommandBits = SensorNum 'These bits are just the sensornumber for these messages.
            ElseIf cmdBits = 4 Then                             '4 - set Load Value
                'Sensor settings....
                If DelayType > 1 Or DelayType < 0 Then
                    Err.Raise(9)                           'Out of bounds
                End If
                ' Example: DelayType 1, DelayVal 10 and SensorNum 2 give 64 Or 40 Or 2 = 106.
                byteCommandBits = assgnByte3(DelayType, DelayVal, SensorNum)
                msgType = 4               'Message Type
                'Notes: Delay Types are; (0)=Delay, (1)=Load
                byteDestination = mTx_IFNum
            Else
                ' Only the low two bits of cmdBits survive the shift and mask. Example: cmdBits 3
                ' with SensorNum 2 gives 12 Or 2 = 14, while cmdBits 5 gives 20 And 12 = 4.
                cmdBits = cmdBits * 2 ^ 2     ' Shift left to align bits 2 and 3
                cmdBits = cmdBits And &HC
                'Sensor Number is bits 0 & 1
                SensorNum = SensorNum And &H3
                'Sensor settings....
                byteCommandBits = cmdBits Or SensorNum
                msgType = 1   'Message Type
                byteDestination = mTx_IFNum
            End If

            '****************************************************

            ' Bytes in cmdBufPKT are inserted like this
            '  '01' Command Char
            '  '01'
            '  Inverse of the controller address
            '  High and low byte of the parent hub address
            '  '03'
            '  Destination (254 when setting the master, else this IF)
            '  Message Type
            '  Command bits
            '  Two checksum bytes

            Dim sumStart As Integer
            Dim sumEnd As Integer

            ' Each call appends 11 bytes without clearing. cmdBufPKT holds 101 bytes, so at most
            ' nine messages fit before ResetCommandBuf is needed.
            cmdBufPKT(cmdBufPktLen) = 1      'First outgoing byte is a HEX'01'
            sumStart = cmdBufPktLen              'Remember start because len will change
            cmdBufPktLen += 1
            cmdBufPKT(cmdBufPktLen) = 1
            cmdBufPktLen += 1

            ' controllerDestAddress is only ever set to 1, in the constructor, so this byte is
            ' always 254.
            cmdBufPKT(cmdBufPktLen) = Not controllerDestAddress
            cmdBufPktLen += 1


            'Hub Num... set to current-established Parent
            cmdBufPKT(cmdBufPktLen) = hubNumFrameConstant
            cmdBufPktLen += 1

            'Low byte of the parent address
            cmdBufPKT(cmdBufPktLen) = hubNumConstant
            cmdBufPktLen += 1

            ' Three bytes follow before the checksum (destination, type, command bits), in the
            ' same way the length byte counts data bytes in program packets.
            cmdBufPKT(cmdBufPktLen) = 3
            cmdBufPktLen += 1

            'Destination
            cmdBufPKT(cmdBufPktLen) = byteDestination
            cmdBufPktLen += 1

            'Message Type
            cmdBufPKT(cmdBufPktLen) = msgType
            cmdBufPktLen += 1

            'Command bits from above
            cmdBufPKT(cmdBufPktLen) = byteCommandBits
            ' sumEnd is taken before the increment, so the checksum covers the command bits but
            ' not the checksum bytes.
            sumEnd = cmdBufPktLen
            cmdBufPktLen += 1

            'Calc Checksum for inserting into packet before transmission
            Call ModbusCheckSum(cmdBufPKT, sumStart, sumEnd, byte1, byte2)

            'bytes for checksum
            cmdBufPKT(cmdBufPktLen) = byte1
            cmdBufPktLen += 1
            ' byte1 received the checksum's high byte through ChkSumByte1, so, as in PacketizePG,
            ' the high byte goes first and the low byte second.
            cmdBufPKT(cmdBufPktLen) = byte2
            cmdBufPktLen += 1

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '********************************************************************************
    Public Function GetSensBufSize() As Integer
        GetSensBufSize = cmdBufPktLen
    End Function

    '********************************************************************************
    Public Function GetSensBufByte(ByVal dataToRetreive As Integer) As Byte
        GetSensBufByte = cmdBufPKT(dataToRetreive)
    End Function

    '********************************************************************************
    Public Sub ResetCommandBuf()

        Try
        'clearing out the command buffer
        Dim i As Integer
        For i = 0 To cmdBufPktLen
            cmdBufPKT(i) = 0
        Next

        cmdBufPktLen = 0

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Public Data"

    '****************************************
    'Controller Type...
    Public IFtype As IMSCore.IMMSEnums.ControllerType_e

#End Region

#Region "Private functions and subs"
    '********************************************************************************
    'This function calculates the table-driven 16 bit checksum over the bytes of bufArr
    'from startIndex to endIndex and returns its high byte in ChkSumByte1 and its
    'low byte in ChkSumByte0.

    Private Sub ModbusCheckSum(ByVal bufArr As Byte(), ByVal startIndex As Integer, ByVal endIndex As Integer, ByRef ChkSumByte1 As Byte, ByRef ChkSumByte0 As Byte)
        Try


            Dim sumVal As Integer, hexValx As Integer, addThis As Integer
            'offset1 is the start index and offset 2 is the end index
            Dim b As Integer
            sumVal = 0
            ' Example for the single byte 1: addThis is 1 and sumVal becomes hexValAsInt(1) =
            ' 4129, which splits into high byte 16 and low byte 33.
            For b = startIndex To endIndex Step 1
                hexValx = GetHexVal(sumVal)
                ' Both operands are byte values, so addThis is always 0 to 255 and stays inside
                ' the filled part of hexValAsInt.
                addThis = hexValx Xor bufArr(b)
                hexValx = GetSumVal(sumVal)
                ' Only the low 16 bits of sumVal matter. It can go negative after GetSumVal, but
                ' GetHexVal, convertHighByte and convertLowByte floor and mask, so they give the
                ' same bytes as the unsigned value would.
                sumVal = hexValx Xor hexValAsInt(addThis)
            Next b
            ChkSumByte1 = convertHighByte(sumVal)
            ChkSumByte0 = convertLowByte(sumVal)

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '********************************************************************************
    Private Function GetHexVal(ByVal a As Object) As Integer

        Dim hiByte As Integer = 255
        Try

            ' Int floors toward negative infinity, so a negative sumVal still gives its two's
            ' complement high byte. Example: -16384 gives -64, which masks to 192.
            a = Int(a / 256)
            a = a And hiByte
            GetHexVal = CInt(a)  'which is returned

        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    '********************************************************************************
    Private Function GetSumVal(ByVal a As Object) As Integer

        Dim newData, lowByteWithoutSign As Long
        Try

            newData = CLng(a)                           'make into Long so can shift
            ' This shifts left one byte and keeps the low 16 bits. Example: 4129 * 256 = 1057024,
            ' which masks to 8448.
            newData = newData * 2 ^ 8       'if we want to insert there instead of appending, could shift instead.
            lowByteWithoutSign = &HFFFF                 'this converts 255 to 32768 into unsigned
            newData = newData And lowByteWithoutSign    'mask off the sign bit of lowBytes
            If newData <= 32767 Then
                'nop
            Else
                ' 32768 stays positive while larger values go negative. Both forms have the same
                ' low 16 bits, which is all the checksum uses.
                If newData = 32768 Then
                    newData = 32768
                Else
                    newData = ConvertToSigned(newData)
                End If
            End If
            GetSumVal = CInt(newData)
        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    '********************************************************************************
    'This function extracts the highByte from a value and returns it
    'as an unsigned (0-255) byte value.
    'The data value sent is always treated as unsigned by the OBREVIO hardware.

    Private Function convertHighByte(ByVal a As Object) As Byte

        'The value is shifted down by one byte, then the lowest byte
        'is assigned to the byte return value (unsigned).
        a = Int(a / 256)
        a = a And 255   'mask all but lowest byte

        'return as byte value
        convertHighByte = CByte(a)
    End Function

    '********************************************************************************
    'This function extracts the lowByte from the variable a and returns it as an unsigned byte
    Private Function convertLowByte(ByVal a As Object) As Byte

        a = a And 255                        'Make loB unsigned if it had value >127

        convertLowByte = CByte(a) ' MUST LEAVE AS 255 FOR BYTE MAX
    End Function

    '********************************************************************************
    'This function splits the parent hub ID into the high byte and the low byte
    'that are sent in the header of every packet.
    Private Sub assgnAddr(ByVal a As Object)
        ' Example: hub ID 300 gives high byte 1 and low byte 44.
        Dim hiByte, loByte As Byte
        Try
            hiByte = convertHighByte(a)
            loByte = convertLowByte(a)

            hubNumFrameConstant = hiByte
            hubNumConstant = loByte
        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    '********************************************************************************
    'This function turns an unsigned 2 byte value into a signed value, so that
    'it will be properly stored in the 2 byte signed integer that we
    'use to store the checksum value.
    'Example:  11000000 00000000 converted to signed will = -16384.
    Private Function ConvertToSigned(ByVal number As Object) As Integer

        Dim i, j, k As Integer
        Try

            'Here we are inverting the sign
            i = &H7FFF                                'Make a number with 1's in first 15 bits
            ' The result keeps the same low 16 bits as the input.
            j = number And i                        'Preserve 1st 15 bits
            k = j - 32768                           'invert the sign on the 2 byte unsigned int.
            ConvertToSigned = k
        Catch ex As Exception
            'Evaluate Exception in ex
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Private Function assgnByte3(ByVal DelayType As Object, ByVal DelayVal As Object, ByVal SensorNum As Object) As Byte
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Description: This function is used for Sensor settings.
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Variable Name   bitsUsed Notes:
        'Delay Type         1     Bit:8 -'0': Delay Time '1': Load Time
        'Delay Value        5     Bit:3-8 - Value Normally ranges from 0 to 30 - about 1/2 second per value
        'Sensor Number      2     Bit:1-2 - Values are '0' to '3' - Determines which sensor to configure for Actuating
        Dim byte2 As Byte = 0
        Dim byte3 As Byte = 0

        'For byte3
        'First Delay Type...
        byte2 = DelayType
        ' 2 ^ 6 is a Double and the product is converted back to Byte, so a result above 255
        ' throws OverflowException. There is no Try here, so it reaches the Catch in SetCommands.
        byte2 = byte2 * 2 ^ 6                            'Shift left to align 7 bit
        byte3 = byte3 Or byte2
        'Delay Value next...
        byte2 = DelayVal
        byte2 = byte2 * 2 ^ 2                    'Shift left 2 to align bits 3-7
        byte3 = byte3 Or byte2
        'Last Sensor Num
        byte2 = SensorNum
        byte3 = byte3 Or byte2

        assgnByte3 = byte3
    End Function

#End Region

#Region "Members"
    '****************************************

    Dim mTx_IFNum As Byte                               'Sequence Number of the pad (IF) connected to the parent when the 
    'program access is advertised.
#End Region

End Class
