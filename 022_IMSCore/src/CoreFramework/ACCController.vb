' Keeps one ACC-family controller's configuration in memory: stations, station groups (SSGs),
' programs with station and SSG runtimes, custom manuals, sensors, flow meter, contact lines and
' PMV settings. It also holds retrieval-time data such as flow totals, archived flow points and
' the last retrieved globals. Setting ControllerType picks the rules object, and ToggleACCType
' switches between the plain and decoder types by growing or trimming the station list. The plain
' CreateDefault... builders draw new IDs from the counters in Site.System and advance them, while
' the _RETRIEVE builders create the same shapes without IDs. Several setters mark DataStatus
' Updated and raise Send flags only when neither IsInitializing nor LoadStatusManager.IsLoading is
' set. ResetSyncFlags raises every Send flag at once.
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports ControllerEmulation.IMMSControllerRules
Imports AccServerCore.AccCoreFramework
Imports System.Data.SqlClient


Namespace CoreFramework


#Region "Controllers"

    <Serializable()> Public Class ACCController
        Inherits ControllerBase

        Private _accSensors As ACCSensors
        ''' <summary>
        ''' Backing list for CustomManualList. It starts empty, and the
        ''' CreateDefault...CustomManuals methods clear and refill it with four entries.
        ''' </summary>
        Private _cms As New CustomManuals
        ''' <summary>
        ''' Backing list for SSGList. It starts empty until CreateDefaultSSGs fills it with twenty
        ''' groups.
        ''' </summary>
        Private _ssgs As New SSGs
        ''' <summary>
        ''' Assigned by the ControllerType setter. The Rules property does not read this field; it
        ''' builds its own object from ControllerType on each call.
        ''' </summary>
        Private _Rules As IControllerRules
        Private _pmv1SettingType As IMMSEnums.ACCPMVSettingType_e
        Private _pmv2SettingType As IMMSEnums.ACCPMVSettingType_e
        Private _pmv1LoctType As SensorLocationType
        Private _pmv2LocType As SensorLocationType
        Private _controllerType As IMMSEnums.ControllerType_e
        ''' <summary>
        ''' Held as Object and cast back to ACCModeAlarms by the ModeAlarms getter. Being
        ''' NonSerialized, it is Nothing after deserialization, which IsOff checks for.
        ''' </summary>
        <NonSerialized()> Private _modeAlarms As Object
        <NonSerialized()> Private _synchStatus As ControllerSynchStatus
        Private _contactInfo(3) As String
        Private _pmvObjects As PMVObjects
        Private _retTime As DateTime
        ''' <summary>
        ''' Used only while a retrieval runs. Its initializer does not run on deserialization, so it
        ''' is Nothing afterward until it is assigned again.
        ''' </summary>
        <NonSerialized()> Private _lastComStatusSnapshot As New ComStatusSnapShotForController
        Dim _strTrueStationsize As String
        Dim _blnMarkedFlowSummary As Boolean
        <NonSerialized()> Dim _achiveFlowPts As ControllerEmulation.SharedLib.ACCFlowDataPointsByDate
        ''' <summary>
        ''' Backs LastRetrievedGlobals. Because it is NonSerialized, a deserialized controller has
        ''' Nothing here, and IsOff guards against that before reading it.
        ''' </summary>
        <NonSerialized()> Dim _CurrentGlobals As New ControllerGlobalsWrapper
        ''' <summary>
        ''' Backs ProgrammableOffDays.
        ''' </summary>
        Private _numStas As Integer
        Private _htGlobals As Object
        ''' <summary>
        ''' Upper bound 7 gives eight slots (0 to 7), both here and in the other-day array below.
        ''' </summary>
        Private _floatFlowTotals(7) As Single
        Private _floatFlowTotalsOtherDay(7) As Single
        Private _intStationCount As Integer
        Private _blnLockFlowColumn As Boolean
        Private _blnUseDaylightSavings As Boolean
        Private _blnRetrieveSucceed As Boolean

        ''' <summary>
        ''' Hands the points to the SQL layer with the caller's connection string. If the insert
        ''' throws, the handler is called and the function falls through to its default result,
        ''' False.
        ''' </summary>
        Public Shared Function AddDetailFlowDataPoints(ByVal ctlr As ACCController, ByVal pts As ACCFlowDataPoints, ByVal connString As String) As Boolean
            Try
                Return IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCFlowPoints(ctlr, pts, connString)
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSsystem")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Opens a connection on the current application connection string for the duration of one
        ''' query. The Using block disposes the connection when the call returns or throws. On an
        ''' exception the caller gets Nothing.
        ''' </summary>
        Public Shared Function GetETAndRainTotalsForPeriod(ByVal ctlr As ACCController, ByVal stDate As DateTime, ByVal endDate As DateTime, ByVal repType As ETReportType) As DataTable
            Try
                Using mysqlConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Return IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetETandRainTotals(mysqlConnection, ctlr, stDate, endDate, repType)
                End Using
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSsystem")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as GetETAndRainTotalsForPeriod, but it returns individual ET data points
        ''' for the named field instead of period totals. The result is Nothing on failure.
        ''' </summary>
        Public Shared Function GetETDetailData(ByVal ctlr As ACCController, ByVal stDate As DateTime, ByVal endDate As DateTime, ByVal fieldName As String) As DataTable
            Try
                Using mysqlConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Return IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetETDataPoints(mysqlConnection, ctlr, stDate, endDate, fieldName)
                End Using
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSsystem")
                ueh.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' Reads the ET retrieval events for this controller in the date range through a
        ''' short-lived connection. Any exception is passed to the handler and the result is
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetETRetrievalEvents(ByVal ctlr As ACCController, ByVal stDate As DateTime, ByVal endDate As DateTime, ByVal fieldName As String) As DataTable
            Try
                Using mysqlConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Return IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetETRetrievalEventsByController(mysqlConnection, ctlr, stDate, endDate, fieldName)
                End Using
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSsystem")
                ueh.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' Returns the temperature highs and lows grouped by repType. Like the other report
        ''' readers, it gives Nothing when the query throws.
        ''' </summary>
        Public Shared Function GetTempHighsAndLowsForPeriod(ByVal ctlr As ACCController, ByVal stDate As DateTime, ByVal endDate As DateTime, ByVal repType As ETReportType) As DataTable
            Try
                Using mysqlConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Return IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetTempHighsAndLows(mysqlConnection, ctlr, stDate, endDate, repType)
                End Using
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSsystem")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Created with the controller, so it is never Nothing on a newly built instance.
        ''' </summary>
        Public Property CommandFailures As New CommandFailures

        Public Property ETSummary As ETSummaryData

        Public Property StationLevelFlowTotals As structFlowTotals

        Public Property SSGLevelFlowTotals As structFlowTotals

        Public Property CustomManualRetrieved() As Boolean

        Public Property RetrieveSucceed() As Boolean
            Get
                Return _blnRetrieveSucceed
            End Get
            Set(ByVal Value As Boolean)
                _blnRetrieveSucceed = Value
            End Set
        End Property

        ''' <summary>
        ''' Marks everything on the controller for resending: contact info, PMV settings, each
        ''' program's header, name and runtimes, the flow sensor, each SensorACC and its responses,
        ''' each station and each SSG. A Nothing controller is ignored, and sensors that are not
        ''' SensorACC are skipped.
        ''' </summary>
        Public Shared Sub ResetSyncFlags(ByVal ct As ACCController)
            Try

                If ct Is Nothing = False Then

                    ct.SendContactInfo = True
                    ct.SendPMVSettings = True
                    For Each p As ProgramBase In ct.ProgramsList
                        p.SendHeader = True
                        p.SendProgramName = True
                        p.SendRuntimes = True
                    Next
                    If ct.FlowMeter Is Nothing = False Then
                        ct.FlowMeter.SendFlowSensor = True
                    End If
                    ' ct is already typed as ACCController, so this block runs whenever ct is not
                    ' Nothing.
                    If TypeOf (ct) Is ACCController Then
                        For Each sn As Sensor In ct.Sensors
                            If TypeOf (sn) Is SensorACC Then
                                DirectCast(sn, SensorACC).SendSensor = True
                                For Each srs As ACCSensorResponse In DirectCast(sn, SensorACC).SensorResponses
                                    srs.SendSensorOperation = True
                                Next
                            End If
                        Next
                        For Each st As Station In ct.StationList
                            st.SendStationParameters = True
                        Next
                        For Each ssgItem As SSG In ct.SSGList
                            ssgItem.SendSSGParameters = True
                        Next

                    End If
                End If
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Stores the value in _numStas. DataStatus is marked Updated only outside initialization
        ''' and loading, and unlike the PMV setters no Send flag is raised.
        ''' </summary>
        Public Property ProgrammableOffDays() As Int32
            Get
                Return _numStas
            End Get
            Set(ByVal Value As Int32)
                _numStas = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property

        Public Property PortAddressMGR() As ACCDecoderPortAddressMGR

        Public Property FlowColumnLocked() As Boolean
            Get
                Return _blnLockFlowColumn
            End Get
            Set(ByVal Value As Boolean)
                _blnLockFlowColumn = Value
            End Set
        End Property

        ''' <summary>
        ''' Untyped holder; whatever is assigned is returned unchanged.
        ''' </summary>
        Public Property ControllerGlobals() As Object
            Get
                Return _htGlobals

            End Get
            Set(ByVal Value As Object)
                _htGlobals = Value
            End Set
        End Property

        Public Property StationCount() As Integer
            Get
                Return _intStationCount
            End Get
            Set(ByVal value As Integer)
                _intStationCount = value
            End Set
        End Property
        ''' <summary>
        ''' Backed by a NonSerialized field, so archived flow points do not survive serialization.
        ''' </summary>
        Public Property ArchivedFlowDetails() As ControllerEmulation.SharedLib.ACCFlowDataPointsByDate
            Get
                Return _achiveFlowPts
            End Get
            Set(ByVal value As ControllerEmulation.SharedLib.ACCFlowDataPointsByDate)
                _achiveFlowPts = value

            End Set
        End Property 'Flow totals retrieved from the history file. an array of floats

        ''' <summary>
        ''' The getter returns the stored array itself (the parentheses do not copy it), so a caller
        ''' that edits an element changes this controller's totals.
        ''' </summary>
        Public Property FlowTotals() As Single()
            Get
                Return (_floatFlowTotals)
            End Get
            Set(ByVal Value() As Single)
                _floatFlowTotals = Value
            End Set
        End Property

        ''' <summary>
        ''' Same sharing as FlowTotals: the getter returns the stored eight-slot array, and the
        ''' setter replaces it.
        ''' </summary>
        Public Property FlowTotalsOtherDay() As Single()
            Get
                Return _floatFlowTotalsOtherDay
            End Get
            Set(ByVal Value() As Single)
                _floatFlowTotalsOtherDay = Value
            End Set
        End Property

        Public Property MarkedForFlowSummary() As Boolean
            Get
                Return _blnMarkedFlowSummary
            End Get
            Set(ByVal Value As Boolean)
                _blnMarkedFlowSummary = Value
            End Set
        End Property


        ''' <summary>
        ''' Leaves _controllerType at its default and never runs the ControllerType setter, so
        ''' _Rules stays Nothing until ControllerType is assigned.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The type also picks the controller's rules. It is set as initializing: a new controller has no
        ''' site yet whose system a change would mark.
        ''' </summary>
        Public Sub New(ByVal ct As IMMSEnums.ControllerType_e)
            MyBase.New()
            Me.IsInitializing = True
            Me.ControllerType = ct
            ' Once the flag is cleared, later property changes go through the usual Updated
            ' marking.
            Me.IsInitializing = False
        End Sub


        Public Property TrueStationSize() As String
            Get
                Return _strTrueStationsize
            End Get
            Set(ByVal Value As String)
                _strTrueStationsize = Value
            End Set
        End Property

        ''' <summary>
        ''' Appends num new StationACC objects numbered after the existing ones. For example, with
        ''' 40 stations and num 3 it adds LocalIDs 41, 42 and 43, named with a padded number. No
        ''' StationID or runtimes are assigned. A zero or negative num adds nothing, and any
        ''' exception is swallowed silently.
        ''' </summary>
        Public Shared Sub AddStations_RETRIEVE(ByVal ctlr As ACCController, ByVal num As Integer, ByVal flowUnits As WaterFlowSetting_e)
            Try
                If num > 0 Then
                    Dim j As Integer = ctlr.StationList.Count + 1
                    Dim i As Integer
                    For i = 1 To num
                        Dim sta As Station = New StationACC()
                        sta.Controller = ctlr
                        ' The padding widens at 100. Station 99 becomes "STATION 99" and station
                        ' 100 becomes "STATION 100"; station 7 becomes "STATION 07".
                        If j < 100 Then
                            sta.Name = I18n.GetString("FRMA_STATION_871") & " " & Format(j, "00")
                            sta.SafeName = "STATION " & Format(j, "00")
                        Else
                            sta.Name = I18n.GetString("FRMA_STATION_871") & " " & Format(j, "000")
                            sta.SafeName = "STATION " & Format(j, "000")
                        End If
                        sta.WaterFlowUnit = flowUnits
                        sta.LocalID = j
                        ctlr.StationList.add(sta)
                        j = j + 1

                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Marks the controller Updated only when it is not initializing and no load is in
        ''' progress.
        ''' </summary>
        Public Property RetrievalTime() As DateTime
            Get
                Return _retTime
            End Get
            Set(ByVal Value As DateTime)
                _retTime = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property

        Public Property RetrievedController() As ACCControllerRetrieved

        ' only used during retrieval process...not persistent
        Public Property LastComStatusSnapshot() As ComStatusSnapShotForController
            Get
                Return _lastComStatusSnapshot
            End Get
            Set(ByVal Value As ComStatusSnapShotForController)
                _lastComStatusSnapshot = Value
            End Set
        End Property

        ''' <summary>
        ''' Acts on ctlr rather than Me. There is no Try block here, so exceptions, including
        ''' invalid casts while iterating programs, reach the caller. A Nothing sta returns at once.
        ''' </summary>
        Public Sub DeleteStationMember(ByVal ctlr As ACCController, ByVal ssgItem As SSG, ByVal sta As Object)
            If sta Is Nothing Then
                Exit Sub
            Else
                If TypeOf (sta) Is Station Then
                    Dim intIndex As Int16
                    ' The scan runs from the end so that RemoveAt does not shift entries that have
                    ' not been visited yet. Every entry that is the same object as sta is removed.
                    For intIndex = ctlr.StationList.Count To 1 Step -1
                        If ctlr.StationList(intIndex - 1) Is sta Then
                            ctlr.StationList.RemoveAt(intIndex - 1)
                        End If
                    Next
                    'remove station from program runtimes
                    For Each p As ACCProgram In ctlr.ProgramsList
                        ' Matching runtimes keep their place in each program but get Duration 0,
                        ' so runtime counts stay the same.
                        For intIndex = CType(p.Runtimes, Runtimes).Count To 1 Step -1
                            If CType(p.Runtimes, Runtimes)(intIndex - 1).StationDevice Is sta Then
                                CType(p.Runtimes, Runtimes)(intIndex - 1).Duration = 0
                            End If
                        Next
                    Next

                End If

                If TypeOf (sta) Is SSG Then
                    'Deleting station from an ssg
                    Dim intIndex As Int16
                    ' ssgItem must not be Nothing in this branch, since its SSGID is read for
                    ' every entry. Each SSG with that ID has sta removed from it.
                    For intIndex = CType(ctlr.SSGList, SSGs).Count To 1 Step -1
                        If CType(ctlr.SSGList, SSGs)(intIndex - 1).SSGID = ssgItem.SSGID Then
                            'remove station from ssg

                            CType(ctlr.SSGList, SSGs)(intIndex - 1).Remove(sta)
                            ' When the removal leaves the group empty, every program's SSG runtime
                            ' pointing to an SSG with the same SSGID is zeroed rather than
                            ' removed.
                            If CType(ctlr.SSGList, SSGs)(intIndex - 1).Count = 0 Then
                                'remove ssg runtimes from each program
                                For Each p As ACCProgram In ctlr.ProgramsList
                                    For i1 As Int16 = CType(p.RuntimesSSGs, Runtimes).Count - 1 To 0 Step -1
                                        If TypeOf (CType(p.RuntimesSSGs, Runtimes)(i1).StationDevice) Is SSG Then
                                            If CType(CType(p.RuntimesSSGs, Runtimes)(i1).StationDevice, SSG).SSGID = DirectCast(ssgItem, SSG).SSGID Then
                                                CType(p.RuntimesSSGs, Runtimes)(i1).Duration = 0
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        End If


                    Next

                    ' Only the SSG branch reaches this cleanup. Custom manual events whose
                    ' StationDevice equals sta lose both their runtime and their device.
                    For Each cm As CustomManual In ctlr.CustomManualList
                        For Each cme As CustomManualEvent In cm.CustomManualEvents
                            If cme.StationDevice Is Nothing = False Then
                                If sta.Equals(cme.StationDevice) Then
                                    cme.Runtime = 0
                                    cme.StationDevice = Nothing

                                End If
                            End If
                        Next
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds SSG runtimes from scratch: each program's list is cleared first, then one
        ''' runtime per SSG is added to each program. With autoID, 20 SSGs and 6 programs draw 120
        ''' IDs from the RunTimesSSGs counter.
        ''' </summary>
        Public Shared Sub AddSSGRuntimes(ByVal ctlr As ACCController, Optional ByVal autoID As Boolean = True)
            Try
                'Adding runtimes for all ssgs
                For Each p As ACCProgram In ctlr.ProgramsList
                    p.RuntimesSSGs.Clear()
                Next

                For Each ssgItem As SSG In ctlr.SSGList
                    AddSSGRuntimes(ctlr, ssgItem, autoID)
                Next
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' For each program, takes the next ID (or -1 without autoID) and adds a runtime for
        ''' ssgItem unless the program already holds as many SSG runtimes as there are SSGs.
        ''' </summary>
        Private Shared Sub AddSSGRuntimes(ByVal ctlr As ACCController, ByVal ssgItem As SSG, Optional ByVal autoID As Boolean = True)
            Try
                Dim id As Integer
                For Each cp As ACCProgram In ctlr.ProgramsList

                    If autoID Then
                        ' The counter is read and advanced before the size check, so it moves on
                        ' even when the check stops the add.
                        id = ctlr.Site.System(IMMSEnums.TableType.RunTimesSSGs_tt_e)
                        ctlr.Site.System(IMMSEnums.TableType.RunTimesSSGs_tt_e) = ctlr.Site.System(IMMSEnums.TableType.RunTimesSSGs_tt_e) + 1
                    Else
                        id = -1
                    End If
                    Dim runtime As RuntimeBase = New RuntimeBase(id, 0, cp, ssgItem)
                    If cp.RuntimesSSGs.Count < ctlr.SSGList.Count Then
                        cp.RuntimesSSGs.Add(runtime)
                    End If
                Next
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try



        End Sub

        ''' <summary>
        ''' Grows the station list to the decoder rules' MinStations. With n stations and a minimum
        ''' m greater than n, it adds LocalIDs n+1 to m, each with a fresh StationID from the
        ''' Stations counter and its runtimes. If n is already m or more, the method returns before
        ''' ControllerType is changed.
        ''' </summary>
        Private Sub ChangeToDecoderType()
            Try
                Dim acrules As ACCDecoderRules = New ACCDecoderRules
                Dim numStationsToAdd As Int16

                numStationsToAdd = acrules.MinStations - StationList.Count
                If numStationsToAdd <= 0 Then
                    Exit Sub
                End If
                Dim ib As Int16 = StationList.Count + 1
                Dim id As Int16 = acrules.MinStations
                For i As Int16 = ib To id
                    Dim sta As StationACC = New StationACC()
                    sta.Controller = Me
                    sta.StationID = Site.System(IMMSEnums.TableType.Stations_tt_e)
                    sta.LocalID = i
                    ' IIf evaluates both Format calls and picks one: 43 gives "43" and 120 gives
                    ' "120".
                    sta.Name = I18n.GetString("FRMA_STATION_871") & " " & IIf(i > 99, Format(i, "000"), Format(i, "00"))
                    sta.SafeName = "STATION " & IIf(i > 99, Format(i, "000"), Format(i, "00"))

                    Dim run As RuntimeBase = New RuntimeBase()
                    run.StationDevice = sta
                    AddStationRuntimes(Site.System, Me, sta)
                    StationList.Add(sta)
                    ' The counter advances only after the station has taken its ID, so the next
                    ' station receives the following value.
                    Site.System(IMMSEnums.TableType.Stations_tt_e) = Site.System(IMMSEnums.TableType.Stations_tt_e) + 1
                Next
                Me.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder_Controller
            Catch ex As Exception
                ' On failure the type is still switched to decoder, even if only some stations
                ' were added.
                Me.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder_Controller
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Only the two ACC types toggle. Any other type leaves the controller unchanged.
        ''' </summary>
        Public Sub ToggleACCType()
            Try
                If Me.ControllerType = IMMSEnums.ControllerType_e.ACC_Controller Then
                    ChangeToDecoderType()
                Else
                    If Me.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder_Controller Then
                        ToACCType()
                    End If
                End If
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Trims the controller back to 42 stations for the plain ACC type. For each station beyond
        ''' 42, taken from the end, it removes the station from every SSG, zeroes runtimes of SSGs
        ''' that are now empty, clears custom manual events using it, and then deletes it. Each
        ''' program's station runtimes are then cut to the new station count.
        ''' </summary>
        Private Sub ToACCType()
            Try
                Dim intRuntimeIndex As Int16
                ' With 42 stations or fewer the method returns before ControllerType is set, so
                ' the type stays as it was.
                If StationList.Count <= 42 Then Exit Sub

                ' For example, 60 stations gives i from 60 down to 43, which removes 18 stations
                ' and leaves indices 0 to 41.
                For i As Int32 = StationList.Count To 42 + 1 Step -1
                    Dim sta As StationACC = CType(StationList(i - 1), StationACC)
                    If sta Is Nothing = False Then
                        'remove station from ssg

                        For Each ssgItem As SSG In SSGList
                            Dim staBase1 As Station = ssgItem.GetStationMemberByStaID(DirectCast(sta, StationACC).StationID)
                            If staBase1 Is Nothing = False Then
                                ssgItem.Remove(staBase1)
                            End If

                            ' This check runs for every SSG on each removed station, so groups
                            ' that were already empty also get their runtimes zeroed.
                            If ssgItem.Count = 0 Then
                                'remove ssgs from runtimes
                                For Each cp As ACCProgram In ProgramsList
                                    For intRuntimeIndex = CType(cp.RuntimesSSGs, Runtimes).Count - 1 To 0 Step -1
                                        If TypeOf (CType(cp.RuntimesSSGs, Runtimes)(intRuntimeIndex).StationDevice) Is SSG Then
                                            If CType(CType(cp.RuntimesSSGs, Runtimes)(intRuntimeIndex).StationDevice, SSG).SSGID = DirectCast(ssgItem, SSG).SSGID Then
                                                CType(cp.RuntimesSSGs, Runtimes)(intRuntimeIndex).Duration = 0
                                            End If
                                        End If
                                    Next
                                Next
                            End If
                        Next
                        For Each cm As CustomManual In CustomManualList
                            For Each cme As CustomManualEvent In cm.CustomManualEvents
                                If Not (cme.StationDevice Is Nothing) Then
                                    If sta.Equals(cme.StationDevice) Then
                                        cme.Runtime = 0
                                        cme.StationDevice = Nothing
                                    End If
                                End If
                            Next
                        Next

                    End If
                    StationList.RemoveAt(i - 1)

                Next
                For Each p As ACCProgram In ProgramsList
                    Dim i As Integer = p.Runtimes.Count
                    ' Runtimes are dropped from the end until the count is no larger than the
                    ' station count of the program's own controller.
                    Do While i > p.Controller.StationList.Count
                        p.Runtimes.RemoveAt(i - 1)
                        i = p.Runtimes.Count
                    Loop
                Next
                ' Reached only when nothing threw. An exception leaves a partly trimmed list with
                ' the old type.
                Me.ControllerType = IMMSEnums.ControllerType_e.ACC_Controller
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        Public Property InitEmu() As Boolean

        Public Property ModeAlarms() As ACCModeAlarms
            Get
                Return CType(_modeAlarms, ACCModeAlarms)
            End Get
            Set(ByVal Value As ACCModeAlarms)
                _modeAlarms = Value
            End Set
        End Property

        ''' <summary>
        ''' Counts SSGs that have at least one member. The result is assigned only at the end, so an
        ''' exception, including a Nothing SSGList, yields 0.
        ''' </summary>
        Public Function GetValidSSGCount() As Int16
            Try
                Dim intCount As Int16
                For Each ssgItem As SSG In SSGList
                    If ssgItem.Count > 0 Then intCount += 1
                Next
                GetValidSSGCount = intCount
            Catch ex As Exception
            End Try
        End Function

        Public Property SynchStatus() As ControllerSynchStatus
            Get
                Return _synchStatus
            End Get
            Set(ByVal Value As ControllerSynchStatus)
                _synchStatus = Value
            End Set
        End Property

        Public Property IsMasterController() As Boolean

        ''' <summary>
        ''' Besides the Updated marking, this and the other PMV setters raise SendPMVSettings.
        ''' Neither effect happens during initialization or loading.
        ''' </summary>
        Public Property PMV1SettingType() As IMMSEnums.ACCPMVSettingType_e
            Get
                Return _pmv1SettingType
            End Get
            Set(ByVal Value As IMMSEnums.ACCPMVSettingType_e)
                _pmv1SettingType = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                    Me.SendPMVSettings = True
                End If
            End Set
        End Property

        Public Property PMV2SettingType() As IMMSEnums.ACCPMVSettingType_e
            Get
                Return _pmv2SettingType
            End Get
            Set(ByVal Value As IMMSEnums.ACCPMVSettingType_e)
                _pmv2SettingType = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                    Me.SendPMVSettings = True
                End If
            End Set
        End Property

        Public Property PMV1LocationType() As SensorLocationType
            Get
                Return _pmv1LoctType
            End Get
            Set(ByVal Value As SensorLocationType)
                _pmv1LoctType = Value
                If Me.IsInitializing Then
                    ' Return inside a property setter exits the same way as Exit Property in the
                    ' sibling setters.
                    Return
                End If
                If LoadStatusManager.IsLoading Then
                    Return
                Else
                    Me.DataStatus = DataStatus_e.Updated
                    Me.SendPMVSettings = True
                End If
            End Set
        End Property

        Public Property PMV2LocationType() As SensorLocationType
            Get
                Return _pmv2LocType
            End Get
            Set(ByVal Value As SensorLocationType)
                _pmv2LocType = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                    Me.SendPMVSettings = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' True counts only SSGs with members, and False counts every SSG. A Nothing SSGList gives
        ''' 0 in both cases. If an exception occurs, the function falls through and returns 0.
        ''' </summary>
        Public Function GetTotalSSGCount(ByVal blnWithMembers As Boolean) As Integer
            Try
                If blnWithMembers Then
                    If SSGList Is Nothing = False Then
                        Dim intCount As Integer
                        For Each ssgItem As SSG In SSGList
                            If ssgItem.Count > 0 Then
                                intCount = intCount + 1
                            End If
                        Next
                        Return intCount
                    Else
                        Return 0
                    End If
                Else
                    If SSGList Is Nothing = False Then
                        Return SSGList.Count
                    Else
                        Return 0
                    End If
                End If
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first SSG whose SSGID equals id. When the list is empty, or no entry
        ''' matches, the function returns Nothing.
        ''' </summary>
        Public Function GetSSGByID(ByVal id As Integer) As SSG
            Try
                If Me.SSGList.Count > 0 Then
                    For intIndex As Int16 = 0 To SSGList.Count - 1
                        Dim ssgItem As SSG = CType(SSGList(intIndex), SSG)
                        If ssgItem.SSGID = id Then Return ssgItem
                    Next
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Function

        Public Property UseDaylightSavings() As Boolean
            Get
                Return _blnUseDaylightSavings
            End Get
            Set(ByVal Value As Boolean)
                _blnUseDaylightSavings = Value
            End Set
        End Property

        ''' <summary>
        ''' Compares with the stored _controllerType, which keeps whatever value was assigned,
        ''' including types other than the two ACC ones.
        ''' </summary>
        Public Function IsDecoder() As Boolean
            Return (Me.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder_Controller)
        End Function

        Public Property SSGList() As SSGs
            Get
                Return _ssgs
            End Get
            Set(ByVal Value As SSGs)
                _ssgs = Value
            End Set
        End Property

        Public Property PMVObjectList() As PMVObjects
            Get
                Return _pmvObjects
            End Get
            Set(ByVal Value As PMVObjects)
                _pmvObjects = Value
            End Set
        End Property

        Public Property CustomManualList() As CustomManuals
            Get
                Return _cms
            End Get
            Set(ByVal Value As CustomManuals)
                _cms = Value

            End Set
        End Property

        ''' <summary>
        ''' As the Default property, it lets callers write ctlr(i) to read or set a contact line.
        ''' Len(Nothing) is 0, so Nothing is stored as is. A change marks the controller Updated and
        ''' raises SendContactInfo only outside initialization and loading.
        ''' </summary>
        Default Public Property ContactInfo(ByVal iIndex As Integer) As String
            Get
                Return _contactInfo(iIndex)
            End Get
            Set(ByVal Value As String)
                ' Entries are cut to 20 characters, so a 25-character line keeps its first 20.
                ' _contactInfo holds the four lines 0 to 3; any other index throws.
                If Len(Value) > 20 Then
                    Value = Microsoft.VisualBasic.Left(Value, 20)
                End If
                _contactInfo(iIndex) = Value
                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated
                    Me.SendContactInfo = True
                End If
            End Set
        End Property


        ''' <summary>
        ''' Renumbers the existing manuals' LocalIDs as 1, 2, ... and then appends new ones until
        ''' there are four. For example, with two manuals at counter s, the new ones get LocalIDs 3
        ''' and 4 and IDs s and s+1, and the counter is set to s+2. With four or more manuals, the
        ''' counter is rewritten unchanged. Exceptions are swallowed.
        ''' </summary>
        Public Sub AddMissingCustomManuals()
            Try
                Dim cm As CustomManual
                Dim intSysID As Int32
                Dim intNewID As Int32
                Dim intStart As Int32
                intSysID = Site.System(IMMSEnums.TableType.CustMans_tt_e)
                intNewID = 1
                intStart = CustomManualList.Count + 1
                For Each cm In CustomManualList
                    cm.LocalID = intNewID
                    intNewID = intNewID + 1
                Next

                For intNewID = intStart To 4
                    ' Unlike CreateDefaultCustomManuals, these appended manuals get no SafeName
                    ' and no CreateCMESlots call.
                    cm = New CustomManual()
                    cm.Controller = Me
                    cm.ID = intSysID
                    cm.LocalID = intNewID
                    cm.Name = ""
                    cm.UseStationCycleAndSoak = True
                    CustomManualList.Add(cm)
                    intSysID = intSysID + 1
                Next intNewID
                Site.System(IMMSEnums.TableType.CustMans_tt_e) = intSysID
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the SSG list with 20 empty groups, LocalIDs 1 to 20, set to gallons and
        ''' IgnoreFlowData. autoID defaults to False here, which gives SSGID -1. Pass True to draw
        ''' IDs from the SSGs counter.
        ''' </summary>
        Public Sub CreateDefaultSSGs(Optional ByVal autoID As Boolean = False)
            Try
                SSGList.Clear()
                For intIndex As Integer = 0 To 19

                    Dim ssgItem As SSG = New SSG()
                    If autoID Then
                        ssgItem.SSGID = Site.System(IMMSEnums.TableType.SSGs_tt_e)
                        Site.System(IMMSEnums.TableType.SSGs_tt_e) = Site.System(IMMSEnums.TableType.SSGs_tt_e) + 1
                    Else
                        ssgItem.SSGID = -1
                    End If
                    ssgItem.Controller = Me
                    ssgItem.Name = I18n.GetString("IMMS_STAGRP_2202") & " " & Format(intIndex + 1, "00")
                    ' CDbl strips the padding: group 5 gets the Name suffix "05" but the SafeName
                    ' "SSG 5".
                    ssgItem.SafeName = "SSG " & CDbl(Format(intIndex + 1, "00"))
                    ssgItem.WaterFlowUnit = FlowUnit_e.Gallons
                    ssgItem.LocalID = intIndex + 1
                    ssgItem.FlowDesignation = IMMSEnums.ACCFlowDesignation_e.IgnoreFlowData
                    SSGList.Add(ssgItem)
                Next
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

#Region "Methods to support server retrieve controller features"

        ''' <summary>
        ''' Replaces the custom manual list with four manuals, LocalIDs 1 to 4, whose IDs are
        ''' consecutive values from the CustMans counter. Each gets event slots from
        ''' CreateCMESlots(True). Exceptions are swallowed, and in that case the counter is not
        ''' written back.
        ''' </summary>
        Public Sub CreateDefaultCustomManuals()
            Try
                Me.CustomManualList.Clear()
                'create four custom manuals for acc
                Dim cmID As Integer = Site.System(IMMSEnums.TableType.CustMans_tt_e)

                For intlp As Int32 = 0 To 3
                    Dim cm As CustomManual = New CustomManual()
                    cm.Controller = Me
                    cm.ID = cmID
                    cm.LocalID = intlp + 1
                    cm.Name = ""
                    cm.SafeName = ""
                    cm.UseStationCycleAndSoak = True
                    cm.CreateCMESlots(True)
                    CustomManualList.Add(cm)
                    cmID += 1
                Next
                Site.System(IMMSEnums.TableType.CustMans_tt_e) = cmID ' assign first available custom manual id
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Installs a new FlowMeter whose ID comes from the FlowSensors counter, which is then
        ''' advanced by one. Any failure is swallowed and leaves whatever was assigned so far.
        ''' </summary>
        Public Sub CreateDefaultFlowSensor()
            Try
                Me.FlowMeter = New FlowMeter
                Me.FlowMeter = New FlowMeter
                Me.FlowMeter.ID = Site.System(IMMSEnums.TableType.FlowSensors_tt_e)
                Me.FlowMeter.Controller = Me
                Site.System(IMMSEnums.TableType.FlowSensors_tt_e) += 1
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Gives every current program a fresh non-water window that is not in use, each with the
        ''' next ACCNonWaterWindow ID. It must run after the programs exist; with no programs it
        ''' does nothing.
        ''' </summary>
        Public Sub CreateDefaultNonWaterWindows()
            Try
                Dim nww As NonWaterWindowACC 'set up default non-water windows
                For Each p As ACCProgram In ProgramsList
                    nww = New NonWaterWindowACC()
                    nww.NonWaterWindowID = Site.System(IMMSEnums.TableType.ACCNonWaterWindow_tt_e)
                    nww.Program = p
                    nww.InUse = False
                    p.NonWaterWindowACC = nww
                    Site.System(IMMSEnums.TableType.ACCNonWaterWindow_tt_e) += 1
                Next
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try


        End Sub

        ''' <summary>
        ''' Rebuilds the four sensors, numbered 1 to 4 with type None, each with its default
        ''' responses. Both counters are ByRef, so the caller's values advance. Starting at sensor
        ''' ID 10 gives IDs 10 to 13 and leaves the caller holding 14; each response takes the next
        ''' SRS ID in turn. An exception is swallowed, so the counters may be only partly advanced.
        ''' </summary>
        Public Sub CreateDefaultSensors(ByRef iNextSensorID As Integer, ByRef iNextSRSID As Integer)
            Try
                Dim snsr As SensorACC
                Dim srs As ACCSensorResponse

                Me.Sensors.Clear()

                For j As Int32 = 1 To 4
                    snsr = New SensorACC
                    snsr.Controller = Me
                    snsr.SensorID = iNextSensorID
                    snsr.SensorNumber = j
                    snsr.SensorType = IMMSEnums.SensorTypes_e.None
                    snsr.Controller = Me
                    snsr.SensorResponses = New ACCSensorResponses()
                    snsr.SensorResponses.Sensor = snsr
                    snsr.SensorResponses.Controller = Me
                    snsr.SensorResponses.CreateDefaultSRS()
                    For Each srs In snsr.SensorResponses
                        srs.ID = iNextSRSID
                        iNextSRSID += 1
                    Next

                    Me.Sensors.Add(snsr)
                    iNextSensorID += 1
                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds four sensors that reuse the sensor IDs and types of ctlrActive, with default
        ''' responses whose IDs are copied by position (LocalID minus 1). ctlrActive must have at
        ''' least four SensorACC entries with matching responses. Otherwise the exception is
        ''' swallowed and the list is left partly filled.
        ''' </summary>
        Public Sub CreateDefaultSensors_NEW(ByVal ctlrActive As ACCController)


            Try
                Dim snsr As SensorACC
                Dim srs As ACCSensorResponse
                Me.Sensors.Clear()
                For j As Int32 = 1 To 4
                    snsr = New SensorACC
                    snsr.SensorID = ctlrActive.Sensors(j - 1).SensorID
                    snsr.SensorNumber = j
                    snsr.SensorType = ctlrActive.Sensors(j - 1).SensorType
                    snsr.Controller = Me
                    snsr.SensorResponses = New ACCSensorResponses()
                    snsr.SensorResponses.Sensor = snsr
                    snsr.SensorResponses.Controller = Me
                    snsr.SensorResponses.CreateDefaultSRS()
                    For Each srs In snsr.SensorResponses
                        srs.ID = CType(ctlrActive.Sensors(j - 1), SensorACC).SensorResponses(srs.LocalID - 1).ID
                    Next
                    Me.Sensors.Add(snsr)
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Replaces the program list with six programs, each with ten start times labelled off. IDs
        ''' come from priam's StartTimes and Programs counters, so one call uses 60 start time IDs
        ''' and 6 program IDs. RuntimesSSGs is not set here, unlike in CreateEmptyPrograms_RETRIEVE.
        ''' </summary>
        Public Overrides Sub CreateEmptyPrograms(ByVal priam As IMMSSystem)
            Try
                Dim prg As ACCProgram
                Dim schedTime As StartTimes
                Dim stTime As StartTimeIMMS
                Me.ProgramsList.Clear()
                Dim intMaxSchedEvts As Int32 = 6
                Dim intMaxStartTimePerHour As Int32 = 10
                For i As Int32 = 1 To intMaxSchedEvts
                    prg = New ACCProgram(Me, i)
                    schedTime = New StartTimes(intMaxStartTimePerHour)
                    For j As Int32 = 1 To intMaxStartTimePerHour
                        stTime = New StartTimeIMMS(I18n.GetString("EMUL_OFF_148"), priam(IMMSEnums.TableType.StartTimes_tt_e), j, prg)
                        schedTime.Add(stTime)
                        priam(IMMSEnums.TableType.StartTimes_tt_e) += 1
                    Next j
                    prg.Runtimes = New RuntimesStations
                    prg.ProgramStartTimes = schedTime
                    prg.ProgramID = priam(IMMSEnums.TableType.Programs_tt_e)
                    ' Program 1 keeps its default schedule days, while programs 2 to 6 have every
                    ' weekday cleared.
                    If i > 1 Then
                        For j As Int32 = 0 To prg.ProgramSchedule.dayOfWeek.Length - 1
                            prg.ProgramSchedule.dayOfWeek(j) = False
                        Next j
                    End If
                    ProgramsList.Add(prg)
                    priam(IMMSEnums.TableType.Programs_tt_e) += 1
                Next i
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Same four manuals as CreateDefaultCustomManuals, but with no IDs and no SafeName, with
        ''' CreateCMESlots(False), and without touching the counter.
        ''' </summary>
        Public Sub CreateDefaultCustomManuals_RETRIEVE()
            Try
                Me.CustomManualList.Clear()
                For intlp As Int32 = 0 To 3
                    Dim cm As CustomManual = New CustomManual()
                    cm.Controller = Me
                    cm.LocalID = intlp + 1
                    cm.Name = ""
                    cm.UseStationCycleAndSoak = True
                    cm.CreateCMESlots(False)
                    CustomManualList.Add(cm)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Installs a new FlowMeter tied to this controller without assigning an ID or touching any
        ''' counter.
        ''' </summary>
        Public Sub CreateDefaultFlowSensor_RETRIEVE()
            Try
                Me.FlowMeter = New FlowMeter
                Me.FlowMeter = New FlowMeter
                Me.FlowMeter.Controller = Me
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Attaches an unused non-water window to each program without an ID and without advancing
        ''' any counter.
        ''' </summary>
        Public Sub CreateDefaultNonWaterWindows_RETRIEVE()
            Try
                Dim nww As NonWaterWindowACC 'set up default non-water windows
                For Each p As ACCProgram In ProgramsList
                    nww = New NonWaterWindowACC()
                    nww.Program = p
                    nww.InUse = False
                    p.NonWaterWindowACC = nww
                Next

            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try


        End Sub

        ''' <summary>
        ''' Adds runtimes for each station by passing Nothing in place of the system. Every entry in
        ''' StationList must be a StationACC for the loop's cast to succeed.
        ''' </summary>
        Public Shared Sub AddRuntimes_RETRIEVE(ByVal ctlr As ACCController)
            Try
                For Each sta As StationACC In ctlr.StationList
                    AddStationRuntimes(Nothing, ctlr, sta)
                Next
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the same six programs with ten start times each, but each start time has only its
        ''' parent and LocalID set. Both runtime lists start empty, and no counters are used.
        ''' </summary>
        Public Sub CreateEmptyPrograms_RETRIEVE()
            Try
                Dim prg As ACCProgram
                Dim schedTime As StartTimes
                Dim stTime As StartTimeIMMS
                Me.ProgramsList.Clear()
                Dim intMaxSchedEvts As Int32 = 6
                Dim intMaxStartTimePerHour As Int32 = 10
                For i As Int32 = 1 To intMaxSchedEvts
                    prg = New ACCProgram(Me, i)
                    schedTime = New StartTimes(intMaxStartTimePerHour)
                    For j As Int32 = 1 To intMaxStartTimePerHour
                        stTime = New StartTimeIMMS
                        stTime.ParentProgram = prg
                        stTime.LocalID = j
                        schedTime.Add(stTime)
                    Next j
                    prg.Runtimes = New Runtimes
                    prg.RuntimesSSGs = New Runtimes
                    prg.ProgramStartTimes = schedTime

                    ProgramsList.Add(prg)
                Next i
            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try


        End Sub

        ''' <summary>
        ''' Reads the rules for the current type. For types other than the two ACC ones, Rules
        ''' returns Nothing and this getter throws.
        ''' </summary>
        Public Overrides ReadOnly Property MaxStationCount() As Integer
            Get
                Return Me.Rules.MaxStations
            End Get
        End Property
        ''' <summary>
        ''' Sets the type through the setter (which selects NoControllerRules), empties every custom
        ''' manual's events, zeroes the address and clears the programs. Stations, SSGs and sensors
        ''' are left as they are.
        ''' </summary>
        Public Overrides Sub ResetController(ByVal priam As IMMSSystem)

            Me.ControllerType = IMMSEnums.ControllerType_e.No_Controller
            For Each cm As CustomManual In CustomManualList
                If cm.CustomManualEvents Is Nothing = False Then
                    If cm.CustomManualEvents.Count > 0 Then
                        cm.CustomManualEvents.Clear()
                    End If
                End If
            Next
            Me.ControllerAddress = 0
            Me.ProgramsList.Clear()
        End Sub
        ''' <summary>
        ''' Returns a new rules object on each call, chosen from ControllerType; any other type
        ''' gives Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property Rules() As IControllerRules
            Get
                Select Case Me.ControllerType

                    Case IMMSEnums.ControllerType_e.ACC_Controller
                        Return New ACCRules
                    Case IMMSEnums.ControllerType_e.ACCDecoder_Controller
                        Return New ACCDecoderRules

                End Select

                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The raw value is always stored, but rules are chosen from a narrowed copy. For example,
        ''' Other_Controller is kept in _controllerType while _Rules becomes NoControllerRules.
        ''' </summary>
        Public Overrides Property ControllerType() As IMMSEnums.ControllerType_e
            Get
                Return _controllerType
            End Get
            Set(ByVal value As IMMSEnums.ControllerType_e)
                _controllerType = value
                If Not (value = IMMSEnums.ControllerType_e.ACC_Controller Or value = IMMSEnums.ControllerType_e.ACCDecoder_Controller) Then
                    value = IMMSEnums.ControllerType_e.No_Controller
                End If
                Select Case value


                    Case IMMSEnums.ControllerType_e.ACC_Controller
                        Me._Rules = New ACCRules()
                    Case IMMSEnums.ControllerType_e.ACCDecoder_Controller
                        Me._Rules = New ACCDecoderRules()
                    Case IMMSEnums.ControllerType_e.No_Controller, IMMSEnums.ControllerType_e.Other_Controller
                        Me._Rules = New NoControllerRules()

                End Select

                If Me.IsInitializing Then
                    Exit Property
                End If
                If LoadStatusManager.IsLoading Then
                    Exit Property
                Else
                    Me.DataStatus = DataStatus_e.Updated

                End If
            End Set
        End Property
        ''' <summary>
        ''' Builds a new combined list on every call, with stations first and then SSGs. Changes to
        ''' the returned list do not reach the controller's own lists.
        ''' </summary>
        Public Overrides ReadOnly Property StationDevices() As StationDevices
            Get
                Dim devices As New StationDevices

                devices.AddRange(StationList)
                devices.AddRange(SSGList)
                Return devices
            End Get
        End Property
        ''' <summary>
        ''' The season adjust runs from 1 to 250 in steps of 1.
        ''' </summary>
        Public Overrides ReadOnly Property MaxSeasonAdjust() As Integer
            Get
                Return 250
            End Get
        End Property
        Public Overrides ReadOnly Property MinSeasonAdjust() As Integer
            Get
                Return 1
            End Get
        End Property
        Public Overrides ReadOnly Property SeasonAdjustIncrement() As Integer
            Get
                Return 1
            End Get
        End Property
        ''' <summary>
        ''' The controller counts as off when the dial is in the off position, or when retrieved
        ''' globals report more than zero programmed shutdown days. Missing mode alarms or globals
        ''' are treated as not off.
        ''' </summary>
        Public Overrides ReadOnly Property IsOff() As Boolean
            Get
                If Not Me.ModeAlarms Is Nothing Then
                    If Me.ModeAlarms.DialInOffPosition Then
                        Return True
                    End If
                End If
                If Not Me.LastRetrievedGlobals Is Nothing AndAlso LastRetrievedGlobals.Retrieved Then
                    If Me.LastRetrievedGlobals.ControllerGlobals.ProgrammedShutdownDays > 0 Then
                        Return True
                    End If
                End If
                Return False
            End Get
        End Property

        Public Property LastRetrievedGlobals() As ControllerGlobalsWrapper
            Get
                Return _CurrentGlobals
            End Get
            Set(ByVal Value As ControllerGlobalsWrapper)
                _CurrentGlobals = Value
            End Set
        End Property

        ''' <summary>
        ''' The address is padded to three digits, so address 7 with the name "North" gives "(007)
        ''' North".
        ''' </summary>
        Public Overrides ReadOnly Property FullName() As String
            Get
                Dim preamble As String = "(" & Format(Me.ControllerAddress, "000") & ") "

                FullName = preamble & Me.ControllerName

            End Get
        End Property

#End Region

    End Class

#End Region
End Namespace
