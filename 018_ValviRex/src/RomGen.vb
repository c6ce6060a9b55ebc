''' <summary>
''' Turns controller commands into lists of 16-bit memory writes for four controller families, each
''' with its own address layout held in the private offset constants. SRC_ROMMap, PROC_ROMMap and
''' ICC_ROMMap take an EnumControllerCommand plus loosely typed arguments, while SRRCommand takes an
''' EnumSRRInstructions. All four resize the caller's iResult array and fill it with one word per
''' 4-bit value. Every word comes from EncodeNibble, which packs a 12-bit cell address above a 4-bit
''' value, so any value wider than a nibble is split low nibble first across consecutive addresses.
''' GetConfigNumber separately reports a per-device count taken from the public constants.
''' </summary>
Public Module RomGen
  ''' <summary>
  ''' GetConfigNumber returns these counts: PROC and ICC share 48, and SRR uses 16 for numbers up to
  ''' 12 and 32 above that.
  ''' </summary>
  Public Const SRC_SRP_CONFIG_NUMBER As Integer = 16
  Public Const PROC_SRP_CONFIG_NUMBER As Integer = 48
  Public Const ICC_SRP_CONFIG_NUMBER As Integer = 48
  Public Const SRR_MANUAL_1_12 As Integer = 16
  Public Const SRR_MANUAL_13_48 As Integer = 32

#Region "SRC Controllers"
  ''' <summary>
  ''' These are cell addresses in the SRC layout; EncodeNibble keeps only their low 12 bits.
  ''' </summary>
  Private Const SRC_SRP_RUNTIME_OFFSET As Integer = 48
  Private Const SRC_SRP_PROG_RUNTIME_1_12 As Integer = 304
  Private Const SRC_SRP_START_OFFSET As Integer = 264
  Private Const SRC_SRP_WATERDAY_OFFSET As Integer = 458
  Private Const SRC_GENERAL_OFFSET As Integer = 449
  ''' <summary>
  ''' Evaluates to 478, the same cell the SRC date-time command writes its flag to as
  ''' SRC_GENERAL_OFFSET + 29.
  ''' </summary>
  Private Const SRC_STATUS_OFFSET As Integer = SRC_SRP_RUNTIME_OFFSET + 430
  Private Const SRC_RTC_TIME_OFFSET As Integer = 256
  Private Const SRC_RTC_DATE_OFFSET As Integer = 290
  Private Const SRC_RAIN_OFFSET As Integer = 443
  Private Const SRC_SYS_DELAY_OFFSET As Integer = 444
  Private Const SRC_SYS_OFF_OFFSET As Integer = 445
  ''' <summary>
  ''' Values written to the single nibble at SRC_SYS_OFF_OFFSET by eSystemOff and eSystemOn.
  ''' </summary>
  Private Const SRC_SYS_ENABLE_OFF As Integer = 0
  Private Const SRC_SYS_ENABLE_ON As Integer = 1
  Private Const SRC_SRP_MAX_RUNTIME As Integer = 151
#End Region

#Region "PROC Controllers"
  Private Const PROC_SRP_RUNTIME_OFFSET As Integer = 16
  Private Const PROC_SRP_STARTTIME_OFFSET As Integer = 296
  Private Const PROC_SRP_WATERDAY_OFFSET As Integer = 424
  Private Const PROC_SRP_WATERDAY_0_TO_14_OFFSET As Integer = 366
  Private Const PROC_STATUS_OFFSET As Integer = 410
  Private Const PROC_RTC_DATE_OFFSET As Integer = 256
  Private Const PROC_RTC_YEAR_OFFSET As Integer = 260
  Private Const PROC_STATION_PARAM_OFFSET As Integer = 290
  Private Const PROC_MASTER_VALVE_DELAY_OFFSET As Integer = 311
  Private Const PROC_SWITCH_WPR_OFFSET As Integer = 408
  Private Const PROC_GENERAL_OFFSET As Integer = 409
  Private Const PROC_SYS_DELAY_OFFSET As Integer = 398
  Private Const PROC_RAIN_OFFSET As Integer = 422
  Private Const PROC_RTC_DST_OFFSET As Integer = 436
  Private Const PROC_MAS_SETPOINT_OFFSET As Integer = 445
  ''' <summary>
  ''' Nibble values for PROC_GENERAL_OFFSET: 0 for eSystemOff, 1 for eSetRainOff and 3 for
  ''' eSystemOn.
  ''' </summary>
  Private Const PROC_SYS_ENABLE_OFF As Integer = 0
  Private Const PROC_RAIN_ENABLE As Integer = 1
  Private Const PROC_SYS_ENABLE_ON As Integer = 3
#End Region

#Region "ICC Controllers"
  ''' <summary>
  ''' ICC addresses reach 4012, which is still inside the 12-bit range EncodeNibble keeps; the
  ''' start-time, runtime and waterday offsets below repeat at 512-cell strides, one block per
  ''' program.
  ''' </summary>
  Private Const ICC_GENERAL_OFFSET As Integer = 2048
  Private Const ICC_SRP_STARTTIME_OFFSET As Integer = 0
  Private Const ICC_SRP_RUNTIME_OFFSET As Integer = 64
  Private Const ICC_SRP_WATERDAY_OFFSET As Integer = 16
  Private Const ICC_RTC_DATETIME_OFFSET As Integer = 3872
  ''' <summary>
  ''' Evaluates to 3876, so the year follows the minute, hour and flag cells at 3872 to 3875.
  ''' </summary>
  Private Const ICC_RTC_YEAR_OFFSET As Integer = ICC_RTC_DATETIME_OFFSET + 4
  Private Const ICC_SYS_RESET_OFFSET As Integer = 4010
  Private Const ICC_SYS_MODE_OFFSET As Integer = 4011
  Private Const ICC_SYS_OFF_OFFSET As Integer = 4012
  Private Const ICC_PARAM_VOLUME_SENSOR As Integer = 2560
  Private Const ICC_PARAM_RAIN_DELAY As Integer = 2562
  Private Const ICC_PARAM_RAINFALL_THRESHOLD As Integer = 2564
  Private Const ICC_STA_PARAM_BASE = 2624
#End Region

#Region "SRR Controllers"
  Private Const OFFSET_SRR_SRP_MAX_HOURS_ON = 4
  Private Const SRR_MANUAL_STATION_ON As Integer = 5
  Private Const SRR_MANUAL_STATIONS_OFF As Integer = 3
  ''' <summary>
  ''' The 0-based station index for manual station commands goes here in one nibble.
  ''' </summary>
  Private Const SRR_MANUAL_STATIONS_START_OFFSET As Integer = 472
  Private Const SRR_MANUAL_RUN_OFFSET As Integer = 423
  Private Const SRR_MANUAL_STOP_OFFSET As Integer = 434
  Private Const SRR_MANUAL_ALL_STATIONS_ON As Integer = 11
  Private Const SRR_MANUAL_ALL_STATIONS_OFF As Integer = 12
  Private Const SRR_MANUAL_IDLE As Integer = 0

#End Region

  ''' <summary>
  ''' Bit flags that are combined with Or into one day mask: bits 0 to 6 are the weekdays, and 128,
  ''' 256 and 512 are further flags.
  ''' </summary>
  Public Enum EnumProgramWaterday
    eWDSunday = 1
    eWDMonday = 2
    eWDTuesday = 4
    eWDWednesday = 8
    eWDThursday = 16
    eWDFriday = 32
    eWDSaturday = 64
    eWDSkipday = 128
    eWDevenDay = 256
    eWDoddDay = 512

    ''' <summary>
    ''' 127 is the seven weekday bits together.
    ''' </summary>
    eWDAllDaysOff = 127
    ''' <summary>
    ''' This has the same value, 512, as eWDoddDay.
    ''' </summary>
    eWDICCInterval = &H200&
  End Enum

  Public Enum EnumSRRInstructions
    eManualStationOn
    eManualStationsOff
    eManualAllStationsStart
    eManualAllStationsEnd
  End Enum

  ''' <summary>
  ''' Not every map function handles every command: SRC_ROMMap has no case for controller, station
  ''' or rain parameters, and such calls leave iResult as it was passed.
  ''' </summary>
  Public Enum EnumControllerCommand
    eProgramRuntime
    eProgramStartTime
    eProgramWaterday
    eSetDateTime
    eSystemOff
    eSystemOn
    eSetControllerParameters
    eSetStationParameters
    eSetRainOff
  End Enum

  ''' <summary>
  ''' Runtime and start time take a program index, a 1-based station or start number, and then the
  ''' value; waterday takes a program index and a day mask; date-time takes a time value and a flag.
  ''' Each case ReDims iResult to exactly the number of words it writes.
  ''' </summary>
  Public Sub SRC_ROMMap(ByRef iResult() As Integer, eccAction As RomGen.EnumControllerCommand, ParamArray vArguments() As Object)
    ' Exceptions are caught here and rethrown, so a partly written iResult is never returned as
    ' a result.
    Try
      Dim nOffset As Integer
      Dim nBuffer As Integer
      Select Case eccAction
        Case EnumControllerCommand.eProgramRuntime
          ReDim iResult(1)
          nBuffer = CInt(vArguments(2))
          ' Each program has 24 cells: 12 stations of two nibbles each. For example, program 1,
          ' station 3 and runtime 45 (0x2D) give offset 304 + 24 + 4 = 332, which writes D at 332
          ' and 2 at 333. Runtime bits above bit 7 are dropped.
          nOffset = SRC_SRP_PROG_RUNTIME_1_12 + (vArguments(0) * 24) + (vArguments(1) - 1) * 2
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))

          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        Case EnumControllerCommand.eProgramStartTime
          ReDim iResult(1)
          ' The string "OFF" becomes 176 (0xB0), a code that lies above both half-day ranges
          ' below.
          If vArguments(2) = "OFF" Then
            nBuffer = 176
          Else
            ' Start times are stored as 15-minute slots per half day, with bit 7 marking the
            ' afternoon. For example, 14:30 gives (2*60 + 30) \ 15 = 10, which is stored as 128 +
            ' 10 = 138 (0x8A). Minutes that fall between slots are truncated.
            If Hour(vArguments(2)) < 12 Then
              nBuffer = (Hour(vArguments(2)) * 60 + Minute(vArguments(2))) \ 15
            Else
              nBuffer = 128 + (((Hour(vArguments(2)) - 12) * 60 + Minute(vArguments(2))) \ 15)
            End If
          End If
          ' Each program has eight start times of two nibbles, so programs are 16 cells apart.
          nOffset = SRC_SRP_START_OFFSET + (vArguments(0) * 16) + (vArguments(1) - 1) * 2
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        Case EnumControllerCommand.eProgramWaterday
          ReDim iResult(2)
          nOffset = SRC_SRP_WATERDAY_OFFSET + (vArguments(0) * 3)
          ' The mask keeps bits 0 to 8 (the weekdays, 128 and 256). The value 512 is cleared, so
          ' the third nibble holds at most bit 8.
          nBuffer = vArguments(1) And &H1FF
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)

        Case EnumControllerCommand.eSetDateTime
          ReDim iResult(10)
          nOffset = SRC_RTC_TIME_OFFSET
          nBuffer = Minute(vArguments(0))
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          ' The hour is stored as one nibble in 12-hour form, with a separate PM nibble. 13:05
          ' stores 1 with PM 1, 12:00 stores 12 with PM 1, and 00:00 stores 0 with PM 0.
          If Hour(vArguments(0)) > 12 Then
            nBuffer = Hour(vArguments(0)) - 12
          Else
            nBuffer = Hour(vArguments(0))
          End If
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          If Hour(vArguments(0)) >= 12 Then nBuffer = 1 Else nBuffer = 0
          iResult(3) = EncodeNibble(nOffset, (nBuffer And &H1))
          nOffset = SRC_RTC_DATE_OFFSET
          ' The year takes three nibbles (12 bits) at 290 to 292. Month follows in one nibble at
          ' 293, and day in two nibbles at 294 and 295.
          nBuffer = Year(vArguments(0))
          iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          iResult(6) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)
          nOffset += 1
          nBuffer = Month(vArguments(0))
          iResult(7) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          nBuffer = Day(vArguments(0))
          iResult(8) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(9) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nOffset = SRC_GENERAL_OFFSET + 29
          ' Negation turns a Boolean True (-1) into 1 before the And, so the flag nibble is 1 for
          ' True and 0 for False.
          nBuffer = -vArguments(1) And 1
          iResult(10) = EncodeNibble(nOffset, (nBuffer And &HF))

        Case EnumControllerCommand.eSystemOff
          ReDim iResult(0)
          nOffset = SRC_SYS_OFF_OFFSET
          nBuffer = SRC_SYS_ENABLE_OFF
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))

        Case EnumControllerCommand.eSystemOn
          ReDim iResult(0)
          nOffset = SRC_SYS_OFF_OFFSET
          nBuffer = SRC_SYS_ENABLE_ON
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))

      End Select
    Catch ex As Exception
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Arguments follow SRC_ROMMap, except that runtime also takes a percentage in vArguments(3), and
  ''' the extra cases read controller, station and rain values. With no Try block, conversion errors
  ''' reach the caller directly.
  ''' </summary>
  Public Sub PROC_ROMMap(ByRef iResult() As Integer, eccAction As RomGen.EnumControllerCommand, ParamArray vArguments() As Object)
    Dim nOffset As Integer
    Dim nBuffer As Integer
    Select Case eccAction
      Case EnumControllerCommand.eProgramRuntime
        ReDim iResult(2)
        ' The runtime is scaled by the percentage. Math.Round rounds halves to even, so exact
        ' halves go to Math.Ceiling instead: 25 at 50% is 12.5, which Round makes 12 but this
        ' branch makes 13.
        If Math.Abs(vArguments(2) * (vArguments(3) / 100) - Math.Round(vArguments(2) * (vArguments(3) / 100), 0)) = 0.5 Then
          nBuffer = Math.Ceiling(vArguments(2) * (vArguments(3) / 100))
        Else
          nBuffer = Math.Round(vArguments(2) * (vArguments(3) / 100), 0)
        End If
        ' Above 120 the stored value steps by ten, so 250 becomes 120 + 13 = 133. Scaled values up
        ' to 1479 still fit in the two nibbles.
        If nBuffer > 120 Then nBuffer = 120 + ((nBuffer - 120) \ 10)
        ' Each program has 45 cells: 15 stations of three nibbles, two for the runtime and one for
        ' the percentage.
        nOffset = (PROC_SRP_RUNTIME_OFFSET + (vArguments(0) * (3 * 15))) + (vArguments(1) - 1) * 3
        iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        ' The percentage is stored in tens in one nibble: 50 stores 5 and 150 stores 15. From 160
        ' upward the high bits are lost.
        nBuffer = vArguments(3) \ 10
        nOffset += 1
        iResult(2) = EncodeNibble(nOffset, nBuffer And &HF)

      Case EnumControllerCommand.eProgramStartTime
        ReDim iResult(1)
        If vArguments(2) = "OFF" Then
          nBuffer = 176
        Else
          If Hour(vArguments(2)) < 12 Then
            nBuffer = (Hour(vArguments(2)) * 60 + Minute(vArguments(2))) \ 15
          Else
            nBuffer = 128 + (((Hour(vArguments(2)) - 12) * 60 + Minute(vArguments(2))) \ 15)
          End If
        End If
        ' This uses the same slot layout as SRC, 16 cells per program, starting at 296.
        nOffset = PROC_SRP_STARTTIME_OFFSET + ((vArguments(0) * (16)) + ((vArguments(1) - 1) * 2))

        iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

      Case EnumControllerCommand.eProgramWaterday
        ReDim iResult(2)

        nBuffer = vArguments(1)

        ' A skip-day mask needs two more 8-bit values, vArguments(2) and (3), stored in a
        ' 4-cell-per-program block at 366. This ReDim must come before elements 0 to 2 are written
        ' below, since ReDim without Preserve clears them.
        If nBuffer And EnumProgramWaterday.eWDSkipday Then
          ReDim iResult(6)
          nOffset = PROC_SRP_WATERDAY_0_TO_14_OFFSET + (vArguments(0) * 4)

          nBuffer = vArguments(2)
          iResult(3) = EncodeNibble(nOffset, (nBuffer And &HF)) : nOffset += 1
          iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nBuffer = vArguments(3)
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(6) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          ' nBuffer was reused for the extra values, so the day mask is reloaded before it is
          ' written.
          nBuffer = vArguments(1)

        End If

        ' Unlike SRC, the mask is not trimmed first, so bits 0 to 11, including 512, reach the
        ' three nibbles.
        nOffset = (PROC_SRP_WATERDAY_OFFSET + (vArguments(0) * 3))
        iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
        nOffset += 1
        iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)

      Case EnumControllerCommand.eSetDateTime
        ReDim iResult(9)
        nOffset = PROC_RTC_DATE_OFFSET
        nBuffer = Minute(vArguments(0))
        iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        nOffset += 1
        ' This uses the same 12-hour-plus-PM scheme as SRC_ROMMap.
        If Hour(vArguments(0)) > 12 Then
          nBuffer = Hour(vArguments(0)) - 12
        Else
          nBuffer = Hour(vArguments(0))
        End If
        iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        If Hour(vArguments(0)) >= 12 Then nBuffer = 1 Else nBuffer = 0
        iResult(3) = EncodeNibble(nOffset, (nBuffer And &H1))

        nOffset += 1
        nOffset = PROC_RTC_YEAR_OFFSET
        ' Only the low byte of the year fits, at 260 and 261. Cell 262 is skipped, month goes to
        ' 263, and day goes to 264 and 265.
        nBuffer = Year(vArguments(0))
        iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(5) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        nOffset += 2

        nBuffer = Month(vArguments(0))
        iResult(6) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        nBuffer = Day(vArguments(0))
        iResult(7) = EncodeNibble(nOffset, (nBuffer And &HF))
        nOffset += 1
        iResult(8) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        nOffset = PROC_RTC_DST_OFFSET
        ' This is the same flag conversion as SRC, written to the DST cell at 436.
        nBuffer = -vArguments(1) And 1
        iResult(9) = EncodeNibble(nOffset, (nBuffer And &HF))

      Case EnumControllerCommand.eSetControllerParameters
        ReDim iResult(4)
        ' vArguments(0) is stored in tens, in one nibble at 445.
        nBuffer = vArguments(0) \ 10
        nOffset = PROC_MAS_SETPOINT_OFFSET
        iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)

        ' vArguments(1) is split by 60 into quotient and remainder, each stored in two nibbles.
        ' For example, 135 gives 2 at 398-399 and 15 at 400-401.
        nBuffer = CInt(vArguments(1))
        Dim nBuf As Integer = nBuffer Mod 60
        nBuffer = nBuffer \ 60

        nOffset = PROC_SYS_DELAY_OFFSET
        iResult(1) = EncodeNibble(nOffset, nBuffer And &HF)
        nOffset += 1
        iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        nBuffer = nBuf
        nOffset += 1
        iResult(3) = EncodeNibble(nOffset, nBuffer And &HF)
        nOffset += 1
        iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

      Case EnumControllerCommand.eSetStationParameters
        ReDim iResult(3)

        ' Sixteen bits of vArguments(0) are spread across 290 to 293, low nibble first.
        nBuffer = vArguments(0) And &HFFFF

        nOffset = PROC_STATION_PARAM_OFFSET
        iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
        nOffset += 1
        iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
        nOffset += 1
        iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)
        nOffset += 1
        iResult(3) = EncodeNibble(nOffset, (nBuffer And &HF000) \ 4096)

      Case EnumControllerCommand.eSetRainOff
        ReDim iResult(1)
        ' Only the low nibble of vArguments(0) is kept at 422. The general cell is then set to
        ' PROC_RAIN_ENABLE (1), which sits between 0 for off and 3 for on.
        nBuffer = CInt(vArguments(0))
        nOffset = PROC_RAIN_OFFSET
        iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
        nBuffer = PROC_RAIN_ENABLE
        nOffset = PROC_GENERAL_OFFSET
        iResult(1) = EncodeNibble(nOffset, nBuffer And &HF)

      Case EnumControllerCommand.eSystemOff
        ReDim iResult(0)
        nOffset = PROC_GENERAL_OFFSET
        nBuffer = PROC_SYS_ENABLE_OFF
        iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
      Case EnumControllerCommand.eSystemOn
        ReDim iResult(0)
        nOffset = PROC_GENERAL_OFFSET
        nBuffer = PROC_SYS_ENABLE_ON
        iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)

    End Select
  End Sub

  ''' <summary>
  ''' ICC programs lie 512 cells apart. Exceptions are caught and rethrown, as in SRC_ROMMap.
  ''' </summary>
  Public Function ICC_ROMMap(ByRef iResult() As Integer, eccAction As RomGen.EnumControllerCommand, ParamArray vArguments() As Object)
    Dim nOffset As Integer
    Dim nBuffer As Integer
    Dim nIn, nMinutes As Integer
    Try
      Select Case eccAction
        Case EnumControllerCommand.eProgramRuntime
          ReDim iResult(3)
          ' This uses the same half-up rounding as PROC_ROMMap.
          If Math.Abs(vArguments(2) * (vArguments(3) / 100) - Math.Round(vArguments(2) * (vArguments(3) / 100), 0)) = 0.5 Then
            nBuffer = Math.Ceiling(vArguments(2) * (vArguments(3) / 100))
          Else
            nBuffer = Math.Round(vArguments(2) * (vArguments(3) / 100), 0)
          End If

          ' The runtime is split into remainder and quotient by 60 instead of being compressed.
          ' For example, 95 gives 35 (0x23) in two nibbles and 1 in the third.
          nMinutes = nBuffer
          nBuffer = nBuffer Mod 60

          ' Each station has eight cells within the program's 512-cell block. The runtime fills
          ' slot cells 0 to 2, cell 3 is skipped, and the percentage in tens goes to cell 4.
          nOffset = (ICC_SRP_RUNTIME_OFFSET + (vArguments(0) * 512) + (vArguments(1) - 1) * 8)
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          nBuffer = nMinutes \ 60
          iResult(2) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 2
          nBuffer = vArguments(3) \ 10
          iResult(3) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 2

        Case EnumControllerCommand.eProgramStartTime
          ReDim iResult(1)
          If vArguments(2) = "OFF" Then
            nBuffer = &HB0
          Else
            If Hour(vArguments(2)) < 12 Then
              nBuffer = (Hour(vArguments(2)) * 60 + Minute(vArguments(2))) \ 15
            Else
              nBuffer = 128 + (((Hour(vArguments(2)) - 12) * 60 + Minute(vArguments(2))) \ 15)
            End If
          End If
          ' Start times occupy cells 0 to 15 of the block, so start numbers 1 to 8 stay below the
          ' day mask at 16.
          nOffset = (ICC_SRP_STARTTIME_OFFSET + (vArguments(0) * 512) + ((vArguments(1) - 1) * 2))
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        Case EnumControllerCommand.eProgramWaterday
          ReDim iResult(7)
          ' The day mask takes four nibbles at 16 to 19, then vArguments(2) and vArguments(3) take
          ' two nibbles each at 20 to 23, for eight words in all.
          nBuffer = CInt(vArguments(1))
          nOffset = (ICC_SRP_WATERDAY_OFFSET + (vArguments(0) * (512)))
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)
          nOffset += 1
          ' This fourth nibble gets bits 12-15 of the day mask.
          iResult(3) = EncodeNibble(nOffset, (nBuffer And &HF000) \ 4096)

          nBuffer = CInt(vArguments(2))
          nOffset += 1
          iResult(4) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nBuffer = CInt(vArguments(3))
          nOffset += 1
          iResult(6) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(7) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)


        Case EnumControllerCommand.eSetDateTime
          ReDim iResult(9)
          nOffset = ICC_RTC_DATETIME_OFFSET
          nBuffer = Minute(vArguments(0))
          iResult(0) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nOffset += 1
          If Hour(vArguments(0)) > 12 Then
            nBuffer = Hour(vArguments(0)) - 12
          Else
            nBuffer = Hour(vArguments(0))
          End If
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF))

          nOffset += 1
          If Hour(vArguments(0)) >= 12 Then nBuffer = 1 Else nBuffer = 0
          ' Bit 1 of the flag nibble carries vArguments(1) next to the PM bit. For example, 15:00
          ' with True stores 1 Or 2 = 3.
          If vArguments(1) Then nBuffer = nBuffer Or 2 Else nBuffer = nBuffer And (Not 2)
          iResult(3) = EncodeNibble(nOffset, (nBuffer And &H3))

          nOffset += 1
          nOffset = ICC_RTC_YEAR_OFFSET
          ' The year gets three nibbles at 3876 to 3878, then month goes to 3879 and day to 3880
          ' and 3881.
          nBuffer = Year(vArguments(0))
          iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1
          iResult(6) = EncodeNibble(nOffset, (nBuffer And &HF00) \ 256)
          nOffset += 1
          nBuffer = Month(vArguments(0))
          iResult(7) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          nBuffer = Day(vArguments(0))
          iResult(8) = EncodeNibble(nOffset, (nBuffer And &HF))
          nOffset += 1
          iResult(9) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        Case EnumControllerCommand.eSetControllerParameters
          ReDim iResult(2)
          nBuffer = vArguments(0) \ 10
          nOffset = ICC_PARAM_VOLUME_SENSOR
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
          nIn = CInt(vArguments(1))
          nOffset = ICC_PARAM_RAINFALL_THRESHOLD
          ' Two scales share one byte. Up to 600 the value is stored in steps of 5 (450 gives 90).
          ' Above 600 it is stored in steps of 300 with bit 7 set, so 1500 gives (1500 \ 300) Or
          ' 128 = 133, since \ binds tighter than Or.
          If nIn > 600 Then

            nBuffer = nIn \ 300 Or 128
          Else

            nBuffer = nIn \ 5

          End If
          iResult(1) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

        Case EnumControllerCommand.eSetStationParameters
          ReDim iResult(6)

          ' Each station has eight cells starting at 2624, with station numbers starting at 1.
          ' Slot cell 1 is skipped after the one-bit value.
          nOffset = (ICC_STA_PARAM_BASE + ((vArguments(0) - 1) * (2 * 4)))
          nBuffer = vArguments(1) And 1
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 2
          nBuffer = vArguments(2)

          iResult(1) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(2) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nOffset += 1
          ' Here / divides as Double and the assignment rounds to Integer, halves to even, rather
          ' than truncating as \ does. For example, 13 gives 2.6, which is stored as 3.
          nBuffer = vArguments(3) / 5
          iResult(3) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(4) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)

          nOffset += 1
          nBuffer = vArguments(4)
          iResult(5) = EncodeNibble(nOffset, nBuffer And &HF)
          nOffset += 1
          iResult(6) = EncodeNibble(nOffset, (nBuffer And &HF0) \ 16)
          nOffset += 1

        Case EnumControllerCommand.eSetRainOff
          ReDim iResult(1)
          nBuffer = CInt(vArguments(0))
          nOffset = ICC_PARAM_RAIN_DELAY
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
          ' The mode cell at 4012 takes 3 for on, 4 for off and 5 here. The delay itself keeps
          ' only its low nibble at 2562.
          nBuffer = &H5
          nOffset = ICC_SYS_OFF_OFFSET
          iResult(1) = EncodeNibble(nOffset, nBuffer And &HF)

        Case EnumControllerCommand.eSystemOff
          ReDim iResult(0)
          nOffset = ICC_SYS_OFF_OFFSET
          nBuffer = &H4
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)
        Case EnumControllerCommand.eSystemOn
          ReDim iResult(0)
          nOffset = ICC_SYS_OFF_OFFSET
          nBuffer = &H3
          iResult(0) = EncodeNibble(nOffset, nBuffer And &HF)

      End Select
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Station on and off take a 1-based station number in vArguments(0), and station on also takes a
  ''' byte in vArguments(1). All-stations start takes one nibble value.
  ''' </summary>
  Public Function SRRCommand(ByRef iResult() As Integer, esiInstruction As EnumSRRInstructions, ParamArray vArguments() As Object)
    Try
      Dim nOffset As Integer
      Select Case esiInstruction
        Case EnumSRRInstructions.eManualStationOn
          ReDim iResult(6)
          ' The same byte is written to three tables starting at 48, 72 and 96, two cells per
          ' station. Each table therefore spans 24 cells, which holds 12 stations.
          nOffset = (48 + ((vArguments(0) - 1) * 2))
          iResult(0) = EncodeNibble(nOffset, CInt(vArguments(1) And &HF))
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, CInt((vArguments(1) And &HF0) \ 16))

          nOffset = (72 + ((vArguments(0) - 1) * 2))
          iResult(2) = EncodeNibble(nOffset, CInt(vArguments(1) And &HF))
          nOffset += 1
          iResult(3) = EncodeNibble(nOffset, CInt((vArguments(1) And &HF0) \ 16))

          nOffset = (96 + ((vArguments(0) - 1) * 2))
          iResult(4) = EncodeNibble(nOffset, CInt(vArguments(1) And &HF))
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, CInt((vArguments(1) And &HF0) \ 16))

          ' The 0-based station index goes into one nibble at 472, so it carries indices 0 to 15
          ' intact.
          iResult(6) = EncodeNibble(SRR_MANUAL_STATIONS_START_OFFSET, CInt(vArguments(0) - 1))

        Case EnumSRRInstructions.eManualStationsOff
          ReDim iResult(6)
          ' This clears the same six cells that eManualStationOn writes, and it sets the same
          ' index cell.
          nOffset = (48 + ((vArguments(0) - 1) * 2))
          iResult(0) = EncodeNibble(nOffset, 0)
          nOffset += 1
          iResult(1) = EncodeNibble(nOffset, 0)

          nOffset = (72 + ((vArguments(0) - 1) * 2))
          iResult(2) = EncodeNibble(nOffset, 0)
          nOffset += 1
          iResult(3) = EncodeNibble(nOffset, 0)

          nOffset = (96 + ((vArguments(0) - 1) * 2))
          iResult(4) = EncodeNibble(nOffset, 0)
          nOffset += 1
          iResult(5) = EncodeNibble(nOffset, 0)

          iResult(6) = EncodeNibble(SRR_MANUAL_STATIONS_START_OFFSET, CInt(vArguments(0) - 1))

        Case EnumSRRInstructions.eManualAllStationsStart
          ReDim iResult(1)
          ' vArguments(0) keeps only its low nibble at 423. The stop cell at 434 then gets 11, and
          ' eManualAllStationsEnd later sets it to 12.
          iResult(0) = EncodeNibble(SRR_MANUAL_RUN_OFFSET, CInt(vArguments(0)))
          iResult(1) = EncodeNibble(SRR_MANUAL_STOP_OFFSET, SRR_MANUAL_ALL_STATIONS_ON)

        Case EnumSRRInstructions.eManualAllStationsEnd
          ReDim iResult(0)
          iResult(0) = EncodeNibble(SRR_MANUAL_STOP_OFFSET, SRR_MANUAL_ALL_STATIONS_OFF)
      End Select
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' The SRC test is an equality but the SRR test is a bitwise And, so any value that shares a bit
  ''' with eSRRConfig and does not equal eSRCConfig takes the SRR branch. In that branch iNumber 13
  ''' returns 32 and the default 0 returns 16. Everything else returns 48.
  ''' </summary>
  Public Function GetConfigNumber(eDevice As mdlDeclarations.EnumConfigNumbers, Optional iNumber As Integer = 0) As Integer
    If eDevice = mdlDeclarations.EnumConfigNumbers.eSRCConfig Then
      Return SRC_SRP_CONFIG_NUMBER
    ElseIf eDevice And mdlDeclarations.EnumConfigNumbers.eSRRConfig Then
      ' SRC_SRP_CONFIG_NUMBER and SRR_MANUAL_1_12 are both 16, so the result is the same as
      ' returning SRR_MANUAL_1_12.
      If iNumber > 12 Then Return SRR_MANUAL_13_48 Else Return SRC_SRP_CONFIG_NUMBER
    Else
      Return PROC_SRP_CONFIG_NUMBER
    End If
  End Function

  ''' <summary>
  ''' Packs a cell address and a value into one 16-bit word held in an Integer: the address, cut to
  ''' 12 bits, fills bits 4 to 15, and the value's low nibble fills bits 0 to 3. Words with bit 15
  ''' set are made negative by adding &amp;HFFFF0000 (-65536), the way a signed 16-bit number reads.
  ''' For example, address 2560 gives 40960, which is above &amp;H7FFF, so the word becomes 40960 -
  ''' 65536 = -24576 plus the nibble.
  ''' </summary>
  Private Function EncodeNibble(ByVal nOffset As Integer, ByVal nBuffer As Integer)
    Try
      Dim lBuffer As Long
      lBuffer = nOffset
      lBuffer = (lBuffer And &HFFF) * &H10
      If lBuffer > &H7FFF Then lBuffer = &HFFFF0000 + lBuffer
      Return CInt(lBuffer) + (nBuffer And &HF)
    Catch ex As Exception
    End Try
  End Function

End Module
