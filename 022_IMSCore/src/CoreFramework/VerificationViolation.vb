' Holds records and collections for verification violations, event-log decode options and station
' alarm log items. VerificationViolation carries a level, a type, start and end times, an entity
' name and a device reference, and VerificationViolations keeps only such records, dropping
' anything else passed to Add or AddRange. EventLogEntryDecodeOptions takes one alarm, station or
' system event-log entry in its constructor and picks the matching private decode overload by
' runtime type. That overload turns the entry's Description code, and for some codes the station
' number or reason, into read-only flags: which fields to ignore, a runtime flag, and what kind of
' address the entry carries. ACCStationLogItems is a list of ACCStationLogItem records that builds
' items from raw alarm fields and removes only items marked for deletion.
Imports System.Collections
Imports System.Collections.generic
Imports System
Imports DraraRen.DraraRenlib
Imports L337Toolkit
Imports SMGraphicObjects.DynamicObjects
Imports GenericCommManager.mdlDeclarations
Imports AccServerCore.AccCoreFramework
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    ''' <summary>
    ''' Plain serializable record of one verification violation. It does no validation, so any enum
    ''' values and any pair of times, even a start later than the end, are stored as given.
    ''' </summary>
    <Serializable()> Public Class VerificationViolation

        Private mviolationlevel As ViolationLevel_e
        Private mviolationtype As ViolationType_e
        Private mviolationstart As System.DateTime
        Private mviolationend As System.DateTime
        ''' <summary>
        ''' Marked NonSerialized, so the device reference is left out of the serialized form; a copy
        ''' restored from a stream has ObjectRef as Nothing while the other fields come back.
        ''' </summary>
        <NonSerialized()> Private mobjref As ISystemDevice
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so a new record returns an empty
        ''' EntityName until one is set.
        ''' </summary>
        Private mentityname As String = ("")

        ''' <summary>
        ''' Passes the device reference through unchanged in both directions; Nothing is accepted
        ''' and nothing ties it to EntityName.
        ''' </summary>
        Public Property ObjectRef() As ISystemDevice
            Get
                Return mobjref
            End Get
            Set(ByVal Value As ISystemDevice)
                mobjref = Value
            End Set
        End Property


        Public Property EntityName() As String
            Get
                Return mentityname
            End Get
            Set(ByVal Value As String)
                mentityname = Value
            End Set
        End Property

        ''' <summary>
        ''' Level and type are stored exactly as assigned; a record that never had them set returns
        ''' the zero value of each enum.
        ''' </summary>
        Public Property ViolationLevel() As ViolationLevel_e
            Get
                Return mviolationlevel
            End Get
            Set(ByVal Value As ViolationLevel_e)
                mviolationlevel = Value
            End Set
        End Property

        Public Property ViolationType() As ViolationType_e
            Get
                Return mviolationtype
            End Get
            Set(ByVal Value As ViolationType_e)
                mviolationtype = Value
            End Set
        End Property

        ''' <summary>
        ''' Until set this returns DateTime.MinValue, the default for a DateTime field, so callers
        ''' cannot tell a start that was never set from a real minimum time.
        ''' </summary>
        Public Property ViolationStart() As System.DateTime
            Get
                Return mviolationstart
            End Get
            Set(ByVal Value As System.DateTime)
                mviolationstart = Value
            End Set
        End Property

        ''' <summary>
        ''' Like ViolationStart, this is DateTime.MinValue until set, and nothing checks it against
        ''' ViolationStart.
        ''' </summary>
        Public Property ViolationEnd() As System.DateTime
            Get
                Return mviolationend
            End Get
            Set(ByVal Value As System.DateTime)
                mviolationend = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Collection over CollectionBase that accepts only VerificationViolation objects through Add
    ''' and AddRange. Items go straight into InnerList, so these methods do not raise
    ''' CollectionBase's OnInsert or OnValidate hooks.
    ''' </summary>
    <Serializable()> Public Class VerificationViolations
        Inherits CollectionBase
        ''' <summary>
        ''' Receives exceptions caught in Add and AddRange; NonSerialized keeps it out of the
        ''' collection's serialized state.
        ''' </summary>
        <NonSerialized()> Private ExceptionHandler As New UnexpectedExceptionHandler("IMMSSystem")
        ''' <summary>
        ''' Takes Object so any collection element can be passed. Anything that is not a
        ''' VerificationViolation, including Nothing (TypeOf on Nothing is False), is dropped
        ''' without error. Duplicates are not checked, so the same instance can be added twice.
        ''' </summary>
        Public Overloads Sub Add(ByVal obj As Object)
            Try
                If TypeOf (obj) Is VerificationViolation Then
                    Me.InnerList.Add(obj)
                End If
            Catch ex As Exception
                ' An error during the add goes to the handler instead of propagating to the
                ' caller.
                ExceptionHandler.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Adds each element of icol in enumeration order through Add, so the same type filter
        ''' applies. For example, a collection holding two violations and a string adds the two
        ''' violations and skips the string.
        ''' </summary>
        Public Sub AddRange(ByVal icol As ICollection)
            Try
                Dim itm As Object
                ' If icol is Nothing, For Each throws here and the exception goes to the handler
                ' with the list unchanged. If enumeration fails partway, items already added stay
                ' in the list.
                For Each itm In icol
                    Me.Add(itm)
                Next
            Catch ex As Exception
                ExceptionHandler.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Indexer over InnerList. An index outside 0 to Count-1 throws
        ''' ArgumentOutOfRangeException, which is not caught here.
        ''' </summary>
        Default Public Property Item(ByVal iindex As Integer) As VerificationViolation
            Get
                Return CType(Me.InnerList(iindex), VerificationViolation)
            End Get
            Set(ByVal Value As VerificationViolation)
                ' The setter writes straight to InnerList without the type filter that Add
                ' applies, so it can place Nothing at the given position.
                Me.InnerList(iindex) = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Maps one event-log entry to decode options. These say whether to ignore the station address,
    ''' the program and the reason, give a runtime flag, and name the AddressType of the entry. All
    ''' values are fixed once the constructor has run, because the class exposes only read-only
    ''' properties.
    ''' </summary>
    Public Class EventLogEntryDecodeOptions

        ''' <summary>
        ''' The defaults are every flag False and AddressType NotApplicable. A description code with
        ''' no Case branch leaves these defaults in place.
        ''' </summary>
        Private mignorestaadd As Boolean = False
        Private mignoreprogram As Boolean = False
        Private mignorereason As Boolean = False
        Private mincluderuntime As Boolean = False
        Private mAddressType As AddressType = AddressType.NotApplicable
        ''' <summary>
        ''' Holds the entry passed to the constructor only when it is one of the three supported log
        ''' types; otherwise it stays Nothing.
        ''' </summary>
        Private mitem As Object
        ''' <summary>
        ''' Set True at the end of a decode overload once its Select Case finishes without an
        ''' exception. It stays False for unsupported input or if decoding throws.
        ''' </summary>
        Private mbisinitialized As Boolean

        ''' <summary>
        ''' True means a decode ran, not that the description matched a known code: an unknown code
        ''' still sets this and keeps all the defaults.
        ''' </summary>
        Public ReadOnly Property IsInitialized() As Boolean
            Get
                Return mbisinitialized
            End Get
        End Property

        ''' <summary>
        ''' True means the station address of the entry is to be ignored. Every system code and some
        ''' alarm codes set it.
        ''' </summary>
        Public ReadOnly Property Ignore_StaAdd() As Boolean
            Get
                Return mignorestaadd
            End Get
        End Property

        ''' <summary>
        ''' True means the program field is to be ignored. This is the flag that varies most among
        ''' the system codes.
        ''' </summary>
        Public ReadOnly Property Ignore_Program() As Boolean
            Get
                Return mignoreprogram
            End Get
        End Property

        ''' <summary>
        ''' True for every station code except ControllerLockout, for every system code, and for the
        ''' remote bypass activation and deactivation alarms.
        ''' </summary>
        Public ReadOnly Property Ignore_Reason() As Boolean
            Get
                Return mignorereason
            End Get
        End Property

        Public ReadOnly Property Ignore_Runtime() As Boolean
            Get
                ' Returns the runtime flag that each decode branch sets. It is True for every
                ' alarm code and most system codes, and False for every station code.
                Return mincluderuntime
            End Get
        End Property

        ''' <summary>
        ''' NotApplicable unless a decode branch picks a specific address kind such as Station, PMV,
        ''' Sensor or ADM.
        ''' </summary>
        Public ReadOnly Property AddressType() As AddressType
            Get
                Return mAddressType
            End Get
        End Property

        ''' <summary>
        ''' Accepts Object so callers can pass any of the three log entry types. The TypeOf chain
        ''' keeps only those, and InitializeEventLogItems then dispatches on the stored value.
        ''' </summary>
        Public Sub New(ByVal obj As Object)
            ' Exceptions from the checks or from decoding are swallowed, so construction never
            ' throws. The object keeps whatever flags were set before any failure.
            Try
                If TypeOf (obj) Is structAlarmEventLog Then
                    mitem = obj
                ElseIf TypeOf (obj) Is structStationEventLog Then
                    mitem = obj
                ElseIf TypeOf (obj) Is structSystemEventLog Then
                    mitem = obj
                End If
                ' Runs even when obj was not a supported type. mitem is then Nothing and the
                ' dispatcher does nothing, leaving IsInitialized False.
                InitializeEventLogItems()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the overload by the runtime type of mitem. The explicit CType selects the
        ''' strongly typed overload at compile time instead of leaving it to late binding.
        ''' </summary>
        Private Sub InitializeEventLogItems()
            ' Empty branch: there is nothing to decode when the constructor rejected the input.
            If mitem Is Nothing Then
            ElseIf TypeOf (mitem) Is structAlarmEventLog Then
                InitializeEventLogItems(CType(mitem, structAlarmEventLog))
            ElseIf TypeOf (mitem) Is structStationEventLog Then
                InitializeEventLogItems(CType(mitem, structStationEventLog))
            ElseIf TypeOf (mitem) Is structSystemEventLog Then
                InitializeEventLogItems(CType(mitem, structSystemEventLog))
            End If
        End Sub

        ''' <summary>
        ''' Decodes an alarm entry from its Description code. Every alarm branch sets the runtime
        ''' flag True, and only two codes look at a second field, StationNo or Reason.
        ''' </summary>
        Private Sub InitializeEventLogItems(ByVal item As structAlarmEventLog)
            Try

                ' A Description not listed below falls through with all defaults and still marks
                ' the object initialized.
                Select Case item.Description
                    Case enumAlarmEventLog.SystemFault
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.Sensor
                    Case enumAlarmEventLog.SystemFaultCleared
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        ' Address kind comes from the station number. For example, StationNo 12
                        ' gives Station, 241 gives PMV, 244 gives StationDelay and 245 gives
                        ' CustManDelay. Numbers in no listed range, such as 99, 242 or 243, keep
                        ' the default NotApplicable.
                        Select Case item.StationNo
                            Case 0 To 98
                                mAddressType = AddressType.Station
                            Case 240 To 241
                                mAddressType = AddressType.PMV
                            Case 244
                                mAddressType = AddressType.StationDelay
                            Case 245
                                mAddressType = AddressType.CustManDelay
                        End Select
                    ' Remote bypass activation and deactivation set all three ignore flags True
                    ' and use no address kind.
                    Case enumAlarmEventLog.RemoteBypassActivated
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumAlarmEventLog.RemoteBypassDeactivated
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    ' The expiry codes keep the station address and reason but ignore the program.
                    ' Their address kind differs: ADM for a remote bypass, PMV for a PMX bypass,
                    ' and Station for a local bypass (LocalBypassExpired below).
                    Case enumAlarmEventLog.RemoteBypassExpired
                        mignorestaadd = False
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.ADM
                    Case enumAlarmEventLog.PmxBypassExpired
                        mignorestaadd = False
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.PMV
                    ' Local bypass activation and deactivation keep every field. The PMX variant
                    ' differs only in using PMV as the address kind.
                    Case enumAlarmEventLog.LocalBypassActivated
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.Station
                    Case enumAlarmEventLog.LocalPmxBypassActivated
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.PMV
                    Case enumAlarmEventLog.LocalBypassDeactivated
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.Station
                    ' The station-address flag and the address kind depend on Reason. A reason of
                    ' Delay ignores the station address and uses NotApplicable; any other reason
                    ' keeps it and treats the address as a Sensor.
                    Case enumAlarmEventLog.LocalBypassAutoTerminated
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        If item.Reason <> enumAlarmReason.Delay Then
                            mignorestaadd = False
                            mAddressType = AddressType.Sensor
                        Else
                            mignorestaadd = True
                            mAddressType = AddressType.NotApplicable
                        End If
                    ' The customer modifier codes all ignore the station address, keep the reason
                    ' and use NotApplicable. Only CustomerModifierAdded keeps the program field;
                    ' deleted, deactivated and activated ignore it.
                    Case enumAlarmEventLog.CustomerModifierDeleted
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumAlarmEventLog.LocalBypassExpired
                        mignorestaadd = False
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.Station
                    Case enumAlarmEventLog.CustomerModifierAdded
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumAlarmEventLog.CustomerModifierDeactivated
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumAlarmEventLog.CustomerModifierActivated
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = False
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                End Select
                ' Reached only if no exception occurred above.
                mbisinitialized = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Decodes a station entry. Every matched code keeps the station address and the program,
        ''' and all but ControllerLockout ignore the reason. Most codes pick the address kind from
        ''' the station number with the same 240 threshold.
        ''' </summary>
        Private Sub InitializeEventLogItems(ByVal item As structStationEventLog)
            Try
                Select Case item.Description
                    ' This branch does not assign the runtime flag, so it keeps the False default
                    ' from construction, the same value the other station branches set explicitly.
                    Case enumStationEventLog.ControllerLockout
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = False
                        mAddressType = AddressType.Station
                    Case enumStationEventLog.UnLockDown
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        ' Station numbers 240 and above are treated as PMV addresses and lower
                        ' numbers as Station. For example, 239 gives Station, while 240 or 255
                        ' gives PMV. The same test repeats in most branches below.
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.Lockdown
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.Drop_Default
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.Drop_Local
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.Drop_Custom
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.Drop_Timeout
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    ' Unlike most station codes, Drop_MMS always uses Station with no
                    ' station-number test. NoLocalData and StartOfTheFlasherPlan do the same.
                    Case enumStationEventLog.Drop_MMS
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.Station
                    Case enumStationEventLog.DefaultPlanChange
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.NoLocalData
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.Station
                    Case enumStationEventLog.AlternatePlan
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.LostOscillatorLock
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.OscillatorLockAcquired
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    Case enumStationEventLog.TypeChange

                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        If item.Station >= 240 Then
                            mAddressType = AddressType.PMV
                        Else
                            mAddressType = AddressType.Station
                        End If
                    ' Last station branch. A Description matched by none of these Cases keeps the
                    ' defaults (all False, NotApplicable) and is still marked initialized.
                    Case enumStationEventLog.StartOfTheFlasherPlan
                        mignorestaadd = False
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.Station
                End Select
                ' Skipped if any step above throws; the empty Catch then leaves IsInitialized
                ' False.
                mbisinitialized = True
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Decodes a system entry. Every system code ignores the station address and the reason and
        ''' uses NotApplicable, so the branches differ only in the program and runtime flags.
        ''' </summary>
        Private Sub InitializeEventLogItems(ByVal item As structSystemEventLog)
            Try
                Select Case item.Description
                    ' Most system codes, this one included, ignore all three fields and set the
                    ' runtime flag True.
                    Case enumSystemEventLog.Err_01_FlashDownloadCorruptfile_Comp
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    ' One of three codes that keep the program field while still setting the
                    ' runtime flag True; Err_32 and Err_34 below follow the same pattern.
                    Case enumSystemEventLog.Err_02_FlashDownloadNoCorruptFile_Incomp
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_03_PowerFailure_StartProgram
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_04_PowerFailure_Shutdown
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_05_ControllerResetWatchdogtimeout
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_06_TimeCorrectionLostVerification
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_07_InternalHighTemp
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_08_UnauthAccessDetected
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_09_RAMChecksumFailure_Dynamic
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_10_RAMChecksumFailure_Static
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_11_BatteryFailure
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_12_BatteryWarningLevel
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_13_BatteryOK
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_14_FCMInternalError
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_15_FCMGeneratedError
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_16_FCMNoCurrentTime
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_17_FCMNoConfigurationData
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_18_OSMNoDiskSpace
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_19_OSMCanNotWriteArchiveFile
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_20_OSMArchiveFileCorrupt
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_21_FCMCheckTableRequestCommand
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_22_OSMInvalidSystemMemoryRequest
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_23_OSMUnexpectedScreenSelect
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_24_OSMINVALIDMSGSVGSensor
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_25_OSMSensorSelectedforCurrentScreen
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_26_OSMInvalidSensorPickedfromMap
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_27_OSMNotEnoughDisplayMemory
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_28_OSMInvalidStationMsgtoFND
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_29_OSMInvalidStationMsgSequence
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_30_FCMCheckTableNunber
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    ' Achv_ codes are decoded the same way as the Err_ codes around them: all
                    ' fields ignored and the runtime flag True.
                    Case enumSystemEventLog.Achv_01_FlashDownload_Comp
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_31_FlashDownloadIncomplete
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    ' Same pattern as Err_02: the program is kept and the runtime flag is True.
                    Case enumSystemEventLog.Err_32_SMNoTCPConnection
                        mignoreprogram = False
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_33_SMInvalidMessageToIPC
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_34_ECMINVALIDMSGETHLINK
                        mignoreprogram = False
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Achv_02_SMMsgETHLinkFromNODER
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_36_SMInvalidMsgETHLinktoNODER
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_37_LCMInvalidMsgLCMtoFCM
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_38_LCMInvalidMsgLCMtoSM
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_39_LCMInvalidMsgLCMFromSM
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_40_LCMInvalidMsgLCMToLoop
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_41_LCMInvalidMsgLCMFromLoop
                        mignoreprogram = True
                        mignorestaadd = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    ' Driveway control codes 42, 43, 44 and 46 keep the program field and are the
                    ' only system codes that set the runtime flag False. Code 45, between them,
                    ' ignores everything and sets the flag True.
                    Case enumSystemEventLog.Err_42_DrivewayControlCanNotActivateOutput
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_43_DrivewayControlKeypadCanNotTalk
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_44_DrivewayControlInputArrayFailure
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.NotApplicable
                    ' Unlike its driveway neighbours, this code ignores the program field and sets
                    ' the runtime flag True.
                    Case enumSystemEventLog.Err_45_DrivewayControlDatabaseNotDownloaded
                        mignorestaadd = True
                        mignoreprogram = True
                        mignorereason = True
                        mincluderuntime = True
                        mAddressType = AddressType.NotApplicable
                    Case enumSystemEventLog.Err_46_DrivewayControlConfigurationFileCorrupt
                        mignorestaadd = True
                        mignoreprogram = False
                        mignorereason = True
                        mincluderuntime = False
                        mAddressType = AddressType.NotApplicable
                End Select
                ' As in the other overloads, an unmatched code still reaches here and is flagged
                ' initialized with default values.
                mbisinitialized = True
            Catch ex As Exception
            End Try
        End Sub
    End Class


    ''' <summary>
    ''' Alarm record built on AlarmACC with one added Processed flag.
    ''' </summary>
    Public Class ACCStationLogItem
        Inherits AlarmACC

        ''' <summary>
        ''' False on every newly created item until a caller sets Processed.
        ''' </summary>
        Private mbprocessed As Boolean
        Public Property Processed() As Boolean
            Get
                Return mbprocessed
            End Get
            Set(ByVal Value As Boolean)
                mbprocessed = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' List of station log items with a Remove that respects deletion marks and an Add that builds
    ''' an item from raw alarm fields.
    ''' </summary>
    Public Class ACCStationLogItems
        Inherits List(Of ACCStationLogItem)

        ''' <summary>
        ''' Takes Object and reads DataStatus through late binding, so any object that exposes
        ''' DataStatus is accepted. An item marked Mark_Transaction_Deletion is removed; any other
        ''' item stays in the list with its DataStatus reset to Normal.
        ''' </summary>
        Public Overloads Sub Remove(ByVal obj As Object)
            ' Errors are swallowed and the list is left as it was. Examples are obj being Nothing
            ' or obj having no DataStatus member.
            Try
                If obj.DataStatus = DataStatus_e.Mark_Transaction_Deletion Then
                    ' Removes only the first matching occurrence, and an item that is not in the
                    ' list leaves the list unchanged.
                    MyBase.Remove(obj)
                Else
                    obj.DataStatus = DataStatus_e.Normal
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds a new item from the given fields, appends it to the end of the list and returns
        ''' it so the caller can keep working with it. No duplicate check is made on AlarmID or
        ''' LocalID.
        ''' </summary>
        Public Overloads Function Add(ByVal AlarmID As Long, ByVal LocalID As Long, _
                                      ByVal ctlr As ControllerBase, ByVal AlarmType As Long, ByVal AlarmDate As String, _
                                      ByVal StartTime As String, ByVal Duration As Long, _
                                      ByVal CompleteFlag As Boolean, ByVal NotReadFlag As Boolean) As ACCStationLogItem
            ' Processed starts False on each new item.
            Dim itm As New ACCStationLogItem
            itm.AlarmID = AlarmID
            itm.LocalID = LocalID
            itm.Controller = ctlr
            itm.AlarmType = AlarmType
            itm.AlarmDate = AlarmDate
            itm.StartTime = StartTime
            itm.Duration = Duration
            itm.CompleteFlag = CompleteFlag
            itm.NotReadFlag = NotReadFlag
            ' itm is an ACCStationLogItem, so this resolves to the base List.Add rather than back
            ' to this overload.
            Me.Add(itm)
            Return itm
        End Function


    End Class
End Namespace
