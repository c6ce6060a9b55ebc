Namespace CoreFramework
''' <summary>
''' Mode alarm flags for one ACC controller. Every flag starts False, and the setters only store the
''' value; nothing here tracks changes or saves them.
''' </summary>
<Serializable()> _
Public Class ACCModeAlarms
    ''' <summary>
    ''' When True, HasAlarms reports no alarms whatever the flags hold.
    ''' </summary>
    Public IgoreAlarms As Boolean = False

#Region "variables"
    Private m_RTC As Boolean = False
    Private m_ETSensorCommFault As Boolean = False
    Private m_SSImaster As Boolean = False
    Private m_DataReset As Boolean = False
    Private m_NameChanged As Boolean = False
    Private m_FMUChanged As Boolean = False
    Private m_CyCleSoak As Boolean = False
    Private m_PumpPermissives As Boolean = False
    Private m_CustomManual As Boolean = False
    Private m_SetStationSize As Boolean = False
    Private m_SetDateTimeUnits As Boolean = False
    Private m_PinsReset As Boolean = False
    Private m_SetStartTimes As Boolean = False
    Private m_DialInOffItem As Boolean = False
    Private m_StagingWaterQueueIsFull As Boolean = False
    Private m_SystemInProgMode As Boolean = False
    Private m_ProgPause As Boolean = False
    Private m_ProgSuspend As Boolean = False
    ''' <summary>
    ''' m_PauseAllController and m_SuspendAllControllers are separate flags from m_ProgPause and
    ''' m_ProgSuspend. Each setter writes only its own field, so none of these four implies or
    ''' clears another.
    ''' </summary>
    Private m_PauseAllController As Boolean = False
    Private m_SuspendAllControllers As Boolean = False
    Private m_MuteActive As Boolean = False
    Private m_PumpStationOverload As Boolean = False
    Private m_ControllerIsIrrigating As Boolean = False
    Private m_SSGProgramChanged As Boolean = False
    Private m_FCPChanged As Boolean = False
    Private m_DecoderFailed As Boolean = False
    Private m_DecoderOutputModuleOverload As Boolean = False
    Private m_FlowSensorAlarm As Boolean = False
    Private m_TemperatureOutofRange As Boolean = False
    Private m_PowerOutage As Boolean = False
    Private m_ColdMemoryReset As Boolean = False
    Private m_RainShutDown As Boolean = False
    ''' <summary>
    ''' Because the class is marked Serializable, formatter serialization stores these private
    ''' fields by name. Renaming one means a stream carrying the old name no longer restores into
    ''' it.
    ''' </summary>
    Private m_StationSizeIsZero As Boolean = False
    ''' <summary>
    ''' HasAlarms reads Controller.ModeAlarms rather than this instance, so this must be set, and
    ''' the flags checked are those of that controller's ModeAlarms. With formatter serialization
    ''' this field is serialized along with the flags.
    ''' </summary>
    Public Controller As ACCController
#End Region

#Region "properties"


    ''' <summary>
    ''' Backed by m_RTC.
    ''' </summary>
    Public Overloads Property RTCFault() As Boolean
        Get
            ' The getter only returns the stored field. HasAlarms calls every getter through
            ' reflection, so a getter that threw or changed state would do so on each HasAlarms
            ' call.
            Return m_RTC
        End Get
        Set(ByVal Value As Boolean)
            m_RTC = Value
        End Set
    End Property
    ''' <summary>
    ''' Like every property here, it takes no parameters. HasAlarms passes Nothing as the index
    ''' arguments to GetValue, which would throw TargetParameterCountException for an indexed
    ''' property.
    ''' </summary>
    Public Overloads Property ETSensorCommFault() As Boolean
        Get
            Return m_ETSensorCommFault
        End Get
        Set(ByVal Value As Boolean)
            m_ETSensorCommFault = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_SSImaster.
    ''' </summary>
    Public Overloads Property SensorDecoderAlarmPollingStatusChanged() As Boolean
        Get
            Return m_SSImaster
        End Get
        Set(ByVal Value As Boolean)
            m_SSImaster = Value
        End Set
    End Property
    Public Overloads Property HistoricalDataReset() As Boolean
        Get
            Return m_DataReset
        End Get
        Set(ByVal Value As Boolean)
            m_DataReset = Value
        End Set
    End Property
    Public Overloads Property NamesChanged() As Boolean
        Get
            Return m_NameChanged
        End Get
        Set(ByVal Value As Boolean)
            m_NameChanged = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_FMUChanged.
    ''' </summary>
    Public Overloads Property FlowPropertyChanged() As Boolean
        Get
            Return m_FMUChanged
        End Get
        Set(ByVal Value As Boolean)
            m_FMUChanged = Value
        End Set
    End Property
    Public Overloads Property CycleSoakChanged() As Boolean
        Get
            Return m_CyCleSoak
        End Get
        Set(ByVal Value As Boolean)
            m_CyCleSoak = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes m_PumpPermissives. The field and property names differ, so tracing this
    ''' flag means searching for both names.
    ''' </summary>
    Public Overloads Property PumpSettingsChanged() As Boolean
        Get
            Return m_PumpPermissives
        End Get
        Set(ByVal Value As Boolean)
            m_PumpPermissives = Value
        End Set
    End Property
    Public Overloads Property CustomManualChanged() As Boolean
        Get
            Return m_CustomManual
        End Get
        Set(ByVal Value As Boolean)
            m_CustomManual = Value
        End Set
    End Property
    ''' <summary>
    ''' StationSizeChanged (m_SetStationSize) and StationSizeZero (m_StationSizeIsZero) are
    ''' independent flags, and setting one leaves the other as it was.
    ''' </summary>
    Public Overloads Property StationSizeChanged() As Boolean
        Get
            Return m_SetStationSize
        End Get
        Set(ByVal Value As Boolean)
            m_SetStationSize = Value
        End Set
    End Property
    Public Overloads Property DateTimeUnitsChanged() As Boolean
        Get
            Return m_SetDateTimeUnits
        End Get
        Set(ByVal Value As Boolean)
            m_SetDateTimeUnits = Value
        End Set
    End Property
    Public Overloads Property PinsReset() As Boolean
        Get
            Return m_PinsReset
        End Get
        Set(ByVal Value As Boolean)
            m_PinsReset = Value
        End Set
    End Property
    Public Overloads Property StartTimeOptionChanged() As Boolean
        Get
            Return m_SetStartTimes
        End Get
        Set(ByVal Value As Boolean)
            m_SetStartTimes = Value
        End Set
    End Property
    ''' <summary>
    ''' Treats every public property of this class as an alarm flag. Public fields such as
    ''' IgoreAlarms and Controller are not properties and are not checked. A property added here is
    ''' counted as well, and its value must compare with True.
    ''' </summary>
    Public Function HasAlarms() As Boolean
        ' This check comes first, so when IgoreAlarms is True neither Controller nor its
        ' ModeAlarms is read and a Nothing Controller causes no error. The flags are not cleared,
        ' only ignored.
        If IgoreAlarms Then Return False
        ' GetProperties with no arguments returns the public properties of the runtime type of
        ' Controller.ModeAlarms. A Nothing Controller or a Nothing ModeAlarms raises
        ' NullReferenceException here. The order of the returned properties does not matter,
        ' because any True value ends the loop with the same answer.
        Dim thisPL As System.Reflection.PropertyInfo() = Me.Controller.ModeAlarms.GetType.GetProperties

        Dim statusName As String
        Dim statusValue As Object
        ' Worked example: with IgoreAlarms False and only PowerOutage set, every other property
        ' yields False and PowerOutage yields True, so the function returns True wherever
        ' PowerOutage falls in the order.
        For Each pi As System.Reflection.PropertyInfo In thisPL
            statusName = pi.Name
            ' Controller.ModeAlarms is read again on each pass. Counting the GetType read above,
            ' it is fetched up to 34 times per call when all 33 flags are False.
            statusValue = pi.GetValue(Me.Controller.ModeAlarms, Nothing)
            ' Late-bound comparison of the boxed value with True. The first set flag ends the
            ' search.
            If statusValue = True Then Return True
        Next
        ' Reached only when IgoreAlarms is False and every property read False. An example is a
        ' fresh instance whose Controller.ModeAlarms has had no flag set.
        Return False
    End Function
    ''' <summary>
    ''' This property and those after it are declared below HasAlarms, but GetProperties still
    ''' returns them, since reflection does not depend on where a member sits in the source.
    ''' </summary>
    Public Overloads Property DialInOffPosition() As Boolean
        Get
            Return m_DialInOffItem
        End Get
        Set(ByVal Value As Boolean)
            m_DialInOffItem = Value
        End Set
    End Property
    ''' <summary>
    ''' VB is case-insensitive, but reflection keeps the declared spelling, so pi.Name in HasAlarms
    ''' is StagingWaterQueueISFull rather than the field's casing.
    ''' </summary>
    Public Overloads Property StagingWaterQueueISFull() As Boolean
        Get
            Return m_StagingWaterQueueIsFull
        End Get
        Set(ByVal Value As Boolean)
            m_StagingWaterQueueIsFull = Value
        End Set
    End Property
    Public Overloads Property SystemMode() As Boolean
        Get
            Return m_SystemInProgMode
        End Get
        Set(ByVal Value As Boolean)
            m_SystemInProgMode = Value
        End Set
    End Property
    Public Overloads Property ProgramPauseMode() As Boolean
        Get
            Return m_ProgPause
        End Get
        Set(ByVal Value As Boolean)
            m_ProgPause = Value
        End Set
    End Property
    Public Overloads Property ProgramSuspendMode() As Boolean
        Get
            Return m_ProgSuspend
        End Get
        Set(ByVal Value As Boolean)
            m_ProgSuspend = Value
        End Set
    End Property
    Public Overloads Property ControllerPauseMode() As Boolean
        Get
            Return m_PauseAllController
        End Get
        Set(ByVal Value As Boolean)
            m_PauseAllController = Value
        End Set
    End Property
    Public Overloads Property ControllerSuspendMode() As Boolean
        Get
            Return m_SuspendAllControllers
        End Get
        Set(ByVal Value As Boolean)
            m_SuspendAllControllers = Value
        End Set
    End Property
    ''' <summary>
    ''' HasAlarms counts MuteActive exactly like a fault flag, so muting alone makes HasAlarms
    ''' return True unless IgoreAlarms is set.
    ''' </summary>
    Public Overloads Property MuteActive() As Boolean
        Get
            Return m_MuteActive
        End Get
        Set(ByVal Value As Boolean)
            m_MuteActive = Value
        End Set
    End Property
    Public Overloads Property PumpStationOverload() As Boolean
        Get
            Return m_PumpStationOverload
        End Get
        Set(ByVal Value As Boolean)
            m_PumpStationOverload = Value
        End Set
    End Property
    ''' <summary>
    ''' Likewise, a controller marked as irrigating with no other flag set makes HasAlarms return
    ''' True. A caller that wants only fault flags has to read the individual properties.
    ''' </summary>
    Public Overloads Property ControllerIsIrrigating() As Boolean
        Get
            Return m_ControllerIsIrrigating
        End Get
        Set(ByVal Value As Boolean)
            m_ControllerIsIrrigating = Value
        End Set
    End Property
    Public Overloads Property SSGProgrammingChanged() As Boolean
        Get
            Return m_SSGProgramChanged
        End Get
        Set(ByVal Value As Boolean)
            m_SSGProgramChanged = Value
        End Set
    End Property
    Public Overloads Property FCPChanged() As Boolean
        Get
            Return m_FCPChanged
        End Get
        Set(ByVal Value As Boolean)
            m_FCPChanged = Value
        End Set
    End Property
    Public Overloads Property DecoderFailed() As Boolean
        Get
            Return m_DecoderFailed
        End Get
        Set(ByVal Value As Boolean)
            m_DecoderFailed = Value
        End Set
    End Property
    Public Overloads Property DecoderOutputModuleOverload() As Boolean
        Get
            Return m_DecoderOutputModuleOverload
        End Get
        Set(ByVal Value As Boolean)
            m_DecoderOutputModuleOverload = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_FlowSensorAlarm.
    ''' </summary>
    Public Overloads Property SensorAlarm() As Boolean
        Get
            Return m_FlowSensorAlarm
        End Get
        Set(ByVal Value As Boolean)
            m_FlowSensorAlarm = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by m_TemperatureOutofRange; no other member reads or writes that field.
    ''' </summary>
    Public Overloads Property FlowAlarm() As Boolean
        Get
            Return m_TemperatureOutofRange
        End Get
        Set(ByVal Value As Boolean)
            m_TemperatureOutofRange = Value
        End Set
    End Property
    ''' <summary>
    ''' PowerOutage, ColdMemoryReset and RainShutdown follow the same get/set shape. Only their
    ''' setters write the fields, so their values come from callers or from deserialization.
    ''' </summary>
    Public Overloads Property PowerOutage() As Boolean
        Get
            Return m_PowerOutage
        End Get
        Set(ByVal Value As Boolean)
            m_PowerOutage = Value
        End Set
    End Property
    Public Overloads Property ColdMemoryReset() As Boolean
        Get
            Return m_ColdMemoryReset
        End Get
        Set(ByVal Value As Boolean)
            m_ColdMemoryReset = Value
        End Set
    End Property
    Public Overloads Property RainShutdown() As Boolean
        Get
            Return m_RainShutDown
        End Get
        Set(ByVal Value As Boolean)
            m_RainShutDown = Value
        End Set
    End Property
    Public Overloads Property StationSizeZero() As Boolean
        Get
            Return m_StationSizeIsZero
        End Get
        Set(ByVal Value As Boolean)
            m_StationSizeIsZero = Value
        End Set
    End Property
#End Region

#Region "methods"
    ''' <summary>
    ''' Controller is left Nothing here. The owner must assign it before HasAlarms is called, unless
    ''' IgoreAlarms is True.
    ''' </summary>
    Public Sub New()

    End Sub


#End Region

End Class
End Namespace
