' Models one ACC irrigation program: it holds the regular runtimes from the base class and a
' separate list of SSG runtimes, plus station delay, season adjust settings, a non-water window,
' sensor responses and a flow summary. Setters for header-level settings mark the program modified
' and flag its header for sending, but only when no load is in progress. GetFilteredRuntimes
' chooses which runtimes a duration simulation sees, based on the controller mode.
' GetProgramDuration then splits each active runtime into cycles and schedules them back to back,
' waiting out each station's soak time. It stores the per-start and per-program totals that the
' formatted accessors and UpdateProgramTotals read.
Imports System.Text
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSEnums
Imports ControllerEmulation.SharedLib


Namespace CoreFramework

<Serializable()> Public Class ACCProgram : Inherits ProgramBase : Implements IACCProgram

#Region "Class level variables"

    ''' <summary>
    ''' SSG runtimes are kept apart from the base Runtimes collection; GetFilteredRuntimes merges
    ''' the two when the controller runs in SSG sub-controller mode.
    ''' </summary>
    Private _RuntimesSSGs As New Runtimes
    Private _sensorResponses As New ACCSensorResponses
    ''' <summary>
    ''' Selects whether the simulation scales by this program's SeasonAdjust percentage or by the
    ''' controller's.
    ''' </summary>
    Private _SeasonAdjustMode As ACCSeasonAdjustMode = ACCSeasonAdjustMode.ProgramLevelSeasonAdjust_e
    Private _NonWaterWindowACC As New NonWaterWindowACC
    ''' <summary>
    ''' Percentage value, divided by 100 in the simulation, so the default of 100 means no scaling.
    ''' </summary>
    Private _SeasonAdjust As Integer = 100
    Private _StationDelay As Integer
    Private _FlowSummary As FlowSummary
    ''' <summary>
    ''' Not serialized, so it is Nothing after deserialization; AddSSGRuntime recreates it before
    ''' use.
    ''' </summary>
    <NonSerialized()> Private oExceptHandler As New UnexpectedExceptionHandler("IMMSSystem")

#End Region

#Region "IACCProgram Interface"

#Region "Accessor"

    Public Property FlowSummary() As FlowSummary
        Get
            Return _FlowSummary
        End Get
        Set(ByVal Value As FlowSummary)
            _FlowSummary = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds a runtime for the given SSG, owned by this program, and appends it to oprog's SSG
    ''' list, but only while that list holds fewer entries than the controller's SSG list. The cast
    ''' to ACCController throws if the controller is another type, and the handler catches the
    ''' exception.
    ''' </summary>
    Public Sub AddSSGRuntime(ByVal oprog As ACCProgram, ByVal ossg As SSG, Optional ByVal autoID As Boolean = True)
        Try
            If oprog.Controller Is Nothing Then Exit Sub
            Dim RTID As Integer
            If autoID Then
                ' With autoID, the ID is taken from the site's RunTimesSSGs counter, which is then
                ' advanced so the next call gets the following value; without autoID the ID is -1.
                RTID = Controller.Site.System(TableType.RunTimesSSGs_tt_e)
                Controller.Site.System(TableType.RunTimesSSGs_tt_e) += 1
            Else
                RTID = -1
            End If
            Dim NewSSGrt As New RuntimeBase(RTID, 0, Me, ossg)
            NewSSGrt.StationDevice = ossg

            If oprog.RuntimesSSGs.Count < CType(Controller, ACCController).SSGList.Count Then

                oprog.RuntimesSSGs.Add(NewSSGrt)

            End If

        Catch ex As Exception
            ' The handler field is not serialized, so a deserialized program reaches here with
            ' Nothing and needs a fresh one.
            If oExceptHandler Is Nothing Then oExceptHandler = New UnexpectedExceptionHandler("IMMSSystem")
            oExceptHandler.HandleException(ex, True)
        End Try

    End Sub

    Public Property StationDelay() As Integer Implements IACCProgram.StationDelay
        Get
            Return _StationDelay
        End Get
        Set(ByVal Value As Integer)
            ' The simulation adds this value to cycle durations in seconds, so it is clamped to
            ' 0..21600, which is at most six hours.
            If Value > 21600 Then
                Value = 21600
            End If
            If Value < 0 Then
                Value = 0
            End If
            _StationDelay = Value
            ' Changes made while data is being loaded are not treated as user edits, so status and
            ' header flags stay untouched.
            If Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.modified_ds
                Me.SendHeader = True
            End If
        End Set
    End Property

    Public Property NonWaterWindowACC() As NonWaterWindowACC
        Get
            Return _NonWaterWindowACC
        End Get
        Set(ByVal Value As NonWaterWindowACC)
            _NonWaterWindowACC = Value
            If Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.modified_ds
                Me.SendHeader = True
            End If
        End Set
    End Property

    Public Property SeasonAdjust() As Integer
        Get
            Return _SeasonAdjust
        End Get
        Set(ByVal Value As Integer)
            _SeasonAdjust = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.modified_ds
                Me.SendHeader = True
            End If
        End Set
    End Property

    Public Property SeasonAdjustMode() As ACCSeasonAdjustMode
        Get
            Return _SeasonAdjustMode
        End Get
        Set(ByVal Value As ACCSeasonAdjustMode)
            _SeasonAdjustMode = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.modified_ds
                Me.SendHeader = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other settings, replacing sensor responses does not mark the program modified or
    ''' request a header send.
    ''' </summary>
    Public Property SensorResponses() As ACCSensorResponses
        Get
            Return _SensorResponses
        End Get
        Set(value As ACCSensorResponses)
            _SensorResponses = value
        End Set
    End Property

    Public Overrides Sub AddRuntime(ByVal rt As RuntimeBase)

        Dim num As Integer
        num = Me.Runtimes.Count

        ' The type test fails only for Nothing, so a null runtime is ignored, as is any runtime
        ' added before the program has a controller.
        If Not TypeOf rt Is RuntimeBase Then Exit Sub
        If Controller Is Nothing Then Exit Sub

        Me.Runtimes.Add(rt)

    End Sub

    ''' <summary>
    ''' See IACCProgram definition
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property RuntimesSSGs() As Runtimes
        Get
            Return _RuntimesSSGs
        End Get
        Set(ByVal Value As Runtimes)
            _RuntimesSSGs = Value
        End Set
    End Property


    ''' <summary>
    ''' See IACCProgram.GetAllRuntimesForMode
    ''' </summary>
    ''' <param name="blnNotZero"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllRuntimesForMode(ByVal blnNotZero As Boolean) As Runtimes
        ' Gathers runtimes whose Duration is greater than zero, with the regular ones first and
        ' then the SSG ones, into a new collection.
        Dim rts As New Runtimes()

        For Each rt As RuntimeBase In Runtimes
            'Is this the runtimes we want
            If rt.Duration > 0 Then
                rts.Add(rt)
            End If
        Next

        For Each rt As RuntimeBase In RuntimesSSGs
            'Is this the runtimes we want
            If rt.Duration > 0 Then
                rts.Add(rt)
            End If
        Next

        Return rts
    End Function
    ''' <summary>
    ''' Get Controller
    ''' </summary>
    ''' <param name="rtType">Enum</param>
    ''' <returns> Controller Runtimes</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFilteredRuntimes(ByVal rtType As RuntimeFilterType_e) As Runtimes

        ' ssg returns a copy of the SSG list; cw returns the live Runtimes collection itself, so
        ' changes to the result change the program; any other filter value returns Nothing.
        Select Case rtType
            Case RuntimeFilterType_e.ssg_rft_e
                Dim rts As New Runtimes()
                rts.AddRange(RuntimesSSGs)
                Return rts
            Case RuntimeFilterType_e.cw_rft_e
                Return Runtimes
            Case RuntimeFilterType_e.all_rft_e
                ' Without SSG runtimes, the live regular collection is returned rather than a
                ' merged copy.
                If RuntimesSSGs.Count = 0 Then
                    Return Runtimes
                End If
                Dim rts As New Runtimes
                rts.AddRange(Runtimes)
                rts.AddRange(RuntimesSSGs)
                Return rts
        End Select


    End Function

#End Region

    Public Sub New()
        MyBase.New()
        'To maintain compatibility with legacy code.
        'This is for upgraded db's only.
    End Sub
    ''' <summary>
    ''' Instantiate an ACCProgram for a given Controller
    ''' </summary>
    ''' <param name="ctlr"></param>
    ''' <param name="progIndex"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ctlr As ControllerBase, ByVal progIndex As Integer)
        MyBase.New()
        Try
            ' Each program gets 10 start time slots; only indexes 1 to 6 receive a localized
            ' default name, and other indexes keep the base class name.
            ProgramStartTimes = New StartTimes(10)
            Controller = ctlr
            ProgramIndex = progIndex

            'Assign programName
            Select Case progIndex
                Case 1
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1979") '"Program 1"
                Case 2
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1980") ' "Program 2"
                Case 3
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1981") '"Program 3"
                Case 4
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1982") '"Program 4"
                Case 5
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1983") '"Program 5"
                Case 6
                    ProgramName = I18n.GetString("IMMS_PROGRAM_1984") '"Program 6"
            End Select

            ' Links the non-water window back to its owning program; any exception during setup is
            ' discarded.
            NonWaterWindowACC.Program = Me
        Catch ex As Exception
        End Try

    End Sub

#Region "Accessors"

    Public Overrides ReadOnly Property TotalProgramRunTimePerProgram() As Integer
        Get
            Return myTotalProgramRuntimePerProgram
        End Get
    End Property

    Public Overrides ReadOnly Property TotalProgramRunTimePerStart() As Integer
        Get
            Return myTotalProgramRuntimePerStart
        End Get
    End Property

    Public Overrides ReadOnly Property TotalProgramRuntimePerStartFormatted As String
        Get
            Dim ProgramRunTime As String
            Dim programHours As String
            Dim programMinutes As String
            Dim programSeconds As String
            ' Hours come from TotalHours, so they are not wrapped at 24, and they have no leading
            ' zero below 10, while minutes and seconds are always two digits. Example: 3725 s
            ' gives 1:02:05, and 90000 s gives 25:00:00.
            Dim TotalProgramTime As TimeSpan = TimeSpan.FromSeconds(myTotalProgramRuntimePerStart)
            If TotalProgramTime.TotalHours >= 10 Then
                programHours = Format(Fix(TotalProgramTime.TotalHours), "00")
            Else
                programHours = Fix(TotalProgramTime.TotalHours).ToString
            End If
            programMinutes = Format(TotalProgramTime.Minutes, "00")
            programSeconds = Format(TotalProgramTime.Seconds, "00")
            ProgramRunTime = programHours & ":" & programMinutes & ":" & programSeconds
            Return ProgramRunTime
        End Get
    End Property

    Public Overrides ReadOnly Property TotalProgramRuntimePerProgramFormatted() As String
        Get
            Dim ProgramRunTime As String
            Dim programHours As String
            Dim programMinutes As String
            Dim programSeconds As String
            ' Same formatting as the per-start value, applied to the total over all active start
            ' times.
            Dim TotalProgramTime As TimeSpan = TimeSpan.FromSeconds(myTotalProgramRuntimePerProgram)
            If TotalProgramTime.TotalHours >= 10 Then
                programHours = Format(Fix(TotalProgramTime.TotalHours), "00")
            Else
                programHours = Fix(TotalProgramTime.TotalHours).ToString
            End If
            programMinutes = Format(TotalProgramTime.Minutes, "00")
            programSeconds = Format(TotalProgramTime.Seconds, "00")
            ProgramRunTime = programHours & ":" & programMinutes & ":" & programSeconds
            Return ProgramRunTime
        End Get
    End Property

#End Region

#Region "ACCProgram SIM Runtime totals"

    ''' <summary>
    ''' Get the total run time of an ACCProgram.  This is a wrapper around the base class GetProgramDuration.  This allows for
    ''' programs overriding the base class method in order to implement a "short circuit" logic for determining the run time when appropriate
    ''' </summary>
    ''' <param name="emuOpt"></param>
    ''' <param name="fromDate"></param>
    ''' <param name="iDay"></param>
    ''' <returns>Total program run time</returns>
    ''' <remarks></remarks>
    Private Function GetProgramDurationAux(ByVal emuOpt As EmulationOptions_e, ByVal fromDate As Date, Optional ByVal iDay As Integer = 1) As Integer

        ' Simulates one start of the program in seconds. It picks runtimes by controller mode,
        ' generates cycles for each active runtime, then walks the cycles round by round and
        ' stores the per-start and per-program totals. It returns the per-start total, or 0 when
        ' nothing runs or an exception occurs.
        Dim numOfCycle As Integer
        Dim ssgActiveRts As New List(Of RuntimeBase)
        Dim prevCycleCurrentTime As Integer
        Dim stationCurrentTime As Integer
        Dim filteredRuntimes As Runtimes
        Dim numStaredCycles As Short
        Dim actualCycles As Integer
        Dim seasonAdj As Double
        Dim adjustedRuntime As Single
        Dim stnDelay As Integer

        Try

            'SCR 297 if we have one runtime in a SSG, we will consider this in the total ACC runtime

            Select Case If(Controller Is Nothing, ControllerMode_e.primary_cm, Controller.ControllerMode)
                ' Primary and secondary controllers simulate only regular runtimes; an SSG
                ' sub-controller also includes SSG runtimes. A program without a controller is
                ' treated as primary.
                Case ControllerMode_e.primary_cm, ControllerMode_e.secondary_cm
                    filteredRuntimes = GetFilteredRuntimes(RuntimeFilterType_e.cw_rft_e)
                Case ControllerMode_e.ssg_scm_cm
                    filteredRuntimes = GetFilteredRuntimes(RuntimeFilterType_e.all_rft_e)
            End Select

            ' Station delay is applied only when a controller exists; otherwise stnDelay stays 0.
            If Controller IsNot Nothing Then
                If TypeOf Me Is ACCProgram Then
                    If SeasonAdjustMode = ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e Then
                        seasonAdj = Controller.SeasonAdjust / 100
                    Else
                        seasonAdj = Me.SeasonAdjust / 100
                    End If
                    stnDelay = StationDelay
                Else
                    seasonAdj = Controller.SeasonAdjust / 100
                    stnDelay = Controller.ValveDelay
                End If
            Else
                If TypeOf Me Is ACCProgram Then
                    If Me.SeasonAdjustMode = ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e Then
                        seasonAdj = 1
                    Else
                        seasonAdj = Me.SeasonAdjust / 100
                    End If
                Else
                    seasonAdj = 1
                End If
            End If
            'Return Zero before results- SpeedControl (Caching)
            If filteredRuntimes.Count = 0 Then
                ' With no runtimes, both totals are reset so cached values do not outlive the
                ' data. The Finally block still runs UpdateProgramTotals.
                myTotalProgramRuntimePerStart = 0
                myTotalProgramRuntimePerProgram = 0
                Return 0
            End If

            'Check results for valid time need and exit if have data(Data change)

            For i = 0 To filteredRuntimes.Count - 1
                Dim runtime As RuntimeBase = filteredRuntimes(i)
                If TypeOf runtime.Program Is ACCProgram Then
                    If TypeOf runtime.StationDevice Is StationACC Then
                        ' In an SSG sub-controller, runtimes for stations that belong to an SSG
                        ' are left out of the sum.
                        If CType(runtime.StationDevice, StationACC).IsSSGMember AndAlso Controller IsNot Nothing AndAlso Controller.ControllerMode = ControllerMode_e.ssg_scm_cm Then
                            'Continue if in SSG sub controller and Runtime is not a SSG runtime.
                            Continue For
                        End If
                    End If
                    'The run time for ACC is fixed based on a single start time.  Thus we don't need to consider the number of start times here
                    'we just want to know if a runtime is active or not for the first start time
                    adjustedRuntime = runtime.GetScaledRuntimInSeconds()
                End If
                If adjustedRuntime > 0 Then
                    HasDuration = True
                    If HasDuration = True Then

                        ' Only a yes/no answer is needed in this mode, so the first active runtime
                        ' ends the simulation early with a positive value.
                        If emuOpt = EmulationOptions_e.CheckAccStartTimesOnlySim_e Then
                            'We already know that this program will not overlap since only one runtime is active
                            'per start time, so we can arbituarily return any number > 0 to indicate a possible conflict
                            Return 120
                        End If

                    End If

                    ' The scaled seconds are rounded to an integer before being split into cycles.
                    runtime.GenerateCycles(CInt(adjustedRuntime))

                    ' numOfCycle counts every cycle across all stations and ends the scheduling
                    ' loop once all are placed; actualCycles is the largest cycle count of any
                    ' single station and bounds the rounds.
                    numOfCycle += runtime.Cycles.Count  'used this only for ACC wait logic
                    If runtime.Cycles.Count > actualCycles Then
                        actualCycles = runtime.Cycles.Count
                    End If
                    ssgActiveRts.Add(runtime)
                End If
            Next

            ' Round j schedules the j-th cycle of each active station in list order, so stations
            ' alternate instead of one station running all of its cycles first.
            For j = 0 To actualCycles
                If stationCurrentTime = numOfCycle Then Exit For
                If j > actualCycles Then Exit For
                For i = 0 To ssgActiveRts.Count - 1
                    Dim runtime As RuntimeBase = ssgActiveRts(i)
                    If runtime.Cycles.Count > 0 Then
                        Dim cycle As CycleInfo = runtime.Cycles(j)
                        If cycle IsNot Nothing Then
                            If cycle.PriorCycle IsNot Nothing Then
                                ' A station's later cycle may not start before its previous
                                ' cycle's end plus soak time. Example: station A has two 300 s
                                ' cycles and 600 s soak, station B has one 200 s cycle, and there
                                ' is no delay. A runs 0-300, B runs 300-500, then A waits until
                                ' 900 and runs 900-1200.
                                If prevCycleCurrentTime < cycle.PriorCycle.SIM_NextOKStartTime_SAM Then
                                    'see if we need to set the current time of the next cycle to be the nextScheduledStart time of the PriorCyc
                                    'if the Current Cycle starts after the current time, use this time
                                    prevCycleCurrentTime = cycle.PriorCycle.SIM_NextOKStartTime_SAM
                                    cycle.SIM_StartTime_SAM = prevCycleCurrentTime
                                    cycle.SIM_EndTime_SAM = cycle.SIM_StartTime_SAM + cycle.SIM_Duration_Seconds + stnDelay
                                    cycle.SIM_NextOKStartTime_SAM = cycle.SIM_EndTime_SAM + runtime.StationDevice.SoakTimeSeconds
                                    prevCycleCurrentTime = cycle.SIM_EndTime_SAM
                                Else
                                    'If our current time is ahead of the last cycle time we have to use the Current Time
                                    cycle.SIM_StartTime_SAM = prevCycleCurrentTime
                                    cycle.SIM_EndTime_SAM = cycle.SIM_StartTime_SAM + cycle.SIM_Duration_Seconds + stnDelay
                                    cycle.SIM_NextOKStartTime_SAM = cycle.SIM_EndTime_SAM + runtime.StationDevice.SoakTimeSeconds
                                    prevCycleCurrentTime = cycle.SIM_EndTime_SAM
                                End If
                                stationCurrentTime += 1
                                cycle.SIM_Status = SIMStatus_e.ok_sim

                                ' In auto-adjust mode each scheduled cycle also records an
                                ' emulation event at its end time.
                                If emuOpt = EmulationOptions_e.AutoAdjustSim_e Then AddEmuEvent(prevCycleCurrentTime, cycle, fromDate, iDay)

                            Else  'Program based schedule logic applies.
                                ' A first cycle has no soak to wait for, so it starts as soon as
                                ' the previous cycle of any station ends.
                                cycle.SIM_StartTime_SAM = prevCycleCurrentTime
                                cycle.SIM_EndTime_SAM = cycle.SIM_StartTime_SAM + cycle.SIM_Duration_Seconds + stnDelay
                                cycle.SIM_NextOKStartTime_SAM = cycle.SIM_EndTime_SAM + runtime.StationDevice.SoakTimeSeconds
                                prevCycleCurrentTime = cycle.SIM_EndTime_SAM
                                stationCurrentTime += 1
                                cycle.SIM_Status = SIMStatus_e.ok_sim
                                If emuOpt = EmulationOptions_e.AutoAdjustSim_e Then AddEmuEvent(prevCycleCurrentTime, cycle, fromDate, iDay)
                            End If
                        End If
                    End If
                Next
                ' Scheduling stops after the round in which the running time passes 86400 seconds,
                ' one full day.
                If prevCycleCurrentTime > 86400 Then
                    Exit For
                End If
            Next

            ' Every cycle adds the delay after itself, but nothing follows the last one, so one
            ' delay is removed. Example: with a 10 s delay the example above ends at 1220, giving
            ' 1210.
            If ssgActiveRts.Count > 0 AndAlso stnDelay > 0 Then
                prevCycleCurrentTime = prevCycleCurrentTime - stnDelay
            End If

            myTotalProgramRuntimePerStart = prevCycleCurrentTime

            ' Only start times that are not OFF count toward the per-program total.
            For Each sst As StartTime In ProgramStartTimes
                If Not sst.IsOFF Then numStaredCycles += 1S
            Next

            ' Example: 1210 s per start with three active start times gives 3630 s.
            myTotalProgramRuntimePerProgram = numStaredCycles * prevCycleCurrentTime

            Return prevCycleCurrentTime
        Catch ex As Exception
            ' After handling, execution leaves the Try, so the function returns 0.
            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
            handler.HandleException(ex, True)

        Finally
            Try
                ' Runs on every exit, early returns included, so totals are refreshed even when
                ' the simulation ends early; its own errors are handled so they do not replace the
                ' return value.
                If Not ssgActiveRts Is Nothing Then
                    ssgActiveRts.Clear()
                    ssgActiveRts = Nothing
                End If
                UpdateProgramTotals()
            Catch ex As Exception
                Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                handler.HandleException(ex, True)
            End Try
        End Try


    End Function
    ''' <summary>
    ''' Get the Program Duration
    ''' </summary>
    ''' <param name="emuOpt"></param>
    ''' <param name="fromDate"></param>
    ''' <param name="iDay"></param>
    ''' <returns>The Program Duration</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetProgramDuration(ByVal emuOpt As EmulationOptions_e, ByVal fromDate As Date, Optional ByVal iDay As Integer = 1) As Integer

        Try
            ' Any exception the inner function lets escape becomes a duration of 0.
            Return GetProgramDurationAux(emuOpt, fromDate, iDay)
        Catch ex As Exception
            Return 0
        End Try

    End Function

    Public Overrides Sub ClearProgramTotals()
        ' Only the per-program total is reset; the per-start total keeps its last simulated value.
        myTotalProgramRuntimePerProgram = 0
    End Sub

#End Region

    Public ReadOnly Property NonWaterWindowRef() As INonWaterWindow Implements IACCProgram.NonWaterWindowRef
        Get
            ' Exposes the same ACC non-water window through the interface type.
            Return NonWaterWindowACC
        End Get
    End Property

End Class

End Namespace
