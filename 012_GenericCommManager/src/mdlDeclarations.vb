' Shared declarations for the communication manager: localized command captions, modem option
' helpers, the CommAction request passed to comm servers, and the records those servers hand back
' (listener lines, failure rows, transmission reports, flow summaries and per-device status
' snapshots). A request travels as a CommAction. Its Action picks the caption in GetNameForGUI,
' and flags such as IsForSync or IsRetrieveCommand steer how it is handled. A failed request
' becomes a GenericCommError, which AsCommFailureItem turns into the CommFailureItem rows a
' CommTransmissionReport keeps. The typed CollectionBase wrappers add rules on Add, such as one
' override per site in PortOverrides and one cancel line in CommListenerItems. Most enums carry
' alias members equal to a primary member, so code using either name compares equal.
Option Strict Off
Option Explicit On 

Imports DraraRen
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports System.Timers
Imports System.Threading
Imports System.Runtime.Serialization
Imports AccServerCore.AccCoreFramework


''' <summary>
''' Members of a module are shared and reachable without qualification from the rest of the project,
''' which is why the captions, helpers, enums and their aliases below are used elsewhere by bare
''' name. The ReadOnly fields are initialized when the module is first touched, so every GetString
''' lookup below runs at that point rather than at each use.
''' </summary>
Public Module mdlDeclarations

    ''' <summary>
    ''' Forwards to the core framework's timeGetTime so code in this project can call it
    ''' unqualified; the value comes back unchanged as a Long.
    ''' </summary>
    Public Function timeGetTime() As Long
        Return AccServerCore.AccCoreFramework.AccCoreShared.timeGetTime()
    End Function

    '----- API constants 
    Public ReadOnly NOT_SET As Object = GetString("MDLD_NOTSET_380")
    Public ReadOnly NOT_APPLICABLE As Object = GetString("MDLD_NOTAPPL_381")
    Public ReadOnly UNITS_GPM As Object = GetString("FRMD_GPM_333")
    Public ReadOnly UNITS_LPM As Object = GetString("MDLD_LPM_382")
    Public ReadOnly UNITS_M3PH As Object = GetString("MDLD_MHR_383")

    ''' <summary>
    ''' Captions for a transmission that failed and for one the user cancelled, both taken from
    ''' GetString like the other captions.
    ''' </summary>
    Public ReadOnly COMM_FAILURE As Object = GetString("MDLD_FAIL_384")
    Public ReadOnly COMM_CANCELLED As Object = GetString("MDLD_CANCELL_385")

    '------------------------Bi-Directinal Communications Constants---------
    Public Const COMM_LOG_FILE = "\CommLog2.txt"
    Public Const SICI_LOG_FILE = "\SiCiComm_Tracker.txt"

    ''' <summary>
    ''' NOT_AVAILABLE is this module's placeholder for unknown values: FlowSummary totals,
    ''' LastComRecord's time and the controller snapshot's current flow start as it, and
    ''' ACCAlarmModeIDWrapper falls back to it for unlisted modes.
    ''' </summary>
    Public Const NOT_AVAILABLE As String = "<N/A>"
    ''' <summary>
    ''' NONE is a plain literal, not localized, unlike the GetString captions around it.
    ''' </summary>
    Public Const NONE As String = "NONE"

    '------------------------Command Messages-------------------------------
    Public ReadOnly COMM_MSG_AUTOSYNCH As String = GetString("MDLD_SYSTEMA_386")
    ''' <summary>
    ''' Each caption below is what CommAction.GetNameForGUI returns for the matching action. Several
    ''' are declared Object rather than String but hold the same kind of GetString result, so they
    ''' convert implicitly where a String is returned.
    ''' </summary>
    Public ReadOnly COMM_MSG_COMMPORTTEST As String = GetString("MDLD_COMPORT_387")
    Public ReadOnly COMM_MSG_COMPILECONTROLLERDATA As String = GetString("MDLD_COMPILE_388")
    Public ReadOnly COMM_MSG_COMPILEDATA As String = GetString("MDLD_COMPILE_389")
    Public ReadOnly COMM_MSG_COMPILELOCATIONDATA As String = GetString("MDLD_COMPILE_390")
    Public ReadOnly COMM_MSG_COMPILESYSTEMDATA As String = GetString("MDLD_COMPILE_391")
    Public ReadOnly COMM_MSG_CONTROLLERCONFIGURE As String = GetString("MDLD_SETGLOB_392")
    Public ReadOnly COMM_MSG_CONTROLLERDATETIME As String = GetString("MDLD_SETDATE_393")
    Public ReadOnly COMM_MSG_CONTROLLERONOFF As String = GetString("MDLD_CONTROL_394")
    Public ReadOnly COMM_MSG_CONTROLLERRAINOFF As String = GetString("MDLD_CONTROL_395")
    Public ReadOnly COMM_MSG_CONTROLLERREPAIR As String = GetString("MDLD_CONTROL_396")
    Public ReadOnly COMM_MSG_CONTROLLERRESETSENSORS As String = GetString("MDLD_CONTROL_397")
    Public ReadOnly COMM_MSG_CONTROLLERRUNPROGRAM As String = GetString("MDLD_RUNPROG_398")
    Public ReadOnly COMM_MSG_CONTROLLERRUNSTATION As String = GetString("MDLD_RUNSTAT_399")
    Public ReadOnly COMM_MSG_CONTROLLERSEASONADJUST As String = GetString("MDLD_SETSEAS_400")
    Public ReadOnly COMM_MSG_CONTROLLERSTOPSTATIONS As String = GetString("MDLD_STOPIRR_401")
    Public ReadOnly COMM_MSG_CONTROLLERSYNCH As String = GetString("MDLD_SYNCCON_402")
    Public ReadOnly COMM_MSG_CONTROLLERSENDCUSTOMMANUAL As String = GetString("MDLD_SENDCUS_403")
    Public ReadOnly COMM_MSG_CONTROLLERSENDALLCUSTOMMANUALS As String = GetString("MDLD_SENDALL_404")
    ''' <summary>
    ''' The misspelled name is the one GetNameForGUI uses for ControllerStartCustomManual, so a
    ''' rename must change both places.
    ''' </summary>
    Public ReadOnly COMM_MSG_COTNROLLERSTARTCUSTOMMANUAL As String = GetString("MDLD_STARTCU_405")
    Public ReadOnly COMM_MSG_CONTROLLERRUNCUSTOMMANUAL As String = GetString("MDLD_RUNCUST_406")
    Public ReadOnly COMM_MSG_CONTROLLERCLEARDISPLAY As String = GetString("MDLD_CONTROL_407")
    Public ReadOnly COMM_MSG_CONTROLLERREPORTCURRENTFLOW As String = GetString("MDLD_REPORTC_408")
    Public ReadOnly COMM_MSG_CONTROLLERREPORTFLOWDETAILDATA As String = GetString("MDLD_GETFLOW_409")
    Public ReadOnly COMM_MSG_CONTROLLERPAUSEIRRIGATION As String = GetString("MDLD_PAUSEIR_410")
    Public ReadOnly COMM_MSG_CONTROLLERCANCELPAUSEIRRIGATION As String = GetString("MDLD_CANCELP_411")
    Public ReadOnly COMM_MSG_CONTROLLERSENDPROGRAM As String = GetString("MDLD_SENDPRO_412")
    Public ReadOnly COMM_MSG_CONTROLLERSENDPROGRAMNAMES As String = GetString("MDLD_SENDPRO_413")
    Public ReadOnly COMM_MSG_CONTROLLERSENDSTATIONPARAMETERS As String = GetString("MDLD_SENDSTA_414")
    Public ReadOnly COMM_MSG_CONTROLLERSENDSSGPARAMETERS As String = GetString("MDLD_SENDSSG_415")
    Public ReadOnly COMM_MSG_CONTROLLERSENDPMVPARAMETERS As String = GetString("MDLD_SENDPMV_416")
    Public ReadOnly COMM_MSG_CONTROLLERSENDSTARTTIMEOPTION As String = GetString("MDLD_SENDSTA_417")
    Public ReadOnly COMM_MSG_CONTROLLERSENDSENSORCONFIGURATION As String = GetString("MDLD_SENDSEN_418")
    Public ReadOnly COMM_MSG_CONTROLLERSENDETSENSORCONFIGURATION As Object = GetString("MDLD_SENDETS_419")
    Public ReadOnly COMM_MSG_CONTROLLERSENDETSENSOUSAGE As Object = GetString("MDLD_ETSENSO_420")
    Public ReadOnly COMM_MSG_CONTROLLERSENDSENSOROPERATION As String = GetString("MDLD_SENDSEN_421")
    Public ReadOnly COMM_MSG_CONTROLLERSENDFLOWSENSORCONFIGURATION As String = GetString("MDLD_SENDFLO_422")
    Public ReadOnly COMM_MSG_CONTROLLERSENDFLOWSENSORANDSENSORSCONFIGURATION As String = GetString("MDLD_SENDFLO_423")
    Public ReadOnly COMM_MSG_CONTROLLERCOMCHECK As String = GetString("MDLD_CONTROL_424")
    Public ReadOnly COMM_MSG_CONTROLLERREPORTMODEALARMS As String = GetString("MDLD_CONTROL_425")
    Public ReadOnly COMM_MSG_CONTROLLERPROGRAMMABLEOFFDAYS As String = GetString("MDLD_CONTROL_426")
    Public ReadOnly COMM_MSG_CONTROLLERCANCELPROGRAMMABLEOFFDAYS As String = GetString("MDLD_CANCELC_427")
    ''' <summary>
    ''' Uses the same resource key as COMM_MSG_CONTROLLERREPORTMODEALARMS, so both actions show
    ''' identical text. GetNameForGUI also formats this caption into the site alarm-and-status
    ''' caption.
    ''' </summary>
    Public ReadOnly COMM_MSG_CONTROLLERGETALARMSANDSTATUS As String = GetString("MDLD_CONTROL_425")
    Public ReadOnly COMM_MSG_RETRIEVALL As String = GetString("MDLD_RETRIEV_428")
    Public ReadOnly COMM_MSG_RETRIEVECUSTOMMANUAL As String = GetString("MDLD_RETRIEV_429")
    Public ReadOnly COMM_MSG_RETRIEVEETANDRAIN As String = GetString("MDLD_RETRIEV_430")
    Public ReadOnly COMM_MSG_SITECOMMCHECK As String = GetString("MDLD_SITECOM_431")
    Public ReadOnly COMM_MSG_SITERETRIEVEALL As String = GetString("MDLD_SITERET_432")
    Public ReadOnly COMM_MSG_SITEPROGRAMMABLEOFFDAYS As String = GetString("MDLD_SITEPRO_433")
    Public ReadOnly COMM_MSG_SITECANCELPROGRAMMABLEOFFDAYS As String = GetString("MDLD_CANCELS_434")
    Public ReadOnly COMM_MSG_SITEDATETIME As String = GetString("MDLD_SITEDAT_435")
    Public ReadOnly COMM_MSG_SITERAINOFF As String = GetString("MDLD_SITERAI_436")
    Public ReadOnly COMM_MSG_SITEONOFF As String = GetString("MDLD_SITEONO_437")
    Public ReadOnly COMM_MSG_SITESTOPSTATIONS As String = GetString("MDLD_SITESTO_438")
    Public ReadOnly COMM_MSG_SITESEASONADJUST As String = GetString("MDLD_SITESEA_439")
    Public ReadOnly COMM_MSG_SITESYNCH As String = GetString("MDLD_SITESYN_440")
    Public ReadOnly COMM_MSG_SITEGETALARMSANDSTATUS As Object = GetString("MDLD_SITEGET_441")
    Public ReadOnly COMM_MSG_SYSTEMDATETIME As String = GetString("MDLD_SYSTEMD_442")
    Public ReadOnly COMM_MSG_SYSTEMONOFF As String = GetString("MDLD_SYSTEMO_443")
    Public ReadOnly COMM_MSG_SYSTEMSEASONADJUST As String = GetString("MDLD_SYSTEMS_444")
    Public ReadOnly COMM_MSG_SYSTEMRAINOFF As String = GetString("MDLD_SYSTEMR_445")
    Public ReadOnly COMM_MSG_SYSTEMSTOPSTATIONS As String = GetString("MDLD_SYSTEMS_446")
    ''' <summary>
    ''' Its key comes from a different resource group than its neighbours; the lookup works the same
    ''' way.
    ''' </summary>
    Public ReadOnly COMM_MSG_SYSTEMSYNCH As String = GetString("FRMA_SYSTEMS_281")
    Public ReadOnly COMM_MSG_SYSTEMGETALARMSANDSTATUS As String = GetString("MDLD_SYSTEMG_447")
    Public ReadOnly COMM_MSG_SYSTEMALARMSYNC As String = GetString("MDLD_SYSTEMA_448")
    ''' <summary>
    ''' Same literal as NOT_AVAILABLE, used where a command has no message to show.
    ''' </summary>
    Public ReadOnly COMM_NO_MSG As String = "<N/A>"
    ''' <summary>
    ''' The five convert captions map one-to-one to the five Convert... members at the start of
    ''' CommActionType_e.
    ''' </summary>
    Public ReadOnly COMM_MSG_CONVERTCONTROLLERPARAMETERS As String = GetString("MDLD_CONVERT_449")
    Public ReadOnly COMM_MSG_CONVERTPROGRAMPARAMETERS As String = GetString("MDLD_CONVERT_450")
    Public ReadOnly COMM_MSG_CONVERTRUNTIMEPARAMETERS As String = GetString("MDLD_CONVERT_451")
    Public ReadOnly COMM_MSG_CONVERTSTARTTIMEPARAMETERS As String = GetString("MDLD_CONVERT_452")
    Public ReadOnly COMM_MSG_CONVERTSTATIONPARAMETERS As String = GetString("MDLD_CONVERT_453")

    ''' <summary>
    ''' Failures from the shared utility are passed on to the caller, so it knows when the option
    ''' was not stored.
    ''' </summary>
    Sub SET_MODEM_DTR(ByVal moddtr As String)
        Try
            ' Any failure of the shared utility propagates unchanged out of the Catch, so a caller
            ' saving modem settings can tell that the option was not stored.
            Call DraraRen.GlobalUtility.SetModemDTROption(moddtr)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads the DTR option from the shared modem options. If reading fails, the exception is
    ''' swallowed and the function returns Nothing. PortSettings.ModemString treats Nothing like any
    ''' value other than "&amp;D2" and dials with &amp;D3.
    ''' </summary>
    Function GET_MODEM_DTR() As String
        Try
            Dim co As DraraRen.GlobalUtility.ModemConnectOptions
            co = DraraRen.GlobalUtility.GetModemConnectOptions()
            GET_MODEM_DTR = co.DTROption
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored dial sub-command, or "DT" when it is empty. If reading the options fails,
    ''' the exception is swallowed and Nothing is returned instead of the default, so callers still
    ''' need their own fallback.
    ''' </summary>
    Function GET_MODEM_DialSubCommand() As String
        Try
            Dim co As DraraRen.GlobalUtility.ModemConnectOptions
            Dim strSub As String
            co = DraraRen.GlobalUtility.GetModemConnectOptions()
            strSub = co.DialSubcommand
            If Len(strSub) = 0 Then strSub = "DT" 'default to tone dial
            GET_MODEM_DialSubCommand = strSub
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Private helper returning the whole options record from the shared utility. A read failure is
    ''' swallowed and leaves the return at the default value of that type.
    ''' </summary>
    Private Function GET_MODEM_OPTIONS() As DraraRen.GlobalUtility.ModemConnectOptions
        Try
            GET_MODEM_OPTIONS = DraraRen.GlobalUtility.GetModemConnectOptions()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Pairs an ACC season-adjust value with a SiCi one so a single argument can carry both. As a
    ''' structure it is copied on each assignment and pass.
    ''' </summary>
    Structure SeasonAdjustValues
        Public AccSeasonAdjust As Integer
        Public SiCiSeasonAdjust As Integer

        ''' <summary>
        ''' Stores the two values in the order given: ACC first, SiCi second.
        ''' </summary>
        Sub New(ByVal accSA As Integer, ByVal sici As Integer)
            AccSeasonAdjust = accSA
            SiCiSeasonAdjust = sici
        End Sub
    End Structure

    ''' <summary>
    ''' Pairs the ACC programmable off-day count with the SiCi rain-off day count. Like
    ''' SeasonAdjustValues, it is a structure and is copied on each assignment and pass.
    ''' </summary>
    Structure RainOffDays
        Public ACCProgrammableOffDays As Integer
        Public SiCiRainOffDays As Integer
        Sub New(ByVal accPDO As Integer, ByVal siciROD As Integer)
            ACCProgrammableOffDays = accPDO
            SiCiRainOffDays = siciROD
        End Sub
    End Structure

    ''' <summary>
    ''' Carries an on/off request: IsOffCommand selects off, and ACCProgOffDays is the off-day count
    ''' sent with it. Being a class, it is passed by reference, unlike the two structures above.
    ''' </summary>
    Public Class OnOffCommandData
        Public IsOffCommand As Boolean
        Public ACCProgOffDays As Integer
        Sub New(ByVal blnIsOff As Boolean, ByVal offDays As Integer)
            IsOffCommand = blnIsOff
            ACCProgOffDays = offDays
        End Sub
    End Class


    '-------------------------------Transmission History Items------------
    Public Class ACCAlarmDescriptionWrapper
        ''' <summary>
        ''' Auto-implemented property. Its hidden backing field _value is what the parameterized
        ''' constructor writes and what Name switches on, since VB names are case-insensitive.
        ''' </summary>
        Public Property Value As AccServerCore.AccCoreFramework.enumAlarmEventLog

        Sub New(ByVal aEL As AccServerCore.AccCoreFramework.enumAlarmEventLog)
            _value = aEL
        End Sub

        ''' <summary>
        ''' Parameterless constructor, needed where the wrapper is created first and Value is
        ''' assigned afterwards, for example by data binding.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Maps the alarm event to a fixed English label, not a localized one. Any event not listed
        ''' returns Nothing, so a grid cell bound to Name stays empty for it.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Select Case _value
                    Case enumAlarmEventLog.DecoderModuleFault
                        Return "Decoder Module Fault"
                    Case enumAlarmEventLog.MissedIrrigation
                        Return "Missed Irrigation"
                    Case enumAlarmEventLog.PowerOutage
                        Return "Power Outage"
                    Case enumAlarmEventLog.PowerRestore
                        Return "Power Restore"
                    Case enumAlarmEventLog.PumpDecoderFailure
                        Return "Pump Decoder Failure"
                    Case enumAlarmEventLog.PumpFault
                        Return "Pump Fault"
                    Case enumAlarmEventLog.SensorStateChanged
                        Return "Sensor State Changed"
                    Case enumAlarmEventLog.StationDecoderFailure
                        Return "Station Decoder Failure"
                    Case enumAlarmEventLog.StationFault
                        Return "Station Fault"

                End Select

                Return Nothing

            End Get
        End Property
    End Class

    Public Class ACCAlarmReasonWrapper
        ''' <summary>
        ''' Same pattern as the description wrapper: the auto-property's backing field _value is
        ''' written by the constructor and read by Name.
        ''' </summary>
        Public Property Value As AccServerCore.AccCoreFramework.enumAlarmReason = 0
        Sub New(ByVal aR As AccServerCore.AccCoreFramework.enumAlarmReason)
            _value = aR
        End Sub


        Sub New()

        End Sub

        Public ReadOnly Property Name As String
            Get
                Select Case _value
                    Case enumAlarmReason.Alarmed
                        Return "Alarmed"
                    Case enumAlarmReason.CommunicationFailed
                        Return "Communication Failed"
                    Case enumAlarmReason.Damaged
                        Return "Damaged"
                    Case enumAlarmReason.AlarmCleared
                        Return "Alarm Cleared"
                    Case enumAlarmReason.Decoder
                        Return "Decoder"
                    Case enumAlarmReason.ADM
                        Return "ADM"
                    Case enumAlarmReason.Overcurrent
                        Return "Overcurrent"
                    Case enumAlarmReason.Overflow
                        Return "Overflow"
                    Case enumAlarmReason.ResourceUnavailable
                        Return "Resource Unavailable"
                    Case enumAlarmReason.Underflow
                        Return "Underflow"
                    ' The Unknown reason is shown as "Unknown". Any reason not listed returns
                    ' Nothing.
                    Case enumAlarmReason.Unknown
                        Return "Unknown"
                End Select

                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a mode ID for display; Name turns it into a short English label.
    ''' </summary>
    Public Class ACCAlarmModeIDWrapper
        Public Property Value As AccServerCore.AccCoreFramework.enumModeID

        Sub New()

        End Sub
        Sub New(ByVal modeID As AccServerCore.AccCoreFramework.enumModeID)
            _value = modeID
        End Sub

        ''' <summary>
        ''' NotApplicable yields the localized NOT_APPLICABLE text, and an unlisted mode yields
        ''' NOT_AVAILABLE ("&lt;N/A&gt;") rather than Nothing. So Name gives text for every value,
        ''' unlike the other two wrappers.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Select Case _value
                    Case enumModeID.NotApplicable
                        ' NOT_APPLICABLE is typed Object, so CStr converts it for the String
                        ' return.
                        Return CStr(NOT_APPLICABLE)
                    Case enumModeID.AutoProgramMode
                        Return "Auto Program"
                    Case enumModeID.CustomManualProgramMode
                        Return "Custom Manual"
                    Case enumModeID.ICRManualProgramMode
                        Return "ICR Program"
                    Case enumModeID.ICRManualSingleStationMode
                        Return "ICR Station"
                    Case enumModeID.LearnStationFlowMode
                        Return "Learn Station Flow"
                    Case enumModeID.MaintenanceRadioManualProgramMode
                        Return "MR Program"
                    Case enumModeID.MaintenanceRadioManualSingleStationMode
                        Return "MR Station"
                    Case enumModeID.MaintenanceRadioManualSSGMode
                        Return "MR SSG"
                    Case enumModeID.ManualETSystemProgramMode
                        Return "ET Program"
                    Case enumModeID.ManualETSystemSingleStationMode
                        Return "ET Station"
                    Case enumModeID.ManualOneStationMode
                        Return "Manual Station"
                    Case enumModeID.ManualProgramMode
                        Return "Manual Program"
                    Case enumModeID.SystemAutoEventMode
                        Return "System Auto Event"
                    Case enumModeID.SystemManualEventMode
                        Return "System Manual Event Mode"
                    Case enumModeID.TestMode
                        Return "Test Mode"
                End Select

                Return NOT_AVAILABLE
            End Get
        End Property
    End Class

    ''' <summary>
    ''' First-in, first-out store of pending CommAction requests. Enqueue, Dequeue, Peek and Count
    ''' all come from the base Queue(Of CommAction); the class adds no members of its own.
    ''' </summary>
    <System.Runtime.Remoting.Contexts.Synchronization(True)> Public Class QueuedCommands
        Inherits Queue(Of CommAction)



    End Class

    <Serializable()> _
    Public Class FenlazoSupportPackage
        Public ProductName As String = ""
        Public ProductVersion As String = ""
        Public ContactName As String = ""
        Public ProblemDescription As String = ""
        Public Email As String = ""
        Public Address As String = ""
        Public PhoneNumber As String = ""
        Public City As String = ""
        Public State As String = ""
        Public Country As String = ""
        ''' <summary>
        ''' Attachment lists hold paths as plain strings; nothing here checks that the files exist.
        ''' </summary>
        Public FileAttachments As New List(Of String)
        Public MapFileAttachments As New List(Of String)
    End Class

    'Flow Totals Report Source----------------------------------------------------
    '-----------------------------------------------------------------------------
    Public Enum ACCReportSourceType As Integer
        ''' <summary>
        ''' The explicit 0 anchors the numbering: FlowTotals 0, FlowDetailData 1, LocalDB 2, Piccolo
        ''' 3. The aliases below reuse 0 and 1 and add no new values.
        ''' </summary>
        FlowTotals = 0
        FlowDetailData
        LocalDB
        Piccolo
        ' Other spellings the other parts use for the same values: the flow report's two types, the
        ' totals of the marked controllers and one controller's detail flow
        SystemAverageView = FlowTotals
        acc_CS3000 = FlowTotals
        ControllerView = FlowDetailData
        acc_ET2000e = FlowDetailData
        ACCReportSourceType_AtControllersView = ControllerView
    End Enum

    ''' <summary>
    ''' Mutable holder for a report source, usable as a list or combo item whose ToString gives the
    ''' caption. The field initializer is always replaced, because the only constructor takes a
    ''' source.
    ''' </summary>
    Public Class ACCReportSourceTypeWrapper

        Private _reportSource As ACCReportSourceType = ACCReportSourceType.FlowTotals

        Public Sub New(ByVal source As ACCReportSourceType)
            _reportSource = source
        End Sub

        Public Property Value As ACCReportSourceType
            Get
                Return _reportSource
            End Get
            Set(ByVal value As ACCReportSourceType)
                _reportSource = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Matches only the two flow values. Aliases such as SystemAverageView or
            ' ControllerView land in the same cases because they share the numbers. LocalDB and
            ' Piccolo fall through the Select and the function returns Nothing.
            Select Case _reportSource
                Case ACCReportSourceType.FlowTotals
                    Return "Flow Totals"
                Case ACCReportSourceType.FlowDetailData
                    Return "Flow Detail Data"
            End Select
        End Function
    End Class

    Public Enum ACCReportViewType As Integer
        ''' <summary>
        ''' GridStyle is 0 and ChartStyle 1; Chart, acc_Average and acc_Comprehensive reuse those
        ''' two numbers.
        ''' </summary>
        GridStyle = 0
        ChartStyle
        ' Other spellings the other parts use for the same values (the flow report's two views)
        Chart = ChartStyle
        acc_Average = GridStyle
        acc_Comprehensive = ChartStyle
    End Enum

    ''' <summary>
    ''' Same shape as the source wrapper, for the grid or chart view choice.
    ''' </summary>
    Public Class ACCReportViewTypeWrapper
        Private _reportSource As ACCReportViewType = ACCReportViewType.GridStyle

        Public Sub New(ByVal source As ACCReportViewType)
            _reportSource = source
        End Sub

        Public Property Value As ACCReportViewType
            Get
                Return _reportSource
            End Get
            Set(ByVal value As ACCReportViewType)
                _reportSource = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Only the two primary values have captions; acc_Comprehensive and Chart print "Chart"
            ' because they share its value. Any other number falls through and the function
            ' returns Nothing.
            Select Case _reportSource
                Case ACCReportViewType.GridStyle
                    Return "Grid"
                Case ACCReportViewType.ChartStyle
                    Return "Chart"
            End Select
        End Function
    End Class


    '----------------------------------------------------------------------------------------------------------------
    <Serializable()> Public Class PortOverride
        ''' <summary>
        ''' Per-site port choice. SiteID is the key PortOverrides uses to keep one entry per site,
        ''' and 0 marks an entry as empty.
        ''' </summary>
        Public SiteID As Integer = 0
        Public SiteName As String = ""
        Public PortValue As String = ""
        ''' <summary>
        ''' Defaults to SerialPort, not to PortType.NotSet, which is the enum's zero value.
        ''' </summary>
        Public PortType As PortType = mdlDeclarations.PortType.SerialPort
        Public PhoneNumber As String = ""
        ''' <summary>
        ''' Created fresh for each instance. The full constructor replaces it with the caller's
        ''' object, which may be Nothing.
        ''' </summary>
        Public TCPIPConfig As New DraraRen.GlobalUtility.TCPIPConfig

        ''' <summary>
        ''' Declared without a return type, so it returns an Object holding a Boolean. An entry
        ''' counts as empty when it has no site (SiteID 0) or no port text. PhoneNumber, PortType
        ''' and TCPIPConfig are not checked, so a TCP/IP entry with an address but an empty
        ''' PortValue still reads as empty.
        ''' </summary>
        Public Function IsEmpty()
            If SiteID = 0 Then Return True
            If Len(PortValue) = 0 Then Return True
            Return False
        End Function


        ''' <summary>
        ''' Sets every field except PhoneNumber, which stays empty until assigned directly.
        ''' </summary>
        Public Sub New(ByVal sid As Integer, ByVal strName As String, ByVal portval As String, ByVal cptype As mdlDeclarations.PortType, ByVal ipInfo As DraraRen.GlobalUtility.TCPIPConfig)
            SiteID = sid
            SiteName = strName
            PortValue = portval
            PortType = cptype
            TCPIPConfig = ipInfo
        End Sub

        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Serializable list of PortOverride entries. Add keeps one entry per SiteID, and both Remove
    ''' overloads delete every match rather than the first.
    ''' </summary>
    <Serializable()> Public Class PortOverrides
        Inherits CollectionBase

        ''' <summary>
        ''' The getter returns Nothing for a bad index, because the exception is swallowed inside
        ''' the Try. The setter swallows the same error, so nothing is stored. The setter does not
        ''' apply the one-per-site rule.
        ''' </summary>
        Public Default Property Item(ByVal iindex As Integer) As PortOverride
            Get
                Try
                    Return CType(InnerList.Item(iindex), PortOverride)

                Catch ex As Exception


                End Try
            End Get

            Set(ByVal Value As PortOverride)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As Exception
                End Try
            End Set
        End Property
        ''' <summary>
        ''' Keeps at most one override per SiteID: existing entries for the incoming site are
        ''' removed before the new one is appended, so re-adding a site moves it to the end.
        ''' Example: the list holds sites 3 and 7; Add with a new site-3 entry leaves 7 followed by
        ''' the new 3.
        ''' </summary>
        Public Sub Add(ByVal po As PortOverride)
            Try
                ' An empty list needs no duplicate scan. This early branch is also the only place
                ' a Nothing argument can be added.
                If InnerList.Count = 0 Then
                    InnerList.Add(po)
                    Exit Sub
                End If
                ' Walks backwards so that removing an entry does not shift the positions still to
                ' be visited.
                For i As Integer = InnerList.Count - 1 To 0 Step -1
                    Dim itm As Object = InnerList.Item(i)
                    If TypeOf itm Is PortOverride Then
                        If CType(itm, PortOverride).SiteID = po.SiteID Then
                            InnerList.Remove(itm)
                        End If
                    End If
                Next
                ' Reached only after the scan. When po is Nothing and the list is not empty,
                ' po.SiteID throws inside the loop first, and because the exception is swallowed
                ' nothing is added.
                InnerList.Add(po)
            Catch Ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Removes every override whose PortValue equals the given text, comparing with VB's = on
        ''' strings. No match leaves the list unchanged.
        ''' </summary>
        Public Sub Remove(ByVal strPortVal As String)
            For i As Integer = InnerList.Count - 1 To 0 Step -1
                Dim itm As Object = InnerList.Item(i)
                If TypeOf itm Is PortOverride Then
                    If CType(itm, PortOverride).PortValue = strPortVal Then
                        InnerList.Remove(itm)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Matches by SiteID, not by reference, so every entry for that site is removed even if it
        ''' is a different object from po. A Nothing po throws on po.SiteID when the list is not
        ''' empty.
        ''' </summary>
        Public Sub Remove(ByVal po As PortOverride)
            For i As Integer = InnerList.Count - 1 To 0 Step -1
                Dim itm As Object = InnerList.Item(i)
                If TypeOf itm Is PortOverride Then
                    If CType(itm, PortOverride).SiteID = po.SiteID Then
                        InnerList.Remove(itm)
                    End If
                End If
            Next
        End Sub

    End Class
    ''' <summary>
    ''' Serializable connection description carried by a CommAction. ConnectionType selects which
    ''' fields matter: port number and baud rate for a hardwire link, those plus the phone number
    ''' for a modem, and IpAddress and IpPort for TCP/IP.
    ''' </summary>
    <Serializable()> Public Class PortSettings
        ''' <summary>
        ''' Defaults: 4800 baud, port 0 (which ToString shows as not set), Hardwire connection.
        ''' IpAddress starts as Nothing, which ToString relies on for TCP/IP.
        ''' </summary>
        Private _baudRate As Short = 4800
        Private _portNumber As Short = 0
        Private _isModem As Boolean
        Private _phoneNumber As String = ""
        ''' <summary>
        ''' SiteRef and ErrorObject are untyped references the caller attaches. Because the class is
        ''' marked Serializable, anything stored in them must be serializable too for the settings
        ''' to serialize.
        ''' </summary>
        Private _siteObj As Object
        Private _errorObj As Object
        Private _useWriteDelay As Boolean
        Private _lockOnModem As Boolean
        Private _connType As GlobalUtility.CommConnectionType = GlobalUtility.CommConnectionType.Hardwire
        Private _ipPort As Integer
        Private _ipAddress As String


        Public Property IpPort As Integer
            Get
                Return _ipPort

            End Get
            Set(ByVal value As Integer)
                _ipPort = value
            End Set
        End Property

        Public Property IpAddress As String
            Get
                Return _ipAddress
            End Get
            Set(ByVal value As String)
                _ipAddress = value
            End Set
        End Property

        Public Property ConnectionType As GlobalUtility.CommConnectionType
            Get
                Return _connType
            End Get
            Set(ByVal value As GlobalUtility.CommConnectionType)
                _connType = value
            End Set
        End Property

        Public Property LockOnModem() As Boolean
            Get
                LockOnModem = _lockOnModem
            End Get
            Set(ByVal Value As Boolean)
                _lockOnModem = Value
            End Set
        End Property

        Public Property UseWriteDelay() As Boolean
            Get
                UseWriteDelay = _useWriteDelay
            End Get
            Set(ByVal Value As Boolean)
                _useWriteDelay = Value
            End Set
        End Property

        Public Property ErrorObject() As Object
            Get
                ErrorObject = _errorObj
            End Get
            Set(ByVal Value As Object)
                _errorObj = Value
            End Set
        End Property

        ''' <summary>
        ''' Short, so the widest rate it can hold is 32767. The constructor's Integer argument is
        ''' narrowed on assignment, and a value above that, such as 38400, raises OverflowException.
        ''' </summary>
        Public Property BaudRate() As Short
            Get
                BaudRate = _baudRate
            End Get
            Set(ByVal Value As Short)
                _baudRate = Value
            End Set
        End Property

        Public Property SiteRef() As Object
            Get
                SiteRef = _siteObj
            End Get
            Set(ByVal Value As Object)
                _siteObj = Value
            End Set
        End Property

        ''' <summary>
        ''' Port 0 means no port is chosen; ToString shows NOT_SET for it.
        ''' </summary>
        Public Property PortNumber() As Short
            Get
                PortNumber = _portNumber
            End Get
            Set(ByVal Value As Short)
                _portNumber = Value
            End Set
        End Property

        Public Property IsModem() As Boolean
            Get
                IsModem = _isModem
            End Get
            Set(ByVal Value As Boolean)
                _isModem = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the modem dial string: "AT", the DTR option (&amp;D2 only when the stored option
        ''' is exactly "&amp;D2", otherwise &amp;D3), the dial sub-command, the number and a
        ''' carriage return. Example: options "&amp;D2" and "DT" with number 123 give
        ''' "AT&amp;D2DT123" followed by Cr. With no phone number the result is an empty string and
        ''' no option is read.
        ''' </summary>
        Public ReadOnly Property ModemString() As String
            Get
                If Len(PhoneNumber) > 0 Then
                    Dim strModemSetting As String
                    Dim strSub As String
                    strModemSetting = GET_MODEM_DTR()
                    ' GET_MODEM_DialSubCommand returns Nothing after a failed read, and
                    ' Len(Nothing) is 0, so the "DT" fallback below also covers that case.
                    strSub = GET_MODEM_DialSubCommand()
                    'default to tone dial
                    If Len(strSub) = 0 Then strSub = "DT"
                    ' An unreadable DTR option arrives as Nothing, which is not "&D2", so it dials
                    ' with &D3.
                    If strModemSetting = "&D2" Then
                        ModemString = "AT&D2" & strSub & PhoneNumber & ControlChars.Cr
                    Else
                        ModemString = "AT&D3" & strSub & PhoneNumber & ControlChars.Cr
                    End If
                Else
                    ModemString = ""
                End If

            End Get
        End Property

        Public Property PhoneNumber() As String
            Get
                PhoneNumber = _phoneNumber
            End Get
            Set(ByVal Value As String)
                _phoneNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Assigns through the properties, so construction follows the same rules as later
        ''' assignments. baudRt is narrowed from Integer to Short by BaudRate.
        ''' </summary>
        Public Sub New(ByVal baudRt As Integer, ByVal portNum As Short, ByVal isMod As Boolean, ByVal phoneNumber As String, ByVal siteObj As Object, ByVal useWrtDelay As Boolean, ByVal lockOnMod As Boolean, ByVal connType As GlobalUtility.CommConnectionType, ByVal ipAdd As String, ByVal ipPort As Integer)
            BaudRate = baudRt
            PortNumber = portNum
            IsModem = isMod
            Me.PhoneNumber = phoneNumber
            SiteRef = siteObj
            UseWriteDelay = useWrtDelay
            LockOnModem = lockOnMod
            ConnectionType = connType
            IpAddress = ipAdd
            Me.IpPort = ipPort
        End Sub

        ''' <summary>
        ''' Summary used in lists and logs. Hardwire shows baud and COM port, for example
        ''' "Baud:9600, (COM3)". Port 0 is shown as "(COM - " followed by NOT_SET and ")". Modem
        ''' adds ", #:" and the phone number. TCP/IP shows address:port. A TCP/IP setting with no
        ''' address, and any connection type not listed, return Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case ConnectionType
                Case GlobalUtility.CommConnectionType.Modem
                    Dim strMODString As String = ", #:" & PhoneNumber
                    ' The Short port number is converted to its digits by implicit conversion.
                    ' NOT_SET is an Object and is converted to String when assigned to strPort.
                    Dim strPort As String = PortNumber
                    If PortNumber = 0 Then
                        strPort = NOT_SET
                        Return "Baud:" & BaudRate & ", (COM - " & strPort & ")" & strMODString
                    Else
                        Return "Baud:" & BaudRate & ", (COM" & strPort & ")" & strMODString
                    End If

                Case GlobalUtility.CommConnectionType.Hardwire
                    Dim strPort As String = PortNumber
                    If PortNumber = 0 Then
                        strPort = NOT_SET
                        Return "Baud:" & BaudRate & ", (COM - " & strPort & ")"
                    Else

                        Return "Baud:" & BaudRate & ", (COM" & strPort & ")"

                    End If

                Case GlobalUtility.CommConnectionType.TCPIP
                    If Not IpAddress Is Nothing Then
                        Return IpAddress.ToString & ":" & IpPort.ToString
                    End If
            End Select

        End Function
    End Class


    ''' <summary>
    ''' Options for removing old transmission reports. Both dates default to the day the object is
    ''' created, purged records are kept by default, and SelectedReports stays Nothing until a
    ''' caller assigns a spanning report.
    ''' </summary>
    Public Class PurgeCommReportsOptions
        Public StartDate As Date = Now.Date
        Public EndDate As Date = Now.Date
        Public SavePurgedRecords As Boolean = True
        Public SelectedReports As CommTransmissionReportSpanning
        Public FilePath As String = ""

        Sub New()

        End Sub

    End Class

    ''' <summary>
    ''' Typed list of CommTransmissionReport that also satisfies the project's IDataObject contract.
    ''' DataStatus is the only member of that contract with storage here.
    ''' </summary>
    Public Class CommTransmissionReports
        Inherits CollectionBase
        Implements IDataObject


        Private m_datastatus As DataStatus_e

        Public Sub Sort()
            ' ArrayList.Sort compares through each report's IComparable.CompareTo, so the list
            ' ends up ordered by ReportTime, oldest first.
            Me.InnerList.Sort()
        End Sub

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns True when any report in rpts falls on the same calendar day as dtIn; the time of
        ''' day is ignored on both sides. With no match the function returns False. An exception
        ''' during the scan is passed to the shared handler and the result is also False.
        ''' </summary>
        Public Shared Function HasReportForDate(ByVal dtIn As Date, rpts As CommTransmissionReports) As Boolean
            Try
                For Each rpt As CommTransmissionReport In rpts
                    If rpt.ReportDate.Date = dtIn.Date Then
                        Return True
                    End If
                Next
            Catch ex As Exception
                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("mdlDeclarations")
                ueh.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' A bad index yields Nothing from the getter. The setter swallows every error, so a bad
        ''' index there stores nothing and raises nothing.
        ''' </summary>
        Default Public Property Item(ByVal iindex As Integer) As CommTransmissionReport
            Get
                Try

                    Return CType(InnerList.Item(iindex), CommTransmissionReport)

                Catch ex As System.IndexOutOfRangeException
                    Throw ex

                Catch ex As Exception
                    Return Nothing

                End Try
            End Get

            Set(ByVal Value As CommTransmissionReport)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As System.IndexOutOfRangeException
                Catch ex As Exception

                End Try
            End Set
        End Property

        ''' <summary>
        ''' Nothing is ignored. AddRange below has no such check and adds each element of the
        ''' collection exactly as given.
        ''' </summary>
        Public Sub Add(ByVal obj As CommTransmissionReport)
            If obj Is Nothing Then Exit Sub
            Me.InnerList.Add(obj)
        End Sub

        Public Sub AddRange(ByVal coll As System.Collections.ICollection)
            For Each obj In coll
                Me.InnerList.Add(obj)

            Next
        End Sub
        ''' <summary>
        ''' Plain stored status; nothing in this class changes it on Add or Sort.
        ''' </summary>
        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get
                Return m_datastatus
            End Get
            Set(ByVal Value As DataStatus_e)
                m_datastatus = Value
            End Set
        End Property

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function

        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
    End Class

    ''' <summary>
    ''' A report standing for a range of stored reports. ReportIDs lists their IDs and FirstDate and
    ''' LastDate bound the range. PurgeCommReportsOptions.SelectedReports holds one of these.
    ''' </summary>
    Public Class CommTransmissionReportSpanning
        Inherits CommTransmissionReport
        Private _firstDate As Date
        Private _lastDate As Date
        Private _reportIDs As New ArrayList

        <System.ComponentModel.Browsable(False)> Public Property ReportIDs() As ArrayList
            Get
                Return _reportIDs
            End Get
            Set(ByVal value As ArrayList)
                _reportIDs = value
            End Set
        End Property

        Public Property FirstDate() As Date
            Get
                Return _firstDate
            End Get
            Set(ByVal value As Date)
                _firstDate = value
            End Set
        End Property
        Public Property LastDate() As Date
            Get
                Return _lastDate
            End Get
            Set(ByVal value As Date)
                _lastDate = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' One transmission's record: listener lines, a simple summary and failure rows, with the date
    ''' and time it was created. Comparison and sorting use ReportTime only, so reports from
    ''' different days order by full date and time.
    ''' </summary>
    Public Class CommTransmissionReport
        Implements IDataObject, IComparable

        Private _id As Long
        ''' <summary>
        ''' Both stamps are taken when the object is created; _reportDate keeps only the date part.
        ''' HasReportForDate compares ReportDate by date only.
        ''' </summary>
        Private _reportDate As Date = Now.Date
        Private _reportTime As Date = Now
        Private _description As String = ""
        ''' <summary>
        ''' The three child objects are created eagerly, so a new report never returns Nothing for
        ''' them unless a setter assigns Nothing.
        ''' </summary>
        Private _listenerItems As New CommListenerItems
        Private _simpleSummary As New CommSimpleSummary
        Private _commFailures As New CommFailureItems
        Private _transmissionType As CommServerActivityType_e
        Private _hasErrors As Boolean
        Private _errorCount As Integer


        ''' <summary>
        ''' While CommFailures holds rows, their count is the error count and the setter is ignored;
        ''' only when the list is empty does the stored value apply. Example: with 3 failure rows,
        ''' setting 5 has no effect and 3 is read back; with no rows, setting 5 reads back 5.
        ''' </summary>
        Public Property ErrorCount() As Integer
            Get
                If Me.CommFailures.Count > 0 Then Return Me.CommFailures.Count
                Return _errorCount
            End Get
            Set(ByVal Value As Integer)
                If Me.CommFailures.Count > 0 Then Exit Property
                _errorCount = Value
            End Set
        End Property

        Public Property ID() As Long
            Get
                Return _id
            End Get
            Set(ByVal Value As Long)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' Shows only the time part of ReportTime, in the current culture's long time format.
        ''' </summary>
        Overloads Overrides Function ToString() As String
            Return _reportTime.ToLongTimeString
        End Function
        Public Property TransmissionType() As CommServerActivityType_e
            Get

                Return _transmissionType
            End Get
            Set(ByVal Value As CommServerActivityType_e)
                _transmissionType = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property

        Public Property ReportTime() As Date
            Get
                Return _reportTime
            End Get
            Set(ByVal Value As Date)
                _reportTime = Value
            End Set
        End Property
        Public Property ReportDate() As Date
            Get
                ReportDate = _reportDate
            End Get
            Set(ByVal Value As Date)
                _reportDate = Value
            End Set
        End Property
        ''' <summary>
        ''' HasErrors is read-only and changes only through SetHasErrorsFlag. It is kept separately
        ''' from ErrorCount and CommFailures, so a report can hold failure rows while HasErrors is
        ''' still False.
        ''' </summary>
        Public ReadOnly Property HasErrors() As Boolean
            Get
                HasErrors = _hasErrors
            End Get

        End Property
        Public Sub SetHasErrorsFlag(ByVal blnHasErrors As Boolean)
            _hasErrors = blnHasErrors
        End Sub
        ''' <summary>
        ''' Guards against a Nothing summary, which a caller can assign through SimpleSummary. In
        ''' that case the report reads as not auto-sync.
        ''' </summary>
        Public ReadOnly Property IsAutoSync() As Boolean
            Get
                Return Me.SimpleSummary IsNot Nothing AndAlso Me.SimpleSummary.IsAutoSync

            End Get
        End Property
        Public Property ListenerItems() As CommListenerItems
            Get
                Return _listenerItems
            End Get
            Set(ByVal Value As CommListenerItems)
                _listenerItems = Value
            End Set
        End Property
        Public Property SimpleSummary() As CommSimpleSummary
            Get
                Return _simpleSummary
            End Get
            Set(ByVal Value As CommSimpleSummary)
                _simpleSummary = Value
            End Set
        End Property
        Public Property CommFailures() As CommFailureItems
            Get
                Return _commFailures
            End Get
            Set(ByVal Value As CommFailureItems)
                _commFailures = Value
            End Set
        End Property

        Public Sub New()

        End Sub

        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get

            End Get
            Set(ByVal Value As DataStatus_e)

            End Set
        End Property

        ''' <summary>
        ''' Orders by ReportTime: equal times give 0, an earlier time -1, a later one 1. An argument
        ''' that is not a report, including Nothing, gives -1, placing this report before it.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            Try

                If TypeOf obj Is CommTransmissionReport Then
                    If Me.ReportTime = CType(obj, CommTransmissionReport).ReportTime Then
                        Return 0
                    ElseIf Me.ReportTime < CType(obj, CommTransmissionReport).ReportTime Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If

                Return -1
            Catch ex As Exception

            End Try

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function


        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
    End Class

    ''' <summary>
    ''' Result row for one device. ResultType defaults to Success, while the constructor always sets
    ''' it explicitly.
    ''' </summary>
    Public Class CommReportItem


        ''' <summary>
        ''' One Dim declares all four String fields. Each starts as Nothing until the constructor
        ''' fills it.
        ''' </summary>
        Public DeviceName, DeviceType, Message, Status As String
        Public ResultType As CommResultType_e = CommResultType_e.Success

        Public Sub New(ByVal name As String, ByVal devType As String, ByVal msg As String, ByVal statusVal As String, ByVal rslt As CommResultType_e)
            DeviceName = name
            DeviceType = devType
            Message = msg
            Status = statusVal
            ResultType = rslt
        End Sub

    End Class

    Public Class ComReportItems
        Inherits CollectionBase

        ''' <summary>
        ''' The getter returns Nothing for a bad index. The setter has no Try, so a bad index there
        ''' throws ArgumentOutOfRangeException from the ArrayList.
        ''' </summary>
        Public Default Property Item(ByVal iIndex As Integer) As CommReportItem
            Get

                Try

                    Item = CType(InnerList.Item(iIndex), CommReportItem)

                Catch ex As Exception
                    Item = Nothing
                End Try

            End Get
            Set(ByVal Value As CommReportItem)

                InnerList.Item(iIndex) = Value

            End Set
        End Property

        ''' <summary>
        ''' ArrayList.Remove does nothing when the item is absent, so removing a missing row leaves
        ''' the list as it was.
        ''' </summary>
        Public Sub Remove(ByVal obj As CommReportItem)
            Try
                InnerList.Remove(obj)
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' No Nothing check here, unlike the listener and failure collections.
        ''' </summary>
        Public Sub Add(ByVal obj As CommReportItem)
            InnerList.Add(obj)
        End Sub
    End Class

    ''' <summary>
    ''' Print-ready copy of a listener line. The displayed time is stored as text rather than worked
    ''' out from a Date, and Indent is a Byte, so indent levels run from 0 to 255.
    ''' </summary>
    Public Class CommListenerPrintItem
        Private _displayedtime As String
        Private _Message As String
        Private _SiteName As String
        Private _ControllerName As String
        Private _SiteID As Integer
        Private _ControllerID As Integer
        Private _msgType As CommMSGType_e
        Private indentVal As Byte
        ''' <summary>
        ''' One declaration gives both device references the ISystemDevice type.
        ''' </summary>
        Private _ctlrREF, _siteREF As ISystemDevice
        Public Property ControllerRef As ISystemDevice
            Get
                Return _ctlrREF
            End Get
            Set(value As ISystemDevice)
                _ctlrREF = Value
            End Set
        End Property

        Public Property SiteRef As ISystemDevice
            Get
                Return _siteREF
            End Get
            Set(value As ISystemDevice)
                _siteREF = Value
            End Set
        End Property

        Public Property Indent() As Byte
            Get
                Return indentVal
            End Get
            Set(ByVal Value As Byte)
                indentVal = Value
            End Set
        End Property
        Public Property SiteID() As Integer
            Get
                Return _SiteID
            End Get
            Set(ByVal Value As Integer)
                _SiteID = Value
            End Set
        End Property

        Public Property ControllerID() As Integer
            Get
                Return _ControllerID
            End Get
            Set(ByVal Value As Integer)
                _ControllerID = Value
            End Set
        End Property


        Public Property CommMSGType() As CommMSGType_e
            Get
                Return _msgType
            End Get
            Set(ByVal Value As CommMSGType_e)
                _msgType = Value
            End Set
        End Property
        Public Property DisplayedTime() As String

            Get
                Return _displayedtime
            End Get
            Set(ByVal Value As String)
                _displayedtime = Value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal Value As String)
                _Message = Value
            End Set
        End Property
        Public Property SiteName() As String
            Get
                Return _SiteName
            End Get
            Set(ByVal Value As String)
                _SiteName = Value
            End Set
        End Property

        Public Property ControllerName() As String
            Get
                Return _ControllerName
            End Get
            Set(ByVal Value As String)
                _ControllerName = Value
            End Set
        End Property

        Public Sub New()

        End Sub
    End Class


    Public Class CommListenerPrintItems
        Inherits CollectionBase

        ''' <summary>
        ''' Returns a new Object array holding the items in their current order; later changes to
        ''' the collection do not affect it.
        ''' </summary>
        Public Function ToArray() As Object()
            Return Me.InnerList.ToArray()
        End Function

        ''' <summary>
        ''' Same indexer pattern as the report list: a bad index yields Nothing from the getter and
        ''' is ignored by the setter.
        ''' </summary>
        Public Default Property Item(ByVal iindex As Integer) As CommListenerPrintItem
            Get
                Try
                    Return CType(InnerList.Item(iindex), CommListenerPrintItem)

                Catch ex As System.IndexOutOfRangeException
                    Throw ex

                Catch ex As Exception
                    Return Nothing

                End Try
            End Get

            Set(ByVal Value As CommListenerPrintItem)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As System.IndexOutOfRangeException
                Catch ex As Exception

                End Try
            End Set
        End Property


        ''' <summary>
        ''' Nothing is skipped; AddRange adds every element unchecked.
        ''' </summary>
        Public Sub Add(ByVal obj As CommListenerPrintItem)
            If obj Is Nothing Then Exit Sub
            Me.InnerList.Add(obj)
        End Sub

        Public Sub AddRange(ByVal coll As System.Collections.ICollection)
            For Each obj In coll
                Me.InnerList.Add(obj)
            Next
        End Sub

    End Class


    ''' <summary>
    ''' Collection of GenericCommError entries for one run. Add and AddRange filter out Nothing, and
    ''' AddRange also drops anything that is not a GenericCommError.
    ''' </summary>
    Public Class GenericCommErrors
        Inherits CollectionBase

        Public Sub Add(ByVal gce As GenericCommError)
            If gce Is Nothing Then Exit Sub
            Me.InnerList.Add(gce)
        End Sub

        ''' <summary>
        ''' Only non-Nothing GenericCommError elements are kept. Other element types in icol are
        ''' skipped without any error.
        ''' </summary>
        Public Sub AddRange(ByVal icol As System.Collections.ICollection)
            For Each obj In icol
                If obj IsNot Nothing AndAlso TypeOf obj Is GenericCommError Then

                    Me.Add(obj)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Returns Nothing for an empty list or a bad index. The setter likewise does nothing on an
        ''' empty list, and it swallows a bad index.
        ''' </summary>
        Public Default Property Item(ByVal iIndex As Integer) As GenericCommError
            Get
                Try
                    If Me.InnerList.Count > 0 Then
                        Return Me.InnerList(iIndex)
                    End If
                Catch Ex As Exception

                End Try
            End Get
            Set(ByVal Value As GenericCommError)
                Try
                    If Me.InnerList.Count > 0 Then
                        Me.InnerList(iIndex) = Value

                    End If
                Catch Ex As Exception

                End Try

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Ordered listener lines for one transmission. Nothing items are dropped, and at most one
    ''' ComCancelled line enters through Add.
    ''' </summary>
    Public Class CommListenerItems
        Inherits CollectionBase


        ''' <summary>
        ''' Public and settable, so a caller can reset it to False to allow another cancel line;
        ''' Insert leaves it untouched.
        ''' </summary>
        Public HasCancelItem As Boolean = False

        ''' <summary>
        ''' Insert bypasses the cancel rule and the Nothing check and does not touch HasCancelItem,
        ''' so a cancel line inserted here does not stop one later added through Add.
        ''' </summary>
        Public Sub Insert(ByVal iindex As Integer, ByVal obj As CommListenerItem)
            Me.InnerList.Insert(iindex, obj)
        End Sub

        Public Function ToArray() As Object()
            Return Me.InnerList.ToArray()
        End Function

        Public Default Property Item(ByVal iindex As Integer) As CommListenerItem
            Get
                Try
                    Return CType(InnerList.Item(iindex), CommListenerItem)

                Catch ex As System.IndexOutOfRangeException
                    Throw ex

                Catch ex As Exception
                    Return Nothing

                End Try
            End Get

            Set(ByVal Value As CommListenerItem)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As System.IndexOutOfRangeException
                Catch ex As Exception

                End Try
            End Set
        End Property


        ''' <summary>
        ''' Drops Nothing. The first ComCancelled line is kept and sets HasCancelItem; later ones
        ''' are discarded, so repeated cancel notices show once. Example: adding cancel, info,
        ''' cancel keeps cancel then info.
        ''' </summary>
        Public Sub Add(ByVal obj As CommListenerItem)
            If obj Is Nothing Then Exit Sub
            If obj.CommMSGType = CommMSGType_e.ComCancelled Then
                If HasCancelItem = False Then
                    Me.InnerList.Add(obj)
                    HasCancelItem = True
                End If


            Else
                Me.InnerList.Add(obj)
            End If

        End Sub

        ''' <summary>
        ''' Routes each element through Add so that the Nothing and cancel rules apply. Under late
        ''' binding, an element that is not a CommListenerItem raises InvalidCastException when
        ''' passed to Add. The elements before it stay added.
        ''' </summary>
        Public Sub AddRange(ByVal coll As System.Collections.ICollection)
            Dim o As System.Object
            For Each o In coll
                Me.Add(o)
            Next
        End Sub
    End Class

    Public Class CommListenerItem

        ''' <summary>
        ''' Time defaults to the moment the object is created. The name and message strings start
        ''' empty rather than Nothing.
        ''' </summary>
        Private _time As Date = Now
        Private _Message As String = ""
        Private _SiteName As String = ""
        Private _ControllerName As String = ""
        Private _SiteID As Integer
        Private _ControllerID As Integer
        Private _boldOverride As Boolean
        Private _msgType As CommMSGType_e
        Private _indentVal As Integer
        Private _ctlrREF, _siteREF As ISystemDevice
        Private _id As Integer
        Private _localID As Integer

        ''' <summary>
        ''' ID and LocalID are two independent integers; nothing in this class relates them or
        ''' assigns them.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public Property ID() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Public Property LocalID() As Integer
            Get
                Return _localID
            End Get
            Set(ByVal value As Integer)
                _localID = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> Public Property ControllerRef As ISystemDevice
            Get
                Return _ctlrREF
            End Get
            Set(value As ISystemDevice)
                _ctlrREF = Value
            End Set
        End Property


        <System.ComponentModel.Browsable(False)> Public Property SiteRef As ISystemDevice
            Get
                Return _siteREF
            End Get
            Set(value As ISystemDevice)
                _siteREF = Value
            End Set
        End Property


        ''' <summary>
        ''' Integer here, unlike the Byte indent of CommListenerPrintItem, so a value above 255 must
        ''' be narrowed when copied into a print item.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public Property Indent() As Integer
            Get
                Return _indentVal
            End Get
            Set(ByVal Value As Integer)
                _indentVal = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Public Property SiteID() As Integer
            Get
                Return _SiteID
            End Get
            Set(ByVal Value As Integer)
                _SiteID = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Public Property ControllerID() As Integer
            Get
                Return _ControllerID
            End Get
            Set(ByVal Value As Integer)
                _ControllerID = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain flag stored for whoever renders the line; nothing here reads it.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public Property BoldOverride() As Boolean
            Get
                Return _boldOverride
            End Get
            Set(ByVal Value As Boolean)
                _boldOverride = Value
            End Set
        End Property


        <System.ComponentModel.Browsable(False)> Public Property CommMSGType() As CommMSGType_e
            Get
                Return _msgType
            End Get
            Set(ByVal Value As CommMSGType_e)
                _msgType = Value
            End Set
        End Property

        '------------------------------------------------------------------
        '   property:   TIME
        '
        '   purpose:    sets or gets the timestamp at which this item was established
        '------------------------------------------------------------------
        <System.ComponentModel.Browsable(False)> Public Property Time() As Date
            Get

                Return _time
            End Get
            Set(ByVal Value As Date)
                _time = Value
            End Set
        End Property

        '------------------------------------------------------------------
        '   property:   DISPLAYED TIME
        '
        '   purpose:    provides a string 
        '------------------------------------------------------------------
        Public ReadOnly Property DisplayedTime() As String
            Get
                ' LineFeed lines are blank spacers in the listener, so they show a single space
                ' instead of a time.
                If Me.CommMSGType = CommMSGType_e.LineFeed Then Return " "
                ' Uses the current culture's long time format; the date part of Time is not shown.
                Dim tm As String = Time.ToLongTimeString
                Return tm

            End Get
        End Property

        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal Value As String)
                _Message = Value
            End Set
        End Property
        Public Property SiteName() As String
            Get
                Return _SiteName
            End Get
            Set(ByVal Value As String)
                _SiteName = Value
            End Set
        End Property

        Public Property ControllerName() As String
            Get
                Return _ControllerName
            End Get
            Set(ByVal Value As String)
                _ControllerName = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Short summary of one transmission. CommTransmissionReport.IsAutoSync reads the flag from
    ''' here.
    ''' </summary>
    Public Class CommSimpleSummary
        Public IsAutoSync As Boolean
        Public MainCommand As String = ""
        ''' <summary>
        ''' Short, so the stored total cannot exceed 32767.
        ''' </summary>
        Public TotalFailures As Short
        ''' <summary>
        ''' Backing field for ID; the public fields above have no property wrappers.
        ''' </summary>
        Private _id As Integer

        Public Property ID() As Integer
            Get
                Return _id

            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Failures keyed by enumCommandName, at most one per command. Aliases share a value and so
    ''' share a key: SetProgramTimeA and SendProgramA count as the same command.
    ''' </summary>
    Public Class CommandFailures
        Inherits Dictionary(Of enumCommandName, CommandFailureItem)


        ''' <summary>
        ''' A command already present is ignored, so the first failure recorded for it is kept. A
        ''' Nothing cfi throws on cfi.CommandName; the exception is swallowed and nothing is added.
        ''' </summary>
        Public Sub Add(ByVal cfi As CommandFailureItem)
            Try
                If Not Me.ContainsKey(cfi.CommandName) Then
                    MyBase.Add(cfi.CommandName, cfi)

                End If


            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Copies the values into a new list and sorts it by the enum's numeric value through
        ''' CommandFailureItem.CompareTo. Example: SendContactInfo (0), then SendProgramA (20), then
        ''' RetrieveContactInfo (100). If anything throws, the function returns Nothing.
        ''' </summary>
        Public Function ToSortedArray() As List(Of CommandFailureItem)
            Dim lst As New List(Of CommandFailureItem)
            Try
                For Each obj In Me.Values
                    ' The type test also skips Nothing values, because TypeOf Nothing Is any type
                    ' is False.
                    If TypeOf obj Is CommandFailureItem Then
                        lst.Add(obj)

                    End If

                Next

                lst.Sort()

                Return (lst)
            Catch ex As Exception

            End Try


        End Function

    End Class

    ''' <summary>
    ''' Names a failed command and an optional parameter for it, such as which program it concerned.
    ''' Items compare by command number.
    ''' </summary>
    Public Class CommandFailureItem
        Implements IComparable(Of CommandFailureItem)

        Private _commandName As enumCommandName
        ''' <summary>
        ''' Untyped, so the caller decides what the parameter holds; nothing here reads it.
        ''' </summary>
        Private _commandParameter As Object

        Public Property CommandName As enumCommandName
            Get
                Return _commandName
            End Get
            Set(ByVal value As enumCommandName)
                _commandName = value
            End Set
        End Property

        Public Property CommandParameter As Object
            Get
                Return _commandParameter
            End Get
            Set(ByVal value As Object)
                _commandParameter = value
            End Set
        End Property


        ''' <summary>
        ''' Compares by the enum's numeric value, so aliases compare equal to their primary names. A
        ''' Nothing argument throws inside the Try, and the function then returns 0, its default.
        ''' </summary>
        Public Function CompareTo(other As CommandFailureItem) As Integer Implements IComparable(Of CommandFailureItem).CompareTo
            Try
                If Me.CommandName < other.CommandName Then
                    Return -1
                ElseIf Me.CommandName = other.CommandName Then
                    Return 0
                Else
                    Return 1
                End If

            Catch ex As Exception

            End Try
        End Function
    End Class
    ''' <summary>
    ''' Row shown for a failed command. Site and controller names default to "----" so rows without
    ''' a device still show a placeholder, and Time defaults to the moment the row is created.
    ''' </summary>
    Public Class CommFailureItem

        Private _time As Date = Now
        Private _SiteName As String = "----"
        Private _ControllerName As String = "----"
        Private _Command As String = ""
        Private _Message As String = ""
        Private _SiteID As Integer
        Private _ControllerID As Integer
        Private _id As Integer
        Private _localID As Integer
        ''' <summary>
        ''' ID and LocalID are separate numbers; nothing in this class sets either.
        ''' </summary>
        Public Property ID() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value

            End Set
        End Property
        Public Property LocalID() As Integer
            Get
                Return _localID
            End Get
            Set(ByVal value As Integer)
                _localID = value
            End Set
        End Property


        Public Property Time() As Date
            Get
                Return _time
            End Get
            Set(ByVal Value As Date)
                _time = Value
            End Set
        End Property

        Public Property SiteName() As String
            Get
                Return _SiteName
            End Get
            Set(ByVal Value As String)
                _SiteName = Value

            End Set
        End Property

        Public Property Command() As String
            Get
                Return _Command
            End Get
            Set(ByVal Value As String)
                _Command = Value

            End Set
        End Property

        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal Value As String)
                _Message = Value

            End Set
        End Property

        Public Property SiteID() As Integer
            Get
                Return _SiteID
            End Get
            Set(ByVal Value As Integer)
                _SiteID = Value
            End Set
        End Property

        Public Property ControllerID() As Integer
            Get
                Return _ControllerID
            End Get
            Set(ByVal Value As Integer)
                _ControllerID = Value
            End Set
        End Property

        Public Property ControllerName() As String
            Get
                Return _ControllerName
            End Get
            Set(ByVal Value As String)
                _ControllerName = Value
            End Set
        End Property


    End Class

    Public Class CommFailureItems
        Inherits CollectionBase

        ''' <summary>
        ''' Same indexer pattern as the other report collections: Nothing for a bad index from the
        ''' getter, and a bad index ignored by the setter.
        ''' </summary>
        Public Default Property Item(ByVal iindex As Integer) As CommFailureItem
            Get
                Try
                    Return CType(InnerList.Item(iindex), CommFailureItem)

                Catch ex As System.IndexOutOfRangeException
                    Throw ex

                Catch ex As Exception
                    Return Nothing

                End Try
            End Get

            Set(ByVal Value As CommFailureItem)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As System.IndexOutOfRangeException
                Catch ex As Exception

                End Try
            End Set
        End Property


        ''' <summary>
        ''' Nothing is skipped here. AddRange adds elements unchecked, so it can also add Nothing or
        ''' other types.
        ''' </summary>
        Public Sub Add(ByVal obj As CommFailureItem)
            If obj Is Nothing Then Exit Sub
            Me.InnerList.Add(obj)
        End Sub

        Public Sub AddRange(ByVal coll As System.Collections.ICollection)
            For Each obj In coll
                Me.InnerList.Add(obj)
            Next
        End Sub


    End Class

    ''' <summary>
    ''' Detail of one failed transmission: the devices involved, held as late-bound Objects, the
    ''' command actually sent, and the command it came from. AsCommFailureItem turns it into the row
    ''' a report keeps.
    ''' </summary>
    <Serializable()> Public Class GenericCommError
        ''' <summary>
        ''' Stamped when the object is created unless ErrorTime is set later.
        ''' </summary>
        Private _errorTime As Date = Now
        Private _SiteRef As Object
        Private _ControllerRef As Object
        Private _ProgramRef As Object
        Private _transmittedCommand As CommAction
        Private _rootCommand As CommAction

        ''' <summary>
        ''' Fills a CommFailureItem from this error. ControllerRef and SiteRef are read late-bound,
        ''' so the referenced objects need controllerid or siteid and FullName members. If any read
        ''' fails, or TransmittedCommand is Nothing, the exception is swallowed and the function
        ''' returns Nothing. Fields not set keep the CommFailureItem defaults, such as "----" names
        ''' when no site is referenced.
        ''' </summary>
        Public Function AsCommFailureItem() As mdlDeclarations.CommFailureItem
            Dim c As New CommFailureItem
            Try


                ' The command column uses CommAction.ToString, which is the GetNameForGUI caption
                ' of the action sent.
                c.Command = TransmittedCommand.ToString
                If ControllerRef IsNot Nothing Then
                    ' Late-bound reads; the ID is converted to Integer and the name to String on
                    ' assignment.
                    c.ControllerID = ControllerRef.controllerid
                    c.ControllerName = ControllerRef.FullName

                End If
                If SiteRef IsNot Nothing Then
                    c.SiteID = SiteRef.siteid
                    c.SiteName = SiteRef.FullName
                End If
                ' Copies this error's time instead of keeping the row's own creation time.
                c.Time = Me.ErrorTime
                ' OverrideMessage never returns Nothing; when unset it returns "Not Specified".
                ' That placeholder is used as the message only when there is no RootCommand to
                ' show instead.
                If Len(TransmittedCommand.OverrideMessage) > 0 AndAlso (TransmittedCommand.OverrideMessage <> "Not Specified" OrElse RootCommand Is Nothing) Then
                    c.Message = TransmittedCommand.OverrideMessage
                Else
                    ' Reached when the override text is empty, or when it is the "Not Specified"
                    ' placeholder and RootCommand is set. The message is then RootCommand's text,
                    ' which for a CommAction is its GetNameForGUI caption. IIf evaluates both
                    ' branches, so RootCommand.ToString runs either way. With an empty override
                    ' and no RootCommand, that call throws and the function returns Nothing.
                    c.Message = IIf(TypeOf RootCommand Is String, RootCommand, RootCommand.ToString)
                End If

                Return (c)
            Catch ex As Exception

            End Try


        End Function

        Public Property ErrorTime() As Date
            Get
                Return _errorTime
            End Get
            Set(ByVal Value As Date)
                _errorTime = Value
            End Set
        End Property
        Public Property SiteRef() As Object
            Get
                Return _SiteRef
            End Get
            Set(ByVal Value As Object)
                _SiteRef = Value
            End Set
        End Property
        Public Property ControllerRef() As Object
            Get
                Return _ControllerRef
            End Get
            Set(ByVal Value As Object)
                _ControllerRef = Value
            End Set
        End Property
        Public Property ProgramRef() As Object
            Get
                Return _ProgramRef
            End Get
            Set(ByVal Value As Object)
                _ProgramRef = Value
            End Set
        End Property

        ''' <summary>
        ''' The command that was actually transmitted; AsCommFailureItem needs it set and reads both
        ''' its caption and its OverrideMessage.
        ''' </summary>
        Public Property TransmittedCommand() As CommAction
            Get
                Return _transmittedCommand
            End Get
            Set(ByVal Value As CommAction)
                _transmittedCommand = Value
            End Set
        End Property

        Public Property RootCommand() As Object
            Get
                Return _rootCommand
            End Get
            Set(ByVal Value As Object)
                _rootCommand = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Base for requests: which device the request targets (DevRef and DeviceID), extra input in
    ''' CmdData, output in ReturnData, and the outcome in ResultOkay. _devType and _resultOkay are
    ''' Protected so CommAction can read _devType directly in CommActionClass.
    ''' </summary>
    Public Class BasicAction

        Private _devRef As Object
        Private _devID As Integer
        Private _cmdData As Object
        Private _returnData As Object
        ''' <summary>
        ''' Defaults to SystemType, the zero value, so a request with no device type set is classed
        ''' as a system action.
        ''' </summary>
        Protected _devType As DeviceType_e = DeviceType_e.SystemType
        Protected _resultOkay As Boolean
        Public SwitchToHomeScreen As Boolean = False


        Public Property ReturnData As Object
            Get
                Return _returnData
            End Get
            Set(value As Object)
                _returnData = value
            End Set
        End Property
        ''' <summary>
        ''' Untyped device reference. CommAction.CommandLevel reads DeviceType from it late-bound.
        ''' </summary>
        Public Property DevRef() As Object
            Get
                DevRef = _devRef
            End Get
            Set(ByVal Value As Object)
                _devRef = Value
            End Set
        End Property

        Public Property DeviceID As Integer
            Get
                Return _devID
            End Get
            Set(value As Integer)
                _devID = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' any additional data required for the command may be added here by the caller/creator
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property CmdData() As Object
            Get
                CmdData = _cmdData
            End Get
            Set(ByVal value As Object)
                _cmdData = value
            End Set
        End Property

        ''' <summary>
        ''' indicates who created this item and to whom to return
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property DevType() As DeviceType_e
            Get
                DevType = _devType
            End Get
            Set(ByVal Value As DeviceType_e)
                _devType = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain flag; nothing in this class sets it, so it stays False until a comm server or
        ''' caller assigns it.
        ''' </summary>
        Public Property ResultOkay() As Boolean
            Get
                ResultOkay = _resultOkay
            End Get
            Set(ByVal Value As Boolean)
                _resultOkay = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Controllers whose flow totals are wanted, plus the categories to fetch for them. Add accepts
    ''' any IController. AddRange keeps only elements that implement IController and skips the rest
    ''' without an error.
    ''' </summary>
    Public Class FlowTotalsParameters
        Inherits CollectionBase

        Public Sub Add(ByVal ctlr As IController)
            InnerList.Add(ctlr)
        End Sub

        Public Sub AddRange(ByVal icol As System.Collections.ICollection)
            For Each obj In icol
                If TypeOf obj Is IController Then
                    Me.Add(obj)

                End If
            Next
        End Sub

        ''' <summary>
        ''' The getter returns Nothing for a bad index. The setter has no guard, so a bad index
        ''' there throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Default Property Item(ByVal iindex As Integer) As IController
            Get
                Try
                    Return CType(InnerList.Item(iindex), IController)

                Catch ex As Exception

                End Try

            End Get
            Set(ByVal Value As IController)
                InnerList.Item(iindex) = Value
            End Set
        End Property

        ''' <summary>
        ''' GetFlowTotalsOptions is a structure, so Categories returns a copy. To change one flag,
        ''' read the value into a variable, change it, and assign it back through Categories.
        ''' </summary>
        Private m_cats As GetFlowTotalsOptions

        Public Property Categories() As GetFlowTotalsOptions
            Get
                Return m_cats
            End Get
            Set(ByVal value As GetFlowTotalsOptions)
                m_cats = value

            End Set
        End Property
        ''' <summary>
        ''' By default totals are asked for controllers and programs only; the station and SSG flags
        ''' stay False.
        ''' </summary>
        Sub New()
            m_cats.ForController = True
            m_cats.ForProgram = True
        End Sub
    End Class

    ''' <summary>
    ''' Used to send command requests to communication servers
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class CommAction
        Inherits BasicAction


        ''' <summary>
        ''' Which command this is. Action exposes it, and every Is... property, IsCommCheck and
        ''' GetNameForGUI switch on it.
        ''' </summary>
        Private _comActionType As CommActionType_e

        Private _ISACCOnly As Boolean
        Private _commID As Long
        ''' <summary>
        ''' Both log-gathering collections are created with the action, so callers can add to them
        ''' without checking for Nothing. The dictionary key is an Integer the caller picks.
        ''' </summary>
        Private _controllersToGatherLogsFor As New Collections.ObjectModel.Collection(Of IETController)
        Private _controllersLogsGathered As New Generic.Dictionary(Of Integer, IETController)
        ''' <summary>
        ''' Links a sub-command to the request that spawned it; nothing here sets it.
        ''' </summary>
        Private _parentCommand As CommAction
        Private _portSettings As PortSettings
        Private _lockOnModem As Boolean
        ''' <summary>
        ''' Starts at NoError; CommandStatus converts between this field and CommandStatus_e.
        ''' </summary>
        Private _CommandStatus As AccCore.CommErrors = AccCore.CommErrors.NoError
        Private _overrideMessage As String 'used for override messaging

        ''' <summary>
        ''' Public field kept apart from CommSimpleSummary.IsAutoSync and from the AutoSyncCheck
        ''' action; nothing in this class ties them together.
        ''' </summary>
        Public IsAutoSync As Boolean

        Public Property LockOnModem() As Boolean
            Get
                Return _lockOnModem
            End Get
            Set(ByVal Value As Boolean)
                _lockOnModem = Value
            End Set
        End Property

        Public Property ParentCommand As CommAction
            Get
                Return _parentCommand
            End Get
            Set(value As CommAction)
                _parentCommand = value
            End Set
        End Property


        Public Property ControllersLogsGathered As Dictionary(Of Integer, IETController)
            Get
                Return _controllersLogsGathered
            End Get
            Set(value As Dictionary(Of Integer, IETController))
                _controllersLogsGathered = value
            End Set
        End Property

        Public Property ControllersToGatherLogsFor As Collections.ObjectModel.Collection(Of IETController)

            Get
                Return _controllersToGatherLogsFor
            End Get
            Set(value As Collections.ObjectModel.Collection(Of IETController))
                _controllersToGatherLogsFor = value
            End Set
        End Property

        Public Property ISACCOnly() As Boolean
            Get
                Return _ISACCOnly
            End Get
            Set(ByVal value As Boolean)
                _ISACCOnly = value
            End Set
        End Property


        ''' <summary>
        ''' True for controller and site com checks and for a port test. Any other action leaves the
        ''' function at its default value, False. IsForComCheck below leaves out the port test.
        ''' </summary>
        Public ReadOnly Property IsCommCheck() As Boolean
            Get

                Select Case Action
                    Case CommActionType_e.ControllerComCheck, CommActionType_e.SiteCommCheck, CommActionType_e.CommPortTest
                        Return True
                End Select

            End Get
        End Property

        ''' <summary>
        ''' Maps the target device's DeviceType to a level; custom manuals count as controller
        ''' level. DevRef is read late-bound, so it must expose DeviceType. A missing member or a
        ''' bad value goes to the shared handler and gives NotSpecified. A Nothing DevRef or an
        ''' unlisted type, such as StationType, also gives NotSpecified.
        ''' </summary>
        Public ReadOnly Property CommandLevel() As CommandLevel_e
            Get
                If DevRef IsNot Nothing Then
                    Try
                        ' CInt makes the late-bound value comparable with the DeviceType_e cases
                        ' whatever enum or number type the device returns.
                        Select Case CInt(DevRef.DeviceType)
                            Case DeviceType_e.ControllerType, DeviceType_e.ACCControllerType, DeviceType_e.CustomManual
                                Return CommandLevel_e.ControllerLevel
                            Case DeviceType_e.SystemType
                                Return CommandLevel_e.SystemLevel
                            Case DeviceType_e.LocationType, DeviceType_e.ACCLocationType
                                Return CommandLevel_e.SiteLevel
                            Case Else
                                Return CommandLevel_e.NotSpecified

                        End Select
                    Catch ex As Exception
                        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("mdlDeclarations")
                        ueh.HandleException(ex, True)
                        Return CommandLevel_e.NotSpecified
                    End Try
                End If

                Return CommandLevel_e.NotSpecified
            End Get

        End Property

        ''' <summary>
        ''' Never returns Nothing: an unset value reads as "Not Specified", and assigning Nothing
        ''' brings that reading back.
        ''' </summary>
        Public Property OverrideMessage() As String
            Get
                If Me._overrideMessage Is Nothing Then Return "Not Specified"
                Return _overrideMessage
            End Get
            Set(value As String)
                _overrideMessage = value
            End Set
        End Property

        ''' <summary>
        ''' The GUI caption doubles as ToString, so lists, string concatenation and
        ''' CommFailureItem.Command all show the localized command text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return GetNameForGUI()
        End Function
        ''' <summary>
        ''' Chooses the caption for _comActionType from the module's localized strings;
        ''' OverrideMessage actions show their override text. Actions with no case, such as
        ''' SiteGetETandRainAccumulation, SystemRetrieveAll, ControllerSendSensorOperation or
        ''' CommCancelled, fall to Case Else and show the enum member's name. An exception yields
        ''' Nothing.
        ''' </summary>
        Function GetNameForGUI() As String
            Try


                Select Case _comActionType
                    Case CommActionType_e.ReturnAvailablePorts : Return "Return Available Ports"
                    Case CommActionType_e.OverrideMessage : Return Me.OverrideMessage
                    Case CommActionType_e.ControllerSendAllCustomManuals : Return COMM_MSG_CONTROLLERSENDALLCUSTOMMANUALS
                    Case CommActionType_e.ControllerETSensorUsage : Return COMM_MSG_CONTROLLERSENDETSENSOUSAGE
                    Case CommActionType_e.ControllerSendETSensorConfiguration : Return COMM_MSG_CONTROLLERSENDETSENSORCONFIGURATION
                    Case CommActionType_e.ControllerRetrieveCustomManual : Return COMM_MSG_RETRIEVECUSTOMMANUAL
                    Case CommActionType_e.ControllerGetAlarmsAndStatus : Return COMM_MSG_CONTROLLERGETALARMSANDSTATUS
                    Case CommActionType_e.ControllerConfigureFlowSensor : Return COMM_MSG_CONTROLLERSENDFLOWSENSORCONFIGURATION
                    Case CommActionType_e.ControllerConfigureFlowSensorAndSensorOperation : Return COMM_MSG_CONTROLLERSENDFLOWSENSORANDSENSORSCONFIGURATION
                    Case CommActionType_e.ControllerGetFlowDetailData : Return COMM_MSG_CONTROLLERREPORTFLOWDETAILDATA
                    Case CommActionType_e.ControllerRetrieveAll : Return COMM_MSG_RETRIEVALL
                    ' The site caption puts the controller alarm-and-status text into a localized
                    ' pattern from GetString through String.Format.
                    Case CommActionType_e.SiteGetAlarmsAndStatus : Return String.Format(GetString("MDLD_0FORSIT_455"), COMM_MSG_CONTROLLERGETALARMSANDSTATUS)
                    Case CommActionType_e.AutoSyncCheck : Return COMM_MSG_AUTOSYNCH
                    Case CommActionType_e.CommPortTest : Return COMM_MSG_COMMPORTTEST
                    Case CommActionType_e.CompileContollerData : Return COMM_MSG_COMPILECONTROLLERDATA
                    Case CommActionType_e.CompileData : Return COMM_MSG_COMPILEDATA
                    Case CommActionType_e.CompileLocationData : Return COMM_MSG_COMPILELOCATIONDATA
                    Case CommActionType_e.CompileSystemData : Return COMM_MSG_COMPILESYSTEMDATA
                    Case CommActionType_e.ControllerConfigure : Return COMM_MSG_CONTROLLERCONFIGURE
                    Case CommActionType_e.ControllerDateTime : Return COMM_MSG_CONTROLLERDATETIME
                    Case CommActionType_e.ControllerOnOff : Return COMM_MSG_CONTROLLERONOFF
                    Case CommActionType_e.ControllerRainOff : Return COMM_MSG_CONTROLLERRAINOFF
                    Case CommActionType_e.ControllerRepair : Return COMM_MSG_CONTROLLERREPAIR
                    Case CommActionType_e.ControllerResetSensors : Return COMM_MSG_CONTROLLERRESETSENSORS
                    Case CommActionType_e.ControllerRunProgram : Return COMM_MSG_CONTROLLERRUNPROGRAM
                    Case CommActionType_e.ControllerRunStation : Return COMM_MSG_CONTROLLERRUNSTATION
                    Case CommActionType_e.ControllerSeasonAdjust : Return COMM_MSG_CONTROLLERSEASONADJUST
                    Case CommActionType_e.ControllerStopStations : Return COMM_MSG_CONTROLLERSTOPSTATIONS
                    Case CommActionType_e.ControllerSynch : Return COMM_MSG_CONTROLLERSYNCH
                    Case CommActionType_e.ConvertControllerParameters : Return COMM_MSG_CONVERTCONTROLLERPARAMETERS
                    Case CommActionType_e.ConvertProgramParameters : Return COMM_MSG_CONVERTPROGRAMPARAMETERS
                    Case CommActionType_e.ConvertRuntimeParameters : Return COMM_MSG_CONVERTRUNTIMEPARAMETERS
                    Case CommActionType_e.ConvertStartTimeParameters : Return COMM_MSG_CONVERTSTARTTIMEPARAMETERS
                    Case CommActionType_e.ConvertStationParameters : Return COMM_MSG_CONVERTSTATIONPARAMETERS
                    ' The only caption here that is a fixed English literal for a real enum value,
                    ' besides the port, flow-total and enum-name cases.
                    Case CommActionType_e.None : Return "NO COMMAND"

                    Case CommActionType_e.SiteDatetime : Return COMM_MSG_SITEDATETIME
                    Case CommActionType_e.SiteStopIrrigation : Return COMM_MSG_SITESTOPSTATIONS
                    Case CommActionType_e.SiteOnOff : Return COMM_MSG_SITEONOFF
                    Case CommActionType_e.SiteRainOff : Return COMM_MSG_SITERAINOFF
                    Case CommActionType_e.SiteSeasonAdjust : Return COMM_MSG_SITESEASONADJUST
                    Case CommActionType_e.SiteSynch : Return COMM_MSG_SITESYNCH

                    ' SystemReportModeAlarms and SystemGetAlarmsAndStatus show the same caption.
                    Case CommActionType_e.SystemReportModeAlarms : Return COMM_MSG_SYSTEMGETALARMSANDSTATUS
                    Case CommActionType_e.SystemDateTime : Return COMM_MSG_SYSTEMDATETIME
                    Case CommActionType_e.SystemOnOff : Return COMM_MSG_SYSTEMONOFF
                    Case CommActionType_e.SystemRainOff : Return COMM_MSG_SYSTEMRAINOFF
                    Case CommActionType_e.SystemSeasonAjust : Return COMM_MSG_SYSTEMSEASONADJUST
                    Case CommActionType_e.SystemSynch : Return COMM_MSG_SYSTEMSYNCH
                    Case CommActionType_e.SystemStopStations : Return COMM_MSG_SYSTEMSTOPSTATIONS
                    Case CommActionType_e.SystemGetAlarmsAndStatus : Return COMM_MSG_SYSTEMGETALARMSANDSTATUS
                    Case CommActionType_e.AlarmSyncCheck : Return COMM_MSG_SYSTEMALARMSYNC
                    Case CommActionType_e.SystemGetSelectiveFlowTotals : Return "Get Flow Totals"
                    Case CommActionType_e.ControllerComCheck : Return COMM_MSG_CONTROLLERCOMCHECK
                    Case CommActionType_e.ControllerSendProgram : Return COMM_MSG_CONTROLLERSENDPROGRAM
                    Case CommActionType_e.ControllerSendProgramNames : Return COMM_MSG_CONTROLLERSENDPROGRAMNAMES
                    Case CommActionType_e.ControllerSendStationParameters : Return COMM_MSG_CONTROLLERSENDSTATIONPARAMETERS
                    Case CommActionType_e.ControllerSendSSGParameters : Return COMM_MSG_CONTROLLERSENDSSGPARAMETERS
                    Case CommActionType_e.ControllerSendPMVParameters : Return COMM_MSG_CONTROLLERSENDPMVPARAMETERS
                    Case CommActionType_e.ControllerSendStartTimeOption : Return COMM_MSG_CONTROLLERSENDSTARTTIMEOPTION
                    Case CommActionType_e.ControllerSendSensorConfiguration : Return COMM_MSG_CONTROLLERSENDSENSORCONFIGURATION
                    Case CommActionType_e.ControllerReportModeAlarms : Return COMM_MSG_CONTROLLERREPORTMODEALARMS
                    Case CommActionType_e.ControllerProgrammableOff : Return COMM_MSG_CONTROLLERPROGRAMMABLEOFFDAYS
                    Case CommActionType_e.ControllerCancelProgrammableOff : Return COMM_MSG_CONTROLLERCANCELPROGRAMMABLEOFFDAYS
                    Case CommActionType_e.ControllerSendCustomManual : Return COMM_MSG_CONTROLLERSENDCUSTOMMANUAL
                    Case CommActionType_e.ControllerStartCustomManual : Return COMM_MSG_COTNROLLERSTARTCUSTOMMANUAL
                    Case CommActionType_e.ControllerRunCustomManual : Return COMM_MSG_CONTROLLERRUNCUSTOMMANUAL
                    Case CommActionType_e.ControllerClearDisplayMessages : Return COMM_MSG_CONTROLLERCLEARDISPLAY
                    Case CommActionType_e.ControllerPauseIrrigation : Return COMM_MSG_CONTROLLERPAUSEIRRIGATION
                    Case CommActionType_e.ControllerCancelPauseIrrigation : Return COMM_MSG_CONTROLLERCANCELPAUSEIRRIGATION
                    Case CommActionType_e.ControllerGetCurrentFlow : Return COMM_MSG_CONTROLLERREPORTCURRENTFLOW
                    Case CommActionType_e.ControllerGetETandRainAccumulation : Return COMM_MSG_RETRIEVEETANDRAIN
                    Case CommActionType_e.SiteCommCheck : Return COMM_MSG_SITECOMMCHECK
                    Case CommActionType_e.SiteRetrieveAll : Return COMM_MSG_SITERETRIEVEALL
                    Case CommActionType_e.SiteCancelProgrammableOff : Return COMM_MSG_SITECANCELPROGRAMMABLEOFFDAYS
                    Case CommActionType_e.SiteProgrammableOff : Return COMM_MSG_SITEPROGRAMMABLEOFFDAYS
                    Case CommActionType_e.SiteReportModeAlarms : Return COMM_MSG_SITEGETALARMSANDSTATUS
                    ' Both modem cases build their caption from two GetString texts joined by " -
                    ' ".
                    Case CommActionType_e.SiteConnectToModem : Return GetString("CTLL_SITE_271") & " - " & GetString("FORM_MODEMCO_40")
                    Case CommActionType_e.SiteDisconnectModem : Return GetString("CTLL_SITE_271") & " - " & GetString("FORM_HANGUP_39")
                    ' The system and controller ET-and-rain requests share one caption.
                    Case CommActionType_e.SystemGetETandRainAccumulation : Return COMM_MSG_RETRIEVEETANDRAIN

                    ' Aliases share a value with their primary member, for example CommCheck with
                    ' ControllerComCheck, and Enum.ToString may return any of the names bound to
                    ' that value.
                    Case Else : Return Me._comActionType.ToString
                End Select

            Catch ex As Exception
            End Try


        End Function

        ''' <summary>
        ''' The backing field is of type AccCore.CommErrors and starts at CommErrors.NoError. Values
        ''' pass between it and CommandStatus_e by their numeric value.
        ''' </summary>
        Public Property CommandStatus() As CommandStatus_e
            Get
                Return _CommandStatus
            End Get
            Set(ByVal value As CommandStatus_e)
                ' Under implicit conversion the CommandStatus_e number is stored as the same
                ' number of AccCore.CommErrors, so NotFinished (0) written here reads back as 0.
                _CommandStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Classifies the request by _devType: ACC device types give ACCAction, conventional ones
        ''' ConventionalAction, and SystemType SystemAction. Types with no case, such as SensorType
        ''' or CustomManual, leave the result at the enum's zero value, ACCAction.
        ''' </summary>
        Public Function CommActionClass() As CommActionClass_e

            Select Case _devType
                Case DeviceType_e.ACCAlarmType, DeviceType_e.ACCControllerType, DeviceType_e.ACCLocationType, DeviceType_e.ACCProgramType, DeviceType_e.ACCStationType
                    Return CommActionClass_e.ACCAction
                Case DeviceType_e.AlarmType, DeviceType_e.ControllerType, DeviceType_e.LocationType, DeviceType_e.ProgramType, DeviceType_e.StationType
                    Return CommActionClass_e.ConventionalAction
                Case DeviceType_e.SystemType
                    Return CommActionClass_e.SystemAction
            End Select

        End Function

        ''' <summary>
        ''' The port settings for this request; a request can carry its own, and nothing here fills
        ''' it in.
        ''' </summary>
        Public Property PortSettings() As PortSettings
            Get
                PortSettings = _portSettings
            End Get
            Set(ByVal Value As PortSettings)
                _portSettings = Value
            End Set
        End Property

        '-------------------------------------------------------------------
        'Auto Sync--------------------------------------------------------
        Public ReadOnly Property IsForSync() As Boolean

            Get
                ' True for exactly four actions: AutoSyncCheck and the site, controller and system
                ' syncs. The aliases of those four match as well.
                Select Case Action
                    Case CommActionType_e.AutoSyncCheck
                        IsForSync = True
                    Case CommActionType_e.SiteSynch
                        IsForSync = True
                    Case CommActionType_e.ControllerSynch
                        IsForSync = True
                    Case CommActionType_e.SystemSynch
                        IsForSync = True
                    Case Else
                        IsForSync = False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' True only for controller and site com checks; CommPortTest is not included. Or evaluates
        ''' both comparisons, which makes no difference for plain enum compares.
        ''' </summary>
        Public ReadOnly Property IsForComCheck() As Boolean
            Get
                IsForComCheck = Action = CommActionType_e.ControllerComCheck Or _
                                Action = CommActionType_e.SiteCommCheck
            End Get

        End Property

        ''' <summary>
        ''' True for alarm-and-status requests at controller, site and system level and for the
        ''' alarm sync check; the mode-alarm report actions are not included.
        ''' </summary>
        Public ReadOnly Property IsForAlarmAndStatus() As Boolean
            Get
                Return Action = CommActionType_e.ControllerGetAlarmsAndStatus Or _
                    Action = CommActionType_e.SiteGetAlarmsAndStatus Or _
                    Action = CommActionType_e.SystemGetAlarmsAndStatus Or _
                    Action = CommActionType_e.AlarmSyncCheck
            End Get

        End Property

        ''' <summary>
        ''' True only for the three ET-and-rain requests. IsETCheckRetrieveRequired below adds the
        ''' sync actions to these.
        ''' </summary>
        Public ReadOnly Property IsETRainGetOnly() As Boolean
            Get
                Select Case Me.Action
                    Case CommActionType_e.SystemGetETandRainAccumulation, _
                         CommActionType_e.SiteGetETandRainAccumulation, CommActionType_e.ControllerGetETandRainAccumulation
                        Return True
                End Select

                Return False
            End Get
        End Property


        ''' <summary>
        ''' True for a retrieve-all request at controller, site or system level; single-item
        ''' retrieves such as ControllerRetrieveCustomManual do not count.
        ''' </summary>
        Public ReadOnly Property IsRetrieveCommand() As Boolean
            Get

                If Me.Action = CommActionType_e.ControllerRetrieveAll Or _
                    Me.Action = CommActionType_e.SiteRetrieveAll Or _
                    Me.Action = CommActionType_e.SystemRetrieveAll Then Return True

                Return False
            End Get
        End Property

        ''' <summary>
        ''' True for every case of IsETRainGetOnly plus the four actions of IsForSync, seven values
        ''' in all; any other action gives False.
        ''' </summary>
        Public ReadOnly Property IsETCheckRetrieveRequired() As Boolean
            Get

                Select Case Action
                    Case CommActionType_e.SystemSynch,
                         CommActionType_e.AutoSyncCheck,
                         CommActionType_e.SystemGetETandRainAccumulation,
                         CommActionType_e.SiteSynch, CommActionType_e.SiteGetETandRainAccumulation,
                         CommActionType_e.ControllerSynch, CommActionType_e.ControllerGetETandRainAccumulation
                        Return True
                End Select
                Return False
            End Get
        End Property
        '-------------------------------------------------------------------

        Public Property Action() As CommActionType_e
            Get
                Return _comActionType
            End Get
            Set(ByVal Value As CommActionType_e)
                _comActionType = Value
            End Set
        End Property


        Public Property CommandID() As Long
            Get
                CommandID = _commID
            End Get
            Set(ByVal Value As Long)
                _commID = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Flow summary tied to one program; all the totals and formatting come from FlowSummary.
    ''' </summary>
    Public Class ProgramFlowSummary
        Inherits FlowSummary


        Private _program As IProgram

        Public Property Program() As IProgram
            Get
                Return _program
            End Get
            Set(ByVal value As IProgram)
                _program = value
            End Set
        End Property

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Flow summary tied to one station, with the same totals and formatting as FlowSummary.
    ''' </summary>
    Public Class StationFlowSummary
        Inherits FlowSummary

        Private _station As IStationDevice

        Public Property Station() As IStationDevice
            Get
                Return _station
            End Get
            Set(ByVal value As IStationDevice)
                _station = value
            End Set
        End Property

        Sub New()

        End Sub
    End Class
    ''' <summary>
    ''' Eight flow totals kept as text so that a missing value can read "&lt;N/A&gt;".
    ''' GetFormattedValue scales numeric ones for display, and the plain properties return the raw
    ''' text. DataStatus starts Unmodified.
    ''' </summary>
    <Serializable()> Public Class FlowSummary
        Implements IDataObject


        ''' <summary>
        ''' Date and time of the communication that produced the totals; both stay at Date's default
        ''' until assigned.
        ''' </summary>
        Private _commDate As Date
        Private _commTime As Date
        Private _flowToday As String = NOT_AVAILABLE
        Private _flowYesterday As String = NOT_AVAILABLE
        Private _flowThisWeek As String = NOT_AVAILABLE
        Private _flowLastWeek As String = NOT_AVAILABLE
        Private _flowThisMonth As String = NOT_AVAILABLE
        Private _flowlastMonth As String = NOT_AVAILABLE
        Private _flowThisYear As String = NOT_AVAILABLE
        Private _flowLastYear As String = NOT_AVAILABLE
        Private _datastatus As DataStatus_e = DataStatus_e.Unmodified


        Public Property CommDate() As Date
            Get
                Return _commDate
            End Get
            Set(ByVal value As Date)
                _commDate = value
            End Set
        End Property

        Public Property CommTime() As Date
            Get
                Return _commTime
            End Get
            Set(ByVal value As Date)
                _commTime = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the chosen period's total multiplied by waterFACTOR and formatted with "N" in
        ''' the thread's culture, or the stored text unchanged when it is not numeric. Example:
        ''' stored "1234.5" with factor 2 under en-US gives "2,469.00", while "&lt;N/A&gt;" comes
        ''' back as is. An unlisted summary type returns Nothing.
        ''' </summary>
        Public Function GetFormattedValue(ByVal eSumType As ControllerFlowSummaryType_e, ByVal waterFACTOR As Single) As String
            ' IsNumeric and CDbl also parse by the current culture, so stored totals written with
            ' another culture's decimal separator may not be read as the intended number.
            Dim ci As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

            Select Case eSumType
                Case ControllerFlowSummaryType_e.Today
                    If IsNumeric(_flowToday) Then
                        Return (CDbl(_flowToday) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowToday

                Case ControllerFlowSummaryType_e.Yesterday
                    If IsNumeric(_flowYesterday) Then
                        Return (CDbl(_flowYesterday) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowYesterday

                Case ControllerFlowSummaryType_e.WeekToDate
                    If IsNumeric(_flowThisWeek) Then
                        Return (CDbl(_flowThisWeek) * waterFACTOR).ToString("N", ci)
                    End If
                    Return CStr(_flowThisWeek)

                Case ControllerFlowSummaryType_e.MonthToDate
                    If IsNumeric(_flowThisMonth) Then
                        Return (CDbl(_flowThisMonth) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowThisMonth

                Case ControllerFlowSummaryType_e.YearToDate
                    If IsNumeric(_flowThisYear) Then
                        Return (CDbl(_flowThisYear) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowThisYear

                Case ControllerFlowSummaryType_e.LastWeek
                    If IsNumeric(_flowLastWeek) Then
                        Return (CDbl(_flowLastWeek) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowLastWeek

                Case ControllerFlowSummaryType_e.LastMonth
                    If IsNumeric(_flowlastMonth) Then
                        Return (CDbl(_flowlastMonth) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowlastMonth

                Case ControllerFlowSummaryType_e.LastYear
                    If IsNumeric(_flowLastYear) Then
                        Return (CDbl(_flowLastYear) * waterFACTOR).ToString("N", ci)
                    End If
                    Return _flowLastYear

            End Select
        End Function

        ''' <summary>
        ''' Raw stored text, without waterFACTOR scaling or number formatting.
        ''' </summary>
        Public Property Today() As String
            Get
                Return _flowToday
            End Get
            Set(ByVal value As String)
                _flowToday = value
            End Set
        End Property
        Public Property YesterDay() As String
            Get
                Return _flowYesterday
            End Get
            Set(ByVal value As String)
                _flowYesterday = value
            End Set
        End Property
        Public Property ThisWeek() As String
            Get
                Return _flowThisWeek
            End Get
            Set(ByVal value As String)
                _flowThisWeek = value
            End Set
        End Property
        Public Property LastWeek() As String
            Get
                Return _flowLastWeek
            End Get
            Set(ByVal value As String)
                _flowLastWeek = value
            End Set
        End Property
        Public Property ThisMonth() As String
            Get
                Return _flowThisMonth
            End Get
            Set(ByVal value As String)
                _flowThisMonth = value
            End Set
        End Property
        Public Property LastMonth() As String
            Get
                Return _flowlastMonth
            End Get
            Set(ByVal value As String)
                _flowlastMonth = value
            End Set
        End Property
        Public Property ThisYear() As String
            Get
                Return _flowThisYear
            End Get
            Set(ByVal value As String)
                _flowThisYear = value
            End Set
        End Property
        Public Property LastYear() As String
            Get
                Return _flowLastYear
            End Get
            Set(ByVal value As String)
                _flowLastYear = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies row 0 of fs.Flow. InitFlowValues copies any other row. There is no Try here, so
        ''' an empty or missing Flow array makes construction throw.
        ''' </summary>
        Public Sub New(ByVal fs As structFlowTotals)
            MyBase.New()
            _flowlastMonth = fs.Flow(0).LastMonth
            _flowLastWeek = fs.Flow(0).LastWeek
            _flowLastYear = fs.Flow(0).LastYear
            _flowThisMonth = fs.Flow(0).ThisMonth
            _flowThisWeek = fs.Flow(0).ThisWeek
            _flowThisYear = fs.Flow(0).ThisYear
            _flowToday = fs.Flow(0).Today
            _flowYesterday = fs.Flow(0).Yesterday

        End Sub

        ''' <summary>
        ''' Copies row j of fs.Flow. If j is out of range or Flow is Nothing, the very first read
        ''' throws before any field is assigned, so all earlier values stay and the error is
        ''' swallowed.
        ''' </summary>
        Public Sub InitFlowValues(ByVal fs As structFlowTotals, ByVal j As Integer)
            Try
                _flowlastMonth = fs.Flow(j).LastMonth
                _flowLastWeek = fs.Flow(j).LastWeek
                _flowLastYear = fs.Flow(j).LastYear
                _flowThisMonth = fs.Flow(j).ThisMonth
                _flowThisWeek = fs.Flow(j).ThisWeek
                _flowThisYear = fs.Flow(j).ThisYear
                _flowToday = fs.Flow(j).Today
                _flowYesterday = fs.Flow(j).Yesterday
            Catch ex As Exception

            End Try

        End Sub
        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get
                Return _datastatus
            End Get
            Set(ByVal value As DataStatus_e)
                _datastatus = value
            End Set
        End Property

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function

        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB

        End Function
    End Class

    ''' <summary>
    ''' Last command sent to a device, the time it was sent as display text, and the error it
    ''' produced, if any. The time reads "&lt;N/A&gt;" until set.
    ''' </summary>
    <Serializable()> Public Class LastComRecord
        Private _lastCommand As CommAction
        Private _lastCommTime As String = NOT_AVAILABLE
        Private _lastCommError As GenericCommError

        Public Property LastCommand() As CommAction
            Get
                Return _lastCommand
            End Get
            Set(ByVal value As CommAction)
                _lastCommand = value
            End Set
        End Property
        Public Property LastCommTime() As String
            Get
                Return _lastCommTime
            End Get
            Set(ByVal value As String)
                _lastCommTime = value
            End Set
        End Property
        Public Property LastCommError() As GenericCommError
            Get
                Return _lastCommError
            End Get
            Set(ByVal value As GenericCommError)
                _lastCommError = value
            End Set
        End Property
        Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Holds status for system in ComStatus form
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public MustInherit Class ComStatusSnapShotBase
        Implements IDataObject
        Implements System.ICloneable

        ''' <summary>
        ''' Each snapshot starts with its own empty LastComRecord.
        ''' </summary>
        Private _lastCommRecord As New LastComRecord
        Private _parent As ISystemDevice
        ''' <summary>
        ''' Exposed as Object but stored as ISystemDevice, so assigning an object that does not
        ''' implement ISystemDevice raises InvalidCastException.
        ''' </summary>
        Public Property Parent() As Object
            Get

                Return _parent
            End Get
            Set(ByVal Value As Object)

                Me._parent = Value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to "&lt;N/A&gt;" when LastCommRecord has been set to Nothing.
        ''' </summary>
        Public ReadOnly Property LastCommTime() As String
            Get
                If LastCommRecord IsNot Nothing Then Return LastCommRecord.LastCommTime

                Return NOT_AVAILABLE
            End Get

        End Property


        Public Property LastCommRecord() As LastComRecord
            Get
                Return _lastCommRecord
            End Get
            Set(ByVal Value As LastComRecord)

                _lastCommRecord = Value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Starts Unmodified, like FlowSummary.
        ''' </summary>
        Private _datastatus As DataStatus_e = DataStatus_e.Unmodified
        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get
                Return _datastatus
            End Get
            Set(ByVal value As DataStatus_e)
                _datastatus = value
            End Set
        End Property

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function

        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB

        End Function

        ''' <summary>
        ''' Builds a new instance of the runtime type and copies its fields. ICloneable values are
        ''' cloned; others are copied as references. For a list or dictionary field, each ICloneable
        ''' element is then replaced in the new object's collection by its clone, at the same index
        ''' or key. The clone shares the original's LastComRecord and parent rather than copies of
        ''' them. An exception returns Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Try

                ' CreateInstance needs a public parameterless constructor, which each derived
                ' snapshot class declares.
                Dim newComRecord As System.Object = System.Activator.CreateInstance(Me.GetType)
                ' Public and private instance fields of the runtime type are visited. Private
                ' fields declared in this base class are not listed for a derived type, so they
                ' are copied after the loop.
                Dim fieldFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic
                ' Fields(i) is paired with p by position; both lists come from GetFields on the
                ' same runtime type with the same flags.
                Dim Fields() As System.Reflection.FieldInfo = newComRecord.GetType.GetFields(fieldFlags)
                Dim i As Integer = 0
                For Each p As System.Reflection.FieldInfo In Me.GetType.GetFields(fieldFlags)
                    Dim cloneType As Type = p.FieldType.GetInterface("ICloneable", True)
                    ' A Nothing field is copied straight across, so the clone's field is also
                    ' Nothing.
                    If Not cloneType Is Nothing AndAlso p.GetValue(Me) IsNot Nothing Then
                        'The current property has a .Clone() method and therefore needs to get cloned
                        Dim clonableFieldValue As ICloneable = CType(p.GetValue(Me), ICloneable)
                        Fields(i).SetValue(newComRecord, clonableFieldValue.Clone())
                    Else
                        'This property is just a POD type and can be set/read directly
                        Fields(i).SetValue(newComRecord, p.GetValue(Me))
                    End If
                    Dim IEnumerableType As Type = p.FieldType.GetInterface("IEnumerable", True)
                    If Not IEnumerableType Is Nothing AndAlso p.GetValue(Me) IsNot Nothing Then
                        Dim aCollection As System.Collections.IEnumerable = CType(p.GetValue(Me), System.Collections.IEnumerable)
                        Dim IListType As Type = Fields(i).FieldType.GetInterface("IList", True)
                        Dim IDictionaryType As Type = Fields(i).FieldType.GetInterface("IDictionary", True)
                        Dim j As Integer = 0
                        If Not IListType Is Nothing Then
                            'Its an IList
                            Dim anIList As System.Collections.IList = CType(Fields(i).GetValue(newComRecord), System.Collections.IList)
                            For Each item As Object In aCollection
                                ' A Nothing element is left as it is but still advances j, so
                                ' positions stay aligned with the new list.
                                cloneType = If(item Is Nothing, Nothing, item.GetType.GetInterface("ICloneable", True))
                                If Not cloneType Is Nothing Then
                                    Dim clonedItem As ICloneable = CType(item, ICloneable)
                                    anIList(j) = clonedItem.Clone()
                                End If
                                j += 1
                            Next
                        ElseIf Not IDictionaryType Is Nothing Then
                            'Its an IDictionary
                            Dim anIDictionary As System.Collections.IDictionary = CType(Fields(i).GetValue(newComRecord), System.Collections.IDictionary)
                            j = 0
                            For Each dictItem As System.Collections.DictionaryEntry In aCollection
                                cloneType = dictItem.Value.GetType.GetInterface("ICloneable", True)
                                If Not cloneType Is Nothing Then
                                    'The current property has a .Clone() method and therefore needs to get cloned
                                    Dim clonedDictItem As ICloneable = CType(dictItem.Value, ICloneable)
                                    anIDictionary(dictItem.Key) = clonedDictItem.Clone()
                                End If
                                j += 1
                            Next
                        End If
                    End If
                    ' i advances once per field whatever branch ran, keeping Fields(i) in step
                    ' with p.
                    i += 1
                Next
                With CType(newComRecord, ComStatusSnapShotBase)
                    ._lastCommRecord = _lastCommRecord
                    ._parent = _parent
                    ' DataStatus is copied too, so the clone starts with the same status as its
                    ' source.
                    ._datastatus = _datastatus
                End With
                Return newComRecord
            Catch ex As Exception
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Snapshot for the whole system; everything it holds comes from the base class.
    ''' </summary>
    <Serializable()> Public Class ComStatusSnapShotForSystem
        Inherits ComStatusSnapShotBase

        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Snapshot for a site; it adds nothing to the base class.
    ''' </summary>
    <Serializable()> Public Class ComStatusSnapShotForSite
        Inherits ComStatusSnapShotBase
        Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Controller snapshot that adds the current flow, the last ET value, a flow summary,
    ''' per-station and per-SSG totals, and the stations and SSGs that were active at the last
    ''' check.
    ''' </summary>
    <Serializable()> Public Class ComStatusSnapShotForController
        Inherits ComStatusSnapShotBase


        ''' <summary>
        ''' Current flow is text and starts as "&lt;N/A&gt;"; the ET value starts at 0.
        ''' </summary>
        Private _lastCheckedCurrentFlow As String = NOT_AVAILABLE
        Private _lastCheckedET As Single
        ''' <summary>
        ''' Created with the snapshot, so LastFlowSummary is never Nothing unless a caller assigns
        ''' Nothing.
        ''' </summary>
        Private _lastFlowSummary As New FlowSummary
        Private _lastFlowSummaryStations As structFlowTotals
        Private _lastFlowSummarySSGs As structFlowTotals
        Private _activeList As New ActiveStationSSGItems


        Public Property LastFlowSummaryStations() As structFlowTotals
            Get
                Return _lastFlowSummaryStations
            End Get
            Set(ByVal value As structFlowTotals)
                _lastFlowSummaryStations = value
            End Set

        End Property

        Public Property LastFlowSummarySSGs() As structFlowTotals
            Get
                Return _lastFlowSummarySSGs
            End Get
            Set(ByVal value As structFlowTotals)
                _lastFlowSummarySSGs = value
            End Set

        End Property

        Public Property ActiveList() As ActiveStationSSGItems
            Get
                Return _activeList
            End Get
            Set(ByVal value As ActiveStationSSGItems)
                _activeList = value
            End Set
        End Property


        Public Property LastCheckedCurrentFlow() As String
            Get
                Return _lastCheckedCurrentFlow
            End Get
            Set(ByVal Value As String)
                _lastCheckedCurrentFlow = Value
            End Set
        End Property
        Public Property LastETValue() As Single
            Get
                Return _lastCheckedET
            End Get
            Set(ByVal Value As Single)
                _lastCheckedET = Value
            End Set
        End Property


        Public Property LastFlowSummary() As FlowSummary
            Get
                Return _lastFlowSummary

            End Get
            Set(ByVal Value As FlowSummary)
                _lastFlowSummary = Value
            End Set
        End Property

        Public Sub New()

        End Sub

    End Class

    <Serializable()> Public Class ActiveStationSSGItems
        Inherits CollectionBase

        ''' <summary>
        ''' The getter returns Nothing for a bad index, and the setter ignores one; both swallow the
        ''' error.
        ''' </summary>
        Public Default Property Item(ByVal iindex As Integer) As ActiveStationSSGItem
            Get
                Try
                    Return CType(InnerList.Item(iindex), ActiveStationSSGItem)

                Catch ex As Exception
                    Return Nothing

                End Try

            End Get
            Set(ByVal Value As ActiveStationSSGItem)
                Try
                    InnerList.Item(iindex) = Value

                Catch ex As Exception

                End Try
            End Set

        End Property

        Public Sub Add(ByVal item As ActiveStationSSGItem)
            InnerList.Add(item)
        End Sub

        ''' <summary>
        ''' Keeps only ActiveStationSSGItem elements; anything else in icol is skipped without an
        ''' error.
        ''' </summary>
        Public Sub AddRange(ByVal icol As System.Collections.ICollection)
            For Each obj In icol
                If TypeOf obj Is ActiveStationSSGItem Then
                    Me.Add(obj)

                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One running station or SSG: number, display name, safe name, mode text and remaining time.
    ''' </summary>
    <Serializable()> Public Class ActiveStationSSGItem

        Private _name As String
        Private _safename As String = ""
        Private _timeRemaining As Short
        Private _mode As String
        Private _number As Integer

        Public Property Number() As Integer
            Get
                Return _number
            End Get
            Set(ByVal value As Integer)
                _number = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)

                _name = value
            End Set
        End Property

        Public Property SafeName() As String
            Get
                Return _safename
            End Get
            Set(ByVal value As String)
                _safename = value
            End Set
        End Property


        ''' <summary>
        ''' Uses Name when it has text, otherwise "No Reference"; SafeName plays no part here.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Len(_name) > 0 Then
                Return _name
            Else
                Return "No Reference"

            End If
        End Function

        ''' <summary>
        ''' Short, so the value stays between -32768 and 32767.
        ''' </summary>
        Public Property ItemTimeRemaining() As Short
            Get
                Return _timeRemaining
            End Get
            Set(ByVal Value As Short)
                _timeRemaining = Value
            End Set
        End Property

        Public Property Mode() As String
            Get
                Return _mode
            End Get
            Set(ByVal Value As String)
                _mode = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A plain serializable list of sync items with no timer and no events; CustomSynchMGR is the
    ''' version that fires them.
    ''' </summary>
    <Serializable()> Public Class CustomSyncMGRItems
        Inherits List(Of CustomSynchMGRItem)

    End Class

    ''' <summary>
    ''' Scheduled-task list with a one-minute timer. Once StartMGR starts it, each tick raises
    ''' PerformTask for every Incomplete item whose start time has just been reached, provided
    ''' Enabled is True. The item is passed ByRef, and one whose Status is left Incomplete can fire
    ''' again on the next tick.
    ''' </summary>
    <Serializable()> Public Class CustomSynchMGR
        Inherits List(Of CustomSynchMGRItem)
        ''' <summary>
        ''' Handler that receives exceptions raised inside the timer callback.
        ''' </summary>
        Dim _ex As New L337Toolkit.UnexpectedExceptionHandler("mdlDeclarations")
        ''' <summary>
        ''' Declared WithEvents so the Handles clause on _tmr_Tick wires up Elapsed. A
        ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject
        ''' is set, and none is set here. PerformTask handlers therefore do not run on the UI
        ''' thread.
        ''' </summary>
        Private WithEvents _tmr As System.Timers.Timer

        Public Event ItemStatusChange(ByVal sender As Object, ByRef syncItem As CustomSynchMGRItem)
        Public Event PerformTask(ByVal sender As Object, ByRef syncItem As CustomSynchMGRItem)

        ''' <summary>
        ''' Checked on every tick. While it is False, items are skipped but the timer keeps running.
        ''' </summary>
        Public Enabled As Boolean

        ''' <summary>
        ''' The timer is created here but not started; StartMGR must be called before any item can
        ''' fire.
        ''' </summary>
        Sub New()
            Call InitTMR()
        End Sub


        ''' <summary>
        ''' A failure to start the timer is swallowed, and the list then never fires.
        ''' </summary>
        Public Sub StartMGR()
            Try
                _tmr.Start()

            Catch ex As Exception

            End Try
        End Sub

        Private Sub InitTMR()
            ' A 60000 ms interval checks the schedule once a minute. AutoReset keeps its default
            ' of True, so the ticks repeat until the timer is stopped.
            _tmr = New System.Timers.Timer(60000)
        End Sub
        ''' <summary>
        ''' For each item whose StartTime parses as a date, fires when now is at or after the start
        ''' and DateDiff in minutes is at most 1. DateDiff counts minute boundaries crossed.
        ''' Example: with a start of 08:00, a tick at 08:00:30 gives 0 and fires; 08:01:40 gives 1
        ''' and fires again if the item is still Incomplete; 08:02:10 gives 2 and does not fire.
        ''' </summary>
        Private Sub _tmr_Tick(sender As Object, e As System.EventArgs) Handles _tmr.Elapsed
            Try
                Dim ctm As Date = Now
                Dim dif As Integer
                Dim cT As CustomSynchMGRItem
                For Each itm In Me
                    cT = itm
                    ' Items whose StartTime does not parse as a date are skipped; IsOFF reports
                    ' such non-empty text as off.
                    If IsDate(cT.StartTime) Then
                        If ctm >= CDate(cT.StartTime) Then
                            dif = Math.Abs(DateDiff(DateInterval.Minute, ctm, CDate(cT.StartTime)))
                            If dif <= 1 AndAlso dif >= 0 AndAlso cT.Status = TaskStatus.Incomplete AndAlso Enabled Then
                                RaiseEvent PerformTask(Me, cT)
                            End If
                        End If

                    End If
                Next

            Catch ex As Exception
                ' Any exception, including one thrown by a PerformTask handler, ends the scan for
                ' this tick and goes to the shared handler. The timer keeps running, so the next
                ' tick scans again.
                _ex.HandleException(ex, True)

            End Try

        End Sub
    End Class


    Public Class SyncEntriesSerializationSurrogate
        Implements ISerializationSurrogate

        Public Sub GetObjectData(ByVal obj As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializationSurrogate.GetObjectData

        End Sub

        Public Function SetObjectData(ByVal obj As Object, ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal selector As ISurrogateSelector) As Object Implements ISerializationSurrogate.SetObjectData

        End Function
    End Class

    ''' <summary>
    ''' Flags for which parts of a controller's data a sync should send; every flag starts False.
    ''' </summary>
    Public Class SyncStatus
        Public SendContactInfo As Boolean = False
        Public SendPMVSettings As Boolean = False
        Public SendStaionParameters As Boolean = False
        Public SendSSGParameters As Boolean = False
        Public SendHeader As Boolean = False
        Public SendRuntimes As Boolean = False
        Public SendProgramNames As Boolean = False
        Public SendFlowSensor As Boolean = False
        Public SendSensorConfiguration As Boolean = False
        Public SendSensorOperation As Boolean = False

        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' One scheduled sync: database name, file path, start time as text, and status. StartTime and
    ''' TimeOverride both start as the same GetString text, and Status starts Incomplete.
    ''' </summary>
    <Serializable()> Public Class CustomSynchMGRItem
        Implements IComparable
        Private _dbName As String = ""
        Private _filePath As String = ""
        Private _startTime As String = GetString("EMUL_OFF_148")
        Private _status As TaskStatus = TaskStatus.Incomplete
        Private _TimeOverride As String = GetString("EMUL_OFF_148")
        Sub New()

        End Sub

        Public Property TimeOverride() As String
            Get
                Return _TimeOverride

            End Get
            Set(ByVal Value As String)
                _TimeOverride = Value
            End Set
        End Property

        ''' <summary>
        ''' Typed Object but backed by a String field, so an assigned value is converted to String
        ''' on assignment.
        ''' </summary>
        Public Property DBName As Object
            Get
                Return _dbName
            End Get
            Set(value As Object)
                _dbName = value
            End Set
        End Property
        Public Property Status() As TaskStatus
            Get
                Return _status
            End Get
            Set(ByVal Value As TaskStatus)
                _status = Value
            End Set
        End Property
        Public Property FilePath As String
            Get
                Return _filePath
            End Get
            Set(ByVal Value As String)
                _filePath = Value
            End Set
        End Property

        Public Property StartTime As String
            Get
                Return _startTime
            End Get
            Set(ByVal Value As String)
                _startTime = Value
            End Set
        End Property

        ''' <summary>
        ''' True when StartTime holds text that is not a date. Empty text counts as not off, even
        ''' though the timer skips it as well.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property IsOFF As Boolean
            Get
                If Len(_startTime) = 0 Then Return False
                If IsDate(_startTime) Then Return False
                Return True
            End Get

        End Property
        ''' <summary>
        ''' Orders items by StartTime. Two dated items return the minutes from this item's start to
        ''' the other's: this 08:00 against other 09:00 gives 60, so the earlier item compares as
        ''' greater. A dated item is greater than an undated one, two undated items are equal, and a
        ''' non-item argument gives 1. DateDiff's Long result is narrowed to Integer.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Try
                With Me
                    If TypeOf obj Is CustomSynchMGRItem Then
                        Dim ob As CustomSynchMGRItem = CType(obj, CustomSynchMGRItem)
                        If IsDate(.StartTime) Then
                            If IsDate(ob.StartTime) Then
                                Return DateDiff(DateInterval.Minute, CDate(.StartTime), CDate(ob.StartTime))
                            Else
                                Return 1
                            End If
                        Else
                            If IsDate(ob.StartTime) Then
                                Return -1
                            Else
                                Return 0
                            End If
                        End If
                    End If
                    Return 1
                End With

            Catch ex As Exception

            End Try
        End Function
    End Class

    ''' <summary>
    ''' Parameterless delegate returning Object, for passing a status-window message producer
    ''' around.
    ''' </summary>
    Public Delegate Function AddMSGToStatusWindow() As Object
    ''' <summary>
    ''' None 0, ArchiveDatabase 1, Alarms 2; the aliases reuse 1.
    ''' </summary>
    Public Enum AlertType
        None
        ArchiveDatabase
        Alarms
        ' Other spellings the other parts use for the same values
        NotEnoughDBStorage = ArchiveDatabase
        Archival = ArchiveDatabase
    End Enum

    ''' <summary>
    ''' Values are minutes between alarm syncs; Daily is 1440, that is 24 × 60. UseAutoSync is 0 and
    ''' carries no minute count of its own.
    ''' </summary>
    Public Enum AlarmSyncInterval_e As Integer
        UseAutoSync = 0
        _10_min = 10
        _20_min = 20
        _30_min = 30
        _40_min = 40
        _50_min = 50
        _60_min = 60
        _120_min = 120
        _240_min = 240
        _360_min = 360
        _480_min = 480
        _720_min = 720
        Daily = 1440
    End Enum

    ''' <summary>
    ''' Marked Flags, so ReplaceController (1) and AddNewController (2) can be combined as 3.
    ''' DiscardRetrieve is 0, the absence of both, and cannot be tested with And.
    ''' </summary>
    <Flags()> Public Enum RetrieveOptions_e
        DiscardRetrieve = 0
        ReplaceController = 1
        AddNewController = 2
    End Enum

    '-----------------------------------------------------------------------------
    '   ENUM:       ALLOWABLE DEPLETION VALUESE_E
    '
    '   Purpose:    These are the allowable depletion values -
    '               note that there is a direct correlation 
    '               from the enum to the values to be placed
    '               in the combobox
    '----------------------------------------------------------------------------------------------
    Public Enum AllowableDepletionValues_e

        ''' <summary>
        ''' GLBL is 0 and AD_15 is 1, so each AD_n has the value n − 14: AD_50 is 36 and AD_75 is
        ''' 61. Inserting a member shifts every value after it.
        ''' </summary>
        GLBL
        AD_15
        AD_16
        AD_17
        AD_18
        AD_19
        AD_20
        AD_21
        AD_22
        AD_23
        AD_24
        AD_25
        AD_26
        AD_27
        AD_28
        AD_29
        AD_30
        AD_31
        AD_32
        AD_33
        AD_34
        AD_35
        AD_36
        AD_37
        AD_38
        AD_39
        AD_40
        AD_41
        AD_42
        AD_43
        AD_44
        AD_45
        AD_46
        AD_47
        AD_48
        AD_49
        AD_50
        AD_51
        AD_52
        AD_53
        AD_54
        AD_55
        AD_56
        AD_57
        AD_58
        AD_59
        AD_60
        AD_61
        AD_62
        AD_63
        AD_64
        AD_65
        AD_66
        AD_67
        AD_68
        AD_69
        AD_70
        AD_71
        AD_72
        AD_73
        AD_74
        AD_75

    End Enum

    ''' <summary>
    ''' Home is 0 and Retrieval 7. The aliases fold other names onto Programming or Retrieval.
    ''' </summary>
    Public Enum ApplicationScreen_e

        Home
        Programming
        Analysis
        FlowSummary
        OverviewCalendar
        Report
        Month

        Retrieval
        ' Other spellings the other parts use for the same values
        ACC = Programming
        CONFIGURATION_SCREEN = Programming
        IrrigProgs = Programming
        ProgramPC = Programming
        program = Programming
        RetrieveView = Retrieval
    End Enum

    ''' <summary>
    ''' Six sub-screens numbered 0 to 5, all under Programming, with many aliases folded onto each
    ''' one.
    ''' </summary>
    Public Enum ApplicationSubScreen_e
        Programming_ControllerScheduling
        Programming_ControllerNonWaterWindows
        Programming_ControllerHardware
        Programming_StationSettings
        Programming_CustomManual
        Programming_ETSettings
        ' Other spellings the other parts use for the same values
        Scheduling = Programming_ControllerScheduling
        normal = Programming_ControllerScheduling
        ControllerNonWaterWindows = Programming_ControllerNonWaterWindows
        NonWaterWindows = Programming_ControllerNonWaterWindows
        ControllerHardware = Programming_ControllerHardware
        Controller_Settings = Programming_ControllerHardware
        SensorConfig = Programming_ControllerHardware
        StationSettings = Programming_StationSettings
        Station = Programming_StationSettings
        STATIONS = Programming_StationSettings
        Settings = Programming_StationSettings
        ACCSettings = Programming_StationSettings
        CustomManual = Programming_CustomManual
        ET = Programming_ETSettings
        ETSettings = Programming_ETSettings
    End Enum

    ''' <summary>
    ''' Result of CommAction.CommActionClass; ACCAction is 0, which is also what that method yields
    ''' for device types it does not list.
    ''' </summary>
    Public Enum CommActionClass_e
        ACCAction
        ConventionalAction
        SystemAction
    End Enum

    ''' <summary>
    ''' Explicit values 0 to 4, plus NotApplicable at 100. Failed is 0, so an unset result reads as
    ''' Failed.
    ''' </summary>
    Public Enum CommActionResult_e
        Failed = 0
        Success = 1
        Timeout = 2
        Cancelled = 3
        NoCommand = 4
        NotApplicable = 100
        ' Other spellings the other parts use for the same values
        Ack = Success
        ActionCancelled = Cancelled
        ActionFailed = Failed
        ActionSuccess = Success
        CMD_CANCELLED = Cancelled
        CMD_NONE = NoCommand
        COMM_ACTION_RESULT_ERROR = Failed
        COMM_ACTION_RESULT_OK_HAS_SYNCED_FLOW_TOTALS = Success
        COMPLETE = Success
        COMPLETE_CHECKED = Success
        Comm_Success = Success
        FailedNoAction = Failed
        Failure = Failed
        Interrupt = Cancelled
        Nak = Failed
        OK = Success
        Successful = Success
        Unsuccessful = Failed
        pCmdDataUndefined = NoCommand
    End Enum

    ''' <summary>
    ''' Values are implicit and positional: None is 0 and each member after it is one higher, up to
    ''' caReadPump_NineStation; the aliases that follow reuse existing values. Adding a member
    ''' anywhere before caReadPump_NineStation renumbers every member after it. Any number already
    ''' stored, such as in a serialized CommAction, would then name a different action.
    ''' </summary>
    Public Enum CommActionType_e

        '---System/ Generic -----
        None
        AutoSyncCheck
        AlarmSyncCheck
        CompileContollerData
        CompileData '<--- this command is for the compile all rxdata kits
        CompileLocationData '<--- this is related to online data for sites
        CompileSystemData
        ConvertControllerParameters
        ConvertProgramParameters
        ConvertRuntimeParameters
        ConvertStartTimeParameters
        ConvertStationParameters

        '----- Controller ------------
        ControllerDateTime
        ControllerComCheck
        ControllerOnOff
        ControllerRainOff
        ControllerProgrammableOff
        ControllerCancelProgrammableOff
        ControllerPauseIrrigation
        ControllerCancelPauseIrrigation
        ControllerClearDisplayMessages
        ControllerReportModeAlarms
        ControllerReportActivityStatus 'no longer used---see ControllerGetAlarmsandStatus

        ControllerRepair
        ControllerResetSensors
        ControllerRunProgram
        ControllerRunStation
        ControllerRunCustomManual
        ControllerSendCustomManual
        ControllerStartCustomManual
        ControllerSendAllCustomManuals
        ControllerSeasonAdjust
        ControllerStopStations
        ControllerSynch
        ControllerConfigure
        ControllerContactInfo
        ControllerConfigureFlowSensor
        ControllerConfigureFlowSensorAndSensorOperation
        ControllerSendETSensorConfiguration
        ControllerETSensorUsage
        ControllerRetrieveAll
        ControllerRetrieveCustomManual

        '------- Site ------------
        SiteDatetime
        SiteOnOff
        SiteRainOff
        SiteSeasonAdjust
        SiteSynch
        SiteReportModeAlarms
        SiteGetAlarmsAndStatus
        SiteProgrammableOff
        SiteCancelProgrammableOff
        SiteCommCheck
        SiteRetrieveAll
        SiteStopIrrigation
        SiteGetETandRainAccumulation
        SiteConnectToModem 'legacy only.
        SiteDisconnectModem 'legacy only

        '----- System --------------
        SystemDateTime
        SystemOnOff
        SystemRainOff
        SystemSeasonAjust
        SystemSynch
        SystemReportModeAlarms
        SystemRetrieveAll
        SystemStopStations
        SystemGetAlarmsAndStatus
        SystemGetSelectiveFlowTotals
        SystemGetETandRainAccumulation

        '----- Generic ----------
        CommPortTest


        ControllerGetCurrentFlow
        ControllerGetFlowDetailData
        ControllerGetAlarmsAndStatus
        ControllerGetETandRainAccumulation

        ControllerSendProgram
        ControllerSendProgramNames
        ControllerSendStationParameters
        ControllerSendSSGParameters
        ControllerSendPMVParameters
        ControllerSendStartTimeOption
        ControllerSendSensorConfiguration
        ControllerSendSensorOperation

        OverrideMessage 'to be used in place of a specific command to give user an override message for a failure
        ReturnAvailablePorts
        CommCancelled

        '----- Jobs the comm servers and screens of the other parts name -----
        ACC_T_SyncFailed
        AccClearDataMFLow
        AccQuickFillOrPurge
        AlreadyAt9600
        BackupController
        CMD_PERFORM_IMMEDIATE_ACTION
        CMD_SEND_GLOBALS
        CMD_SEND_GLOBALS_ACC
        COMM_ACTION_INFINITY_STATION_START
        COMM_ACTION_START_IRRIGATION_FOR_X_HRS_XX_MINS
        COM_Acknowledge_AlarmsClear_Command
        COM_Acknowledge_AlarmsResume_Command
        COM_Acknowledge_AlarmsSTOP_Command
        COM_Acknowledge_All_AlarmsClear_Command
        COM_Acknowledge_All_AlarmsResume_Command
        COM_Acknowledge_All_AlarmsSTOP_Command
        COM_Acknowledge_All_Resend_Alarm_Command
        COM_Acknowledge_Resend_Alarm_Command
        COM_Failed_Command
        COM_Process_Notes_Command
        CheckRS485Integrity
        ClearHighFlowWarning
        ClearPumpMode
        ClearSiteHiFlow
        ClearSystemFaults
        ClickDoorLatch
        CloseCom
        CntrSetClockBy
        CntrVarySystemVoltage
        CntrlReadCurrents
        CommFailure
        CommandLine
        CommandPrinting
        CommunicationDisabled
        ConnectHyperTerminal
        ConnectToTCU
        ConvertTo2306
        CustomManualNotes
        DiagCommStat
        DiagFlow
        DirectorLinkCheck
        DoClearACCDisplay
        DoSetAccControllerName
        DoUploadACCData
        EnableOrDisableET
        EnableOrDisableFlow
        EnableOrDisablePress
        EnableOrDisableSensor
        FailGlobals
        GET_MODE_SSG_STATES
        GetActiveStations
        GetDiagACC
        GetNewClock
        GetProgramParameters
        GetSeasonAdjust
        GetSensorReadings
        GetSystemInfo
        IET_SOURCE_GROUP1_REQ
        ImmediateIrrigation
        InitiateHardwire
        InitiateHardwireAt9600
        JERDisableGfi
        LoadSSG
        OpenCom
        PetDog
        ReadAlarmHistory
        ReadData
        ReadSpecific
        ReconnectToSite
        RequestConnection
        RequestStation_StartCurrent
        ResetSyncFlag
        RestoreController
        RetrieveAccessSecurityCode
        RetrieveFirmwareVersion
        RetrievePasscode
        RetrieveSignalTimeSentSignal
        RetrieveTBBSoftwareActivation
        RetrieveTimeInterval
        RetrieveTimeSignal
        RetrieveZigBeeNetworkAddress
        RetryHardwire
        SendAllowAccess
        SendETBathThreshold
        SendETGroundHardwired
        SendETGroundPrimaryOnline
        SendETMeasureHardwired
        SendETRemoteSensorInputs
        SendETSiteSettings
        SendETSoftwareConfiguration
        SendLanguage
        SendManualMode
        SendModeAlarms
        SendPasscode
        SendRoundRobin
        SendRuntimes
        SendSSPReadyActivate
        SendSchedule
        SendStableSetPoints
        SendStartTimes
        SendStationsDelays
        SendTBBSoftwareActivation
        SendTimeSignal
        SendTimeSignalOnOff
        SendTimeSignalPreset
        SendZigBeeNetworkAddress
        SetAccGlobalParams
        SetPumpAccessMaster
        SetupETCustomComponent
        SetupTBBSoftwareActivation
        ShowFlowPoint
        SiteClearFaults
        SiteLockOffDays
        SitePurgeSystem
        SiteReadCurrents
        SiteResetPumpDelay
        StartCycleSoak
        StartStopMasterValves
        SyncError
        SyncStart
        TurnEnableOnOfFCustomManualOverride
        UpdateFirmware
        caReadController
        caReadPump_NineStation
        ' Other spellings the other parts use for the same values
        ACCPERFORMRETRIEVAL = ControllerRetrieveAll
        ACCSITESYNC = SiteSynch
        ACC_T_Disconnect = SiteDisconnectModem
        ACC_T_GetAccVariableFlowTotals = SystemGetSelectiveFlowTotals
        AccDetailFlow = ControllerGetFlowDetailData
        AccGetAlarmAndStatus = ControllerGetAlarmsAndStatus
        AutoSyncSystem = AutoSyncCheck
        CIAct_RetrieveAllControllers = SystemRetrieveAll
        CIAct_RetrieveControllersAtSite = SiteRetrieveAll
        CIAct_RetrieveSingleController = ControllerRetrieveAll
        CMD_CANCEL_PROGRAM_DAYS_OFF = ControllerCancelProgrammableOff
        COMM_ACTION_CUSTOM_MANUAL = ControllerSendCustomManual
        COMM_ACTION_CUSTOM_MANUAL_START = ControllerStartCustomManual
        COMM_ACTION_GET_FLOW = ControllerGetCurrentFlow
        COMM_ACTION_MANUAL_STATION_START = ControllerRunStation
        COMM_ACTION_READ_FLOW_TOTALS_FROM_ACC_ONLY = SystemGetSelectiveFlowTotals
        COMM_ACTION_READ_MODE_ALARMS = ControllerReportModeAlarms
        COMM_ACTION_RUN_PROGRAM = ControllerRunProgram
        COMM_ACTION_STOP_IRRIGATION = ControllerStopStations
        CONTROLLERSYNC = ControllerSynch
        CancelPauseIrrigation = ControllerCancelPauseIrrigation
        CntrSetClockTo = ControllerDateTime
        CntrlCommOnOff = ControllerOnOff
        CntrlOffDays = ControllerProgrammableOff
        CntrlSeasonalAdjust = ControllerSeasonAdjust
        CommCheck = ControllerComCheck
        ConnectToSite = SiteConnectToModem
        CustomManualStart = ControllerStartCustomManual
        CustomManuals = ControllerSendAllCustomManuals
        DO_ACCESS_GET_FLOW_TOTALS = SystemGetSelectiveFlowTotals
        DeviceUpload = ControllerRetrieveCustomManual
        ExitEmulationNormalMode = CommandLine
        GetControllerStatus = ControllerGetAlarmsAndStatus
        GetCustomManual = ControllerRetrieveCustomManual
        GetETAndRain = ControllerGetETandRainAccumulation
        ModemConnect = SiteConnectToModem
        ModemHangup = SiteDisconnectModem
        ProgrammableDaysOff = ControllerProgrammableOff
        RetrieveController = ControllerRetrieveAll
        RetrieveFlowDetail = ControllerGetFlowDetailData
        RetrieveModeAlarms = ControllerReportModeAlarms
        RetrieveSiteStatus = SiteGetAlarmsAndStatus
        RetrieveWholeIMMSSystem = SystemRetrieveAll
        RetrieveWholeSite = SiteRetrieveAll
        SYSTEMSYNC = SystemSynch
        SendController = ControllerConfigure
        SendCustomManual = ControllerSendCustomManual
        SendDateTime = ControllerDateTime
        SendETSensorConfiguration = ControllerSendETSensorConfiguration
        SET_CONTROLLER_ETSOURCESENSOR_MODE = ControllerSendETSensorConfiguration
        SendParameters = ControllerConfigure
        SendProgram = ControllerSendProgram
        SendProgramming = ControllerSendProgram
        SetACCClockToPC = ControllerDateTime
        SetPause = ControllerPauseIrrigation
        SetupETUsage = ControllerETSensorUsage
        SET_CONTROLLER_USE_ETSOURCESENSOR = ControllerETSensorUsage
        SiteOffDays = SiteProgrammableOff
        SiteRainOffDays = SiteRainOff
        SiteSeasonalAdjust = SiteSeasonAdjust
        SyncController = ControllerSynch
        SyncControllerDateTime = ControllerDateTime
        SyncControllerOnOff = ControllerOnOff
        SyncControllerRainOff = ControllerRainOff
        SyncControllerRepair = ControllerRepair
        SyncControllerResetSensor = ControllerResetSensors
        SyncControllerSeasonAdjust = ControllerSeasonAdjust
        SyncLocation = SiteSynch
        SyncLocationDateTime = SiteDatetime
        SyncLocationOnOff = SiteOnOff
        SyncLocationRainOffDays = SiteRainOff
        SyncLocationSeasonAdjust = SiteSeasonAdjust
        SyncLocationStopStations = SiteStopIrrigation
        SyncSRRRunProgram = ControllerRunProgram
        SyncSRRRunStation = ControllerRunStation
        SyncSRRStopStations = ControllerStopStations
        SyncSystem = SystemSynch
        SyncSystemDateTime = SystemDateTime
        SyncSystemOnOff = SystemOnOff
        SyncSystemRainOffDays = SystemRainOff
        SyncSystemSeasonAdjust = SystemSeasonAjust
        SyncSystemStopStations = SystemStopStations
        SynchronizeSystem = SystemSynch
        SystemMVOnOff = SystemOnOff
        SystemRainOffDays = SystemRainOff
        SystemSeasonalAdjust = SystemSeasonAjust
        TestPort = CommPortTest
        UpdateController = ControllerConfigure
        AllStop = SiteOnOff
        ClearSensorFault = ControllerResetSensors
        CntrlLockOffDays = ControllerProgrammableOff
        CntrReqTest = ControllerComCheck
        DiagProgram = ControllerRunProgram
        DiagStation = ControllerRunStation
        ReadFlowPoint = ControllerGetCurrentFlow
        StartStopAllACCFlow = ControllerStopStations
        StopSystemFlow = SystemStopStations

    End Enum

    ''' <summary>
    ''' Stored as Short. The fourteen primary types run from SendingMSGInitial (0) to Debug (13),
    ''' and every later name is an alias for one of them.
    ''' </summary>
    Public Enum CommMSGType_e As Short

        SendingMSGInitial
        SendingMSG
        SendingHubMSG
        SendingControllerMSG
        Failure
        Success
        Connected
        FinishedOkay
        FinishedFailure
        ''' <summary>
        ''' CommListenerItem.DisplayedTime shows a blank instead of a time for this type.
        ''' </summary>
        LineFeed
        ''' <summary>
        ''' CommListenerItems.Add admits only one line of this type.
        ''' </summary>
        ComCancelled
        ComDisabled
        Warning
        Debug 'written to the log only
        ' Other spellings the other parts use for the same values
        ACCWarning2 = Warning
        Advise = SendingMSG
        Alarm = Warning
        Bad = Failure
        Blank = LineFeed
        BlankLine = LineFeed
        COMMAND = SendingMSG
        COMM_TYPE_DEBUG = Debug
        COMM_TYPE_ERROR = Failure
        COMM_TYPE_INFO = SendingMSG
        COMM_TYPE_WARNING = Warning
        Cancelled = ComCancelled
        Clear_Message = LineFeed
        CommBaseInfo = SendingMSG
        CommFailuresExist = Failure
        CommRunInfo = SendingMSG
        CommStarted = SendingMSGInitial
        Communication = SendingMSG
        Complete = Success
        ConMsg = SendingMSG
        Device_Related_Message = SendingMSG
        DiagMsg = SendingMSG
        ERR = Failure
        EXCEPTION = Failure
        Emulation = SendingMSG
        ErrAttention = Failure
        ErrMsg = Failure
        ''' <summary>
        ''' Error and Stop are VB keywords, so these members need brackets.
        ''' </summary>
        [Error] = Failure
        ErrorMessage = Failure
        ErrorMsg = Failure
        Error_Red = Failure
        Failed = Failure
        GeneralMessage = SendingMSG
        GeneralMessageDebug = Debug
        Good = Success
        Happy = Success
        Header = SendingMSG
        INFO = SendingMSG
        Info_Blue = SendingMSG
        Information = SendingMSG
        Information2 = SendingMSG
        InformationMessage = SendingMSG
        Information_Message = SendingMSG
        LogAndDisplay = SendingMSG
        LogOnly = Debug
        MSG_EVNT = SendingMSG
        MSG_TYPE_BLANK = LineFeed
        MSG_TYPE_Bold = SendingMSG
        MSG_TYPE_CANCELLED = ComCancelled
        MSG_TYPE_DEMO = SendingMSG
        MSG_TYPE_ERROR = Failure
        MSG_TYPE_FAILED = Failure
        MSG_TYPE_FINISHED = FinishedOkay
        MSG_TYPE_Indent1 = SendingMSG
        MSG_TYPE_Indent2 = SendingMSG
        MSG_TYPE_NORMAL = SendingMSG
        MSG_TYPE_OK = Success
        Message_Successful = Success
        Message_Unsuccessful = Failure
        MsgActivity = SendingMSG
        MsgDefault = SendingMSG
        MsgWarn = Warning
        NoDisplay = Debug
        NoMessage = Debug
        Normal = SendingMSG
        Operation = SendingMSG
        OperationMessage = SendingMSG
        QuickError = Failure
        ReportedActionFailed = Failure
        ReportedActionSuccess = Success
        ResultFailure = Failure
        ResultSuccess = Success
        Settings = SendingMSG
        Status = SendingMSG
        [Stop] = Failure
        SubCommand = SendingMSG
        Successful = Success
        UpdateCommStatus = SendingMSG
        WarningMessage = Warning
        cmerror = Failure
        cminfo = SendingMSG
        cmnormal = SendingMSG
        cmwarning = Warning
        msgalarm = Warning
    End Enum

    ''' <summary>
    ''' ACCHardwire 0, CCCHardwire 1, ModemPort 2; the short aliases reuse those values.
    ''' </summary>
    Public Enum CommPortType
        ACCHardwire
        CCCHardwire
        ModemPort
        ' Other spellings the other parts use for the same values
        ACC = ACCHardwire
        CCC = CCCHardwire
        Modem = ModemPort
    End Enum

    ''' <summary>
    ''' Failure is 0; CommReportItem sets Success explicitly as its default.
    ''' </summary>
    Public Enum CommResultType_e
        Failure
        Success
        Cancelled
        Unknown
        ' Other spellings the other parts use for the same values
        Ok = Success
    End Enum

    ''' <summary>
    ''' Short-based, with three primary kinds and aliases folded onto them.
    ''' </summary>
    Public Enum CommServerActivityType_e As Short
        ACCCommunication
        LegacyCommunication
        Mixed
        ' Other spellings the other parts use for the same values
        CommentaryMessage = ACCCommunication
        GetDataFromController = ACCCommunication
        ExecuteCommandInitiated = LegacyCommunication
        NeutralActivity = Mixed
        ACC = ACCCommunication
        Legacy = LegacyCommunication
    End Enum

    ''' <summary>
    ''' Idle 0, Communicating 1, SyncCheck 2; Ready is another name for Idle.
    ''' </summary>
    Public Enum CommStatus
        Idle
        Communicating
        SyncCheck
        ' Other spellings the other parts use for the same values
        Ready = Idle
    End Enum
    ''' <summary>
    ''' NotSpecified is 3, the value CommAction.CommandLevel returns when the device kind is
    ''' unknown. Controller_IMMS_QUERY maps to SiteLevel, not ControllerLevel.
    ''' </summary>
    Public Enum CommandLevel_e
        SystemLevel
        SiteLevel
        ControllerLevel
        NotSpecified
        Programs
        LinkCritical
        ' Other spellings the other parts use for the same values
        LocationLevel = SiteLevel
        Site = SiteLevel
        System_IMMS = SystemLevel
        Controller_IMMS_ACTION = ControllerLevel
        Controller_IMMS_QUERY = SiteLevel
    End Enum

    ''' <summary>
    ''' NotFinished 0, Finished 1, Errored 2; these are the numbers CommAction.CommandStatus passes
    ''' to and from its AccCore.CommErrors field.
    ''' </summary>
    Public Enum CommandStatus_e
        NotFinished
        Finished
        Errored
    End Enum

    ''' <summary>
    ''' Selects a period in FlowSummary.GetFormattedValue. WeekToDate, MonthToDate and YearToDate
    ''' read the ThisWeek, ThisMonth and ThisYear totals.
    ''' </summary>
    Public Enum ControllerFlowSummaryType_e
        Today
        Yesterday
        WeekToDate
        MonthToDate
        YearToDate
        LastWeek
        LastMonth
        LastYear
    End Enum

    ''' <summary>
    ''' StopStationsPass 0, ControllerOffPass 1, NotSet 2; NotSet is not the zero value, so an unset
    ''' field reads as StopStationsPass.
    ''' </summary>
    Public Enum ControllerOffPassType
        StopStationsPass
        ControllerOffPass
        NotSet
    End Enum

    Public Enum DeviceType_e

        ''' <summary>
        ''' Conventional types run from SystemType (0) to PMVType (7). ACC types start at 11
        ''' (ACCLocationType 11 to ACCPMVType 18), followed by Accessory 19 to Site2WType 23. No
        ''' member takes 8, 9 or 10.
        ''' </summary>
        SystemType
        LocationType
        ControllerType
        StationType
        ProgramType
        AlarmType
        SensorType
        PMVType

        'ACC Only
        ACCLocationType = 11
        ACCControllerType
        ACCStationType
        ACCProgramType
        ACCAlarmType
        ACCSensorType
        ACCSSGType
        ACCPMVType

        'Other device kinds
        Accessory
        Ctlr2WT
        CustomManual
        NimString
        Site2WType
        ' Other spellings the other parts use for the same values
        ACC = ACCControllerType
        ACCCONTROLLER = ACCControllerType
        ACCProgram_t = ACCProgramType
        ACCSITETYPE = ACCLocationType
        BController = ControllerType
        ' the site loader's names for the device types its windows are stored under (an ACC site's, a conventional one's)
        Calsense = ACCLocationType
        ControlMatic = LocationType
        BProgram_t = ProgramType
        CONTROLLER = ControllerType
        CONTROLLER_GROUP = ControllerType
        Conventional = ControllerType
        Fenlazo_ACC = ACCControllerType
        Fenlazo_ACC_SitePro = ACCLocationType
        GE_StationGroup_e = ACCSSGType
        GE_Station_e = StationType
        IACC = ACCControllerType
        IBoost = ControllerType
        IMMS = SystemType
        NonWaterWindows = ControllerType
        ''' <summary>
        ''' None and UNDEFINED alias SystemType, so a zero or unset device type reads as the system,
        ''' which is also BasicAction's default.
        ''' </summary>
        None = SystemType
        PrimaryIMMS = SystemType
        RuntimeBase_Station_e = StationType
        SITE = LocationType
        SITE_GROUP = LocationType
        SSGROUP = ACCSSGType
        SYSTEM = SystemType
        Sensor = SensorType
        SiteACC = ACCLocationType
        SiteConventional = LocationType
        Site_ACC = ACCLocationType
        Site_e = LocationType
        Station = StationType
        StationACC = ACCStationType
        StationLog = AlarmType
        UNDEFINED = SystemType
        acc_StationLog = ACCAlarmType
        cOMPUTER_SITE = LocationType
        dtCustomManual = CustomManual

    End Enum


    Public Delegate Sub DoBackupDelegate(ByVal strPath As String)
    Public Enum DocumentReportExportType
        ControllerReportType
        AnalysisReportType
        SGSettings
        InfragisticsExcelExport
        PDF
        ' Other spellings the other parts use for the same values
        AnalysisReport = AnalysisReportType
    End Enum

    Public Enum ETHierarchyViewType
        SystemView
        ETSourceView
        ' Other spellings the other parts use for the same values
        ctlrview = SystemView
        etview = ETSourceView
    End Enum

    ''' <summary>
    ''' Values are explicit and not unique: eHydraulic, eWaterWindowD and eAlarms are all 5. Code
    ''' cannot tell them apart by value, and Enum.ToString on 5 may give any of the three names.
    ''' </summary>
    Public Enum EnumWindowType
        eComm = 4
        eHydraulic = 5
        eWaterWindow = 3
        eWaterWindowD = 5
        eAlarms = 5
        eEvents = 8
    End Enum

    ''' <summary>
    ''' Structure of request flags, copied on each assignment; FlowTotalsParameters turns on
    ''' controller and program by default.
    ''' </summary>
    Public Structure GetFlowTotalsOptions
        Public ForController As Boolean
        Public ForProgram As Boolean
        Public ForStation As Boolean
        Public ForSSG As Boolean
    End Structure

    ''' <summary>
    ''' Idling is 0 and is the default. The alias None maps to Initializing (1), not to 0.
    ''' </summary>
    Public Enum GuiStatus
        Idling
        Initializing
        LoadingData
        SavingData
        ExitingApp
        Emulating
        Communicating
        Verifying
        RestoringDatabase
        SaveCompleted
        BackingUpDatabase
        GeneratingReport
        DBArchivalCheck 'special flag to indicate if app is checking archival settings
        PerformingJob
        ProcessingAlerts
        RunningOverview
        SavingCommentsAndLogs
        Waiting
        ' Other spellings the other parts use for the same values
        BackingUp = BackingUpDatabase
        BusyLoading = LoadingData
        BusySaving = SavingData
        Closing = ExitingApp
        CommStatusChanged = Communicating
        EnumBegin = Initializing
        Fresh = Initializing
        Generating = GeneratingReport
        Idle = Idling
        Initial = Initializing
        Loading = LoadingData
        LoadingDefaultDB = LoadingData
        Minimum = Initializing
        None = Initializing
        Normal = Idling
        PerformingBackup = BackingUpDatabase
        Printing = GeneratingReport
        Ready = Idling
        Recovering = RestoringDatabase
        Restoring = RestoringDatabase
        Save_Complete = SaveCompleted
        Saving = SavingData
        Verifing = Verifying

    End Enum

    Public Enum enumCommandName
        ''' <summary>
        ''' Numbered in blocks. Sends: 0 to 3, programs 20 to 25, SendPumpMasterValves to
        ''' SendSensorOperation 30 to 32, other sends 40 to 72. Retrieves: 100 to 108, programs 120
        ''' to 125, other reads from 140 upward. Sorting failures by value therefore lists sends
        ''' before retrieves.
        ''' </summary>
        SendContactInfo = 0
        SendStationConfiguration
        SendSSGs
        SendProgramNames
        ''' <summary>
        ''' SendProgramA through SendProgramF take 20 to 25, and RetrieveProgramA through
        ''' RetrieveProgramF take 120 to 125, so each program letter sits 100 apart in the two
        ''' blocks.
        ''' </summary>
        SendProgramA = 20
        SendProgramB
        SendProgramC
        SendProgramD
        SendProgramE
        SendProgramF
        SendPumpMasterValves = 30
        SendSensorConfiguration
        SendSensorOperation
        RetrieveContactInfo = 100
        RetrieveProgramNames
        RetrieveStationParameters
        RetrieveSSGParameters
        RetrievePMVs
        RetrieveStartTimeOptions
        RetrieveFlowSensor
        RetrieveSensorConfiguration
        RetrieveSensorOperation
        RetrieveProgramA = 120
        RetrieveProgramB
        RetrieveProgramC
        RetrieveProgramD
        RetrieveProgramE
        RetrieveProgramF

        'Other sends the ACC comm server logs failures for, from 40, and retrieves, from 140.
        FreezeCircuit = 40
        FreezeOutput
        GlobalPumpProgram
        PumpControllerCodes
        SITEDescription
        SendAnalogCalibration
        SendCalendar
        SendCalibrate
        SendCalibrateV2
        SendCalibrateV4
        SendCalibrateV5
        SendCalibrateV6
        SendCalibrateV7
        SendCommand
        SendConditions
        SendConditionsV2
        SendConditionsV2Program1
        SendConditionsV2Program2
        SendConditionsV2Program3
        SendConditionsV2Program4
        SendConditionsV2Program5
        SendConditionsV2Program6
        SendDeadbandCoils
        SendNetSel
        SendNetSelV2
        SendNetworkStats
        SendSeasonFinal
        SendSeasonFinalCom
        SendSecuritySetup
        SendShedSetup
        SetControllerWaterBudgets
        SetControllerWaterWindows
        Station
        GetSensorActiveInactive = 140
        GetSensorBleedOffTime
        GetSensorCPR
        GetSensorContactsOpenClosed
        GetSensorDurationOpen
        GetSensorFlowOperation
        GetSensorFreezeThresholdStatus
        GetSensorGroup1
        GetSensorGroup2
        GetSensorGroup3
        GetSensorGroup4
        GetSensorName
        GetSensorRainFreeze
        GetSensorRainThresholdStatus
        GetSensorStatus
        ReadAGOrTheater_DembelEnd
        ReadAGOrTheater_DembelStart
        ReadAGOrTheater_TembelEnd
        ReadAGOrTheater_TembelStart
        ReadAGOrTheater_WembelEnd
        ReadAGOrTheater_WembelStart
        ReadContact_0593
        ReadContact_2050
        ReadDirector
        ReadI_O_Stable
        ReadLZDL
        ReadLamSound
        ReadLamSound_0593
        ReadLamSound_2050
        ReadLamZoneShift
        ReadLamZoneShift_0593
        ReadProgramLam
        ReadProgramLei
        ReadProgramSquareWAI
        ReadProgramSquareWAMI
        ReadProgramSquareWEI
        ReadProgramSquareWRI
        ReadProgramTrigger
        ReadVolume
        ReadVolume_0593
        ReadsetPoint
        RequestCurrentConfig
        RequestSeasonFinal
        enumCmdDDSDataA
        enumCmdDDSDataB
        enumCmdDDSDataC
        enumCmdDDSDataD
        enumCmdDDSDataE
        enumCmdDDSDataF
        ' Other spellings the other parts use for the same values
        CMD_ACC_GETPRGA = RetrieveProgramA
        CMD_ACC_GETPRGB = RetrieveProgramB
        CMD_ACC_GETPRGC = RetrieveProgramC
        CMD_ACC_GETPRGD = RetrieveProgramD
        CMD_ACC_GETPRGE = RetrieveProgramE
        CMD_ACC_GETPRGF = RetrieveProgramF
        CMD_ACC_RET_CONTACT = RetrieveContactInfo
        CMD_ACC_RET_FLOWSENS = RetrieveFlowSensor
        CMD_ACC_RET_PMV = RetrievePMVs
        CMD_ACC_RET_PROGNAME = RetrieveProgramNames
        CMD_ACC_RET_SENSORCFG = RetrieveSensorConfiguration
        CMD_ACC_RET_SENSOROP = RetrieveSensorOperation
        CMD_ACC_RET_SSG = RetrieveSSGParameters
        CMD_ACC_RET_STATSPCEL = RetrieveStationParameters
        CMD_ACC_RET_VARSTARTTM = RetrieveStartTimeOptions
        ReadContact = RetrieveContactInfo
        ReadSiteNames = RetrieveProgramNames
        SSGSplitPrograms = SendSSGs
        SendConfiguration = SendStationConfiguration
        SetControllerContactInfo = SendContactInfo
        SetPMVSettings = SendPumpMasterValves
        SetProgramName = SendProgramNames
        SetProgramTimeA = SendProgramA
        SetProgramTimeB = SendProgramB
        SetProgramTimeC = SendProgramC
        SetProgramTimeD = SendProgramD
        SetProgramTimeE = SendProgramE
        SetProgramTimeF = SendProgramF

    End Enum


    ''' <summary>
    ''' Values are hours between syncs, with Daily at 24; None is 0.
    ''' </summary>
    Public Enum SyncInterval_e As Integer
        None = 0
        _1_hour = 1
        _2_hours = 2
        _4_hours = 4
        _6_hours = 6
        _8_hours = 8
        _12_hours = 12
        Daily = 24
    End Enum

    ''' <summary>
    ''' Append 0, ClearExisting 1.
    ''' </summary>
    Public Enum SynchLoggingOptions
        Append
        ClearExisting
    End Enum


    ''' <summary>
    ''' Minimum device contract: kind, numeric ID and flow units. Listener items and snapshots hold
    ''' devices through it.
    ''' </summary>
    Public Interface ISystemDevice
        ReadOnly Property DeviceType() As DeviceType_e
        ReadOnly Property DeviceID() As Integer

        Function GetFlowUnits() As ControllerEmulation.FlowUnit_e

    End Interface


    ''' <summary>
    ''' NotSet is 0, the value an unset PortType field holds; PortOverride defaults to SerialPort
    ''' instead.
    ''' </summary>
    Public Enum PortType
        '<--individual types of ports for use with CSS
        NotSet
        SerialPort
        ModemPort
        TCPIP

    End Enum


    ''' <summary>
    ''' Extends ICommServer with message accumulation, a parent CommunicationManager, a failure
    ''' count, a system reference, a flag for whether communication was attempted, and progress and
    ''' configuration events.
    ''' </summary>
    Public Interface IConventionalCommServer
        Inherits ICommServer

        Property AccumalateMessages() As Boolean
        Property Parent() As CommunicationManager
        Property FailedCount() As Short

        Sub SetSystemRef(ByVal obj As ISystem)

        Property CommAttempted() As Boolean

        Event EnableReportButton(ByVal sender As Object)
        Event PostDetailedProgressInfo(ByVal sender As Object, ByVal strMSG As String)
        Event ConfigureCommServer(ByVal sender As Object, ByVal csa As CommServerActivityType_e)

        Property SynchronizingObject() As Object

    End Interface

    ''' <summary>
    ''' Extends ICommServer with ET trickle-down for an ET controller, modem lock control with a
    ''' timeout, a check that takes a modem string, and events for retrieved mode alarms, forced
    ''' disconnects and server configuration.
    ''' </summary>
    Public Interface IACCComServer
        Inherits ICommServer

        Event ControllerModeAlarmsRetrieved(ByVal sender As Object, ByVal ctlr As Object)
        Property Parent() As CommunicationManager
        Property FailedCount() As Short
        Event ConfigureCommServer(ByVal sender As Object, ByVal csa As CommServerActivityType_e)
        Event ForcedDisconnect(ByVal sender As Object)

        Sub DoETTrickleDown(ByVal ct As IETController)

        Overloads Sub SetModemLockValue(ByVal blnVal As Boolean, ByVal iModLockTimeout As Integer)
        Function IsModemConnected(ByVal modString As String) As Boolean

        Property SynchronizingObject() As Object

    End Interface

    ''' <summary>
    ''' Contract shared by the comm servers. ExecuteCommCommand returns a CommActionResult_e, and
    ''' ActiveCommand and LastCommReport hold the current request and its report. Output leaves
    ''' through the Post events as listener lines, failure rows, cancel notices and printable
    ''' reports.
    ''' </summary>
    Public Interface ICommServer

        Function ExecuteCommCommand() As CommActionResult_e

        '-----------------------------------------------------
        '   Property:   ActiveCommand
        '
        '   Purpose:    used to reference the latest command
        '-----------------------------------------------------
        Property ActiveCommand() As CommAction

        '------------------------------------------------------------------
        '   property:   COMM CANCELLED
        '
        '   purpose:    to be placed at key points in the communiucation
        '               flow to notify the server that a cancel has
        '               been initiated by the user.
        '------------------------------------------------------------------
        Property ComCancelled() As Boolean

        Property IsAutoSynch() As Boolean

        Property LastCommReport() As CommTransmissionReport

        Sub SetSelectedObject(ByVal sysDevice As Object)
        Sub ComFinished()

        Event PostCommListenerItem(ByVal sender As Object, ByVal cli As CommListenerItem, ByVal csa As CommServerActivityType_e)
        Event LEDStatusCh(ByVal sender As Object, ByVal ledStatus As mdlShared.LEDCommStatus_e)
        Event PostCommFailureItem(ByVal sender As Object, ByVal cfi As CommFailureItem)
        Event PostCommCancelled(ByVal sender As Object)
        Event PostReportForPrinting(ByVal sender As Object, ByVal dataObj As Object, ByVal colMaps As ColInfoCollection)
    End Interface

    ''' <summary>
    ''' Gives a manual station start its runtime in seconds, as a Short (at most 32767).
    ''' </summary>
    Public Interface IManualStationStart
        Property RuntimeInSeconds() As Short

    End Interface

    ''' <summary>
    ''' Lets any item be marked or unmarked for sending through one Boolean.
    ''' </summary>
    Public Interface ITransmissionMarker

        Property MarkedForTransmission() As Boolean

    End Interface

    ''' <summary>
    ''' A comm window that stays for the next command: KillForm only hides it.
    ''' </summary>
    Public Interface ICommStatusWindow
        Property ComMGR() As CommunicationManager
    End Interface

    ''' <summary>
    ''' The main form; KillForm never closes it.
    ''' </summary>
    Public Interface IMainForm
        Property OwningForm() As System.Windows.Forms.Form
        Sub SaveCustomSyncMGRXML()
    End Interface

    ''' <summary>
    ''' A database archival window whose progress bar is driven in percent (0-100).
    ''' </summary>
    Public Interface IDBArchiveWindow
        Sub HandleProgress(ByVal dblPerc As Double)
    End Interface
End Module
