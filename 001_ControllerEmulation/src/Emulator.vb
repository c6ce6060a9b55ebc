' Emulates a day-by-day run of a controller's watering programs and records, for each day, the
' start time each program band would actually get under the controller's slot and stacking rules.
' RunEmulator reads the slot limits, sets the date range and calls EmulateEachDay, which calls
' EmulateOneDay for each date. EmulateOneDay builds the day's bands from the programs' start
' times, sets their durations and drops empty ones, then ApplyConstraintsAndScoreEvents steps a
' simulated clock to start and finish bands. The slot counters and per-program running counts are
' shared by UpdateProgramEventList, FinishedCheckAndEventCounts and FinishWaterEvent, and
' ClearRunningPrograms resets them before each day. Each scored day is appended to
' BandCollectionsByDay, which DisplayResults shows once Status is Finished.
#Region "Imports"
#End Region

<Serializable()> Public Class Emulator
    Implements ControllerEmulation.IEmulator

#Region "private vars"
    ''' <summary>
    ''' Holds one scored StartTimeProgramBands per emulated day, in day order. EmulateEachDay clears
    ''' it at the start of a run and EmulateOneDay appends to it.
    ''' </summary>
    Dim m_BandsByDay As New ControllerEmulation.StartTimeProgramBandsByDay
    ''' <summary>
    ''' The setter of the Controller property also copies the controller's ProgramSlots into
    ''' _EmulatorSlots.
    ''' </summary>
    Private m_Controller As IController
    ''' <summary>
    ''' eventsCreated counts the day's bands that have been started or set aside as not running that
    ''' day, and the day ends when it equals the band count. maxAllowedSlots is the controller's
    ''' slot limit checked before any start. CurRunningPrograms is the number of slots in use: 4 for
    ''' an SSG band, 1 for others, none for program F or ICC program D.
    ''' </summary>
    Private eventsCreated, maxAllowedSlots, CurRunningPrograms As Integer
    ''' <summary>
    ''' The SSG count feeds the SmartstackSSG rules. The D and F counts are only ever reset to zero.
    ''' </summary>
    Private m_RunningSSGPrograms, m_RunningDPrograms, m_RunningFPrograms As Integer
    ''' <summary>
    ''' Stack and overlap counts of running bands feed the Conventional and SmartstackSSG start
    ''' rules.
    ''' </summary>
    Private m_RunningStackPrograms, m_RunningOverLapPrograms As Integer
    ''' <summary>
    ''' Upper bound for CurRunningPrograms and the limit checked for program F bands. The default of
    ''' 6 is replaced from the controller's ProgramSlots.
    ''' </summary>
    Private _EmulatorSlots As Integer = 6
    ''' <summary>
    ''' RunEmulator will not start while this is Running_e, and DisplayResults only opens when it is
    ''' Finished.
    ''' </summary>
    Private _Status As EmulatorStatus_e = EmulatorStatus_e.Finished

    Public Const SECONDS_24HOUR As Long = 86400 'One day in seconds
    ''' <summary>
    ''' Six elements, indexes 0 to 5, for program indexes 1 to 6. Each holds how many of that
    ''' program's bands are running, so ProgramIsRunning can stop a second start of the same
    ''' program.
    ''' </summary>
    Private _RunningEmulatorProgram(5) As Short 'Running EmulatorPrograms
    ''' <summary>
    ''' Kept out of serialization of the otherwise serializable emulator.
    ''' </summary>
    <NonSerialized()> Dim UnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
#End Region

#Region "Public Enumerated Classes"
    ''' <summary>
    ''' EmulateEachDay resets this to 1. ApplyConstraintsAndScoreEvents has a parameter of the same
    ''' name that hides it inside that method.
    ''' </summary>
    Public CurrentEmulationDay As Integer = 1
#End Region

    ''' <summary>
    ''' Constructor.  Sets the controller to be emulated.
    ''' </summary>
    ''' <param name="ctlr">Controller</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ctlr As IController)
        ' Goes through the Controller property so _EmulatorSlots is also taken from the
        ' controller. A Nothing controller throws in the setter and the exception goes to the
        ' handler.
        Try
            Me.Controller = ctlr

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Called by RunEmulator at the start of each run. It resets all counters, then reads both slot
    ''' limits. Any exception here is swallowed, so earlier limits stay in place.
    ''' </summary>
    Private Sub SetEmulatorParameters(ByVal emuController As IController)

        Try
            ClearRunningPrograms()

            ' Load default emulator settings (updated from controller with ACC)
            maxAllowedSlots = emuController.GetMaxAvailableSlots
            _EmulatorSlots = emuController.ProgramSlots

        Catch err As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets and Gets the state of the emulator
    ''' </summary>
    ''' <value>The emulator status</value>
    ''' <returns>The current emulator status</returns>
    ''' <remarks></remarks>
    Public Property Status() As EmulatorStatus_e
        Get
            Return Me._Status
        End Get
        Set(ByVal Value As EmulatorStatus_e)
            Me._Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Acts only when the day number passed as progIndex is 1 and the day is today. It then empties
    ''' every emulator program's band list and hands each band of the day back to its program. Other
    ''' days get only the sort.
    ''' </summary>
    Private Sub AddClockedElapsedWateringProgramEvent(ByVal score As StartTimeProgramBands, _
                                                      ByVal progIndex As Integer, _
                                                      ByVal emulateThisDay As DateTime)
        Try
            Dim wp As IProgram
            Dim bnd As StartTimeProgramBand
            ' Sorted in place before the check, so the caller's collection is sorted on every
            ' call, and on day 1 each program's band list is filled in this sorted order.
            score.Sort()
            If progIndex = 1 AndAlso emulateThisDay.Date = Now.Date Then
                If Not Controller.EmulatorPrograms Is Nothing Then
                    For Each wp In Controller.EmulatorPrograms
                        wp.StartTimeProgramBands.Clear()
                    Next
                End If
                For Each bnd In score
                    ' Relies on Controller.EmulatorPrograms holding program index n at position n
                    ' - 1. Bands whose parent program index is outside 1 to 6 are not handed to
                    ' any program.
                    Select Case bnd.ParentStartTime.ParentProgram.ProgramIndex
                        Case 1
                            wp = Controller.EmulatorPrograms(0)
                            wp.StartTimeProgramBands.Add(bnd)
                        Case 2
                            wp = Controller.EmulatorPrograms(1)
                            wp.StartTimeProgramBands.Add(bnd)
                        Case 3
                            wp = Controller.EmulatorPrograms(2)
                            wp.StartTimeProgramBands.Add(bnd)
                        Case 4
                            wp = Controller.EmulatorPrograms(3)
                            wp.StartTimeProgramBands.Add(bnd)
                        Case 5
                            wp = Controller.EmulatorPrograms(4)
                            wp.StartTimeProgramBands.Add(bnd)
                        Case 6
                            wp = Controller.EmulatorPrograms(5)
                            wp.StartTimeProgramBands.Add(bnd)

                    End Select

                Next

                Exit Sub
            End If

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, False)

        End Try


    End Sub

    Public Property BandCollectionsByDay() As ControllerEmulation.StartTimeProgramBandsByDay
        Get
            ' The caller gets this same collection object, not a copy, so EmulateOneDay's Add goes
            ' straight into m_BandsByDay.
            BandCollectionsByDay = m_BandsByDay
        End Get
        Set(ByVal Value As ControllerEmulation.StartTimeProgramBandsByDay)
            m_BandsByDay = Value
        End Set
    End Property


    ''' <summary>
    ''' curDay is 1-based and counts from StartDate. For example, a StartDate of the 3rd and curDay
    ''' 2 give an EmulationDate of the 4th. The steps run in a fixed order: build bands, sort, set
    ''' durations and remove empty bands, then score. Scoring needs durations and needs the
    ''' zero-duration bands gone.
    ''' </summary>
    Private Sub EmulateOneDay(ByVal emuOpt As EmulationOptions_e, ByVal day As DateTime, ByVal curDay As Integer)
        Try
            Dim BandsByDay As StartTimeProgramBands
            Dim tmp As Integer
            Dim tempBandCount As Integer

            ' First, create the collection with all the programming available
            BandsByDay = New StartTimeProgramBands
            BandsByDay.EmulationDate = DateAdd(DateInterval.Day, curDay - 1, StartDate).ToShortDateString
            ' Fills BandsByDay in place through the ByRef parameter. The function's return value
            ' is not used.
            AddWateringProgramEvents(BandsByDay, curDay, day, emuOpt) 'Adds event to Bands

            BandsByDay.Sort()

            ' Are we emulating today's events so set real run times to the emulated times...
            If curDay = 1 AndAlso day.Date = Now().Date Then
                For Each bnd As ControllerEmulation.StartTimeProgramBand In BandsByDay
                    For Each p As IProgram In Controller.EmulatorPrograms
                        If p.ProgramID = bnd.ParentStartTime.ParentProgram.ProgramID Then
                            If Not p.StartTimeProgramBands.Contains(bnd) Then
                                p.StartTimeProgramBands.Add(bnd)
                            End If
                        End If
                    Next
                Next
            End If

            BandCollectionsByDay.Add(BandsByDay)
            ' The day just added is the last element, so tmp is its index.
            tmp = BandCollectionsByDay.Count - 1

            'Add program information for today to each new program band 
            CleanProgramRuntimeBands(BandCollectionsByDay(tmp), curDay, emuOpt, day)
            ' Runs after the zero-duration bands are gone, so each program's list for today holds
            ' only bands that will water.
            AddClockedElapsedWateringProgramEvent(BandCollectionsByDay(tmp), curDay, day)
            ' Scoring changes each band's Status and StartTimeEmulated in place. The lists filled
            ' just above hold the same band objects, so they see the results.
            ApplyConstraintsAndScoreEvents(BandCollectionsByDay(tmp), day, curDay)

            tempBandCount = 0

            AddClockedElapsedWateringProgramEvent(BandCollectionsByDay(tmp), curDay, day)

            ' EmuOption is treated as bit flags, and this step runs only when the
            ' EMU_CreateEvents_e bit is set.
            If (emuOpt And EmulationOptions_e.EMU_CreateEvents_e) <> 0 Then
                AddEmulatorEvents()
            End If

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Sub


    ''' <summary>
    ''' Works out how many days to emulate and calls EmulateOneDay once per date, starting at
    ''' StartDate.
    ''' </summary>
    Private Sub EmulateEachDay()
        Dim emulateThisDay As DateTime
        Dim numberOfDaysToEmulate As Long
        Dim emuOpt As EmulationOptions_e
        Dim emu_Event_counter As Integer

        Try
            emulateThisDay = StartDate.Date

            'Get events options selected by the user
            emuOpt = EmuOption

            ' Only controllers that are IETController have sub-events, and those are cleared
            ' before any day is emulated.
            If TypeOf Controller Is IETController Then
                CType(Controller, IETController).ClearSubEvents()
            End If

            ' Day-of-year DateDiff gives the number of day boundaries between the dates. Adding 1
            ' makes the range inclusive, so the 10th to the 12th gives 3 days. Because of
            ' Math.Abs, an EndDate before StartDate still counts forward from StartDate.
            numberOfDaysToEmulate = CLng(Math.Abs(DateDiff(DateInterval.DayOfYear, _
                                      StartDate, EndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))) + 1
            ' The range is capped at the length of StartDate's month. For example, a 40-day range
            ' that starts in a 30-day month emulates 30 days.
            If numberOfDaysToEmulate > Date.DaysInMonth(StartDate.Year, StartDate.Month) Then
                numberOfDaysToEmulate = Date.DaysInMonth(StartDate.Year, StartDate.Month)
            End If
            CurrentEmulationDay = 1

            ' Counters start at zero and earlier results are dropped, so BandCollectionsByDay
            ' holds only this run.
            Call ClearRunningPrograms()

            m_BandsByDay.Clear()

            'Emulate today once if range includes today or next
            If numberOfDaysToEmulate > 1 Then
                ' Counters are reset after each day, so slots still held at the end of one day do
                ' not carry into the next.
                For emu_Event_counter = 1 To CInt(numberOfDaysToEmulate)
                    EmulateOneDay(emuOpt, emulateThisDay, emu_Event_counter)
                    Call ClearRunningPrograms()
                    emulateThisDay = emulateThisDay.AddDays(1)
                Next
            Else
                EmulateOneDay(emuOpt, emulateThisDay, 1)
            End If


        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try


    End Sub

    ''' <summary>
    ''' Returns True only when the window's start is later than its end, which is a window that
    ''' wraps past midnight, for example 22:00 to 06:00. Equal or ordered times give False, and so
    ''' does an exception, because the function then returns its default value.
    ''' </summary>
    Private Function NWWWontAllowProgramRun(ByVal ConventionalNWW As INonWaterWindow) As Boolean
        Try
            'If the non water window start and end time are out of order, then
            'this allows the nww to stay in effect just before between or just after the start and end times
            If ConventionalNWW.StartTime < ConventionalNWW.EndTime Then
                Return False
            ElseIf ConventionalNWW.StartTime = ConventionalNWW.EndTime Then
                Return False
            ElseIf ConventionalNWW.StartTime > ConventionalNWW.EndTime Then
                Return True
            End If
        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Function

    ''' <summary>
    ''' Shared, so it does not touch any emulator state. The result is whatever nww.IsActiveAtTime
    ''' reports for simTime, passed as both arguments. On an exception it returns False.
    ''' </summary>
    Public Shared Function ViolatesNWW(ByVal bnd As ControllerEmulation.StartTimeProgramBand, _
                                ByVal nww As IIMMSNonWaterWindow, ByVal simTime As DateTime) _
                                As Boolean
        Try
            ' Note: simTime is the time the controller THINKS it is... 
            ' If the controller thinks the program was just run... then compare to the NWW

            If nww.IsActiveAtTime(simTime, simTime) Then
                Return True

            Else
                Return False

            End If
        Catch err As Exception
            ' A Shared method cannot reach the instance handler, so it makes its own.
            Dim UnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("Emulator")
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Function


    ''' <summary>
    ''' Displays the results of emulation.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisplayResults()

        ' Does nothing unless the last run finished. ShowDialog blocks until the form closes, and
        ' the form is then disposed, with any error during disposal ignored.
        Dim frmresults As frmEmuDisplay
        Try
            If Status = EmulatorStatus_e.Finished Then
                frmresults = New frmEmuDisplay(Me)
                frmresults.StartPosition = FormStartPosition.CenterScreen
                frmresults.ShowDialog()
                Try
                    If Not frmresults Is Nothing Then
                        frmresults.Dispose()
                    End If
                Catch ex As Exception

                End Try


            End If
        Catch err As Exception
            ' This local handler hides the field of the same name inside this method.
            Dim UnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("Emulator")
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try


    End Sub


    ''' <summary>
    ''' Returns a new sorted list of the bands not yet Finished and leaves the input list as it is.
    ''' On an exception the handler is called and the function returns Nothing.
    ''' </summary>
    Private Function CleanUpAllFinishedEventList(ByVal EventList As StartTimeProgramBands) As StartTimeProgramBands
        Dim TempEventList, returnList As StartTimeProgramBands
        Dim item As StartTimeProgramBand
        Try
            TempEventList = New StartTimeProgramBands

            For Each item In EventList

                If item.Status <> ProgramEventStatus_e.Finished_e Then
                    TempEventList.Add(item)
                End If
            Next item

            TempEventList.Sort()
            returnList = TempEventList

            Return returnList

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)


        End Try

    End Function

    ''' <summary>
    ''' Scores one day by stepping a simulated clock. The clock starts at the first band's
    ''' StartDate. Each pass rebuilds the list of unfinished bands. It finishes running bands whose
    ''' time is up and starts waiting bands the mode rules allow, then moves the clock to the next
    ''' start or end. The loop ends when eventsCreated reaches the band count, or after 48 simulated
    ''' hours.
    ''' </summary>
    Private Sub ApplyConstraintsAndScoreEvents(ByVal EventsScored As StartTimeProgramBands, _
         ByVal SimulationDate As DateTime, ByVal CurrentEmulationDay As Integer)
        Dim LowestHourMinute, CurrentTime, DayDesired As DateTime
        Dim i As Integer
        Dim rescanEvents As Boolean
        Dim tmpEventList2 As StartTimeProgramBands
        Dim waterEvent As StartTimeProgramBand
        Dim tmpINTCtimesecs As Long
        Dim SimulationStartTime As DateTime

        Try

            ' An empty day returns before EventsScored(0) is read.
            If EventsScored.Count = 0 Then Exit Sub

            DayDesired = SimulationDate.Date

            ' if there are no watering events at all, don't even try to apply constraints, since 
            ' the array's initial value will crash.

            LowestHourMinute = EventsScored(0).StartDate
            ' The offset from this time is what tmpINTCtimesecs measures against the 48-hour
            ' limit.
            SimulationStartTime = LowestHourMinute

            If EventsScored.Count = 0 Then Exit Sub

            ' eventsCreated is the class field that UpdateProgramEventList also increments. It
            ' must have been reset by ClearRunningPrograms before the day starts.
            While eventsCreated < EventsScored.Count

                ' Pumps pending window messages on each pass of the clock, so a user interface on
                ' the same thread keeps responding during a long emulation.
                Application.DoEvents()

                tmpEventList2 = CleanUpAllFinishedEventList(EventsScored)

                'Apply stack, smartstack et al constraints..
                ' Each time an event changes state the unfinished list is rebuilt and scanned again
                Do
                    ' Any start or finish changes the unfinished list and the free slots, so the
                    ' scan starts again from the first band until a full pass changes nothing.
                    rescanEvents = False
                    If tmpEventList2.Count > 0 Then
                        For i = 0 To tmpEventList2.Count - 1
                            waterEvent = tmpEventList2(i)
                            ' The flag is cleared on every scan.
                            waterEvent.ViolatesNWW = False

                            ' Compares only the day-of-month number of the band's RunDate with the
                            ' day being scored.
                            If DateAndTime.Day(CDate(waterEvent.RunDate)) = DateAndTime.Day(DayDesired) Then
                                Select Case waterEvent.Status
                                    Case ProgramEventStatus_e.Running_e
                                        ' need to change the status of these events to finished and remove from running list
                                        ' Never ever delete any emulation program events

                                        If Not FinishedCheckAndEventCounts(LowestHourMinute, waterEvent) Then Continue For

                                        ' The finished band has released its slots, so the rebuilt
                                        ' list is scanned again in case a waiting band can now
                                        ' start.
                                        tmpEventList2 = CleanUpAllFinishedEventList(tmpEventList2)
                                        rescanEvents = True
                                        Exit For

                                    Case ProgramEventStatus_e.NotFinished_e
                                        ' If an event is not finished, is not running and whose start time is earlier than the current start time is available

                                        If waterEvent.StartDate.Date + waterEvent.StartTimeDesired.TimeOfDay <= LowestHourMinute Then
                                            ' A True result means the band may start. It starts at
                                            ' the current clock value, not at its desired time, so
                                            ' a band held back for a slot records the later time.
                                            If ViolatesStartPrecedence(waterEvent, LowestHourMinute) Then

                                                UpdateProgramEventList(waterEvent, LowestHourMinute)
                                                tmpEventList2 = CleanUpAllFinishedEventList(tmpEventList2)
                                                rescanEvents = True
                                                Exit For

                                            End If
                                        End If
                                End Select
                            Else
                                ' This event does not run on this day
                                waterEvent.ParentStartTime.EmulatedStart = CStr(waterEvent.StartTimeDesired)
                                ' A band for another day counts as handled without taking slots,
                                ' so the day can still reach its band count.
                                waterEvent.Status = ProgramEventStatus_e.Finished_e
                                eventsCreated += 1
                            End If
                        Next
                    End If
                Loop While rescanEvents

                ' If we scored everything we need to score then end the day
                If eventsCreated = EventsScored.Count Then
                    For Each waterEvent In EventsScored
                        If waterEvent.Status = ProgramEventStatus_e.Running_e Then waterEvent.Status = ProgramEventStatus_e.Finished_e
                    Next
                    Exit Sub
                End If

                ' Advance Time
                ' find the next earliest event...
                CurrentTime = GetNextEventToRunTime(tmpEventList2, SimulationDate)

                ' Increment Time
                If CurrentTime <= LowestHourMinute Then
                    ' When nothing new happens later than the clock, it moves one minute. For
                    ' example, at 06:00 with a band waiting since 05:30 for a free slot, the next
                    ' time is 05:30, so the clock goes to 06:01 and 60 seconds are added.
                    LowestHourMinute = DateAdd("n", 1, LowestHourMinute)
                    tmpINTCtimesecs = tmpINTCtimesecs + 60
                ElseIf CurrentTime > LowestHourMinute Then
                    LowestHourMinute = CurrentTime
                    ' Otherwise the clock jumps to the next event. For example, a start at 05:00
                    ' and a next event at 07:30 give 9000 seconds.
                    tmpINTCtimesecs = CLng(Math.Abs(DateDiff(DateInterval.Second, SimulationStartTime, CurrentTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)))
                End If

                ' 48 hours is 172800 seconds. Past that, every band still waiting or running is
                ' finished so the day ends.
                If tmpINTCtimesecs > 3600L * 48 Then
                    'Cleanup mode...finish everything and stop the emulator day
                    For Each waterEvent In EventsScored
                        If waterEvent.Status = ProgramEventStatus_e.Running_e _
                            Or waterEvent.Status = ProgramEventStatus_e.NotFinished_e Then
                            FinishWaterEvent(waterEvent)
                        End If
                    Next
                    Exit Sub
                End If

            End While
        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try


    End Sub


    'This could be a shared function but since it is exclusive to this class then I don't think so. 
    Private Sub AddEmulatorEvents()
        Try
            'This should add the entries to the Emulators Events Table
            'events might be toBeRun, Running or the runs of the day hourly breakdown
        Catch err As Exception

        End Try


    End Sub


    'Creates a program band for each start time of the program that runs on the current date
    Private Sub AddWateringProgramEvents(ByRef EventsScored As StartTimeProgramBands, ByRef wp As IProgram, _
                                         ByVal currentDate As DateTime, ByVal currentEmuDay As Integer, _
                                         Optional ByVal mode As EmulationOptions_e = EmulationOptions_e.EMU_Simple_e)
        ' Makes one band for each start time that is not off, but only when the program runs on
        ' currentDate and its next water date falls on that day. The band class depends on the
        ' program's runtime type name. For any other type name newBand stays Nothing, the first
        ' assignment to it throws, and the handler ends the loop for this program.
        Dim startTimeValue As DateTime
        Dim newBand As StartTimeProgramBand
        Dim secondsAfterMidnight As Integer
        Dim st As IStartTime
        Dim programTypeName As String

        Try
            ' On the first day of a run that starts today, the program's old bands are dropped
            ' before today's are rebuilt.
            If currentEmuDay = 1 Then
                If currentDate.Date = Now.Date Then
                    wp.StartTimeProgramBands.Clear()
                End If
            End If

            If wp.RunsToday(currentDate) Then
                For Each st In wp.ProgramStartTimes
                    If Not st.IsOff() Then
                        programTypeName = TypeName(wp)
                        ' TypeName gives the runtime class name without its namespace, so these
                        ' comparisons are against bare class names.
                        If programTypeName = "BProgram" Then
                            newBand = New BControllerStartTimeEvent
                        ElseIf programTypeName = "ACCProgram" Then
                            If TypeOf wp Is IETProgram Then
                                newBand = New ACCETStartTimeEvent
                            Else
                                newBand = New ACCStartTimeEvent
                            End If
                        ElseIf programTypeName = "ACCFCP" Then
                            newBand = New ACCStartTimeEvent
                        End If

                        st.SetStartTime(CDate(st.StartTime))
                        newBand.ProgramIndex = wp.ProgramIndex
                        newBand.StartTimeDesired = CDate(st.StartTime)
                        newBand.StartTimeEmulated = CDate(st.StartTime)
                        newBand.StackingRule = wp.ProgramStackOverlapSetting
                        ' CByte throws an overflow exception if the controller's value is outside
                        ' 0 to 255.
                        newBand.smartStackSSGSimultaneousMax = CByte(Controller.SmartstackSSGMode)

                        ' Only programs with an SSG runtime in SmartstackSSG mode take 4 slots,
                        ' and every other band takes 1. This factor decides how many slots
                        ' UpdateProgramEventList takes and the finishing code gives back.
                        If Controller.ControllerMode = ControllerMode_e.SmartstackSSG_e Then
                            If wp.HasSSGRuntime Then
                                newBand.SlotFactor = 4
                            Else
                                newBand.SlotFactor = 1
                            End If
                        Else
                            newBand.SlotFactor = 1
                        End If

                        ' Program index 6 is marked as program F and keeps the program's own
                        ' stacking rule. For B-controller bands, index 4 is also marked as ICC
                        ' program D, and all of them are forced to Stack_e.
                        If wp.ProgramIndex = 6 Then
                            newBand.IsProgramF = True
                        Else
                            If TypeOf newBand Is BControllerStartTimeEvent Then
                                If wp.ProgramIndex = 4 Then
                                    newBand.IsICCProgramD = True
                                End If
                                newBand.StackingRule = ProgramStackOverlapSetting.Stack_e
                            End If
                            newBand.IsProgramF = False
                        End If

                        newBand.ParentStartTime = st
                        newBand.StartTimeID = st.ID
                        startTimeValue = CDate(st.StartTime)
                        ' Seconds after midnight, with the start time's seconds ignored. For
                        ' example, 06:30 gives 6 × 3600 + 30 × 60 = 23400.
                        secondsAfterMidnight = Hour(startTimeValue) * 3600
                        secondsAfterMidnight = secondsAfterMidnight + Minute(startTimeValue) * 60
                        newBand.StartTimeSAM = secondsAfterMidnight
                        newBand.StartTimeID = st.ID
                        ' NextWaterDate returns a date string, or "NONE" when there is no next
                        ' watering.
                        newBand.RunDate = wp.NextWaterDate(CStr(currentDate))
                        newBand.ProgramID = wp.ProgramID

                        ' AndAlso keeps DateValue from seeing "NONE". Only the day of the month is
                        ' compared, so if currentDate is the 14th and the next water date is the
                        ' 16th, no band is added for this start time.
                        If newBand.RunDate <> "NONE" AndAlso DateAndTime.Day(DateValue(newBand.RunDate)) = DateAndTime.Day(currentDate) Then
                            ' The band's StartDate joins the watering date with the start time's
                            ' time of day. Scoring reads this value.
                            newBand.StartDate = CDate(newBand.RunDate).Date + CDate(st.StartTime).TimeOfDay
                            If Not EventsScored.Contains(newBand) Then
                                EventsScored.Add(newBand)
                            End If
                        End If
                    End If
                Next
            End If

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Sub


    ''' <summary>
    ''' Goes through every emulator program and adds its bands to EventsScored in place. A missing
    ''' controller or program list leaves the collection unchanged. The mode passed in replaces the
    ''' other overload's default.
    ''' </summary>
    Private Function AddWateringProgramEvents(ByRef EventsScored As StartTimeProgramBands, ByVal curEmuDay As Integer, _
                             ByVal currentDate As DateTime, Optional ByVal mode As EmulationOptions_e = EmulationOptions_e.EMU_CreateEvents_e) _
                             As StartTimeProgramBands
        ' For each IProgram in Controller programs
        ' Create programbands for each starttime stationgroup and program
        '    collection of programbands ( the level that handles the displays and the precedence) and the 
        '    a program band created for each start time ( the level that actually sets off the events in the controller)

        Dim emuPrograms As ArrayList

        Try
            If Controller Is Nothing Then Exit Try
            With Controller

                emuPrograms = .EmulatorPrograms
                If emuPrograms Is Nothing Then Exit Try
                If emuPrograms.Count > 0 Then
                    For Each emu_Program As IProgram In .EmulatorPrograms
                        AddWateringProgramEvents(EventsScored, emu_Program, currentDate, curEmuDay, mode)

                    Next
                End If
            End With


        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, False)

        End Try

    End Function


    ''' <summary>
    ''' Each program's runtime for the day is written onto all of its bands. Bands with a runtime of
    ''' zero or less are then removed. FinishedCheckAndEventCounts reads Duration as seconds.
    ''' </summary>
    Private Sub CleanProgramRuntimeBands(ByVal bands As StartTimeProgramBands, ByVal currentEmuDay As Integer, _
                                         ByVal currentMode As EmulationOptions_e, ByVal currentDate As DateTime)
        ' Sets the runtime of each band for the current day and removes any band that will not run
        Dim iCount, ib As Integer
        Dim prg As IProgram
        Dim c As String
        Dim remove, item As StartTimeProgramBand

        Try

            If Not Controller.EmulatorPrograms Is Nothing Then
                For Each prg In Controller.EmulatorPrograms

                    c = currentDate.ToShortDateString

                    ' The runtime is asked for with the date as a short date string, together with
                    ' the option flags and the day number.
                    iCount = prg.GetStartTimeProgramBandRuntime(currentMode, c, currentEmuDay)

                    ' A negative result is treated like zero, so those bands also get Duration 0
                    ' and are removed below.
                    If iCount > 0 Then
                        ' This program should run today
                        For Each item In bands
                            If item.ParentStartTime.ParentProgram.ProgramID = prg.ProgramID Then
                                item.Duration = iCount
                            End If
                        Next

                    Else
                        ' remove ALL the bands for this program...
                        For Each item In bands
                            If item.ParentStartTime.ParentProgram.ProgramID = prg.ProgramID Then
                                item.Duration = 0
                            End If
                        Next

                    End If
                Next
            End If

            ' Run through the bands list and remove any bands that will never run any stations

            For ib = bands.Count - 1 To 0 Step -1

                ' Walking from the end means removing an item does not shift the items still to be
                ' visited.
                remove = bands.Item(ib)
                If remove.Duration = 0 Then

                    bands.Remove(remove)

                End If


            Next

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, False)


        End Try


    End Sub


    ''' <summary>
    ''' Both dates are set by RunEmulator. EmulateEachDay uses them to work out the day range.
    ''' </summary>
    Private m_StartDate As DateTime
    Private m_EndDate As DateTime

    Public Property StartDate() As DateTime
        Get
            StartDate = m_StartDate
        End Get
        Set(ByVal Value As DateTime)
            m_StartDate = Value
        End Set
    End Property

    Public Property EndDate() As DateTime
        Get
            EndDate = m_EndDate
        End Get
        Set(ByVal Value As DateTime)
            m_EndDate = Value
        End Set
    End Property


    ''' <summary>
    ''' Stays EMU_Simple_e until RunEmulator stores the caller's option flags.
    ''' </summary>
    Private m_EmuOption As ControllerEmulation.EmulationOptions_e = _
        ControllerEmulation.EmulationOptions_e.EMU_Simple_e

    Public Property EmuOption() As ControllerEmulation.EmulationOptions_e
        Get
            EmuOption = m_EmuOption
        End Get
        Set(ByVal Value As ControllerEmulation.EmulationOptions_e)
            m_EmuOption = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new sorted collection from every emulator program's own band list. Those lists are
    ''' filled only when a run starts today, so otherwise this holds whatever earlier runs left.
    ''' </summary>
    Friend ReadOnly Property AllStartTimeBands() As StartTimeProgramBands
        Get
            Dim bandCollection As New StartTimeProgramBands
            Dim wp As IProgram, Band As StartTimeProgramBand

            For Each wp In Controller.EmulatorPrograms
                For Each Band In wp.StartTimeProgramBands
                    bandCollection.Add(Band)

                Next
            Next wp

            ' sort it
            bandCollection.Sort()
            Return bandCollection

        End Get
    End Property

    Public Property Controller() As IController
        Get
            Controller = m_Controller
        End Get
        Set(ByVal Value As IController)
            m_Controller = Value
            ' Reading Value.ProgramSlots throws if Value is Nothing.
            _EmulatorSlots = Value.ProgramSlots
        End Set
    End Property

    ''' <summary>
    ''' These wrappers are used only by ClearRunningPrograms. The start and finish code changes the
    ''' fields directly.
    ''' </summary>
    Private Property RunningSSGPrograms() As Integer
        Get
            Return m_RunningSSGPrograms
        End Get
        Set(ByVal Value As Integer)
            m_RunningSSGPrograms = Value
        End Set
    End Property

    Private Property RunningDPrograms() As Integer
        Get
            Return m_RunningDPrograms
        End Get
        Set(ByVal Value As Integer)
            m_RunningDPrograms = Value
        End Set
    End Property

    Private Property RunningFPrograms() As Integer
        Get
            Return m_RunningFPrograms
        End Get
        Set(ByVal Value As Integer)
            m_RunningFPrograms = Value
        End Set
    End Property

    Private Property RunningStackPrograms() As Integer
        Get
            Return m_RunningStackPrograms
        End Get
        Set(ByVal Value As Integer)
            m_RunningStackPrograms = Value
        End Set
    End Property

    Private Property RunningOverLapPrograms() As Integer
        Get
            Return m_RunningOverLapPrograms
        End Get
        Set(ByVal Value As Integer)
            m_RunningOverLapPrograms = Value
        End Set
    End Property


    ' Marks the event finished and releases its slots
    Private Sub FinishWaterEvent(ByRef waterEvent As StartTimeProgramBand)
        ' Used only by the 48-hour cleanup. Unlike FinishedCheckAndEventCounts, it gives slots
        ' back by SlotFactor or stacking rule without exempting program F or ICC program D, and it
        ' leaves _RunningEmulatorProgram alone. Counters are reset after each day.
        waterEvent.Status = ProgramEventStatus_e.Finished_e

        If waterEvent.SlotFactor >= 4 Then
            m_RunningSSGPrograms -= 1
            If m_RunningSSGPrograms < 0 Then m_RunningSSGPrograms = 0
            CurRunningPrograms -= 4
        ElseIf waterEvent.StackingRule = ProgramStackOverlapSetting.Overlap_e Then
            m_RunningOverLapPrograms -= 1
            If m_RunningOverLapPrograms < 0 Then m_RunningOverLapPrograms = 0
            CurRunningPrograms -= 1
        ElseIf waterEvent.StackingRule = ProgramStackOverlapSetting.Stack_e Then
            m_RunningStackPrograms -= 1
            If m_RunningStackPrograms < 0 Then m_RunningStackPrograms = 0
            CurRunningPrograms -= 1
        End If

        ' Clamped so a count that dropped below zero does not lower the slot count for later
        ' starts.
        If CurRunningPrograms < 0 Then CurRunningPrograms = 0
    End Sub


    ' Returns True and releases the event's slots if the event has run its full duration by currentTime
    Private Function FinishedCheckAndEventCounts(ByVal currentTime As DateTime, ByRef waterEvent As StartTimeProgramBand) As Boolean
        Try
            ' The end time is the band's date plus its emulated start time plus Duration in
            ' seconds, and the band is finished once currentTime is at or past it. For example, a
            ' start at 06:00 with Duration 1800 ends at 06:30, and at a clock of 06:30 the
            ' difference is 0, so it finishes. If the time is not up, or on an exception, the
            ' function returns False.
            If DateDiff("s", DateAdd("s", waterEvent.Duration, waterEvent.StartDate.Date + waterEvent.StartTimeEmulated.TimeOfDay), currentTime) >= 0 Then
                waterEvent.Status = ProgramEventStatus_e.Finished_e

                ' An SSG band gives back 4 slots. Program F and ICC program D bands give back none,
                ' as UpdateProgramEventList does not count them at their start. Counts are clamped
                ' at zero.
                If waterEvent.IsICCProgramD Or waterEvent.IsProgramF Then
                    ' No counted slots to release
                ElseIf waterEvent.SlotFactor >= 4 Then
                    m_RunningSSGPrograms -= 1
                    If m_RunningSSGPrograms < 0 Then m_RunningSSGPrograms = 0
                    CurRunningPrograms -= 4
                ElseIf waterEvent.ParentStartTime.ParentProgram.ProgramIndex < 6 Then
                    If waterEvent.StackingRule = ProgramStackOverlapSetting.Overlap_e Then
                        m_RunningOverLapPrograms -= 1
                        If m_RunningOverLapPrograms < 0 Then m_RunningOverLapPrograms = 0
                        CurRunningPrograms -= 1
                    ElseIf waterEvent.StackingRule = ProgramStackOverlapSetting.Stack_e Then
                        m_RunningStackPrograms -= 1
                        If m_RunningStackPrograms < 0 Then m_RunningStackPrograms = 0
                        CurRunningPrograms -= 1
                    End If
                End If

                ' The per-program count is keyed on the start time's ProgramIndex, the same key
                ' UpdateProgramEventList used when the band started.
                Select Case waterEvent.ParentStartTime.ProgramIndex
                    Case 1
                        _RunningEmulatorProgram(0) -= 1
                        If _RunningEmulatorProgram(0) < 0 Then _RunningEmulatorProgram(0) = 0
                    Case 2
                        _RunningEmulatorProgram(1) -= 1
                        If _RunningEmulatorProgram(1) < 0 Then _RunningEmulatorProgram(1) = 0
                    Case 3
                        _RunningEmulatorProgram(2) -= 1
                        If _RunningEmulatorProgram(2) < 0 Then _RunningEmulatorProgram(2) = 0
                    Case 4
                        _RunningEmulatorProgram(3) -= 1
                        If _RunningEmulatorProgram(3) < 0 Then _RunningEmulatorProgram(3) = 0
                    Case 5
                        _RunningEmulatorProgram(4) -= 1
                        If _RunningEmulatorProgram(4) < 0 Then _RunningEmulatorProgram(4) = 0
                    Case 6
                        _RunningEmulatorProgram(5) -= 1
                        If _RunningEmulatorProgram(5) < 0 Then _RunningEmulatorProgram(5) = 0
                End Select

                If CurRunningPrograms < 0 Then CurRunningPrograms = 0

                Return True
            End If

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, False)

        End Try

    End Function


    ''' <summary>
    ''' Returns the earliest time anything can change. That is the end of a running band or the
    ''' desired start of a waiting band. If there is neither, the far-future sentinel is returned,
    ''' which pushes the caller past its 48-hour limit.
    ''' </summary>
    Private Function GetNextEventToRunTime(ByVal filteredList As StartTimeProgramBands, _
                                           ByVal minAllowableClock As DateTime) As DateTime

        Dim duration As Long
        Dim earliestTime As DateTime
        Dim sdate1 As DateTime
        Dim sBnd As StartTimeProgramBand
        Dim i As Integer

        Try
            ' Every real candidate is earlier than this starting value, so the first one replaces
            ' it.
            earliestTime = CDate("1/1/2030")

            ' Scan list for running and not finished events and find the earliest time one of them can be scored

            If filteredList.Count > 0 Then
                For i = 0 To filteredList.Count - 1
                    sBnd = filteredList(i)
                    If sBnd.Status = ProgramEventStatus_e.NotFinished_e Or sBnd.Status = ProgramEventStatus_e.Running_e Then
                        If sBnd.Status = ProgramEventStatus_e.Running_e Then

                            duration = sBnd.Duration

                            ' Running bands count as lasting at least 60 seconds. For example, a
                            ' band started at 07:00 with Duration 20 gives 07:01 as its candidate.
                            If duration < 60 Then duration = 60

                            sdate1 = (sBnd.StartDate.Date + sBnd.StartTimeEmulated.TimeOfDay).AddSeconds(duration)

                            If sdate1 < earliestTime Then
                                earliestTime = sdate1
                            End If

                        ElseIf sBnd.Status = ProgramEventStatus_e.NotFinished_e Then
                            ' Waiting bands use their desired time, which may already be behind
                            ' the clock. In that case the caller moves the clock one minute.
                            sdate1 = sBnd.StartDate.Date + sBnd.StartTimeDesired.TimeOfDay

                            If sdate1 < earliestTime Then
                                earliestTime = sdate1
                            End If

                        End If
                    End If
                Next
            End If

            GetNextEventToRunTime = earliestTime

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Function


    Public Property UsedSlots() As Integer
        Get
            ' Outside code can read or overwrite the slot count through this property, including
            ' during scoring.
            Return CurRunningPrograms
        End Get
        Set(ByVal Value As Integer)
            CurRunningPrograms = Value
        End Set
    End Property


    ''' <summary>
    ''' Must run before each day is scored. Otherwise slots and eventsCreated carry over and the
    ''' day's end test never matches.
    ''' </summary>
    Private Sub ClearRunningPrograms()
        Try
            ' Reset all counters related to program tracking.
            RunningOverLapPrograms = 0
            RunningSSGPrograms = 0
            RunningStackPrograms = 0
            RunningDPrograms = 0
            RunningFPrograms = 0
            eventsCreated = 0
            CurRunningPrograms = 0


            ' Reset the running count of each program
            _RunningEmulatorProgram(0) = 0
            _RunningEmulatorProgram(1) = 0
            _RunningEmulatorProgram(2) = 0
            _RunningEmulatorProgram(3) = 0
            _RunningEmulatorProgram(4) = 0
            _RunningEmulatorProgram(5) = 0

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, False)


        End Try

    End Sub


    Private Sub UpdateProgramEventList(ByRef SortedBand As StartTimeProgramBand, ByVal [cDate] As DateTime)

        Try
            ' Marks the band as started at cDate. The start time is written as short time strings
            ' on both the band and its start time, and FinishedCheckAndEventCounts later reads it
            ' back.
            SortedBand.StartTimeEmulated = [cDate].ToShortTimeString
            SortedBand.ParentStartTime.EmulatedStart = [cDate].ToShortTimeString

            SortedBand.Status = ProgramEventStatus_e.Running_e

            ' IF and only if the program runs stations then increment / decrement...
            If Not SortedBand.IsICCProgramD And Not SortedBand.IsProgramF Then
                If SortedBand.SlotFactor >= 4 Then
                    m_RunningSSGPrograms += 1
                    CurRunningPrograms += 4
                ElseIf SortedBand.StackingRule = ProgramStackOverlapSetting.Overlap_e Then
                    m_RunningOverLapPrograms += 1
                    CurRunningPrograms += 1
                Else
                    m_RunningStackPrograms += 1
                    CurRunningPrograms += 1
                End If
            End If

            ' The slot count never goes above the controller's ProgramSlots, even when a start
            ' would need more.
            If CurRunningPrograms > _EmulatorSlots Then CurRunningPrograms = _EmulatorSlots

            ' A start counts toward the day's total that ApplyConstraintsAndScoreEvents waits for.
            eventsCreated += 1

            Select Case SortedBand.ParentStartTime.ProgramIndex
                Case 1
                    _RunningEmulatorProgram(0) += 1
                Case 2
                    _RunningEmulatorProgram(1) += 1
                Case 3
                    _RunningEmulatorProgram(2) += 1
                Case 4
                    _RunningEmulatorProgram(3) += 1
                Case 5
                    _RunningEmulatorProgram(4) += 1
                Case 6
                    _RunningEmulatorProgram(5) += 1
            End Select

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try

    End Sub


    Private Function ProgramIsRunning(ByVal prgInfo As StartTimeProgramBand) As Boolean

        Try
            ' Returns True while at least one band of the same program index is running. An index
            ' outside 1 to 6 returns the default False.
            Select Case prgInfo.ParentStartTime.ProgramIndex
                Case 1
                    If _RunningEmulatorProgram(0) > 0 Then Return True
                Case 2
                    If _RunningEmulatorProgram(1) > 0 Then Return True
                Case 3
                    If _RunningEmulatorProgram(2) > 0 Then Return True
                Case 4
                    If _RunningEmulatorProgram(3) > 0 Then Return True
                Case 5
                    If _RunningEmulatorProgram(4) > 0 Then Return True
                Case 6
                    If _RunningEmulatorProgram(5) > 0 Then Return True
            End Select

        Catch err As Exception
            UnexpectedExceptionHandler.HandleException(err, True)

        End Try


    End Function

    ' Returns True if the event may start now
    Private Function ViolatesStartPrecedence(ByRef prgInfo As StartTimeProgramBand, ByVal CurrentDate As DateTime) As Boolean

        'if program is already running don't run again... 
        If Me.ProgramIsRunning(prgInfo) Then Return False

        ' Ignore Program F and Program D constraints...
        If (prgInfo.IsProgramF And Controller.ControllerMode <> ControllerMode_e.Conventional_e) Or prgInfo.IsICCProgramD Then Return True

        ' Not enough free slots
        If CurRunningPrograms + prgInfo.SlotFactor > maxAllowedSlots Then Return False

        ' Check mode and return true false

        Select Case Controller.ControllerMode
            ' These checks run in order. A second start of a running program is refused. Program F
            ' is let through in any mode other than Conventional, and ICC program D is let through
            ' in every mode. Then the slot limit applies: for example, 3 slots used plus a
            ' SlotFactor of 4 against a limit of 6 gives 7, so the start is refused.
            Case ControllerMode_e.Conventional_e
                Return Me.ConventionalOkToStart(prgInfo)

            Case ControllerMode_e.Smartstack_e
                Return Me.SmartstackOkToStart(prgInfo)

            Case ControllerMode_e.SmartstackSSG_e
                Return SmartstackSSGOkToStart(prgInfo)

        End Select

        ' Controller modes not listed cannot start any band.
        Return False
    End Function

    Private Function ConventionalOkToStart(ByRef prgInfo As StartTimeProgramBand) As Boolean

        Dim k As Boolean


        ' In Conventional mode a Stack band waits until no other stack band is running. Overlap
        ' bands start whenever the slot check passed.
        If prgInfo.StackingRule = ProgramStackOverlapSetting.Stack_e Then

            If m_RunningStackPrograms = 0 Then
                k = True
            Else
                k = False
            End If

        Else
            k = True
        End If


        Return k
    End Function

    Private Function SmartstackOkToStart(ByRef prgInfo As StartTimeProgramBand) As Boolean

        ' By the time this runs the caller has already checked maxAllowedSlots, so the non-F
        ' branch passes. Program F is measured against the controller's ProgramSlots instead.
        If prgInfo.IsProgramF Then
            ' Program F (Master Valve) 
            If CurRunningPrograms + prgInfo.SlotFactor <= _EmulatorSlots Then
                Return True
            Else
                Return False
            End If
        Else
            If CurRunningPrograms + prgInfo.SlotFactor <= maxAllowedSlots Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Private Function SmartstackSSGOkToStart(ByRef prgInfo As StartTimeProgramBand) As Boolean


        ' The result depends on the controller's SmartstackSSG sub-mode, and any sub-mode not
        ' listed refuses the start.
        Select Case Controller.SmartstackSSGMode
            Case ACCSmartstackSSGMode_e.SSG0_e

                'a)   No CCN programs can run if anything else is running.
                'b)   No anything else can run is a CCN program is running.
                'c)   Anything can stack.
                If m_RunningOverLapPrograms + m_RunningStackPrograms + m_RunningSSGPrograms = 0 Then
                    Return True
                Else
                    Return False
                End If

            Case ACCSmartstackSSGMode_e.SSG1_e

                ' In SSG1 a start is refused when more than one SSG band is running. Otherwise it
                ' is allowed while at most one stack or overlap band runs. For example, one stack
                ' band and one overlap band give 2, so the start is refused.
                If m_RunningSSGPrograms > 1 Then
                    Return False
                Else
                    If m_RunningOverLapPrograms + m_RunningStackPrograms <= 1 Then
                        Return True
                    Else
                        Return False
                    End If

                End If


            Case ACCSmartstackSSGMode_e.SSG2_e
                'With (SSG1 also):
                '-------------------------
                'H.	Allow the storage of one CCN program to be ready to run.
                'I.	A CCN program CAN stack with another CCN program if there are no other (So only one CCN program may run at a time but there may be one on immediate deck)
                'J.	A CCN program may not stack with anything else.

                If prgInfo.IsProgramF Then
                    ' An overlap program F is limited only by the slot count. Any other program F
                    ' needs the stack plus overlap count to be strictly below
                    ' smartStackSSGSimultaneousMax.
                    If prgInfo.StackingRule = ProgramStackOverlapSetting.Overlap_e Then
                        ' Program F (Master Valve)
                        If CurRunningPrograms + prgInfo.SlotFactor <= _EmulatorSlots Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        If m_RunningSSGPrograms > 1 Then
                            Return False

                        Else
                            If m_RunningOverLapPrograms + m_RunningStackPrograms < prgInfo.smartStackSSGSimultaneousMax Then
                                If CurRunningPrograms + prgInfo.SlotFactor <= _EmulatorSlots Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        End If

                    End If
                Else
                    ' Non-F bands may start while the count is at or below the maximum. With a
                    ' maximum of 2 and two bands running, a non-F band may start but a stacking
                    ' program F may not.
                    If m_RunningSSGPrograms > 1 Then
                        Return False

                    Else
                        If m_RunningOverLapPrograms + m_RunningStackPrograms <= prgInfo.smartStackSSGSimultaneousMax Then
                            If CurRunningPrograms + prgInfo.SlotFactor <= _EmulatorSlots Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If

            Case Else


        End Select


        Return False


    End Function

    ''' <summary>Raised when a run ends, Finished or Errored_e.</summary>
    Public Event SendStatusMessage(ByVal sender As Object)

    ''' <summary>
    ''' Returns at once if a run is already in progress. Otherwise it runs every day on the calling
    ''' thread, calls guiCallBack if there is one, sets Finished and raises SendStatusMessage. If an
    ''' exception reaches it, Status becomes Errored_e and the event is still raised.
    ''' </summary>
    Public Sub RunEmulator(ByRef guiCallBack As NotifyGUI, Optional ByVal emuOpt As EmulationOptions_e = _
    EmulationOptions_e.EMU_CreateEvents_e, Optional ByVal startDate As String = "", Optional ByVal endDate As String = "") _
    Implements ControllerEmulation.IEmulator.RunEmulator

        Try

            If Status = EmulatorStatus_e.Running_e Then Exit Try
            Status = EmulatorStatus_e.Running_e

            ' Counters are reset and both slot limits are reread from the controller before any
            ' day is scored.
            Me.SetEmulatorParameters(Controller)
            Me.EmuOption = emuOpt
            ' A string that is not a date falls back to today. With both dates left out, only
            ' today is emulated.
            If IsDate(startDate) Then
                Me.StartDate = startDate
            Else
                Me.StartDate = Now.Date
            End If

            If IsDate(endDate) Then
                Me.EndDate = endDate
            Else
                Me.EndDate = Now.Date
            End If


            ' EmulateEachDay handles its own exceptions, so a failure inside it still ends with
            ' status Finished.
            Call EmulateEachDay()

            If Not (guiCallBack Is Nothing) Then
                guiCallBack()
            End If

            Status = EmulatorStatus_e.Finished
            RaiseEvent SendStatusMessage(Me)

        Catch err As Exception
            Status = EmulatorStatus_e.Errored_e
            RaiseEvent SendStatusMessage(Me)
            UnexpectedExceptionHandler.HandleException(err, False)

        End Try

    End Sub


End Class
