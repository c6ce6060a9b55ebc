' Holds the raw numeric codes of one ACC controller log entry and turns them into text for
' display: log type, description, reason, mode, program index, address, address type, SSG number
' and facepack firmware versions. Each setter stores its value and, unless LoadStatusManager
' reports a load in progress, marks DataStatus as ChangedByUser. Setting Description_ACC also
' rebuilds the cached DescriptionText, and that text depends on the current LogType, so LogType
' has to be assigned first. DisplayProgramName and DisplayAddress decode the program index and
' address against the owning Controller's ProgramsList and StationList, choosing a rule from log
' type, description, reason, mode and firmware version. Localized text comes from I18n.GetString,
' and several lookups treat a returned string equal to the key as a missing entry.
Imports GenericCommManager

Namespace CoreFramework
''' <summary>
''' ACC-specific alarm record: the base Alarm supplies Controller and DataStatus, and this class
''' adds the ACC log fields and their display decoding.
''' </summary>
Public Class AlarmACC
    Inherits IMSCore.CoreFramework.Alarm
#Region " Class Constructor "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region " ACC Specific Public Fields "
    Private pAlarmText As String
    Private pModeID As Integer
    Private pEventDate As Date
    Private pDescriptionID As Integer
    Private pReasonID As Integer
    Private pLogType As Integer
    ''' <summary>
    ''' -1 means no program index; every range check in DisplayProgramName sends it to "-----".
    ''' </summary>
    Private pUserPrgIndex As Integer = -1
    ''' <summary>
    ''' -1 means no address; DisplayAddress returns "-----" for any negative value before it looks
    ''' at the address type.
    ''' </summary>
    Private pAddress As Integer = -1
    Private pAddressType As AddressType
    ''' <summary>
    ''' DisplayAddress compares this with 400 to choose between the older and newer address decoding
    ''' rules.
    ''' </summary>
    Private pFacepkFW As Integer

    Private pEngFlarVersion As Integer

    ''' <summary>
    ''' Only values from 1 to 20 are appended to a station name in DisplayAddress, so the default -1
    ''' adds nothing.
    ''' </summary>
    Private pSSGNumber As Integer = -1
    ''' <summary>
    ''' Stays "&lt;N/A&gt;" until Description_ACC is first assigned, because only that setter
    ''' refreshes it.
    ''' </summary>
    Private pDescriptionText As String = "<N/A>"

#End Region
#Region " End ACC Specific Public Field "

    ''' <summary>
    ''' Every setter in this class follows the same pattern: store the value, then flag the record
    ''' as user-edited only when no load is running.
    ''' </summary>
    Public Property SSGNumber() As Integer
        Get
            Return Me.pSSGNumber
        End Get
        Set(ByVal Value As Integer)
            pSSGNumber = Value
            ' Skipping the flag while IsLoading is true means records filled from stored data are
            ' not reported as user changes.
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    Public Property FacepackFirmwareVersion() As Integer
        Get
            Return Me.pFacepkFW
        End Get
        Set(ByVal Value As Integer)
            pFacepkFW = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    Public Property FacepackEngineeringVersion() As Integer
        Get
            Return Me.pEngFlarVersion
        End Get
        Set(ByVal Value As Integer)
            pEngFlarVersion = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property


    Public Property AddressType() As AddressType
        Get
            Return Me.pAddressType
        End Get
        Set(ByVal Value As AddressType)
            pAddressType = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the text for the program column from pUserPrgIndex, whose meaning depends on LogType,
    ''' Description_ACC, Reason_ACC and Mode_ACC: it can be a port, a polling state, a sensor type,
    ''' a program slot or a custom manual number. Any exception, for example a missing Controller or
    ''' a short ProgramsList, is caught and gives "-----".
    ''' </summary>
    Public ReadOnly Property DisplayProgramName() As String
        Get
            Dim retVal As String
            Dim snBufferA As String
            Dim capitalCount As Integer
            Dim sensorType As AccServerCore.AccCoreFramework.enumSensorTypes
            Dim sensorTypeName As String
            Dim test As Char
            Try

                ' The LogType setter keeps pLogType inside the enumLogType range by forcing
                ' out-of-range values to Basic, so only those enum values reach this Select.
                Select Case Me.LogType
                    Case 3 'BASIC LOGS
                        ' For description 9, reason 15 means the index holds a polling state (4
                        ' on, 5 off). Any other reason means it holds a port (0 for A, 1 for B).
                        ' Every other index gives "-----".
                        If Description_ACC = 9 Then 'PORT COMM TO SEE IF REASON IS IN PORT A OR PORT IN POLL TURNED ON OR OFF
                            If Reason_ACC = 15 Then
                                Select Case Me.pUserPrgIndex
                                    Case 4 : retVal = "Polling Turned On"
                                    Case 5 : retVal = "Polling Turned Off"
                                    Case Else : retVal = "-----"

                                End Select
                            Else
                                Select Case Me.pUserPrgIndex
                                    Case 0 : retVal = "Port A"
                                    Case 1 : retVal = "Port B"
                                    Case Else : retVal = "-----"
                                End Select
                            End If

                        Else
                            ' For description 0 the index is a sensor type from 0 to 5, shown as
                            ' its enumSensorTypes member name with spaces added.
                            If Description_ACC = 0 Then
                                If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 6) Then
                                    sensorType = Me.pUserPrgIndex
                                    sensorTypeName = sensorType.ToString()
                                    ' snBufferA starts as Nothing, and VB string concatenation
                                    ' treats that as empty, so the loop can append to it directly.
                                    capitalCount = 0
                                    For Each test In sensorTypeName
                                        If [Char].IsUpper(test) Then
                                            capitalCount = capitalCount + 1
                                            ' A space goes before every capital letter except the
                                            ' first, so a name such as "AbcDef" becomes "Abc Def"
                                            ' with no leading space.
                                            If capitalCount > 1 Then snBufferA &= " "
                                            snBufferA &= test
                                        Else
                                            snBufferA &= test
                                        End If
                                    Next
                                    snBufferA = Trim(snBufferA)
                                    ' Splitting on capitals breaks a leading "ET" apart: "ETAbc"
                                    ' first becomes "E T Abc", and this Replace turns it back into
                                    ' "ET Abc".
                                    snBufferA = Replace(snBufferA, "E T ", "ET ")
                                    retVal = snBufferA
                                Else
                                    retVal = "-----"
                                End If
                            Else
                                ' For any other description, indexes 0 to 5 select a program slot.
                                ' A program whose ToString is empty is shown by its letter
                                ' instead, for example "Program (A)".
                                If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 6) Then
                                    Dim prognm As String
                                    prognm = Controller.ProgramsList(pUserPrgIndex).ToString()
                                    If Len(prognm) = 0 Then
                                        retVal = "Program (" & Controller.ProgramsList(pUserPrgIndex).ProgramLetter & ")"
                                    Else
                                        retVal = prognm
                                    End If
                                Else
                                    retVal = "-----"
                                End If

                            End If
                        End If
                    ' In log type 2 the mode decides how the index is read. Modes 5, 8, 9 and 11
                    ' show no program, mode 4 shows a custom manual number, and every other mode
                    ' shows a program slot.
                    Case 2
                        Select Case Me.Mode_ACC
                            Case 5, 8, 9, 11
                                retVal = "-----"
                            Case 4
                                ' The custom manual index is zero-based and shown one-based, as
                                ' for description 32 below: index 0 gives "Cust. Man. #1".
                                retVal = "Cust. Man. #" & (pUserPrgIndex + 1)
                            Case Else
                                Dim text As String = GenericCommManager.I18n.GetString("CTLA_PROGRAM_1213")

                                ' Same program-slot lookup as in the basic-log branch: indexes 0
                                ' to 5 only, with an empty name falling back to the program
                                ' letter.
                                If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 6) Then
                                    Dim prognm As String
                                    prognm = Controller.ProgramsList(pUserPrgIndex).ToString()
                                    If Len(prognm) = 0 Then
                                        retVal = "Program (" & Controller.ProgramsList(pUserPrgIndex).ProgramLetter & ")"
                                    Else
                                        retVal = prognm
                                    End If
                                Else
                                    retVal = "-----"
                                End If
                        End Select

                    ' In log type 1 only description 1 (current program) and description 32
                    ' (custom manual) show anything. Every other description gives "-----".
                    Case 1 'MORE DETAIL 
                        Select Case Description_ACC
                            Case 1 ' PROGRAM CURRENT
                                If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 6) Then
                                    Dim prognm As String
                                    prognm = Controller.ProgramsList(pUserPrgIndex).ToString()
                                    If Len(prognm) = 0 Then
                                        retVal = "Program (" & Controller.ProgramsList(pUserPrgIndex).ProgramLetter & ")"
                                    Else
                                        retVal = prognm
                                    End If
                                Else
                                    retVal = "-----"
                                End If
                            Case 32
                                ' Custom manual numbers accept only indexes 0 to 2, and only when
                                ' Controller is an ACCController, so index 2 shows "Cust. Man.
                                ' #3".
                                If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 3) Then
                                    If TypeOf Controller Is ACCController Then
                                        retVal = "Cust. Man. #" & (Me.pUserPrgIndex + 1)
                                    Else
                                        retVal = "-----"
                                    End If
                                Else
                                    retVal = "-----"
                                End If
                            Case Else
                                retVal = "-----"
                        End Select
                    ' Any other log type reads the index as a program slot with the same 0 to 5
                    ' range and letter fallback.
                    Case Else
                        If (Me.pUserPrgIndex >= 0) And (Me.pUserPrgIndex < 6) Then
                            Dim prognm As String
                            prognm = Controller.ProgramsList(pUserPrgIndex).ToString()
                            If Len(prognm) = 0 Then
                                retVal = "Program (" & Controller.ProgramsList(pUserPrgIndex).ProgramLetter & ")"
                            Else
                                retVal = prognm
                            End If
                        Else
                            retVal = "-----"
                        End If
                End Select
            Catch ex As Exception
                retVal = "-----"
            End Try
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Builds the text for the address column from pAddress and pAddressType. For stations it may
    ''' shift the address, decode packed bits, or add an SSG suffix before it looks the station up
    ''' in Controller.StationList.
    ''' </summary>
    Public ReadOnly Property DisplayAddress() As String
        Get
            '------------------------------------------------------------------------------------------
            Dim accAddress As Integer = Me.pAddress
            Dim addressName As String = ""
            Dim retVal As String
            '------------------------------------------------------------------------------------------
            'If this.pAddress <0 then address is undefined
            If (Me.pAddress < 0) Then
                Return "-----"
            End If
            ' Each address type has its own formatting. Only the Station branch depends on the
            ' controller, the firmware version and the log codes.
            Select Case Me.pAddressType
                Case AddressType.Station 
                    ' With a controller, the station index is resolved to a full name. Without
                    ' one, the branch at the Else below applies the same shift and returns only
                    ' the number.
                    If Not (Controller) Is Nothing Then
                        Try
                            ' Below firmware 400, basic logs with description 1 and reason 1, 2, 3
                            ' or 10, description 6 and reason 7, or description 8 and reason 6
                            ' have their address reduced by one before it indexes StationList. For
                            ' example, address 5 with description 1 and reason 3 looks up entry 4.
                            If (pFacepkFW < 400) Then
                                If (Me.LogType = 3) Then
                                    If (Me.Description_ACC = 1) Then
                                        If (Me.Reason_ACC = 3) Then
                                            accAddress = accAddress - 1
                                        ElseIf (Me.Reason_ACC = 10) Then
                                            accAddress = accAddress - 1
                                        ElseIf Me.Reason_ACC = 1 Then
                                            accAddress = accAddress - 1
                                        ElseIf Me.Reason_ACC = 2 Then
                                            accAddress = accAddress - 1
                                        End If
                                    ElseIf (Me.Description_ACC = 6) Then
                                        If (Me.Reason_ACC = 7) Then
                                            accAddress = accAddress - 1
                                        End If
                                    ElseIf Me.Description_ACC = 8 Then
                                        If (Me.Reason_ACC = 6) Then
                                            accAddress = accAddress - 1
                                        End If
                                    End If
                                End If
                            Else
                                ' From firmware 400 no shift is applied. Instead, descriptions 11
                                ' and 9 return their own text directly, and descriptions 1, 6 and
                                ' 8 may gain an SSG suffix.
                                If (Me.LogType = 3) Then
                                    Dim temp As String = "<N/A>"
                                    Select Case Me.Description_ACC
                                        Case 11
                                            ' Description 11 packs two codes into the address:
                                            ' bits 4 to 7 select a facepack message and bits 0 to
                                            ' 3 a detail message. For address 35 (hex 23) the
                                            ' facepack code is 2 and the detail code is 3.
                                            Dim Facepack As Integer = (Me.pAddress And 240) \ 16
                                            ' A facepack code of 0 returns "-----". Codes above 4
                                            ' leave temp at "<N/A>", and that is returned.
                                            If Facepack > 0 Then
                                                Dim mstation As Integer = Me.pAddress And 15
                                                Select Case Facepack
                                                    Case 1 : temp = GenericCommManager.I18n.GetString("IMMS_CRYSTAL_1962")
                                                    Case 2 : temp = GenericCommManager.I18n.GetString("IMMS_ACCESSR_1963")
                                                    Case 3 : temp = GenericCommManager.I18n.GetString("IMMS_VALUESO_1964")
                                                    Case 4 : temp = GenericCommManager.I18n.GetString("IMMS_OUTOFRA_1965")
                                                End Select
                                                ' Detail text is appended only when a facepack
                                                ' message was found. Detail 0 and details above 13
                                                ' add nothing.
                                                If temp <> "<N/A>" Then
                                                    Select Case mstation
                                                        Case 0
                                                        Case 1 : temp &= GenericCommManager.I18n.GetString("IMMS_FIRSTCO_1966")
                                                        Case 2 : temp &= GenericCommManager.I18n.GetString("IMMS_ADDRESS_1967")
                                                        Case 3 : temp &= GenericCommManager.I18n.GetString("IMMS_SECONDC_1968")
                                                        Case 4 : temp &= GenericCommManager.I18n.GetString("IMMS_SECONDS_1969")
                                                        Case 5 : temp &= GenericCommManager.I18n.GetString("IMMS_MINUTES_1970")
                                                        Case 6 : temp &= GenericCommManager.I18n.GetString("IMMS_HOURS_1971")
                                                        Case 7 : temp &= GenericCommManager.I18n.GetString("IMMS_DAYOFWE_1972")
                                                        Case 8 : temp &= GenericCommManager.I18n.GetString("IMMS_DATE_1973")
                                                        Case 9 : temp &= GenericCommManager.I18n.GetString("IMMS_MONTH_1974")
                                                        Case 10 : temp &= GenericCommManager.I18n.GetString("IMMS_YEAR_1975")
                                                        Case 11 : temp &= GenericCommManager.I18n.GetString("IMMS_CONTROL_1976")
                                                        Case 12 : temp &= GenericCommManager.I18n.GetString("IMMS_CHARGER_1977")
                                                        Case 13 : temp &= GenericCommManager.I18n.GetString("IMMS_FLAG_1978")
                                                    End Select
                                                End If
                                                ' This result is returned without any StationList
                                                ' lookup, so the shared lookup code below is never
                                                ' reached for description 11.
                                                Return temp
                                            Else
                                                Return "-----"
                                            End If

                                        Case 9
                                            If Reason_ACC <> 15 Then
                                                ' Shows the sensor decoder number counting from one,
                                                ' so address 0 gives "Sen Dec # (1)". Reason 15
                                                ' gives "-----" instead.
                                                Return "Sen Dec # (" & (Me.pAddress + 1) & ")"
                                            Else
                                                Return "-----"
                                            End If

                                        Case 1, 6, 8
                                            ' The address here is not shifted, so it indexes
                                            ' StationList as it stands. The suffix is added only
                                            ' for addresses 0 to 98 and SSG numbers 1 to 20, for
                                            ' example "(3)".
                                            If Address >= 0 And Address <= 98 Then
                                                If SSGNumber > 0 And SSGNumber <= 20 Then
                                                    addressName = "(" + SSGNumber.ToString() + ")"
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                                ' An address of 0 that was shifted down becomes -1 and is shown as
                                ' "-----" rather than used as an index.
                                If accAddress < 0 Then
                                    retVal = "-----"
                                Else
                                    If Len(addressName) > 0 Then
                                        ' StationList is indexed directly; an index beyond the
                                        ' list raises an exception, which the Catch below handles.
                                        retVal = Controller.StationList(accAddress).FullName + " " + addressName
                                    Else
                                        retVal = Controller.StationList(accAddress).FullName
                                    End If
                                End If
                            Catch ex As Exception
                                ' Any failure in the lookup falls back to the numeric address,
                                ' converted implicitly to its string form.
                                retVal = accAddress
                            End Try
                        Else
                            ' Repeats the firmware-below-400 shift rule from the controller
                            ' branch, so a change to either list of description and reason pairs
                            ' has to be made in both places.
                            If (pFacepkFW < 400) Then
                                If (Me.LogType = 3) Then
                                    If (Me.Description_ACC = 1) Then
                                        If (Me.Reason_ACC = 3) Then
                                            accAddress = accAddress - 1
                                        ElseIf (Me.Reason_ACC = 10) Then
                                            accAddress = accAddress - 1
                                        ElseIf Me.Reason_ACC = 1 Then
                                            accAddress = accAddress - 1
                                        ElseIf Me.Reason_ACC = 2 Then
                                            accAddress = accAddress - 1
                                        End If
                                    ElseIf (Me.Description_ACC = 6) Then
                                        If (Me.Reason_ACC = 7) Then
                                            accAddress = accAddress - 1
                                        End If
                                    ElseIf Me.Description_ACC = 8 Then
                                        If (Me.Reason_ACC = 6) Then
                                            accAddress = accAddress - 1
                                        End If
                                    End If
                                End If    
                            End If
                            ' With no controller only the shifted number is shown; unlike the
                            ' controller branch, a shifted value of -1 appears as "-1".
                            retVal = accAddress.ToString()
                        End If

                Case AddressType.PMV
                    ' The + runs before the &, so this shows |240 - address| + 1: address 240
                    ' gives "PMV #(1)" and 235 gives "PMV #(6)".
                    retVal = "PMV #(" & Math.Abs(240 - Me.pAddress) + 1 & ")"
                Case AddressType.ADM
                    If (pFacepkFW < 400) Then
                        If (Description_ACC = 4) Then
                        End If
                    Else
                        If (Description_ACC = 4) Then
                            accAddress += 1
                        End If
                    End If
                    ' The ADM result is the fixed text "ADM", whatever the address, firmware or
                    ' description.
                    retVal = "ADM"
                Case AddressType.Sensor
                    ' Sensor addresses are shown as stored, with no offset, unlike the one-based
                    ' sensor decoder text for description 9.
                    retVal = "Sensor #(" & accAddress & ")"
                Case AddressType.CustManDelay
                    retVal = "Custom Manual Delay"
                Case AddressType.StationDelay
                    retVal = "Delay Between Stations"

            End Select

            Return retVal
            '------------------------------------------------------------------------------------------

        End Get
    End Property

    ''' <summary>
    ''' Raw index read by DisplayProgramName. Depending on the log codes it holds a program slot,
    ''' sensor type, port, polling state or custom manual number, and -1 means none.
    ''' </summary>
    Public Property ProgramIndex() As Integer
        Get
            Return Me.pUserPrgIndex
        End Get
        Set(ByVal Value As Integer)
            pUserPrgIndex = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raw address decoded by DisplayAddress according to AddressType, Description_ACC, Reason_ACC,
    ''' LogType and the facepack firmware version.
    ''' </summary>
    Public Property Address() As Integer
        Get
            Return Me.pAddress
        End Get
        Set(ByVal Value As Integer)
            pAddress = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property
    Public Property EventDate_ACC() As Date
        Get
            Try
                Return (pEventDate)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Date)
            pEventDate = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the localized description from pDescriptionID and the log type. Each kind uses its
    ''' own key prefix and a fixed base offset added to the ID. When I18n returns the key unchanged,
    ''' which this code treats as a missing entry, a numeric fallback is used instead.
    ''' </summary>
    Private Function LoadAlmDescription_ACC() As String
        Dim retVal As String
        Try
            ' -1 means no description and short-circuits to "-----" before any key is built.
            If pDescriptionID = -1 Then
                Return "-----"
            End If

            Dim logKind As AccServerCore.AccCoreFramework.enumLogType

            ' Log types above 3 are read as Basic, matching the clamping done by the LogType
            ' setter.
            If Me.LogType > 3 Then
                logKind = AccServerCore.AccCoreFramework.enumLogType.Basic
            Else
                logKind = Me.LogType
            End If
            Dim description As String = ""
            Select Case logKind
                Case AccServerCore.AccCoreFramework.enumLogType.Alarm, AccServerCore.AccCoreFramework.enumLogType.Basic
                    Dim descriptionKey As String = ""
                    ' The key carries the offset number and the raw ID, so ID 5 gives
                    ' "ACC_ALMLOG_2261_5". The case-insensitive compare below detects a missing
                    ' entry, and the fallback is the localized alarm label followed by " : 5".
                    descriptionKey = "ACC_ALMLOG_" & (2256 + pDescriptionID) & "_" & pDescriptionID
                    description = GenericCommManager.I18n.GetString(descriptionKey)
                    If (String.Compare(description, descriptionKey, True) = 0) Then
                        retVal = GenericCommManager.I18n.GetString("FRMM_ALARM_1004") & " : " & pDescriptionID
                    Else
                        retVal = description
                    End If
                Case AccServerCore.AccCoreFramework.enumLogType.Communication
                    Dim descriptionKey As String = ""
                    ' Communication logs use offset 2238, so ID 3 gives "ACC_STALOG_2241_3". A
                    ' missing entry falls back to the bare ID as text.
                    descriptionKey = "ACC_STALOG_" & (2238 + pDescriptionID) & "_" & pDescriptionID
                    description = GenericCommManager.I18n.GetString(descriptionKey)
                    If (String.Compare(description, descriptionKey, True) = 0) Then
                        retVal = pDescriptionID
                    Else
                        retVal = description
                    End If
                Case AccServerCore.AccCoreFramework.enumLogType.System
                    Dim descriptionKey As String = ""
                    ' System logs use offset 2191, so ID 3 gives "ACC_SYSLOG_2194_3". As with
                    ' communication logs, a missing entry falls back to the bare ID.
                    descriptionKey = "ACC_SYSLOG_" & (2191 + pDescriptionID) & "_" & pDescriptionID
                    description = GenericCommManager.I18n.GetString(descriptionKey)
                    If (String.Compare(description, descriptionKey, True) = 0) Then
                        retVal = pDescriptionID
                    Else
                        retVal = description
                    End If
            End Select

        Catch ex As Exception
            retVal = "-----"
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns "-----" for a description ID of -1 or on any exception. Otherwise it returns the
    ''' text from LoadAlmDescription_ACC, so the result depends on the current log type and
    ''' description ID.
    ''' </summary>
    Private Function LoadAlmReason() As String
        Dim retVal As String
        Try
            If pDescriptionID = -1 Then
                Return "-----"
            End If

            Dim logKind As AccServerCore.AccCoreFramework.enumLogType

            If Me.LogType > 3 Then
                logKind = AccServerCore.AccCoreFramework.enumLogType.Basic
            Else
                logKind = Me.LogType
            End If
            retVal = LoadAlmDescription_ACC()
            Return retVal
        Catch ex As Exception
            retVal = "-----"
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Cached text, refreshed only when Description_ACC is set. A later change to LogType does not
    ''' update it.
    ''' </summary>
    Public ReadOnly Property DescriptionText() As String
        Get
            Return pDescriptionText
        End Get
    End Property
    Public Property Description_ACC() As Integer
        Get
            Try
                Return (pDescriptionID)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Integer)
            pDescriptionID = Value
            ' Rebuilt on every assignment, including during loads, using whatever LogType is set
            ' at that moment.
            pDescriptionText = LoadAlmReason()
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reason for ACC Alarm
    ''' </summary>
    Public ReadOnly Property ReasonText() As String
        Get
            ' Both -1 and 0 mean no reason and show "-----".
            If (Me.pReasonID = -1) Then
                Return "-----"
            End If
            ' Reasons 1 to 17 map to keys whose number is 2273 plus the reason, so reason 4 reads
            ' "ACC_ALMREA_2277_4". Unlike descriptions, whatever GetString returns is shown, even
            ' when the entry is missing.
            Select Case pReasonID
                Case 0
                    Return "-----"
                Case 1
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2274_1")
                Case 2
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2275_2")
                Case 3
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2276_3")
                Case 4
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2277_4")
                Case 5
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2278_5")
                Case 6
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2279_6")
                Case 7
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2280_7")
                Case 8
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2281_8")
                Case 9
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2282_9")
                Case 10
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2283_10")
                Case 11
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2284_11")
                Case 12
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2285_12")
                Case 13
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2286_13")
                Case 14
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2287_14")
                Case 15
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2288_15")
                Case 16
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2289_16")
                Case 17
                    Return GenericCommManager.I18n.GetString("ACC_ALMREA_2290_17")
                Case Else
                    Return "-----"
            End Select
        End Get
    End Property
    Public Property LogType() As Integer
        Get
            Return pLogType
        End Get
        Set(ByVal Value As Integer)
            ' Values above Basic, 0, and values below Alarm are all stored as Basic, so pLogType
            ' always holds a value from Alarm to Basic in enumLogType.
            If Value > AccServerCore.AccCoreFramework.enumLogType.Basic Then
                Value = AccServerCore.AccCoreFramework.enumLogType.Basic

            End If
            If Value = 0 Then
                Value = AccServerCore.AccCoreFramework.enumLogType.Basic

            End If
            If Value < AccServerCore.AccCoreFramework.enumLogType.Alarm Then
                Value = AccServerCore.AccCoreFramework.enumLogType.Basic
            End If
            pLogType = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raw reason code. ReasonText localizes it, and DisplayProgramName and DisplayAddress use it
    ''' to choose their decoding rules.
    ''' </summary>
    Public Property Reason_ACC() As Integer
        Get
            Try
                Return (pReasonID)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Integer)
            pReasonID = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    ''' <summary>
    ''' Localizes pModeID. Modes 1 to 15 map to keys whose number is 2314 plus the mode, so mode 3
    ''' reads "ACC_MODEID_2317_3". Mode 0, values above 15 and any exception give "-----".
    ''' </summary>
    Public ReadOnly Property ModeText() As String
        Get
            Try
                Dim modeid As String
                Dim resourceText As String
                Select Case pModeID
                    Case 0
                        modeid = "-----"
                        resourceText = "-----"
                        Return "-----"
                    Case 1
                        modeid = "ACC_MODEID_2315_1"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 2
                        modeid = "ACC_MODEID_2316_2"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 3
                        modeid = "ACC_MODEID_2317_3"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 4
                        modeid = "ACC_MODEID_2318_4"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 5
                        modeid = "ACC_MODEID_2319_5"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 6
                        modeid = "ACC_MODEID_2320_6"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 7
                        modeid = "ACC_MODEID_2321_7"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 8
                        modeid = "ACC_MODEID_2322_8"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 9
                        modeid = "ACC_MODEID_2323_9"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 10
                        modeid = "ACC_MODEID_2324_10"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 11
                        modeid = "ACC_MODEID_2325_11"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 12
                        modeid = "ACC_MODEID_2326_12"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 13
                        modeid = "ACC_MODEID_2327_13"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 14
                        modeid = "ACC_MODEID_2328_14"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case 15
                        modeid = "ACC_MODEID_2329_15"
                        resourceText = GenericCommManager.I18n.GetString(modeid)
                    Case Else
                        modeid = "-----"
                        resourceText = "-----"
                        Return "-----"
                End Select
                ' A case-sensitive match between key and result is treated as a missing entry, and
                ' the mode number is shown instead, for example "3".
                If (String.Compare(modeid, resourceText) = 0) Then
                    If (pModeID = 0) Then
                        Return "-----"
                    Else
                        Return CType(pModeID, Integer).ToString()
                    End If

                End If
                Return resourceText
            Catch ex As Exception
                Return "-----"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Raw mode code. DisplayProgramName uses it for log type 2, where mode 4 means a custom manual
    ''' and modes 5, 8, 9 and 11 hide the program.
    ''' </summary>
    Public Property Mode_ACC() As Integer
        Get
            Try
                Return (pModeID)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Integer)
            pModeID = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ChangedByUser
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always reports the ACC device type for this alarm class.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceType() As GenericCommManager.mdlDeclarations.DeviceType_e
        Get
            Return GenericCommManager.mdlDeclarations.DeviceType_e.ACC
        End Get
    End Property
#End Region
End Class
End Namespace
