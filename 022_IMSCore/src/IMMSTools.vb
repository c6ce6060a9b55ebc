' Shared helpers for the rest of the program, kept in one module. It reads the current culture's
' time pattern to decide between 12- and 24-hour display, and formats start times from that
' decision. It caps runtimes per controller type and builds port settings from a site or
' controller. It also quotes strings for SQL text, fills station-count combo boxes, trims enum
' names and checks data-status transitions. Most helpers catch their own exceptions and return a
' fallback value or Nothing.
Option Strict Off
Option Explicit On
Imports System.Globalization.CultureInfo
Imports System.Reflection
Imports System.Globalization
Imports GenericCommManager
Imports IMSCore.CoreFramework

Public Module IMMSTools

    ''' <summary>
    ''' Locale-info type that GetShortDateFormat passes to GetLocaleInfo to ask for the short date
    ''' pattern.
    ''' </summary>
    Private Const LOCALE_SSHORTDATE As Long = &H1F

    Public Const NOT_USED As String = "-----"

    Private handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")

    Public Enum EnumTimeFormat
        eAMPM = 0
        e24H = 1
    End Enum

    ' used in conjunction with controller verification processing
    Public Enum VerificationReportType_e
        System_e = 0
        Site_e = 1
        Controller_e = 2
    End Enum

    ' This is just a simple test to be sure another module can use this.
    Public _currentDBVersion As String

    'Declaration for GetLocaleInfo.
    'Declaration for GetSystemDefaultLCID.
    Public Declare Function GetSystemDefaultLCID Lib "kernel32" () As Long


    Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Long, ByVal LCType As Long, ByVal lpLCData As String, ByVal cchData As Long) As Long

    ''' <summary>
    ''' The private Integer-typed declarations match the 32-bit Win32 parameter sizes;
    ''' GetShortDateFormat and GetData call these rather than the public Long-typed ones.
    ''' </summary>
    Private Declare Function GetSystemDefaultLCID32 Lib "kernel32" Alias "GetSystemDefaultLCID" () As Integer

    Private Declare Function GetLocaleInfo32 Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer

    Function SensorTypeString(ByVal eValue As IMMSEnums.SensorTypes_e) As String

        ' Choose is 1-based, so enum value 0 maps to "None" and values 1 to 5 map to the localized
        ' names in order. An index outside 1..6 makes Choose return Nothing. Every GetString call
        ' runs on each call, because Choose evaluates all its arguments.
        SensorTypeString = CStr(Choose(eValue + 1, "None", _
                                        GenericCommManager.I18n.GetString("MDLS_RAINCLI_1154"), _
                                        GenericCommManager.I18n.GetString("MDLS_FREEZEC_1155"), _
                                        GenericCommManager.I18n.GetString("MDLS_WINDCLI_1156"), _
                                        GenericCommManager.I18n.GetString("MDLS_MWS_1157"), _
                                        GenericCommManager.I18n.GetString("MDLS_FLOWCLI_1158")))
    End Function

    ''' <summary>
    ''' Only ACCController, BController and CustomManual objects are handled. For any other type, or
    ''' when an exception reaches the handler (for example a CustomManual whose Controller is
    ''' Nothing), the function reaches its end without a Return and yields Nothing.
    ''' </summary>
    Public Function GetFormattedControllerName(ByVal obj As Object, Optional ByVal blnIgnoreControllerPrefix As Boolean = False) As String
        Try
            If TypeOf (obj) Is ACCController Then
                Dim ctlr As ControllerBase = CType(obj, ControllerBase)
                Return ctlr.FullName
            ElseIf TypeOf (obj) Is BController Then
                Dim ctlr As ControllerBase = CType(obj, ControllerBase)
                Return ctlr.FullName
            ElseIf TypeOf (obj) Is CustomManual Then
                Dim cust As CustomManual = CType(obj, CustomManual)
                Dim ctlr As ControllerBase = cust.Controller
                Return ctlr.FullName
            End If
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when ctlr is Nothing, when the controller type is not listed below, or when an
    ''' exception is swallowed. Otherwise it returns seconds capped at MaxRuntime * 60; for example,
    ''' with MaxRuntime 99 an input of 7000 becomes 5940.
    ''' </summary>
    Public Function ValidateTimeInt(ByVal ctlr As ControllerBase, ByVal progIndex As Integer, ByVal iTimeSec As Integer) As Integer
        Dim Sec As Integer
        ' Integer division truncates, so with MaxRuntime 99 an input of 5999 s counts as 99
        ' minutes; the caps below therefore compare whole seconds against MaxRuntime * 60.
        Dim SecInMin As Integer = iTimeSec \ 60
        Dim SF As Double = 1
        Dim ival As Integer

        If ctlr Is Nothing Then
            ival = 0
        Else
            SF = ctlr.ProgramsList(progIndex).GetRuntimeScaleFactor()
            If SF > 1 Then SF = 1
            Try
                Select Case ctlr.ControllerType
                    Case IMMSEnums.ControllerType_e.SRC_Controller
                        If iTimeSec > ctlr.Rules.MaxRuntime * 60 Then
                            Sec = ctlr.Rules.MaxRuntime * 60
                        Else
                            Sec = iTimeSec
                        End If
                        '6/16/05 ACC validation no longer confined to minutes...
                        ' one entry has been allowed to 7200 (2hrs)...
                    Case IMMSEnums.ControllerType_e.ICC_Controller
                        ' Only program index 3 on an ICC controller gets six times the usual cap;
                        ' with MaxRuntime 20 that is 7200 seconds instead of 1200.
                        If progIndex = 3 Then
                            If iTimeSec > (ctlr.Rules.MaxRuntime * 360) Then
                                Sec = ctlr.Rules.MaxRuntime * 36 * 10
                            Else
                                Sec = iTimeSec
                            End If
                        Else
                            If iTimeSec > ctlr.Rules.MaxRuntime * 60 Then
                                Sec = ctlr.Rules.MaxRuntime * 60
                            Else
                                Sec = iTimeSec
                            End If
                        End If
                    Case IMMSEnums.ControllerType_e.ACC_Controller, IMMSEnums.ControllerType_e.ACCDecoder_Controller
                        If iTimeSec > ctlr.Rules.MaxRuntime * 60 Then
                            Sec = ctlr.Rules.MaxRuntime * 60
                        Else
                            Sec = iTimeSec ' does not need to be on 30 sec multiple now - handled by enum
                        End If
                    ' The cap is checked first. Below 120 minutes the value is kept exactly; from
                    ' 120 minutes on it is rounded down to a multiple of 600 seconds, so 7799 s
                    ' (129 min) becomes 12 * 600 = 7200.
                    Case IMMSEnums.ControllerType_e.ProC_Controller
                        If iTimeSec > ctlr.Rules.MaxRuntime * 60 Then
                            Sec = ctlr.Rules.MaxRuntime * 60
                        ElseIf SecInMin < 120 Then
                            Sec = iTimeSec ' time less than 120 minutes is not truncated for Pro-C
                        Else
                            ' truncate to nearest 10 minutes
                            Sec = CInt(iTimeSec \ 600) * 600
                        End If
                End Select
                ' convert sec to proper format
                ' at present, return format is always seconds, but for some controllers
                ' in the future, what is saved internal to the program may not be seconds.
                ' example: time saved in 500 sec for plantscapes
                ival = Sec
            Catch ex As Exception
            End Try
        End If

        Return ival
    End Function

    ''' <summary>
    ''' The port settings of an ACC site, or of the site of an ACC controller: its connection
    ''' type, port, phone number, IP address and write delay, at the system's baud rate (4800
    ''' when none is set). A hardwire ACC site without a port of its own uses the system's ACC
    ''' hardwire port, a conventional hardwire site the system's SiCi hardwire (CCC) port, which
    ''' the legacy sync checks before it links the hub; a modem site the system's modem port.
    ''' </summary>
    Public Function GetPortSettings(ByVal obj As Object) As GenericCommManager.mdlDeclarations.PortSettings
        ' An obj that is neither a ControllerBase nor a SiteBase makes CType throw, and Nothing
        ' leaves site as Nothing so the next property access throws; neither is caught here.
        Dim site As SiteBase
        If TypeOf obj Is ControllerBase Then
            site = CType(obj, ControllerBase).Site
        Else
            site = CType(obj, SiteBase)
        End If
        Dim connType As DraraRen.GlobalUtility.CommConnectionType = DraraRen.GlobalUtility.CommConnectionType.Hardwire
        ' The default port is chosen before the comm type is read, and only a Modem comm type
        ' replaces it. TCPIP and GPRS keep this hardwire port and change only the connection type.
        Dim port As Short = If(TypeOf site Is SiteConventional, CShort(site.System.CCCPort), If(site.ComPort > 0, site.ComPort, CShort(site.System.ACCHardwirePort)))
        Select Case site.CommType
            Case IMMSEnums.CommType_e.Modem
                connType = DraraRen.GlobalUtility.CommConnectionType.Modem
                port = CShort(site.System.ModemPort)
            Case IMMSEnums.CommType_e.TCPIP
                connType = DraraRen.GlobalUtility.CommConnectionType.TCPIP
            Case IMMSEnums.CommType_e.GPRS
                connType = DraraRen.GlobalUtility.CommConnectionType.GPRSProxy
        End Select
        Dim useWriteDelay As Boolean = TypeOf site Is SiteACC AndAlso CType(site, SiteACC).UseWriteDelay
        ' The Boolean built from connType is True only for modem connections. The literal False is
        ' passed for every site.
        Return New GenericCommManager.mdlDeclarations.PortSettings(If(site.System.BaudRateFromRegistry > 0, site.System.BaudRateFromRegistry, 4800), port, connType = DraraRen.GlobalUtility.CommConnectionType.Modem, site.PhoneNumber, site, useWriteDelay, False, connType, site.IPAddress, site.IPPort)
    End Function

    ''' <summary>
    ''' Wraps GetPortSettings so that a bad argument goes to the handler and the caller gets Nothing
    ''' instead of an exception.
    ''' </summary>
    Public Function GetACCSitePortSettings(ByVal obj As Object) As GenericCommManager.mdlDeclarations.PortSettings
        Try
            Return GetPortSettings(obj)

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Is24HourFormat is True whenever the setting is not exactly "12 Hour", so a time pattern with
    ''' neither H nor h counts as 24-hour.
    ''' </summary>
    Function GetTimeFormat() As IMMSTools.EnumTimeFormat

        If Is24HourFormat() Then
            GetTimeFormat = IMMSTools.EnumTimeFormat.e24H
        Else
            GetTimeFormat = IMMSTools.EnumTimeFormat.eAMPM
        End If
    End Function

    ''' <summary>
    ''' Accepts codes 32 to 122 (space through 'z') and 8 (backspace), so 'a' (97) passes and '{'
    ''' (123) does not. Any other character reaches the end without a Return, which gives False.
    ''' </summary>
    Function IsACCCharacterValid(ByVal charVal As Char) As Boolean
        Try
            If (Asc(charVal) >= 32 And Asc(charVal) <= 122) Or Asc(charVal) = 8 Then
                ' Allows all ascii chars that we want.
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' In VB a Nothing string compares equal to "", so Nothing takes the empty branch too. With
    ''' blnForStringInsert, embedded quotes are doubled, so O'Brien becomes 'O''Brien'. The return
    ''' type is Object so that DBNull.Value can be returned.
    ''' </summary>
    Public Function StringToField(ByVal str As String, Optional ByVal blnForStringInsert As Boolean = False) As Object
        ' this function returns a string in a form that can be used in a sql string statement
        ' if string is empty, returns either "''" or NULL


        If str = "" Then
            If blnForStringInsert Then
                StringToField = "''"
            Else
                StringToField = System.DBNull.Value
            End If
        Else
            If blnForStringInsert Then
                Dim strRet As String
                strRet = "'" & str.Replace("'", "''") & "'"
                StringToField = strRet
            Else
                StringToField = str
            End If
        End If

    End Function

    ''' <summary>
    ''' Is12HourFormat and Is24HourFormat test the same string, so exactly one of them is True on
    ''' any call.
    ''' </summary>
    Public Function Is12HourFormat() As Boolean
        If GetTimeFormatSetting() = "12 Hour" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Is24HourFormat() As Boolean
        If GetTimeFormatSetting() = "12 Hour" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Keeps only the first two pieces split at the time separator, dropping seconds. A 24-hour
    ''' long pattern gives "14:30:00", which becomes "14:30". A 12-hour short pattern such as "h:mm
    ''' tt" gives "2:30 PM", whose second piece "30 PM" keeps the designator. Non-date input returns
    ''' the localized OFF text; an exception returns the literal "OFF".
    ''' </summary>
    Public Function FormatStartTime(ByVal strTime As String) As String
        Try
            If IsDate(strTime) Then
                Dim info As System.Globalization.DateTimeFormatInfo = GetCurrentDateTimeFormatInfo()
                If Not (info Is Nothing) Then
                    Dim Texts() As String
                    Dim strTimeSeries As String
                    If Is24HourFormat() Then
                        strTimeSeries = TimeValue(strTime).ToString(info.LongTimePattern)
                        Texts = Split(strTimeSeries, info.TimeSeparator)
                        FormatStartTime = Texts(0) & info.TimeSeparator & Texts(1)
                    Else
                        strTimeSeries = TimeValue(strTime).ToString(info.ShortTimePattern)
                        Texts = Split(strTimeSeries, info.TimeSeparator)
                        FormatStartTime = Texts(0) & info.TimeSeparator & Texts(1)
                    End If
                Else
                    FormatStartTime = "Format"
                End If
            Else
                FormatStartTime = GenericCommManager.I18n.GetString("EMUL_OFF_148")
            End If

        Catch ex As Exception
            Dim hand As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")
            hand.HandleException(ex, True)
            FormatStartTime = "OFF" 'need to translate
        End Try

    End Function

    ''' <summary>
    ''' Uses the culture's standard "t" (short time) format instead of splitting by hand. Non-date
    ''' input and exceptions both return the untranslated "OFF".
    ''' </summary>
    Public Function FormatStartTimeCultureSafe(ByVal strTime As String) As String
        Try
            If IsDate(strTime) Then
                Dim info As System.Globalization.DateTimeFormatInfo = GetCurrentDateTimeFormatInfo()
                Dim ci As CultureInfo = CultureInfo.CurrentCulture
                Dim sTime As String = String.Empty
                sTime = TimeValue(strTime).ToString("t", ci)
                Return sTime
            Else
                FormatStartTimeCultureSafe = "OFF"
            End If

        Catch ex As Exception
            Dim hand As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")
            hand.HandleException(ex, True)
            FormatStartTimeCultureSafe = "OFF"
        End Try

    End Function

    ''' <summary>
    ''' Str puts a leading space before non-negative numbers, and LTrim removes it before the length
    ''' test, so 7 becomes "07" while 12 and -5 are returned as they are.
    ''' </summary>
    Function LocalIDFormat(ByVal locID As Long) As String
        If Len(LTrim(Str(locID))) = 1 Then
            LocalIDFormat = "0" & locID
        Else
            LocalIDFormat = CStr(locID)
        End If
    End Function

    ''' <summary>
    ''' Returns "" when no format info is available, and Nothing if an exception is swallowed.
    ''' </summary>
    Function GetShortTimePattern() As String
        Dim strRet As String
        Try
            Dim format As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
            If Not (format Is Nothing) Then
                strRet = format.ShortTimePattern
            Else
                strRet = ""
            End If
        Catch ex As Exception

        End Try
        Return strRet
    End Function

    Public Function GetCurrentDateTimeFormatInfo() As DateTimeFormatInfo
        Try
            Dim format As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
            Return format
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Like is case-sensitive here, so uppercase H means 24-hour; it is tested first, which makes a
    ''' pattern containing both letters count as 24-hour. A pattern with neither letter, or an
    ''' exception, returns Nothing.
    ''' </summary>
    Public Function GetTimeFormatSetting() As String
        Try
            Dim format As DateTimeFormatInfo = DateTimeFormatInfo.CurrentInfo
            If Not (format Is Nothing) Then
                If format.LongTimePattern Like "*H*" Then ' 24 hr
                    Return "24 Hour"
                ElseIf format.LongTimePattern Like "*h*" Then ' 12 hr
                    Return "12 Hour"
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' When GetSystemDefaultLCID returns 0, the lookup is skipped and Nothing is returned.
    ''' </summary>
    Public Function GetShortDateFormat() As String
        Dim LCID As Long
        Dim s As String

        LCID = GetSystemDefaultLCID32()
        If LCID Then
            s = GetData(LCID, LOCALE_SSHORTDATE)
        End If

        Return s
    End Function

    ''' <summary>
    ''' Calls GetLocaleInfo twice. The first call passes an empty buffer (Len gives 0) to learn the
    ''' needed size including the terminating null. The second call fills a buffer of that many
    ''' spaces, and the last character is cut off; a 9-character result yields 8 characters. If
    ''' either call returns 0, the result is Nothing.
    ''' </summary>
    Private Function GetData(ByVal Locale As Long, ByVal LCType As Long) As String

        Dim lpLCData As String
        Dim cchData As Long

        cchData = GetLocaleInfo32(CInt(Locale), CInt(LCType), lpLCData, Len(lpLCData))
        If cchData Then
            lpLCData = Space(cchData)
            cchData = GetLocaleInfo32(CInt(Locale), CInt(LCType), lpLCData, Len(lpLCData))
            If cchData Then
                GetData = Left(lpLCData, cchData - 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' String.Compare treats two Nothing arguments as equal, so both helpers return True for that
    ''' pair; the comparison uses the current culture.
    ''' </summary>
    Function StringsAreEqual_CaseInsensitive(ByVal String1 As String, ByVal String2 As String) As Boolean
        If 0 = String.Compare(String1, String2, True) Then
            Return True
        Else
            Return False
        End If
    End Function

    Function StringsAreEqual_CaseSensitive(ByVal String1 As String, ByVal String2 As String) As Boolean
        If 0 = String.Compare(String1, String2, False) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns without clearing when ctlr is Nothing, and leaves the combo empty for controllers
    ''' with NoControllerRules. Otherwise it lists counts from the free capacity down to MinStations
    ''' in steps of StationModuleSize. For example, MaxStations 48, 12 existing stations,
    ''' MinStations 4 and module size 4 give 36, 32, and so on down to 4; if the free capacity is
    ''' below MinStations, nothing is added.
    ''' </summary>
    Public Sub PopulateControllerStationCountCombo(ByRef cbo As ComboBox, ByVal ctlr As ControllerBase)
        Try
            If ctlr Is Nothing Then Return
            cbo.Items.Clear()

            If TypeOf ctlr.Rules Is ControllerEmulation.IMMSControllerRules.NoControllerRules Then
                Return
            End If

            Dim iMax As Integer = ctlr.Rules.MaxStations - ctlr.GetStationCount
            Dim iMin As Integer = ctlr.Rules.MinStations
            Dim itmp As Integer

            ' Decoder controllers use fixed choices based on the current station count instead: 99
            ' stations offers 101 and 1, 100 offers 100, and any other count (200 included) offers
            ' nothing.
            If ctlr.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder_Controller Then
                Dim accDecSiteTotal As Integer = ctlr.StationList.Count
                Select Case accDecSiteTotal
                    Case 99
                        ' this means we are adding stations
                        cbo.Items.Add(CType(101, Object))
                        cbo.Items.Add(CType(1, Object))
                    Case 100
                        cbo.Items.Add(CType(100, Object))
                    Case 200
                    Case Else
                End Select
            Else
                For itmp = iMax To iMin Step -ctlr.Rules.StationModuleSize
                    cbo.Items.Add(CType(itmp, Object))
                Next
            End If

        Catch ex As Exception
            Dim hand As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")
            hand.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' With two or more underscores only the first segment is returned. A value that is not defined
    ''' in the enum makes GetName return Nothing, and InStr on Nothing gives 0, so Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetNameFromType(ByVal e As Type, ByVal v As Object) As String
        ' this function assumes the has only one and one underscore
        ' WATERHAZARD, WATERHAZARD_xh, WATERHAZARD_xm
        ' Leading text is returned by truncating at underscore
        Dim temp As String = [Enum].GetName(e, v)

        If InStr(temp, "_", CompareMethod.Text) > 0 Then
            Dim ts() As String
            ts = Split(temp, "_", -1, CompareMethod.Text)
            If ts.GetUpperBound(0) > 0 Then
                Return ts(0)
            End If
        Else
            Return temp
        End If
    End Function

    ''' <summary>
    ''' From DirtyOnClient or FromDeviceSelected, any status except DirtyOnSite is allowed; from
    ''' DirtyOnSite only DirtyOnClient or SavedToServer; from Insyncwithserver anything. Every other
    ''' previous status, and any swallowed exception, reaches the end and returns False, so
    ''' DirtyOnSite to Insyncwithserver is rejected.
    ''' </summary>
    Public Function IsNewstatusValid(ByVal previousStatus As ControllerEmulation.SharedLib.DataStatus_e, ByVal newStatus As ControllerEmulation.SharedLib.DataStatus_e) As Boolean
        Try
            Select Case previousStatus

                Case ControllerEmulation.SharedLib.DataStatus_e.DirtyOnClient
                    If newStatus <> ControllerEmulation.SharedLib.DataStatus_e.DirtyOnSite Then
                        Return True ' added to server
                    Else
                        Return False
                    End If ' can not go from added back to dirty on site, this would mean an added item has been changed??
                Case ControllerEmulation.SharedLib.DataStatus_e.FromDeviceSelected
                    If newStatus <> ControllerEmulation.SharedLib.DataStatus_e.DirtyOnSite Then
                        Return True ' added to server
                    Else
                        Return False
                    End If ' can not go from added back to dirty on site, this would mean an added item has been changed??
                Case ControllerEmulation.SharedLib.DataStatus_e.DirtyOnSite
                    If newStatus = ControllerEmulation.SharedLib.DataStatus_e.DirtyOnClient _
                                    Or newStatus = ControllerEmulation.SharedLib.DataStatus_e.SavedToServer Then
                        Return True
                    Else
                        Return False
                    End If

                Case ControllerEmulation.SharedLib.DataStatus_e.Insyncwithserver
                    Return True

                Case Else
                    Exit Select
            End Select

        Catch ex As Exception

        End Try

    End Function

    Public Delegate Sub RestoreDelegate()

End Module
