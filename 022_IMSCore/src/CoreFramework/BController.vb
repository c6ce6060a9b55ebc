' Models an irrigation controller and its watering programs for the emulation layer. BController
' picks a rule set from its controller type and builds default sensors, programs and start times.
' New programs and start times take their IDs from per-table counters on the IMMSSystem passed in,
' which are advanced as they are used. ResetController moves stations, programs, runtimes and
' start times into the deleted lists so they stay tracked for removal. BProgram keeps at most one
' runtime per station and simulates one start of a program, cycle by cycle, to fill the per-start
' and per-program run totals.
Imports ControllerEmulation.SharedLib
Imports ControllerEmulation
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation.IMMSControllerRules

Namespace CoreFramework

''' <summary>
''' Most setters mark the controller Modified, except while it is initializing or data is being
''' loaded, so loading stored values does not flag the record as changed.
''' </summary>
Public Class BController
    Inherits ControllerBase
    Implements ITransmissionMarker

    Private mRepairFlag As Boolean
    ''' <summary>
    ''' Both default to the moment the controller object is created.
    ''' </summary>
    Private mDamagedDate As Date = Now
    Private mDamagedTime As Date = Now
    Private mRainOffDate As String = Now.ToString
    Private mKillFlag As Boolean
    Private mModifiedFlag As Boolean
    Private mNewICCFlag As Boolean
    ''' <summary>
    ''' Set by the constructor and the ControllerType setter; Rules returns it only for types other
    ''' than ICC, ProC and SRC.
    ''' </summary>
    Private mRules As IControllerRules
    Private mMarkedForTransmission As Boolean = False
    ''' <summary>
    ''' Holds the value exactly as assigned, even types for which the setter falls back to the
    ''' no-controller rule set.
    ''' </summary>
    Private mControllerType As IMMSEnums.ControllerType_e = IMMSEnums.ControllerType_e.No_Controller

    Public Property MarkedForTransmission() As Boolean Implements ITransmissionMarker.MarkedForTransmission
        Get
            Return mMarkedForTransmission
        End Get
        Set(ByVal Value As Boolean)
            mMarkedForTransmission = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces any existing sensors with three blank ones numbered 1 to 3, each pointing back to
    ''' this controller.
    ''' </summary>
    Public Sub CreateEmptySensors()

        Try
            Me.Sensors.Clear()

            For i As Integer = 0 To 2
                Dim snsr As New Sensor()
                snsr.Controller = Me
                ' -1 gives the sensor no ID yet, unlike the positive IDs that programs and start
                ' times take from the system counters.
                snsr.SensorID = -1
                snsr.SensorNumber = i + 1
                snsr.SensorResponse = IMMSEnums.SensorResponse_e.Report_Only
                snsr.SensorShutdownTime = 0
                snsr.SensorType = IMMSEnums.SensorTypes_e.None
                Me.Sensors.Add(snsr)
            Next

        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
            handler.HandleException(ex, True)
        End Try

    End Sub


#Region " Public Members "

    Public Property NewICCFlag() As Boolean
        Get
            Return mNewICCFlag
        End Get
        Set(ByVal value As Boolean)
            mNewICCFlag = value
            ' The same guard appears in every flag setter, so values assigned during
            ' initialization or a load leave DataStatus untouched.
            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property ModifiedFlag() As Boolean
        Get
            Return mModifiedFlag
        End Get
        Set(ByVal value As Boolean)
            mModifiedFlag = value
            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property KillFlag() As Boolean
        Get
            Return mKillFlag
        End Get
        Set(ByVal value As Boolean)
            mKillFlag = value

            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property RepairFlag() As Boolean
        Get
            Return mRepairFlag
        End Get
        Set(ByVal value As Boolean)
            mRepairFlag = value

            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If

        End Set
    End Property

    Public Property DamagedDate() As Date
        Get
            Return mDamagedDate

        End Get
        Set(ByVal value As Date)
            mDamagedDate = value

            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property DamagedTime() As String
        Get
            Return mDamagedTime
        End Get
        Set(ByVal value As String)
            mDamagedTime = value

            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Appends one program after the existing ones and returns it, or returns Nothing if any step
    ''' throws, since the Catch is empty.
    ''' </summary>
    Public Function AddProgram(ByVal priam As IMMSSystem)
        Try
            Dim stCt, prgCt As Integer
            Select Case Me.ControllerType
                Case IMMSEnums.ControllerType_e.SRC_Controller
                    stCt = 3
                    prgCt = 4
                Case IMMSEnums.ControllerType_e.ICC_Controller
                    stCt = 4
                    prgCt = 8
                Case IMMSEnums.ControllerType_e.ProC_Controller
                    stCt = 3
                    prgCt = 4
                Case IMMSEnums.ControllerType_e.Other
                    stCt = 6
                    prgCt = 10
                ' Types with no case here, None included, keep prgCt at 0, so the program gets no
                ' start times.
                Case IMMSEnums.ControllerType_e.None

                Case IMMSEnums.ControllerType_e.Other
                    stCt = 6
                    prgCt = 10
            End Select

            ' Programs are numbered from 1, so with three existing programs the new one gets index
            ' 4.
            Dim progIndex As Integer = Me.ProgramsList.Count + 1
            Dim p As BProgram = New BProgram(Me, Me.ControllerType, progIndex)
            Dim st As New StartTimes(prgCt)
            Dim newstin As StartTimeIMMS

            For m As Integer = 1 To prgCt
                ' The start-time counter on priam is used as this start time's ID and then
                ' incremented, so each start time gets the next consecutive value.
                newstin = New StartTimeIMMS(I18n.GetString("EMUL_OFF_148"), priam(IMMSEnums.TableType.StartTimes_tt_e), m, p)
                st.add(newstin)
                priam(IMMSEnums.TableType.StartTimes_tt_e) += 1
            Next

            p.Runtimes = New Runtimes()
            p.ProgramStartTimes = st
            ' The program ID comes from the Programs counter, which is advanced only after the
            ' program is added to the list.
            p.ProgramID = CInt(priam(IMMSEnums.TableType.Programs_tt_e))
            Me.ProgramsList.Add(p)
            priam(IMMSEnums.TableType.Programs_tt_e) += 1
            Return p
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Discards the current programs without adding them to DeletedPrograms, then builds stCt
    ''' programs with prgCt start times each.
    ''' </summary>
    Public Overrides Sub CreateEmptyPrograms(ByVal priam As IMMSSystem)
        Try
            Me.ProgramsList.Clear()
            Dim stCt As Integer
            Dim prgCt As Integer
            Select Case Me.ControllerType
                Case IMMSEnums.ControllerType_e.No_Controller
                    stCt = 3
                    prgCt = 4
                Case IMMSEnums.ControllerType_e.SRC_Controller
                    stCt = 3
                    prgCt = 4
                Case IMMSEnums.ControllerType_e.ICC_Controller
                    stCt = 4
                    prgCt = 8
                Case IMMSEnums.ControllerType_e.ProC_Controller
                    stCt = 3
                    prgCt = 4
            End Select
            ' For ICC this is 4 programs of 8 start times, using 32 start-time IDs and 4 program
            ' IDs; types not listed above leave stCt at 0 and create no programs.
            For j As Integer = 1 To stCt
                Dim p As New BProgram(Me, Me.ControllerType, j)
                Dim st As New StartTimes(prgCt)
                Dim newstin As StartTimeIMMS

                For m As Integer = 1 To prgCt
                    newstin = New StartTimeIMMS(I18n.GetString("EMUL_OFF_148"), priam(IMMSEnums.TableType.StartTimes_tt_e), m, p)
                    st.add(newstin)
                    priam(IMMSEnums.TableType.StartTimes_tt_e) += 1
                Next

                p.Runtimes = New Runtimes()
                p.ProgramStartTimes = st
                p.ProgramID = CInt(priam(IMMSEnums.TableType.Programs_tt_e))
                Me.ProgramsList.Add(p)
                priam(IMMSEnums.TableType.Programs_tt_e) += 1
            Next

        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
            handler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Constructors and Initializers "


    ''' <summary>
    ''' The rule set chosen here matches the one the ControllerType setter would choose for the same
    ''' type.
    ''' </summary>
    Public Sub New(ByVal ct As IMMSEnums.ControllerType_e)
        MyBase.New()

        Me.mControllerType = ct

        Select Case ct
            Case IMMSEnums.ControllerType_e.ICC_Controller
                Me.mRules = New ICCRules

            Case IMMSEnums.ControllerType_e.ProC_Controller
                Me.mRules = New PROCRules

            Case IMMSEnums.ControllerType_e.SRC_Controller
                Me.mRules = New SRCRules

            Case Else
                Me.mRules = New NoControllerRules

        End Select

    End Sub


    ''' <summary>
    ''' Puts the controller back into an empty, no-controller state while keeping everything removed
    ''' in the deleted lists.
    ''' </summary>
    Public Overrides Sub ResetController(ByVal priam As IMMSSystem)

        Try
            ' Assigning through the property also swaps the rule set to no-controller rules.
            ControllerType = IMMSEnums.ControllerType_e.No_Controller
            ' The stations are added to the deleted list before the live list is cleared, so they
            ' stay tracked for deletion.
            Me.DeletedStationList.AddRange(Me.StationList)
            Me.DataStatus = DataStatus_e.Modified
            ' The owning system is marked too, so the change is picked up at that level.
            Site.System.DataStatus = DataStatus_e.Modified

            If Me.StationList.Count > 0 Then
                Me.StationList.Clear()
            End If

            ' The runtimes and start times of each program are moved to that program's deleted
            ' lists before the program itself is moved.
            For Each prog As ProgramBase In Me.ProgramsList

                prog.DeletedRuntimes.AddRange(prog.Runtimes)

                If prog.Runtimes.Count > 0 Then
                    prog.Runtimes.Clear()
                End If

                prog.DeletedStartTimes.AddRange(prog.ProgramStartTimes)

                If prog.ProgramStartTimes.Count > 0 Then
                    prog.ProgramStartTimes.Clear()
                End If

            Next

            Me.DeletedPrograms.AddRange(Me.ProgramsList)

            If Me.ProgramsList.Count > 0 Then
                Me.ProgramsList.Clear()
            End If

            ' The address is cleared last, after all child collections are empty.
            Me.ControllerAddress = 0
        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
            handler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Properties "

    Public Overrides Property ControllerType() As IMMSEnums.ControllerType_e
        Get
            Return mControllerType
        End Get
        Set(ByVal value As IMMSEnums.ControllerType_e)
            ' The raw value is stored first; the normalization below only changes which rule set
            ' is created.
            mControllerType = value
            Select Case value

                Case IMMSEnums.ControllerType_e.ICC_Controller, IMMSEnums.ControllerType_e.ProC_Controller, IMMSEnums.ControllerType_e.SRC_Controller


                ' Any type outside the three known ones, for example Other, falls through to
                ' no-controller rules.
                Case Else
                    value = IMMSEnums.ControllerType_e.No_Controller

            End Select

            Select Case value
                Case IMMSEnums.ControllerType_e.ICC_Controller

                    Me.mRules = New ICCRules()
                Case IMMSEnums.ControllerType_e.ProC_Controller

                    Me.mRules = New PROCRules()

                Case IMMSEnums.ControllerType_e.SRC_Controller

                    Me.mRules = New SRCRules()
                Case IMMSEnums.ControllerType_e.No_Controller, IMMSEnums.ControllerType_e.Other_Controller
                    Me.mRules = New NoControllerRules()
            End Select

            If Not IsInitializing AndAlso Not LoadStatusManager.IsLoading Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property StationDevices() As StationDevices
        Get
            Return Me.StationList
        End Get
    End Property

    ''' <summary>
    ''' Season adjustment ranges from 10 to 150 in steps of 10.
    ''' </summary>
    Public Overrides ReadOnly Property MaxSeasonAdjust() As Integer
        Get
            Return 150
        End Get
    End Property

    Public Overrides ReadOnly Property MinSeasonAdjust() As Integer
        Get
            Return 10
        End Get
    End Property

    Public Overrides ReadOnly Property SeasonAdjustIncrement() As Integer
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' A controller counts as off when its power is off, or when a nonzero rain-off period starting
    ''' at OffDate has not yet run out.
    ''' </summary>
    Public Overrides ReadOnly Property IsOff() As Boolean
        Get
            If Not Me.PowerState Then
                Return True
            End If
            Dim dt As Date = Me.OffDate
            Dim offDays As Integer = Me.RainOffDays
            ' The Boolean comparison converts to -1 or 0 and is masked bitwise with the day count.
            ' Off 2 days ago with RainOffDays 3 gives -1 And 3 = 3, so True. With RainOffDays 0
            ' the result is always False.
            Dim rainOffExpired As Boolean = CBool((DateDiff("d", dt, Now) <= offDays) And offDays)

            If rainOffExpired Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' LocalID is zero-padded to two digits below 100 and to at least three digits otherwise, so ID
    ''' 5 gives "(05) Name" and ID 123 gives "(123) Name".
    ''' </summary>
    Public Overrides ReadOnly Property FullName() As String
        Get
            If Me.LocalID < 100 Then
                Dim str3 As String = "(" & Format(Me.LocalID, "00") & ") "
                Return (str3 & Me.ControllerName)
            Else
                Dim str4 As String = "(" & Format(Me.LocalID, "000") & ") "
                Return (str4 & Me.ControllerName)
            End If

        End Get
    End Property

    ''' <summary>
    ''' For the three known types a new rule object is built on every call, so state set on a
    ''' returned instance is not kept between calls.
    ''' </summary>
    Public Overrides ReadOnly Property Rules() As ControllerEmulation.IControllerRules
        Get
            Select Case ControllerType
                Case IMMSEnums.ControllerType_e.ICC_Controller
                    Return New ICCRules
                Case IMMSEnums.ControllerType_e.ProC_Controller
                    Return New PROCRules
                Case IMMSEnums.ControllerType_e.SRC_Controller
                    Return New SRCRules
                Case Else
                    Return Me.mRules
            End Select
        End Get
    End Property

#End Region

End Class

''' <summary>
''' A watering program. Its run totals are filled in by CalculateProgramDuration.
''' </summary>
<Serializable()> _
Public Class BProgram : Inherits ProgramBase

    ''' <summary>
    ''' Excluded from serialization along with the rest of the object's transient state.
    ''' </summary>
    <NonSerialized()> Private handler As New UnexpectedExceptionHandler("IMMSSystem")

    ''' <summary>
    ''' Allows at most one runtime per station of the owning controller. A Nothing argument fails
    ''' the TypeOf test and is ignored.
    ''' </summary>
    Public Overrides Sub AddRuntime(ByVal rt As RuntimeBase)
        If (TypeOf (rt) Is RuntimeBase) Then
            If Not Me.Controller Is Nothing Then
                If Me.Runtimes.Count < Me.Controller.StationList.Count Then
                    Me.Runtimes.Add(rt)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignores rtType and returns a new collection holding every runtime of the program.
    ''' </summary>
    Overrides Function GetFilteredRuntimes(ByVal rtType As RuntimeFilterType_e) As Runtimes

        Dim filtRuns As Runtimes = New Runtimes
        Dim r As RuntimeBase

        For Each r In Runtimes
            filtRuns.Add(r)
        Next

        Return filtRuns

    End Function

    ''' <summary>
    ''' Start-time capacity is 8 for ICC and 4 for ProC and SRC; other types keep the default set by
    ''' the base class.
    ''' </summary>
    Public Sub New(ByVal ctlr As ControllerBase, ByVal ct As IMMSEnums.ControllerType_e, ByVal progIndex As Integer)

        Try


            Select Case ct

                Case IMMSEnums.ControllerType_e.ICC_Controller
                    Me.ProgramStartTimes = New StartTimes(8)

                Case IMMSEnums.ControllerType_e.ProC_Controller
                    Me.ProgramStartTimes = New StartTimes(4)

                Case IMMSEnums.ControllerType_e.SRC_Controller
                    Me.ProgramStartTimes = New StartTimes(4)

            End Select

            Me.ProgramIndex = progIndex
            Me.Controller = ctlr

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both raw totals are in seconds and stay at their last computed value until
    ''' CalculateProgramDuration runs again.
    ''' </summary>
    Public Overrides ReadOnly Property TotalProgramRunTimePerProgram() As Integer
        Get
            Return Me.myTotalProgramRuntimePerProgram
        End Get
    End Property

    Public Overrides ReadOnly Property TotalProgramRunTimePerStart() As Integer
        Get
            Return Me.myTotalProgramRuntimePerStart
        End Get
    End Property

    ''' <summary>
    ''' Returns a friendly version of TotalProgramRuntime seconds.  rather then returning XXs, it returns HH:MM.
    ''' </summary>
    Public Overrides ReadOnly Property TotalProgramRuntimePerStartFormatted() As String
        Get
            ' Shows whole hours, zero-padded to two digits only at 10 or more, and whole minutes.
            ' For example, 3725 seconds gives "1:02" and 37800 gives "10:30".
            Dim ts As TimeSpan = TimeSpan.FromSeconds(Me.myTotalProgramRuntimePerStart)
            Dim hrs, mins As String
            Dim fulltime As String

            If ts.TotalHours >= 10 Then
                hrs = Format(Fix(ts.TotalHours), "00")
            Else
                hrs = Fix(ts.TotalHours).ToString
            End If
            mins = Format(ts.Minutes, "00")
            fulltime = hrs & ":" & mins

            Return fulltime
        End Get
    End Property

    ''' <summary>
    ''' Returns a friendly version of TotalProgramRunTimePerProgram seconds.  rather then returning XXs, it returns HH:MM.
    ''' </summary>
    Public Overrides ReadOnly Property TotalProgramRuntimePerProgramFormatted() As String
        Get
            Dim ts As TimeSpan = TimeSpan.FromSeconds(Me.myTotalProgramRuntimePerProgram)
            Dim hrs, mins As String
            Dim fulltime As String

            If ts.TotalHours >= 10 Then
                hrs = Format(Fix(ts.TotalHours), "00")
            Else
                hrs = Fix(ts.TotalHours).ToString
            End If
            mins = Format(ts.Minutes, "00")
            fulltime = hrs & ":" & mins

            Return fulltime
        End Get
    End Property

    ''' <summary>
    ''' Lays out every cycle of one program start back to back, honouring valve delay and soak
    ''' times, and returns the start's length in seconds.
    ''' </summary>
    Private Function CalculateProgramDuration(ByVal mOption As ControllerEmulation.EmulationOptions_e, ByVal fromDate As Date, Optional ByVal iDay As Integer = 1) As Integer

        Dim StartTimes As New ArrayList
        Dim SAM As Integer
        Dim i As Integer
        Dim j As Integer
        Dim NumCycles As Integer
        Dim MaxCycle As Integer
        Dim FilteredRuntimes As Runtimes
        Dim Scale As Single
        Dim ValveDelay As Integer

        Try

            ' Only the schedule, test and IR schedule modes pick a runtime set to simulate.
            Select Case Me.Controller.ControllerMode
                Case ControllerMode_e.ES_SCHEDULES_MODE, ControllerMode_e.ES_TEST_MODE
                    FilteredRuntimes = Me.GetFilteredRuntimes(RuntimeFilterType_e.SCHED_RUNS)
                Case ControllerMode_e.IR_SCHEDULES_MODE
                    FilteredRuntimes = Me.GetFilteredRuntimes(RuntimeFilterType_e.FLO_RUNS)
                Case Else

            End Select

            If Not Me.Controller Is Nothing Then
                ValveDelay = Me.Controller.ValveDelay
            End If

            For Each r As RuntimeBase In FilteredRuntimes

                i += 1

                Scale = r.GetScaledRuntimInSeconds
                ' The program index passed to the validator is zero-based.
                Dim ValidatedTime As Integer = IMMSTools.ValidateTimeInt(Controller, r.Program.ProgramIndex - 1, CInt(Scale))

                Scale = ValidatedTime

                Dim Am_Pm As Integer

                ' The validated seconds are rounded to the nearest minute, with 30 seconds
                ' rounding up: 150 s becomes 180, 89 s becomes 60 and 29 s becomes 0, which is
                ' skipped below.
                If Scale Mod 60 < 30 Then
                    Am_Pm = 0
                Else
                    Am_Pm = 60
                End If

                Scale = (Scale \ 60) * 60
                Scale = Scale + Am_Pm

                'Skip runtimes that are zero after scaling.
                If Scale > 0 Then

                    Me.HasDuration = True

                    'If the option is run the test wizard test then we do not need to create all of the cycles
                    If Me.HasDuration AndAlso mOption = ControllerEmulation.EmulationOptions_e.EMUL_TEST Then
                        ' In test mode this returns a fixed 120 at the first runtime with nonzero
                        ' duration. No cycles are generated and myTotalProgramRuntimePerStart is not updated;
                        ' the Finally block still runs.
                        Return 120
                    Else
                        ' Each runtime's cycles are generated here. NumCycles counts all cycles
                        ' and MaxCycle the most held by one runtime; both bound the loop below.
                        r.GenerateCycles(Scale)
                        NumCycles += r.Cycles.Count

                        If r.Cycles.Count > MaxCycle Then
                            MaxCycle = r.Cycles.Count
                        End If

                        StartTimes.Add(r)

                    End If


                End If

            Next

            Dim tempvar2 As Integer
            ' Schedules cycles in rounds: round n takes cycle n of every runtime in turn, each
            ' starting where the previous one ended. For example, station A has two 300 s cycles
            ' with 600 s soak, station B one 300 s cycle, and there is no valve delay. A0 runs
            ' 0-300 (next allowed start 900) and B0 300-600; A1 then waits until 900 and runs
            ' 900-1200.
            While True

                If j = NumCycles Then Exit While
                If tempvar2 > MaxCycle Then Exit While

                For Each r As RuntimeBase In StartTimes

                    If r.Cycles.Count > 0 Then

                        Dim c As CycleInfo = r.Cycles.Item(tempvar2)

                        If Not c Is Nothing Then


                            If Not c.PriorCycle Is Nothing Then

                                ' When the station's previous cycle is still soaking, the cursor
                                ' jumps forward to the time that cycle allows.
                                If SAM < c.PriorCycle.SIM_NextOKStartTime_SAM Then
                                    SAM = c.PriorCycle.SIM_NextOKStartTime_SAM

                                    c.SIM_StartTime_SAM = SAM
                                    ' The valve delay is added after every cycle; the one after
                                    ' the final cycle is removed once the loop ends.
                                    c.SIM_EndTime_SAM = c.SIM_StartTime_SAM + c.SIM_Duration_Seconds + ValveDelay
                                    c.SIM_NextOKStartTime_SAM = c.SIM_EndTime_SAM + r.StationDevice.SoakTimeSeconds
                                    SAM = c.SIM_EndTime_SAM
                                Else

                                    c.SIM_StartTime_SAM = SAM
                                    c.SIM_EndTime_SAM = c.SIM_StartTime_SAM + c.SIM_Duration_Seconds + ValveDelay
                                    c.SIM_NextOKStartTime_SAM = c.SIM_EndTime_SAM + r.StationDevice.SoakTimeSeconds
                                    SAM = c.SIM_EndTime_SAM

                                End If

                                j += 1

                                c.SIM_Status = SIMStatus_e.Scheduled

                                If mOption = EmulationOptions_e.EMUL_LOG Then
                                    ' In log mode each scheduled cycle is recorded as an event,
                                    ' stamped with its end time.
                                    Me.AddEmuEvent(SAM, c, CStr(fromDate), iDay)
                                End If

                            Else

                                c.SIM_StartTime_SAM = SAM
                                c.SIM_EndTime_SAM = c.SIM_StartTime_SAM + c.SIM_Duration_Seconds + ValveDelay
                                c.SIM_NextOKStartTime_SAM = c.SIM_EndTime_SAM + r.StationDevice.SoakTimeSeconds
                                SAM = c.SIM_EndTime_SAM
                                j += 1

                                c.SIM_Status = SIMStatus_e.Scheduled

                                If mOption = EmulationOptions_e.EMUL_LOG Then
                                    Me.AddEmuEvent(SAM, c, CStr(fromDate), iDay)
                                End If

                            End If

                        End If

                    End If


                Next
                tempvar2 += 1

                ' Stops once the schedule runs past 86400 seconds, the length of one day.
                If SAM > 86400 Then Exit While

            End While


            ' Cycles are cleared so the next calculation generates them afresh; errors while
            ' clearing are ignored.
            Try

                For Each r As RuntimeBase In StartTimes
                    r.Cycles.Clear()
                Next

            Catch

            End Try

            If StartTimes.Count > 0 AndAlso ValveDelay > 0 Then
                SAM = SAM - ValveDelay ' remove ValveDelay no ValveDelay needed after the last station
            End If

            ' For example, two 300 s stations with a 10 s valve delay end at 620, which becomes
            ' 610 per start; with three start times not set to off, the program total is 1830.
            Me.myTotalProgramRuntimePerStart = SAM

            Dim ProgramStartTimesCount As Int16
            Dim st As StartTime

            For Each st In Me.ProgramStartTimes
                If Not st.IsOFF Then
                    ProgramStartTimesCount += 1
                End If
            Next

            Me.myTotalProgramRuntimePerProgram = ProgramStartTimesCount * SAM


            Return SAM

        Catch ex As Exception

            Dim uneh As New UnexpectedExceptionHandler("IMMSSystem")

            uneh.HandleException(ex, True)

        Finally

            ' Runs on every exit, including the early test-mode return and the exception path.
            Me.UpdateProgramTotals()

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 if the calculation throws, since secs keeps its default.
    ''' </summary>
    Public Overrides Function GetProgramDuration(ByVal emuOpt As ControllerEmulation.EmulationOptions_e, ByVal fromDate As Date, Optional ByVal iDay As Integer = 1) As Integer

        Dim secs As Integer

        Try

            secs = CalculateProgramDuration(emuOpt, fromDate, iDay)

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

        Return secs

    End Function

    ''' <summary>
    ''' Resets only the per-program total to 0; the per-start total keeps its value.
    ''' </summary>
    Public Overrides Sub ClearProgramTotals()
        Me.myTotalProgramRuntimePerProgram = Nothing
    End Sub

End Class

End Namespace
