' Shared helpers and settings types for the application: text cleanup, modem connection settings
' kept as an XML file under the common application data folder, a SQL command timeout helper, a
' sleep helper, and a timestamped log writer with size-based rollover. Modem settings always flow
' through GetModemSettings, which resolves the settings file path, stores it in _modemInitPath,
' and loads or creates an ACCSettings. SaveACCSettingsXML writes to that stored path, so
' GetModemSettings must run at least once before any save. GetModemConnectOptions, GetModemDTR and
' SetModemDTROption are thin wrappers over that read and write pair.
Imports DraraRen.My.Resources
Imports System.Data.SqlClient
Imports System.Threading
Imports L337Toolkit
Imports System.IO


Public Module GlobalUtility

#Region "Declarations"
    'Public Consts
    Public MAX_COMPORTS As Integer = 256
    Public COLORS_IMMSUICOLOR_LIGHT As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
    Public COLORS_IMMSUICOLOR_DARK As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
    Public Const IMMS_MAIN_THREAD As String = "IMMSMainThread"
    Public Const SERIALPORT_CLOSE_DELAY_ms As Integer = 2500
    ''' <summary>
    ''' Bounds used by ACCSettings.ModemLockTimeout; the maximum is also that property's starting
    ''' value.
    ''' </summary>
    Public MODEMLOCK_MIN_SEC = 70
    Public MODEMLOCK_MAX_SEC = 295

    'Private Consts
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("Global")
    ''' <summary>
    ''' Keeps its leading backslash, so it is appended directly to the folder path with no extra
    ''' separator.
    ''' </summary>
    Private Const ACCSETTINGSPATH As String = "\ACCSettings.xml"
    ''' <summary>
    ''' Set only by GetModemSettings and read by SaveACCSettingsXML; until GetModemSettings has run
    ''' it is Nothing, so a save opens no file and the error is only reported.
    ''' </summary>
    Private _modemInitPath As String
    ''' <summary>
    ''' Starting value; assignments through IMMSCommandTimeout are clamped to 0..300 seconds.
    ''' </summary>
    Private _immsCmdTimeout As Integer = 120
    ''' <summary>
    ''' Both log paths are built once, when the module is initialized, from the common application
    ''' data folder.
    ''' </summary>
    Public _etLogFilePath As String = GlobalUtility.GetCommonApplicationDataFolderPath & "\ETComm.log"
    Public _etLogFilePathSpecial As String = GlobalUtility.GetCommonApplicationDataFolderPath & "\ETCommSpecial.log"
#End Region

#Region " Public Methods "

#Region " Miscellaneous Functions "



    ''' <summary>
    ''' Trim$ strips only outer spaces, and it runs before any replacement. So "a" &amp; vbCrLf
    ''' becomes "a " with a trailing space, and "x" &amp; vbCrLf &amp; "y" becomes "x y".
    ''' </summary>
    Public Function TrimALL(ByVal TextIN As String, Optional ByVal NonPrints As Boolean = True) As String
        'Removes non-printable characters and exta spaces
        'from text string.

        Dim TempStr As String, J As Long
        TempStr = Trim$(TextIN)

        Try
            ' With NonPrints False, only the outer spaces are removed and control characters are
            ' kept.
            If Not NonPrints Then Return TempStr
            ' CrLf is replaced first so the pair becomes one space rather than two; a bare LF is
            ' caught later by the 0..31 loop.
            Do While InStr(TempStr, vbCrLf) > 0
                TempStr = Replace(TempStr, vbCrLf, " ")
            Loop
            Do While InStr(TempStr, vbCr) > 0
                TempStr = Replace(TempStr, vbCr, " ")
            Loop
            Do While InStr(TempStr, vbTab) > 0
                TempStr = Replace(TempStr, vbTab, " ")
            Loop
            For J = 0 To 31
                Do While InStr(TempStr, Chr(J)) > 0
                    TempStr = Replace(TempStr, Chr(J), " ")
                Loop
            Next J
            ' Codes 127..255 are also turned into spaces, so any character in that range is lost,
            ' not only control codes.
            For J = 127 To 255
                Do While InStr(TempStr, Chr(J)) > 0
                    TempStr = Replace(TempStr, Chr(J), " ")
                Loop
            Next
        Catch ex As Exception
        End Try
        Return TempStr
    End Function

    Public Enum CommConnectionType
        Hardwire = 0
        Modem = 1
        TCPIP = 2
        GPRSProxy = 3
        ' The other connection kinds 013 ACCComManager and 016 IMMSSmartMenu name
        UDP = 4
        OSDirectPort = 5
        OSCommPort = 6
        NoConnection = 7
        ''' <summary>
        ''' An alias with the same value 2 as TCPIP, so the two names compare equal.
        ''' </summary>
        TCPDIRECT = TCPIP
    End Enum

    ''' <summary>
    ''' Plain data holder; each instance gets its own TCPIPConfig with that class's defaults.
    ''' </summary>
    Public Class ConnectData
        Public BaudeRate As Integer
        Public ComPort As Integer
        Public ModemString As String
        Public ConnectType As CommConnectionType
        Public LockToModem As Boolean
        Public ModemLockTimeout As Integer
        Public TCPIPConfig As New TCPIPConfig

        ''' <summary>
        ''' Returns True only for Modem; any other type falls off the end and returns the Boolean
        ''' default, False.
        ''' </summary>
        Public Function IsModem() As Boolean
            If Me.ConnectType = CommConnectionType.Modem Then
                Return True
            End If
        End Function
    End Class

    Public Class TCPIPConfig
        ''' <summary>
        ''' Defaults: port 10000 on the loopback address.
        ''' </summary>
        Public IpPort As Integer = 10000
        Public IpAddress As System.Net.IPAddress = System.Net.IPAddress.Parse("127.0.0.1")
    End Class

    ''' <summary>
    ''' Its defaults match ACCSettings; GetModemConnectOptions never sets ModemInitString, so it
    ''' stays Nothing there.
    ''' </summary>
    Public Class ModemConnectOptions
        Private _dtrOption As String = "&D2"
        Private _dialSubcommand As String = "DT"
        Private _initString As String

        Public Property DTROption() As String
            Get
                Return _dtrOption
            End Get
            Set(ByVal value As String)
                _dtrOption = value
            End Set
        End Property


        Public Property ModemInitString() As String
            Get
                Return _initString
            End Get
            Set(ByVal value As String)
                _initString = value
            End Set
        End Property

        Public Property DialSubcommand() As String
            Get
                Return _dialSubcommand
            End Get
            Set(ByVal value As String)
                _dialSubcommand = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Copies the DTR option and dial subcommand from the stored settings. If anything throws, it
    ''' reports the error and returns the built-in defaults &amp;D2 and DT.
    ''' </summary>
    Public Function GetModemConnectOptions() As ModemConnectOptions
        Try
            Dim settings As ACCSettings = GetModemSettings()
            Dim connectOptions As New ModemConnectOptions
            connectOptions.DTROption = settings.ModemDTROption
            connectOptions.DialSubcommand = settings.DialSubCommand
            Return connectOptions
        Catch ex As Exception
            _ex.HandleException(ex, True)
            Dim connectOptions As New ModemConnectOptions
            connectOptions.DTROption = "&D2"
            connectOptions.DialSubcommand = "DT"
            Return connectOptions
        End Try
    End Function

    Public Function GetModemDTR() As String
        Try
            Dim settings As ACCSettings = GetModemSettings()
            ' The ModemDTROption getter already normalizes the value, so only &D2 or &D3 (in any
            ' letter case) comes back.
            Return settings.ModemDTROption
        Catch ex As Exception
            _ex.HandleException(ex, True)
            Return "&D2"
        End Try
    End Function


    ''' <summary>
    ''' Rewrites the whole settings file. The setter trims and checks the value case-insensitively:
    ''' " &amp;d2 " is stored as "&amp;d2", and anything that is neither &amp;D2 nor &amp;D3 is
    ''' stored as &amp;D3.
    ''' </summary>
    Public Sub SetModemDTROption(ByVal dtrOption As String)
        Try
            Dim settings As ACCSettings = GetModemSettings()
            settings.ModemDTROption = dtrOption
            SaveACCSettingsXML(settings)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Function GetModemSettings() As ACCSettings
        Try
            ' The path is rebuilt on each call; the same fixed subfolder appears in
            ' GetCommonApplicationDataFolderPath.
            Dim filePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS" & ACCSETTINGSPATH
            Dim settingsObj As New ACCSettings
            ' Recorded here so that a later SaveACCSettingsXML writes back to the same file.
            _modemInitPath = filePath
            If File.Exists(filePath) Then
                Dim x As New System.Xml.Serialization.XmlSerializer(GetType(ACCSettings))
                Using fs As New System.IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        ' If deserialization throws, settingsObj keeps the fresh default instance.
                        ' Defaults are returned, but the unreadable file is left as it is.
                        settingsObj = CType(x.Deserialize(fs), ACCSettings)
                    Catch ex As Exception
                        _ex.HandleException(ex, True)
                    End Try
                End Using
                If Not settingsObj Is Nothing Then
                    Return settingsObj
                Else
                    ' A Nothing result is replaced with defaults and written back, so the next
                    ' load finds a valid file.
                    settingsObj = New ACCSettings
                    settingsObj.ModemInitialization = ""
                    SaveACCSettingsXML(settingsObj)
                    Return settingsObj
                End If
            Else
                ' No file yet: defaults are written so a file exists from then on. If the folder
                ' is missing, the save fails and is only reported.
                settingsObj = New ACCSettings
                settingsObj.ModemInitialization = ""
                SaveACCSettingsXML(settingsObj)
                Return settingsObj
            End If
        Catch ex As Exception
            ' Any other failure returns defaults silently, without reporting and without writing.
            Return New ACCSettings
        End Try
    End Function

    Public Sub SaveACCSettingsXML(ByRef settingsObj As ACCSettings)
        Try
            Dim x As New System.Xml.Serialization.XmlSerializer(GetType(ACCSettings))
            ' FileMode.Create truncates an existing file, so the XML fully replaces what was
            ' there.
            Using fs As New System.IO.FileStream(_modemInitPath, IO.FileMode.Create, IO.FileAccess.Write)
                x.Serialize(fs, settingsObj)
            End Using
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SetCommandTimeout(ByVal cmd As SqlCommand, ByVal iseconds As Integer)
        Try
            ' A Nothing command is ignored; a negative value is made positive, so -30 becomes 30.
            ' Math.Abs(Integer.MinValue) throws OverflowException, which is caught below.
            If Not (cmd Is Nothing) Then cmd.CommandTimeout = Math.Abs(iseconds)
        Catch ex As Exception
            ' A local handler with the same category name shadows the module-level _ex.
            Dim _ex As New UnexpectedExceptionHandler("Global")
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Sub delay_ms(ByVal ms_count As Long)
        Try
            Dim i As Integer
            ' Requests up to 2000 ms sleep in one call. -1 equals Timeout.Infinite and blocks
            ' forever; other negative values make Sleep throw, and that is reported.
            If ms_count <= 2000 Then
                Thread.Sleep(CInt(ms_count))
                Thread.Sleep(0)
                Exit Sub
            End If
            ' Longer waits run in 50 ms slices and integer division drops the remainder: 2070 ms
            ' gives 41 slices, about 2050 ms.
            For i = 1 To ms_count \ 50
                Thread.Sleep(50)
                Thread.Sleep(0)
            Next
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property IMMSCommandTimeout() As Integer
        Get
            Return _immsCmdTimeout
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 0..300 seconds, so 400 is stored as 300 and -5 as 0.
            If value < 0 Then value = 0
            If value > 5 * 60 Then value = 5 * 60   'five minutes
            _immsCmdTimeout = value
        End Set
    End Property

    Public Function GetCommonApplicationDataFolderPath() As String
        Try
            ' On an exception nothing is returned, so callers receive Nothing.
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS"
        Catch ex As Exception

        End Try
    End Function

    Public Function WriteToETLog(ByVal parStr As String, Optional ByVal blnIsBlankLine As Boolean = False, Optional ByVal blnSeparateLog As Boolean = False) As Boolean
        ' A local handler logs under its own category name instead of the module's "Global" one.
        Dim _ex As New UnexpectedExceptionHandler("IMMSSystem")
        Try
            Dim fileStr As String
            Dim dteOfLog As DateTime
            dteOfLog = Now
            ' Now.Date has a midnight time, so its string form shows only the date. The rest
            ' builds HH:mm:ss:fff, so 14:05:07.042 becomes "14:05:07:042 -- " followed by the
            ' message.
            fileStr = Now.Date & " " & _
                      FormatDateTime(dteOfLog, DateFormat.ShortTime) & ":" & _
                      Format(dteOfLog.Second, "00") & ":" & _
                      Format(dteOfLog.Millisecond, "000") & " -- " & parStr
            Using sw As New StreamWriter(_etLogFilePath, True)
                sw.AutoFlush = True
                If blnIsBlankLine Then
                    ' WriteLine of vbNewLine emits two line breaks, leaving an empty line in the
                    ' log.
                    sw.WriteLine(vbNewLine)
                Else
                    sw.WriteLine(fileStr)
                End If
                sw.Close()
            End Using

            ' The special log gets the same line only when blnSeparateLog is set; the main log is
            ' always written.
            If blnSeparateLog Then
                Using swSpecial As New StreamWriter(_etLogFilePathSpecial, True)
                    swSpecial.AutoFlush = True
                    If blnIsBlankLine Then
                        swSpecial.WriteLine(vbNewLine)
                    Else
                        swSpecial.WriteLine(fileStr)
                    End If
                    swSpecial.Close()
                End Using
            End If
            ' True only if both writes completed; after an exception the function returns its
            ' default, False.
            WriteToETLog = True


        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            ' Rollover runs on every call, even after a failed write, and checks both files
            ' whether or not the special log was written this time.
            Try
                Dim errorFileInfo As New IO.FileInfo(_etLogFilePath)
                Dim formatStr As String = "00"
                If errorFileInfo.Exists Then
                    ' Past 5,000,000 bytes the file is renamed with month.day.year_HHmm, and the
                    ' next write starts a new file. A second rollover in the same minute collides
                    ' with an existing name, so MoveTo throws and the error is reported.
                    If errorFileInfo.Length > 5000000 Then
                        errorFileInfo.MoveTo(GlobalUtility.GetCommonApplicationDataFolderPath & "\ETCommLog_" & Date.Now.Month & "." & Date.Now.Day & "." & Date.Now.Year & "_" & Format(Date.Now.Hour, formatStr) & Format(Date.Now.Minute, formatStr) & ".log")
                    End If
                End If
                errorFileInfo = New IO.FileInfo(_etLogFilePathSpecial)
                If errorFileInfo.Exists Then
                    If errorFileInfo.Length > 5000000 Then
                        errorFileInfo.MoveTo(GlobalUtility.GetCommonApplicationDataFolderPath & "\ETCommLogSpecial_" & Date.Now.Month & "." & Date.Now.Day & "." & Date.Now.Year & "_" & Format(Date.Now.Hour, formatStr) & Format(Date.Now.Minute, formatStr) & ".log")
                    End If
                End If
                errorFileInfo = Nothing
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try
    End Function

#End Region 'Miscellaneous Functions



#End Region 'Public Methods

    ''' <summary>
    ''' Compares the name with IMMS_MAIN_THREAD, ignoring letter case. An empty name or Nothing
    ''' gives False, because Len(Nothing) is 0. The return type is undeclared, so the result is an
    ''' Object.
    ''' </summary>
    Public Function MainThreadCheck(ByVal thName As String)
        If Len(thName) = 0 Then Return False
        If String.Compare(thName, IMMS_MAIN_THREAD, True) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A serializable bag of application settings. Only ACCFlowDetailDays and SyncIntervalFactor
    ''' validate their input; the other properties store whatever they receive.
    ''' </summary>
    <Serializable()> _
    Public Class ImmsSettings
        Implements IDisposable

        Public ActiveDatabaseName As String
        Public ActiveDatabasePath As String
        Public SQLServerName As String
        Public Culture As String
        Public Language As String
        Public ControllerAddress As Integer
        Private _BackupTime As DateTime
        Private _EnableScheduledBackups As Boolean
        Private _syncIntervalFactor As Integer
        Private _ModemInitString As String
        Private _writeToETLog As Boolean
        Private _GraphicsEnabled As Boolean
        Private _accFlowDetailDays As Integer
        Private _ResetSync As Boolean
        Private _GPRSProxyIP As String
        Private _GPRSProxyPort As Integer
        Private _GPRSProxyURL As String


        Public Property ACCFlowDetailDays() As Integer
            Get
                Return _accFlowDetailDays
            End Get
            Set(ByVal Value As Integer)
                ' Clamped to 1..31, so 45 becomes 31 and 0 becomes 1; before any assignment the
                ' field still holds 0.
                If (Value > 31) Then
                    Value = 31
                ElseIf (Value <= 0) Then
                    Value = 1
                End If
                _accFlowDetailDays = Value
            End Set
        End Property

        Public Property GraphicsEnabled() As Boolean
            Get
                Return _GraphicsEnabled
            End Get
            Set(ByVal value As Boolean)
                _GraphicsEnabled = value
            End Set
        End Property

        Public Property WriteToETLog() As Boolean
            Get
                Return _writeToETLog
            End Get
            Set(ByVal Value As Boolean)
                _writeToETLog = Value
            End Set
        End Property

        Public Property SyncIntervalFactor() As Integer
            Get
                Return _syncIntervalFactor
            End Get
            Set(ByVal value As Integer)
                ' Clamped to 1..30, so 0 becomes 1 and 50 becomes 30.
                If value < 1 Then
                    value = 1
                ElseIf value > 30 Then
                    value = 30
                End If
                _syncIntervalFactor = value
            End Set
        End Property

        Public Property BackupTime() As DateTime
            Get
                Return _BackupTime
            End Get
            Set(ByVal value As DateTime)
                _BackupTime = value
            End Set
        End Property

        Public Property EnableScheduledBackups() As Boolean
            Get
                Return _EnableScheduledBackups
            End Get
            Set(ByVal value As Boolean)
                _EnableScheduledBackups = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue only tells serializers and designers the default; the field itself starts
        ''' as Nothing. XmlSerializer leaves the element out when the value equals this default.
        ''' </summary>
        <System.ComponentModel.DefaultValue("ATZ&AT&W0")> _
        Public Property ModemInitString() As String
            Get
                Return _ModemInitString
            End Get
            Set(ByVal value As String)
                _ModemInitString = value
            End Set
        End Property

        Public Property ResetSync() As Boolean
            Get
                Return _ResetSync

            End Get
            Set(ByVal value As Boolean)
                _ResetSync = value
            End Set
        End Property

        Public Property GPRSProxyIP() As String
            Get
                Return _GPRSProxyIP
            End Get
            Set(ByVal Value As String)
                _GPRSProxyIP = Value
            End Set
        End Property

        Public Property GPRSProxyPort() As Integer
            Get
                Return _GPRSProxyPort
            End Get
            Set(ByVal Value As Integer)
                _GPRSProxyPort = Value
            End Set
        End Property

        Public Property GPRSProxyURL() As String
            Get
                Return _GPRSProxyURL
            End Get
            Set(ByVal Value As String)
                _GPRSProxyURL = Value
            End Set
        End Property

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Sets the public strings and the init string to Nothing; the instance stays usable
            ' afterwards, and repeat calls do nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    ActiveDatabaseName = Nothing 'autonull objects and non required strings to clear them up
                    ActiveDatabasePath = Nothing
                    SQLServerName = Nothing
                    Culture = Nothing
                    Language = Nothing
                    _ModemInitString = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Visual Basic codes this routine correctly to provide 
        ' the Dispose pattern. It cannot be changed.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean)
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region 'IDisposable Support


    End Class


#Region " Public Interfaces "

    ''' <summary>
    ''' Implemented by forms that need to report whether the caller is on the main thread.
    ''' </summary>
    Public Interface IFormThreadSafety

        Function IsOnMainThread() As Boolean
    End Interface

#End Region 'Public Interfaces

#Region " Public Classes "

    ''' <summary>
    ''' This is the type stored in the settings XML. XmlSerializer goes through the public
    ''' properties, so the clamping and DTR checks below also apply to values loaded from the file.
    ''' </summary>
    <Serializable()> _
    Public Class ACCSettings
        Private _ModemInitialization As String = ""
        Private _ModemDTROPtion As String = "&D2"
        Private _DialSubCommand As String = "DT"
        Private _lockOnModem As Boolean = False
        ''' <summary>
        ''' Takes MODEMLOCK_MAX_SEC as read when the instance is created.
        ''' </summary>
        Private _modemLockTimeout As Integer = MODEMLOCK_MAX_SEC

        Public Property ModemLockTimeout() As Integer
            Get
                Return _modemLockTimeout
            End Get
            Set(ByVal value As Integer)
                ' Clamped to the range 70..295, so 30 is stored as 70 and 600 as 295.
                If value < MODEMLOCK_MIN_SEC Then value = MODEMLOCK_MIN_SEC
                If value > MODEMLOCK_MAX_SEC Then value = MODEMLOCK_MAX_SEC
                _modemLockTimeout = value
            End Set
        End Property

        Public Property LockOnModem() As Boolean
            Get
                Return _lockOnModem
            End Get
            Set(ByVal value As Boolean)
                _lockOnModem = value
            End Set
        End Property

        Public Property ModemInitialization() As String
            Get
                Return _ModemInitialization
            End Get
            Set(ByVal value As String)
                _ModemInitialization = value
            End Set
        End Property

        Public Property DialSubCommand() As String
            Get
                Return _DialSubCommand
            End Get
            Set(ByVal value As String)
                _DialSubCommand = value
            End Set
        End Property

        Public Property ModemDTROption() As String
            Get
                'Enforces valid DTR options
                If Not (String.Compare(_ModemDTROPtion, "&D2", True) = 0 Or String.Compare(_ModemDTROPtion, "&D3", True) = 0) Then
                    ' An unexpected stored value is returned as &D3, not as the field's starting
                    ' value &D2.
                    _ModemDTROPtion = "&D3"
                End If
                Return _ModemDTROPtion
            End Get
            Set(ByVal Value As String)
                'Enforces valid DTR options
                Value = Trim(Value)
                ' Trimmed first, then checked case-insensitively: "&D0" becomes "&D3", while "&d2"
                ' is kept as written.
                If Not (String.Compare(Value, "&D2", True) = 0 Or String.Compare(Value, "&D3", True) = 0) Then
                    Value = "&D3"
                End If
                _ModemDTROPtion = Value
            End Set
        End Property

    End Class

#End Region 'Public Classes

#Region " Public Delegates "

    ''' <summary>
    ''' Delegate shapes for callbacks that take no argument or a single Object argument.
    ''' </summary>
    Public Delegate Sub ParameterlessDelegate()
    Public Delegate Sub SingleParameterDelegate(ByVal obj As Object)

#End Region 'Public Delegates


End Module
