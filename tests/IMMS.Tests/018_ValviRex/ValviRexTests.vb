Imports ValviRex
Imports Xunit

' Conventional controllers: RomGen's memory-write words (address * 16 + data nibble) and the hub's frames.
Public Class ValviRexTests

    <Fact>
    Public Sub SrcProgramIsLaidOutAsNibbleWrites()
        Dim w() As Integer = Nothing
        ' Program 1 (second), start 1 at 13:40: quarter hours 128 + 6 = &H86 at 264 + 16.
        RomGen.SRC_ROMMap(w, RomGen.EnumControllerCommand.eProgramStartTime, 1, 1, "13:40")
        Assert.Equal(New Integer() {280 * 16 + 6, 281 * 16 + 8}, w)
        ' Start 2 off: &HB0.
        RomGen.SRC_ROMMap(w, RomGen.EnumControllerCommand.eProgramStartTime, 1, 2, "OFF")
        Assert.Equal(New Integer() {282 * 16 + 0, 283 * 16 + &HB}, w)
        ' Station 2 runs 25 minutes (&H19) at 304 + 24 + 2.
        RomGen.SRC_ROMMap(w, RomGen.EnumControllerCommand.eProgramRuntime, 1, 2, 25)
        Assert.Equal(New Integer() {330 * 16 + 9, 331 * 16 + 1}, w)
        ' Monday, Wednesday and Friday (&H2A) at 458 + 3.
        RomGen.SRC_ROMMap(w, RomGen.EnumControllerCommand.eProgramWaterday, 1,
            RomGen.EnumProgramWaterday.eWDMonday Or RomGen.EnumProgramWaterday.eWDWednesday Or RomGen.EnumProgramWaterday.eWDFriday)
        Assert.Equal(New Integer() {461 * 16 + &HA, 462 * 16 + 2, 463 * 16 + 0}, w)
    End Sub

    <Fact>
    Public Sub ProcRuntimeRoundsHalvesUpAndFoldsLongRuns()
        Dim w() As Integer = Nothing
        ' 25 minutes at 50% is 12.5, sent as 13, then the percentage in tens.
        RomGen.PROC_ROMMap(w, RomGen.EnumControllerCommand.eProgramRuntime, 0, 1, 25, 50)
        Assert.Equal(New Integer() {16 * 16 + 13, 17 * 16 + 0, 18 * 16 + 5}, w)
        ' 200 minutes becomes 120 + 8 = &H80.
        RomGen.PROC_ROMMap(w, RomGen.EnumControllerCommand.eProgramRuntime, 0, 1, 200, 100)
        Assert.Equal(New Integer() {16 * 16 + 0, 17 * 16 + 8, 18 * 16 + 10}, w)
    End Sub

    <Fact>
    Public Sub IccWaterdayWordsHoldTheMaskAndABadStartRaises()
        Dim w() As Integer = Nothing
        ' Program 1 at 16 + 512: Monday, Wednesday and Friday (&H2A) in four nibbles, then interval 3, day 1.
        RomGen.ICC_ROMMap(w, RomGen.EnumControllerCommand.eProgramWaterday, 1,
            RomGen.EnumProgramWaterday.eWDMonday Or RomGen.EnumProgramWaterday.eWDWednesday Or RomGen.EnumProgramWaterday.eWDFriday, 3, 1, 0)
        Assert.Equal(New Integer() {528 * 16 + &HA, 529 * 16 + 2, 530 * 16, 531 * 16, 532 * 16 + 3, 533 * 16, 534 * 16 + 1, 535 * 16}, w)
        ' A start that is no time gives no words to send.
        Assert.ThrowsAny(Of Exception)(Sub() RomGen.ICC_ROMMap(w, RomGen.EnumControllerCommand.eProgramStartTime, 1, 1, "noon"))
    End Sub

    <Fact>
    Public Sub RepairCommandIsFramedForTheHub()
        Dim hub As New clsHub With {.RFidentity = 44134}
        hub.AssignIF(3, 5)
        hub.KillIF(3)
        Dim frame As New List(Of Byte)
        For i As Integer = 0 To CInt(hub.GetSensBufSize(3)) - 1
            frame.Add(CByte(hub.GetSensBufByte(3, i)))
        Next
        ' 01 01, inverse address, hub AC 66, 3 bytes: to the master (FE), type 3, IF 3; then the CRC.
        Dim body As Byte() = {1, 1, &HFE, &HAC, &H66, 3, &HFE, 3, 3}
        Dim crc As Integer = Crc16(body)
        Assert.Equal(body.Concat({CByte(crc >> 8), CByte(crc And &HFF)}), frame)
    End Sub

    <Fact>
    Public Sub HubWhoseModemAnsweredBusyIsNotDialled()
        Dim hub As New clsHub With {.oCommport = New IO.Ports.SerialPort(), .ComType = IMSCore.IMMSEnums.CommType_e.Modem,
                                    .PhoneNum = "5551234", .LastModemResponseValue = clsHub.ModemResponses.busy_e}
        Dim posts As New List(Of String)
        AddHandler hub.MessagePost, Sub(s, m) posts.Add(m)
        Assert.False(hub.ConnectPCandHub())
        Assert.Empty(posts)
        Assert.Equal(EnumHubStatus.eHubDisconnected, hub.HubStatus)
        Assert.Equal("Phone line is busy", hub.LastModemResponse)
    End Sub

    ' CRC-16 with polynomial 1021 and start 0, bit by bit.
    Private Shared Function Crc16(ByVal data As IEnumerable(Of Byte)) As Integer
        Dim c As Integer = 0
        For Each b As Byte In data
            c = c Xor (CInt(b) << 8)
            For k As Integer = 1 To 8
                c = If((c And &H8000) <> 0, (c << 1) Xor &H1021, c << 1) And &HFFFF
            Next
        Next
        Return c
    End Function
    <Fact>
    Public Sub HardwireSiteHubIsGivenTheSiCiHardwirePortTheSyncChecks()
        ' The legacy sync refuses a hardwire site while System.CCCPort is unset; the hub it then
        ' links must open that port, not the ACC hardwire port.
        Dim sys As New IMSCore.CoreFramework.IMMSSystem With {.SystemSites = New IMSCore.CoreFramework.Sites,
            .CCCPort = GenericCommManager.mdlShared.CommPort_e.Comm_3, .ACCHardwirePort = GenericCommManager.mdlShared.CommPort_e.Comm_5}
        Dim site As New IMSCore.CoreFramework.SiteConventional With {.System = sys, .CommType = IMSCore.IMMSEnums.CommType_e.Hardwire}
        sys.SystemSites.Add(site)
        Call New LegacyCommManager().AddHubToBuffer(site, Nothing)
        Assert.Equal(GenericCommManager.mdlShared.CommPort_e.Comm_3, CType(site.HubInterface, clsHub).ComPortNumber)
    End Sub
End Class
