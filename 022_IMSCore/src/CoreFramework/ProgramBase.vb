' Holds the shared state and scheduling rules of an irrigation program: its identity (ID, index,
' name, colour), schedule, runtimes, start times and start-time program bands, plus flags that
' track unsaved or unsent changes. NextWaterDate picks one of NextWeekdayRun, NextOddRun,
' NextEvenRun or NextIntervalRun by schedule mode; each returns a date string, or "NONE" when the
' weekday or interval scan finds no day. RunsToday compares those results with a given date.
' AddEmuEvent uses both to add EMUSubEvents to the emulator's bands for one day, and AllSubEvents
' gathers sub-events back from the program's own bands. Edits made while
' LoadStatusManager.IsLoading is false go through DataStatus, which can also mark the owning
' system Modified, and subclasses supply runtime adding, filtering, totals and duration.
Option Explicit On
#Region " - - - IMPORTS - - - "
Imports System.Drawing
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMMSEnums
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.I18n
Imports L337Toolkit

#End Region

Namespace CoreFramework
    ''' <summary>
    ''' Base class for other Program classes
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class ProgramBase
        Implements IETProgram, GenericCommManager.mdlDeclarations.ISystemDevice
        Implements SharedLib.IDataObject '6/17/2012 Case 794

        ''' <summary>
        ''' Excluded from serialization; NextIntervalRun, GetStartTimeProgramBandRuntime and
        ''' WriteToDB report caught exceptions through this handler, while AddEmuEvent and
        ''' ClearAllSubEvents create a fresh handler for each exception.
        ''' </summary>
        <NonSerialized()> _
        Private myUnexpectedExceptionHandler As New UnexpectedExceptionHandler("IMMSSystem")
#Region " - - - PRIVATE DECLARATIONS - - - "
        ''' <summary>
        ''' AddEmuEvent matches bands to this program by this ID, and DeviceID exposes it unchanged.
        ''' </summary>
        Private myProgramID As Integer
        ''' <summary>
        ''' Expected to be 1 to 6 for lettered programs; LetterandName, ProgramLetter, ProgramName,
        ''' SafeName and the colour choice in the ProgramIndex setter all derive from it.
        ''' </summary>
        Private myProgramIndex As Integer
        ''' <summary>
        ''' Raw stored name; ToString returns it directly, while the ProgramName getter ignores it
        ''' for BProgram.
        ''' </summary>
        Private myProgramName As String
        ''' <summary>
        ''' Overwritten on every SafeName read, so a value given to the SafeName setter lasts only
        ''' until the next read.
        ''' </summary>
        Private mySafeName As String
        Private myProgramColor As System.Drawing.Color
        Private myProgramSchedule As New Schedule
        ''' <summary>
        ''' Anchor day for interval schedules: NextIntervalRun counts days from this date, so
        ''' changing it moves every interval run day.
        ''' </summary>
        Private myFirstDate As DateTime
        Private myController As ControllerBase
        Private myRuntimes As New Runtimes
        Private myDeletedRuntimes As New Runtimes
        Private myDeletedStartTimes As New StartTimes
        ''' <summary>
        ''' Unlike the other runtime collections this one is not created here and stays Nothing
        ''' until TempRuntimes is assigned.
        ''' </summary>
        Private myTempRuntimes As Runtimes
        ''' <summary>
        ''' Separate from DataStatus; setting Modified does not change DataStatus or notify the
        ''' system.
        ''' </summary>
        Private myModifiedFlag As Boolean
        ''' <summary>
        ''' Not created here, so ProgramStartTimes is Nothing until assigned.
        ''' </summary>
        Private myProgramStartTimes As StartTimes 'sets ON/OFF of backbone
        ''' <summary>
        ''' Bands whose SubEvents lists GetAllSubEvents concatenates and ClearAllSubEvents empties.
        ''' </summary>
        Private mySTPB As New StartTimeProgramBands 'sets ON/OFF of program contained in SP
        '6/17/2012 Case 794
        Private mystartPoint As IStationDevice
        ''' <summary>
        ''' ClearProgramTotals resets this per-program total; nothing in this class writes it
        ''' otherwise.
        ''' </summary>
        Protected myTotalProgramRuntimePerProgram As Integer 'used for AllStation Timer
        ''' <summary>
        ''' Not reset by ClearProgramTotals; only the per-program total is cleared there.
        ''' </summary>
        Protected myTotalProgramRuntimePerStart As Integer  'used for AllStation Timer
        ''' <summary>
        ''' Written through the validated DataStatus setter, or directly by SetDS, SetDataStatus2,
        ''' SetDataStatusTwo and SetDataStatus, which skip the validation.
        ''' </summary>
        Private _DataStatus As SharedLib.DataStatus_e 'DayActiveSummary record is modified
        ''' <summary>
        ''' The ProgramStackOverlapSetting setter may store a forced value here instead of the one
        ''' passed in, depending on controller mode and program index.
        ''' </summary>
        Private myProg_SOS_Setting As ProgramStackOverlapSetting
        Private _HasDuration As Boolean
        Private _IsETProgramStatus As Boolean
        ''' <summary>
        ''' Set to True by the ProgramStackOverlapSetting setter outside loading; nothing in this
        ''' class clears it.
        ''' </summary>
        Protected _SendHeader As Boolean
        Protected _SendRuntimes As Boolean
        ''' <summary>
        ''' Set to True by the ProgramName setter outside loading; nothing in this class clears it.
        ''' </summary>
        Protected _SendProgramName As Boolean
        ''' <summary>
        ''' Stored as BrivanixGraphicObject but exposed as EmuRectangleGraphic; the getter's
        ''' DirectCast throws if the stored object is not that type.
        ''' </summary>
        Private myGraphicObject As BrivanixGraphicObject
#End Region
#Region " - - - PUBLIC DECLARATIONS - - - "
        Public MustOverride Sub AddRuntime(ByVal rt As RuntimeBase)
        Public MustOverride ReadOnly Property TotalProgramRuntimePerStartFormatted() As String
        Public MustOverride ReadOnly Property TotalProgramRuntimePerProgramFormatted() As String
        ''' <summary>
        ''' HasSSGRuntime calls this with SSG_Only and iterates the result as an ICollection of
        ''' RuntimeBase.
        ''' </summary>
        Public MustOverride Function GetFilteredRuntimes(ByVal rtType As RuntimeFilterType_e) As Runtimes
        ''' <summary>
        ''' GetStartTimeProgramBandRuntime delegates to this after converting its date string to a
        ''' Date.
        ''' </summary>
        Public MustOverride Function GetProgramDuration(ByVal eopt As EmulationOptions_e, ByVal fromDate As DateTime, Optional ByVal iDay As Integer = 1) As Integer

        ''' <summary>
        ''' Shared by every program instance; MainDBStatus reads and replaces this single object.
        ''' </summary>
        Private Shared _MainDBStatus As New SharedLib.LoadStatusManager
        ''' <summary>
        ''' Shared event: handlers attach at class level, and a raise from any program reaches all
        ''' of them.
        ''' </summary>
        Public Shared Event RefreshGui()
        Public Event RefreshProgramTotals()

        ''' <summary>
        ''' The ProgramStackOverlapSetting setter calls this after a change made outside loading.
        ''' </summary>
        Public Shared Sub CallForRefreshGUI()
            RaiseEvent RefreshGui()
        End Sub

        ''' <summary>
        ''' Raises the per-instance totals event, so only handlers on this program run.
        ''' </summary>
        Public Sub UpdateProgramTotals()

            RaiseEvent RefreshProgramTotals()
        End Sub

        ''' <summary>
        ''' Enabling ET on an ACCProgram resets its SeasonAdjust to 100; GetRuntimeScaleFactor
        ''' returns 1.0 for an ET program in any case.
        ''' </summary>
        Public Property IsETProgram As Boolean
            Get
                Return _IsETProgramStatus
            End Get
            Set(value As Boolean)
                _IsETProgramStatus = value

                If value Then
                    If TypeOf Me Is ACCProgram Then
                        DirectCast(Me, ACCProgram).SeasonAdjust = 100
                    End If
                End If

                'Cases 1061,1062
                If (SharedLib.LoadStatusManager.IsLoading = False) Then
                    ' Changes made while loading are not marked Modified, so loading data does not
                    ' flag the program. Outside loading this goes through the DataStatus setter,
                    ' which marks the system too once there is one.
                    Me.DataStatus = SharedLib.DataStatus_e.Modified
                End If

            End Set
        End Property

        Public Property GraphicObject As EmuRectangleGraphic Implements IETProgram.GraphicObject
            Get
                Return DirectCast(myGraphicObject, EmuRectangleGraphic)
            End Get
            Set(value As EmuRectangleGraphic)
                myGraphicObject = value
            End Set
        End Property

        ''' <summary>
        ''' Turns season adjust percentages into a runtime multiplier; for example, a SeasonAdjust
        ''' of 80 yields 0.8, so a 600 second runtime would scale to 480 seconds.
        ''' </summary>
        Public Function GetRuntimeScaleFactor() As Double

            Try

                'Quick Test
                If Me.IsEnabledForET = True Then
                    Return 1.0
                End If

                If TypeOf Me Is ACCProgram Then
                    With DirectCast(Me, ACCProgram)

                        ' In controller-level mode the controller's percentage applies and the
                        ' program's own SeasonAdjust is ignored.
                        If .SeasonAdjustMode = ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e Then
                            Return .Controller.SeasonAdjust / 100.0
                        Else
                            Return .SeasonAdjust / 100.0
                        End If


                    End With
                ElseIf TypeOf Me Is BProgram Then
                    ' BPrograms on an SRC controller are not scaled.
                    If Me.Controller.ControllerType = ControllerType_e.SRC_Controller Then
                        Return 1.0
                    End If
                    With CType(Me, BProgram)
                        ' The VB / operator divides in floating point, so a controller
                        ' SeasonAdjust of 75 gives 0.75, not 0.
                        Return .Controller.SeasonAdjust / 100
                    End With
                End If

            Catch ex As Exception
                ' Any exception, for example from a missing controller, yields 1.0, which leaves
                ' runtimes unscaled.
                Return 1.0
            End Try

        End Function 'GetRuntimeScaleFactor()

        ''' <summary>
        ''' With no graphic object attached, the result is the default PointF at (0, 0).
        ''' </summary>
        Public Function GetPosition() As System.Drawing.PointF Implements IETProgram.GetPosition
            If myGraphicObject IsNot Nothing Then Return myGraphicObject.GetPosition()
            Return New PointF
        End Function 'GetPosition()

#End Region

#Region " - - - PROPERTIES - - - "
        Public Property HasDuration As Boolean
            Get
                Return _HasDuration
            End Get
            Set(ByVal value As Boolean)
                _HasDuration = value
            End Set
        End Property


        ''' <summary>
        ''' Shared across all programs; replacing it changes what every instance sees.
        ''' </summary>
        Public Shared Property MainDBStatus As SharedLib.LoadStatusManager
            Get
                Return _MainDBStatus
            End Get
            Set(ByVal value As SharedLib.LoadStatusManager)
                _MainDBStatus = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a label such as "(X) name", where the letter text comes from GetString for the
        ''' index's key; an index outside 1 to 6 matches no case, so the property returns Nothing.
        ''' </summary>
        Public ReadOnly Property LetterandName() As String
            Get
                Select Case Me.ProgramIndex
                    Case 1
                        Return ("(" + GetString("FRMG_A_944") + ") " + ProgramName)
                    Case 2
                        Return ("(" + GetString("FRMG_B_945") + ") " + ProgramName)

                    Case 3
                        Return ("(" + GetString("FRMG_C_946") + ") " + ProgramName)
                    Case 4
                        Return ("(" + GetString("FRMG_D_947") + ") " + ProgramName)
                    Case 5
                        Return ("(" + GetString("FRMG_E_949") + ") " + ProgramName)
                    Case 6
                        Return ("(" + GetString("FRMG_F_950") + ") " + ProgramName)

                End Select
            End Get
        End Property 'LetterandName  
        '6/17/2012 Case 794
        Property RunProgramStartingPoint() As IStationDevice
            Get
                Return mystartPoint
            End Get
            Set(ByVal value As IStationDevice)
                mystartPoint = value
            End Set
        End Property 'Case 1079 - 10172013
  

        ''' <summary>
        ''' Converts the letter text for indexes 1 to 6 to a Char; any other index matches no case
        ''' and returns the default Char.
        ''' </summary>
        Public ReadOnly Property ProgramLetter() As Char
            Get
                Select Case ProgramIndex
                    Case 1
                        Return CType(GetString("FRMG_A_944"), Char)
                    Case 2
                        Return CType(GetString("FRMG_B_945"), Char)
                    Case 3
                        Return CType(GetString("FRMG_C_946"), Char)
                    Case 4
                        Return CType(GetString("FRMG_D_947"), Char)
                    Case 5
                        Return CType(GetString("FRMG_E_949"), Char)
                    Case 6
                        Return CType(GetString("FRMG_F_950"), Char)
                End Select
            End Get
        End Property

        Public Property Modified() As Boolean
            Get
                Return Me.myModifiedFlag
            End Get
            Set(ByVal Value As Boolean)
                Me.myModifiedFlag = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the stored field, which can differ from the last value passed to the
        ''' setter because the setter may force a value.
        ''' </summary>
        Public Property ProgramStackOverlapSetting() As ProgramStackOverlapSetting Implements IETProgram.ProgramStackOverlapSetting
            Get
                Return myProg_SOS_Setting
            End Get
            Set(ByVal Value As ProgramStackOverlapSetting)
                ' With no controller the value is stored as given; a controller mode not listed
                ' below leaves the stored setting unchanged.
                If Controller IsNot Nothing Then
                    Select Case Controller.ControllerMode
                        Case ControllerMode_e.Traditional
                            myProg_SOS_Setting = Value
                        ' In ACC mode programs with index below 6 are forced to
                        ' Advance_sos_setting; for example, setting index 3 to anything stores
                        ' Advance, while index 6 keeps the value passed in.
                        Case ControllerMode_e.ACC
                            If Me.ProgramIndex < 6 Then
                                myProg_SOS_Setting = ProgramStackOverlapSetting.Advance_sos_setting
                            Else
                                myProg_SOS_Setting = Value
                            End If

                        ' In SMARTSTACK mode, index 6 and above keep the given value only in
                        ' SSG_SS_Mode; every other case is forced to Advance_sos_setting.
                        Case ControllerMode_e.SMARTSTACK
                            If Me.ProgramIndex < 6 Then
                                myProg_SOS_Setting = ProgramStackOverlapSetting.Advance_sos_setting
                            Else
                                If Controller.SmartstackSSGMode = ACCSmartstackSSGMode_e.SSG_SS_Mode Then
                                    myProg_SOS_Setting = Value
                                Else
                                    myProg_SOS_Setting = ProgramStackOverlapSetting.Advance_sos_setting
                                End If
                            End If
                    End Select
                Else
                    myProg_SOS_Setting = Value
                End If
                'Cases 1061,1062
                If (SharedLib.LoadStatusManager.IsLoading = False) Then
                    Me.DataStatus = SharedLib.DataStatus_e.Modified
                    Me.SendHeader = True
                    Me.CallForRefreshGUI()
                End If
            End Set


        End Property

        ''' <summary>
        ''' Adds one sub-event per active band of this program for the emulated day, copying
        ''' duration from the cycle and flow and soak time from the runtime's station. A zero or
        ''' negative duration, "OFF", or a date the program does not run on adds nothing. Exceptions
        ''' are reported, not thrown.
        ''' </summary>
        Public Overridable Sub AddEmuEvent(ByVal currentTime As Integer, ByVal cy As CycleInfo, ByVal fromDate As String, Optional ByVal iDay As Integer = 1)

            Try
                If Me Is Nothing Then Exit Sub
                'code that can be used later to pinpoint erroneous calls to the function
                If cy Is Nothing Then
                    Exit Sub
                End If

                'add subevent (runtime's soak time excluded)
                'don't add a SubEvent if runtime = 0
                If cy.SIM_Duration_Seconds <= 0 Or fromDate = "OFF" Then Exit Sub
                'make sure program runs today
                If (IsDate(fromDate)) Then
                    If RunsToday(CDate(fromDate)) = False Then
                        Exit Sub
                    End If
                End If

                ' "1/1/1900" stands for today. The next water date must fall on fromDate itself;
                ' for example, with a weekday schedule on Wednesdays only and fromDate a Monday,
                ' the due date is Wednesday and nothing is added. A due string that is not a date,
                ' such as "NONE", also ends the call.
                With Me
                    'get date from which to calculate the next run date
                    If fromDate = "1/1/1900" Then fromDate = CType(DateValue(CType(Now, String)), String)
                    'get next run date
                    Dim dueDate As String = Format(.NextWaterDate(fromDate), "Short Date")
                    'Exit this routine if dueDate is no good

                    If IsDate(dueDate) = False Then Exit Sub
                    'if dueDate is not ON this date, then don't add a subevent
                    If DateValue(dueDate) <> DateValue(fromDate) Then Exit Sub

                    'add subevent for all start times that have this program running
                    If Controller.Emulator.BandCollectionsByDay(iDay - 1) Is Nothing = False Then
                        ' The emulator keeps one band collection per day; iDay is 1-based, so day
                        ' 1 reads index 0, and a missing collection for that day adds nothing.
                        Dim myband As StartTimeProgramBand
                        Dim mySubEvent As EMUSubEvent

                        ' A program with several start times that are on that day gets one
                        ' sub-event per band, each carrying the same duration.
                        For Each myband In Controller.Emulator.BandCollectionsByDay(iDay - 1)
                            ' Bands are matched by ProgramID through their parent start time, not
                            ' by object identity.
                            If myband.ParentStartTime.ParentProgram.ProgramID = Me.ProgramID Then
                                ' Off bands get no sub-event, which matches GetAllSubEvents
                                ' skipping off bands when it collects.
                                If Not myband.IsOff() Then

                                    'add mySubEvent to belt or stb,stp 
                                    mySubEvent = New EMUSubEvent
                                    ' grab all properties from cy 
                                    mySubEvent.Duration = cy.SIM_Duration_Seconds
                                    ' Flow is read from the runtime's station device, so a runtime
                                    ' without a station throws and the exception handler reports
                                    ' it.
                                    mySubEvent.WaterFlow = cy.ParentRuntime.StationDevice.WaterFlow_GPM
                                    mySubEvent.ParentStartTimeBand = myband
                                    mySubEvent.ParentStartTime = myband.ParentStartTime
                                    ' dueDate passed the IsDate check above, so this conversion
                                    ' does not fail on a non-date string.
                                    mySubEvent.StartDate = CType(dueDate, Date)
                                    mySubEvent.ParentRuntTime = cy.ParentRuntime
                                    ' In this overload soak time comes from the station device;
                                    ' the EMUSubEvent overload copies the source sub-event's soak
                                    ' instead.
                                    mySubEvent.SoakDuration = cy.ParentRuntime.StationDevice.SoakTimeSeconds
                                    'grab items from parent start time
                                    mySubEvent.StartTimeID = myband.ParentStartTime.ID
                                    'grab items from this class
                                    mySubEvent.ProgramID = ProgramID
                                    ' RunDate receives a second NextWaterDate call, while
                                    ' StartDate holds the parsed short date.
                                    mySubEvent.RunDate = .NextWaterDate(fromDate)
                                    'grab items from Site Manager
                                    mySubEvent.StartTimeSAM = currentTime
                                    ' The sub-event goes into the emulator's day band;
                                    ' GetAllSubEvents later reads the SubEvents of the program's
                                    ' own StartTimeProgramBands.
                                    myband.SubEvents.Add(mySubEvent)
                                End If 'not isoff
                            End If
                        Next 'myband
                    End If
                End With


            Catch ex As Exception
                Dim exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                exceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Same gating and band loop as the CycleInfo overload, but the new sub-events take
        ''' duration, parent runtime and soak time from an existing sub-event.
        ''' </summary>
        Public Overridable Sub AddEmuEvent(currentTime As Integer, ByVal emu As EMUSubEvent, ByVal fromDate As String, Optional iDay As Integer = 1)

            Try
                If Me Is Nothing Then Exit Sub
                'code that can be used later to pinpoint erroneous calls to the function
                If emu Is Nothing Then Exit Sub

                'add subevent (runtime's soak time excluded)
                'don't add a SubEvent if runtime = 0
                If emu.Duration <= 0 Or fromDate = "OFF" Then Exit Sub
                'make sure program runs today
                If (IsDate(fromDate)) Then
                    If RunsToday(CDate(fromDate)) = False Then
                        Exit Sub
                    End If
                End If

                ' Same rule as the other overload: "1/1/1900" means today, and the next water date
                ' must be fromDate itself, or nothing is added.
                With Me
                    'get date from which to calculate the next run date
                    If fromDate = "1/1/1900" Then fromDate = CType(DateValue(CType(Now, String)), String)
                    'get next run date
                    Dim dueDate As String = Format(.NextWaterDate(fromDate), "Short Date")
                    'Exit this routine if dueDate is no good

                    If IsDate(dueDate) = False Then Exit Sub
                    'if dueDate is not ON this date, then don't add a subevent
                    If DateValue(dueDate) <> DateValue(fromDate) Then Exit Sub


                    'add subevent for all start times that have this program running
                    If Controller.Emulator.BandCollectionsByDay(iDay - 1) Is Nothing = False Then
                        Dim myband As StartTimeProgramBand
                        Dim mySubEvent As EMUSubEvent

                        For Each myband In Controller.Emulator.BandCollectionsByDay(iDay - 1)
                            If myband.ParentStartTime.ParentProgram.ProgramID = Me.ProgramID Then
                                If Not myband.IsOff() Then

                                    'add mySubEvent to belt or stb,stp 
                                    mySubEvent = New EMUSubEvent
                                    ' grab all properties from emu 
                                    mySubEvent.Duration = emu.Duration
                                    ' Flow still comes from the runtime's station, so the source
                                    ' sub-event must have a ParentRuntTime with a StationDevice.
                                    mySubEvent.WaterFlow = emu.ParentRuntTime.StationDevice.WaterFlow_GPM
                                    mySubEvent.ParentStartTimeBand = myband
                                    mySubEvent.ParentStartTime = myband.ParentStartTime
                                    mySubEvent.StartDate = CType(dueDate, Date)
                                    mySubEvent.ParentRuntTime = emu.ParentRuntTime
                                    ' Soak is copied from the source sub-event rather than re-read
                                    ' from the station device.
                                    mySubEvent.SoakDuration = emu.SoakDuration
                                    'grab items from parent start time
                                    mySubEvent.StartTimeID = myband.ParentStartTime.ID
                                    'grab items from this class
                                    mySubEvent.ProgramID = ProgramID
                                    mySubEvent.RunDate = .NextWaterDate(fromDate)
                                    'grab items from Site Manager
                                    mySubEvent.StartTimeSAM = currentTime
                                    myband.SubEvents.Add(mySubEvent)
                                End If 'not isoff
                            End If
                        Next
                    End If
                End With

            Catch ex As Exception
                Dim exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                exceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Recomputed on every read, so each access sorts the bands and builds a new collection.
        ''' </summary>
        Public ReadOnly Property AllSubEvents() As EMUSubEvents Implements IETProgram.AllSubEvents
            Get
                Return GetAllSubEvents()
            End Get
        End Property

        ''' <summary>
        ''' Concatenates the sub-events of every band that is not off, in band sort order. With no
        ''' bands, or when an exception is swallowed, the function ends without a Return and gives
        ''' Nothing rather than an empty collection.
        ''' </summary>
        Private Function GetAllSubEvents() As EMUSubEvents
            'get all subevents of program for all start times (for this program
            Try
                Dim SE As New EMUSubEvents
                If StartTimeProgramBands.Count > 0 Then
                    'STPB holds the subevent list for stasrt time and program
                    'Need to sort stpbs to make sure events are in order
                    StartTimeProgramBands.Sort()

                    For Each myBand As StartTimeProgramBand In StartTimeProgramBands
                        'get subeventcollection from each STPB
                        If Not myBand.IsOff Then  '12042013 Fix because SRC band calculations had the wrong sub-event durations.
                            ' Empty lists are skipped; AddRange keeps each band's sub-events in
                            ' their stored order.
                            If (myBand.SubEvents.Count > 0) Then SE.AddRange(myBand.SubEvents)
                        End If
                    Next
                    Return SE
                End If
            Catch ex As Exception
            End Try
        End Function 'GetAllSubEvents()

        Public Property StartTimeProgramBands() As StartTimeProgramBands Implements IETProgram.StartTimeProgramBands
            Get
                Return Me.mySTPB
            End Get
            Set(ByVal Value As StartTimeProgramBands)
                Me.mySTPB = Value
            End Set
        End Property

        ''' <summary>
        ''' "1/1/1900" is swapped for today's short date before dispatch. The weekday mode passes
        ''' the string to the String overload of NextWeekdayRun; the other modes convert to Date
        ''' first. A schedule mode not listed returns Nothing.
        ''' </summary>
        Public Function NextWaterDate(Optional ByVal fromDate As String = "1/1/1900") As String Implements IETProgram.NextWaterDate
            'Gets date in String format
            If fromDate = "1/1/1900" Then fromDate = CType(Now, System.DateTime).ToShortDateString
            Select Case ProgramSchedule.SchedMode
                Case ScheduleMode.weekday_sm
                    Return (NextWeekdayRun(fromDate))
                Case ScheduleMode.odd_sm
                    Return (NextOddRun(CType(fromDate, Date)))
                Case ScheduleMode.even_sm
                    Return (NextEvenRun(CType(fromDate, Date)))
                Case ScheduleMode.interval_sm
                    Return (NextIntervalRun(CType(fromDate, Date)))
            End Select
        End Function 'NextWaterdate

        ''' <summary>
        ''' Scans forward from fromDate and returns the first date whose dayOfWeek flag is set, with
        ''' index 0 for Sunday through 6 for Saturday. For example, starting on a Friday with only
        ''' Monday set, Friday, Saturday and Sunday fail and Monday's date is returned.
        ''' </summary>
        Public Function NextWeekdayRun(Optional ByVal fromDate As String = "1/1/1900") As String
            'Loop day by day starting at FromDate to find the next day that is:
            ' a)ON today according to program schedule
            'Gets date form string passed in as argument
            If fromDate = "1/1/1900" Then fromDate = CType(DateValue("1/1/1900"), String)
            ' Compared as a date, so any string that parses to 1 January 1900 is replaced by
            ' today.
            If fromDate = DateValue("1/1/1900") Then fromDate = CType(DateValue(CType(Now, String)), String)
            'Define and initialize local variables
            Dim foundDay As Boolean
            ' Counts the days tested; seven consecutive days cover every weekday, so "NONE"
            ' results only when all seven flags are false.
            Dim dtc As Byte
            Dim testDate As Date = CDate(fromDate).Date
            'keep looping by testDate until a day is found that is On or reach 7 days
            Do Until foundDay

                ' The seven tests are independent Ifs, but a date has a single weekday, so at most
                ' one of them matches per pass.
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 1) And (ProgramSchedule.dayOfWeek(0) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 2) And (ProgramSchedule.dayOfWeek(1) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 3) And (ProgramSchedule.dayOfWeek(2) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 4) And (ProgramSchedule.dayOfWeek(3) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 5) And (ProgramSchedule.dayOfWeek(4) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 6) And (ProgramSchedule.dayOfWeek(5) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 7) And (ProgramSchedule.dayOfWeek(6) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If

                ' The counter reaches 8 only after eight days with no match, so it cannot
                ' overwrite a found date.
                dtc = CByte(dtc + 1)
                If dtc = 8 Then
                    NextWeekdayRun = "NONE"
                    Exit Do
                End If
                testDate = DateAdd("d", 1, testDate)
            Loop
        End Function 'NextWeekdayRun

        Public Overridable ReadOnly Property TotalProgramRunTimePerStart() As Integer
            Get
                Return myTotalProgramRuntimePerStart
                'Runs once per day during controller emulation.
                'Is set to zero in Controller(s).AdvanceToAllStationRunnertimeByDay sub   
            End Get
        End Property 'totalProgramRuntime


        Public Overridable ReadOnly Property TotalProgramRunTimePerProgram() As Integer
            Get
                Return myTotalProgramRuntimePerProgram
            End Get
        End Property 'TotalProgramRuntimeProgram 

        ''' <summary>
        ''' Only the per-program total is reset; the per-start total keeps its value.
        ''' </summary>
        Public Overridable Sub ClearProgramTotals()
            'Used by Emulator to reset total program run times
            myTotalProgramRuntimePerProgram = 0
        End Sub 'ClearProgramTotals


        Public Property Controller() As ControllerBase
            Get
                Return Me.myController
            End Get
            Set(ByVal Value As ControllerBase)
                Me.myController = Value
            End Set
        End Property
        Public Property DeletedRuntimes() As Runtimes
            Get
                Return Me.myDeletedRuntimes
            End Get
            Set(ByVal Value As Runtimes)
                Me.myDeletedRuntimes = Value
            End Set
        End Property
        Public Property DeletedStartTimes() As StartTimes
            Get
                Return myDeletedStartTimes
            End Get
            Set(ByVal Value As StartTimes)
                myDeletedStartTimes = Value
            End Set
        End Property
        Public Property Runtimes() As Runtimes
            Get
                Return Me.myRuntimes
            End Get
            Set(ByVal Value As Runtimes)
                Me.myRuntimes = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing until a collection has been assigned.
        ''' </summary>
        Public Property TempRuntimes As Runtimes
            Get
                Return CType(myTempRuntimes, Runtimes)
            End Get
            Set(value As Runtimes)
                myTempRuntimes = value
            End Set
        End Property

#End Region

#Region " - - - PUBLIC FUNCTIONS - - - "
        ''' <summary>
        ''' Uses the raw field, so for a BProgram this can differ from ProgramName, which builds the
        ''' name from the index.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.myProgramName 'Case 569
        End Function
        ''' <summary>
        ''' Date overload of the weekday scan: it returns Nothing unless the schedule is in weekday
        ''' mode, handles no "1/1/1900" value, and keeps any time of day in fromDate, which then
        ''' appears in the returned string.
        ''' </summary>
        Public Function NextWeekdayRun(ByVal fromDate As Date) As String
            'Loop day by day starting at FromDate to find the next day that is:
            ' a)ON today according to program schedule
            If Me.myProgramSchedule.SchedMode <> ScheduleMode.weekday_sm Then Exit Function
            'Define and initialize local variables
            Dim foundDay As Boolean
            Dim dtc As Byte
            Dim testDate As Date = fromDate

            'keep looping by testDate until a day is found that is On or reach 7 days

            Do Until foundDay
                If (Weekday(testDate, FirstDayOfWeek.Sunday) = 1) And (myProgramSchedule.dayOfWeek(0) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 2) And (myProgramSchedule.dayOfWeek(1) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 3) And (myProgramSchedule.dayOfWeek(2) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 4) And (myProgramSchedule.dayOfWeek(3) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 5) And (myProgramSchedule.dayOfWeek(4) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 6) And (myProgramSchedule.dayOfWeek(5) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                ElseIf (Weekday(testDate, FirstDayOfWeek.Sunday) = 7) And (myProgramSchedule.dayOfWeek(6) = True) Then
                    'program is on this day of week
                    NextWeekdayRun = CStr(testDate)
                    foundDay = True
                End If
                dtc = CByte(dtc + 1)
                If dtc = 8 Then
                    NextWeekdayRun = "NONE"
                    Exit Do
                End If

                testDate = DateAdd("d", 1, testDate)
            Loop
        End Function 'NextWeekdayRun

        ''' <summary>
        ''' Returns fromDate when its day of month is odd and the next day otherwise; both branches
        ''' give fromDate for an odd day. The day after an even day is always odd, for example 30
        ''' April gives 1 May.
        ''' </summary>
        Public Function NextOddRun(ByVal fromDate As Date) As String
            'this can be expensive and maybe should be changed to calculation RE: pattern every 29 years 

            ' NOTE STANDARD VBA CALCULATION:
            ' day 29 odd + odd = even
            ' day 30 even + even = even
            ' day 31 odd + odd = even 
            ' day 2 even + even = even
            fromDate = fromDate.Date

            ' An odd day preceded by an odd day happens only on the 1st after a 31st, such as 1
            ' August after 31 July.
            If fromDate.Day Mod 2 <> 0 And DateAdd(DateInterval.Day, -1, fromDate).Day Mod 2 <> 0 Then
                Return CStr(fromDate)
            Else
                Return CStr(If(DateAndTime.Day(fromDate) Mod 2 <> 0, fromDate, DateAdd("d", 1, fromDate)))
            End If

        End Function 'NextODDRun 12252014 - SRC Based ODD ET

        ''' <summary>
        ''' Time of day is dropped first. An even day returns itself and an odd day returns the next
        ''' day; for example, the 14th gives the 14th and the 15th gives the 16th.
        ''' </summary>
        Public Function NextEvenRun(ByVal fromDate As Date) As String
            Dim RetVAL As String
            fromDate = fromDate.Date
            RetVAL = CStr(If(DateAndTime.Day(fromDate) Mod 2 <> 0, DateAdd("d", 1, fromDate), fromDate))


            Return RetVAL
        End Function 'NextEvenRun

        ''' <summary>
        ''' A day qualifies when the number of days since FirstDate is a multiple of IntervalLength.
        ''' For example, with FirstDate 1 March, an interval of 3 and fromDate 5 March, the 5th (4
        ''' days) and the 6th (5 days) fail and 7 March (6 days) is returned.
        ''' </summary>
        Public Function NextIntervalRun(ByVal fromDate As Date) As String
            'find next interval day
            Try
                If fromDate = "1/1/1900" Then fromDate = CType(DateValue("1/1/1900"), Date)
                Dim dTest = Me.FirstDate.Date
                'logic for fromDate = "1/1/1900" is not for EDIT Schedule
                'that is the required logic for ENTER
                'used for AllStation Timer 
                If fromDate = DateValue("1/1/1900") Then fromDate = CType(DateValue(CType(Now, String)), Date)
                ' The round trip through String and DateValue drops any time of day before
                ' counting.
                Dim fd As Date = DateValue(CType(fromDate, String))
                Dim MaxTries As Byte
                Dim foundDay As Boolean
                Dim strValue As String = "NONE"
                ' A zero interval would make the Mod below divide by zero, so it returns "NONE"
                ' before the loop.
                If Me.ProgramSchedule.IntervalLength = 0 Then Return "NONE"
                While foundDay = False
                    ' DateDiff counts calendar-day boundaries, so the times of day on FirstDate
                    ' and fd do not affect the count.
                    Dim numdays As Long = DateDiff(DateInterval.Day, dTest, fd)
                    If numdays Mod Me.ProgramSchedule.IntervalLength = 0 Then
                        strValue = CStr(fd)
                        foundDay = True
                    End If
                    fd = DateAdd("d", 1.0, fd)
                    MaxTries = CType(MaxTries + 1, Byte)
                    ' At most 32 days are tested, so an interval whose next matching day lies
                    ' further ahead returns "NONE".
                    If MaxTries = 32 Then
                        Exit While
                    End If
                End While 'Until 

                If foundDay Then
                    Return CStr(strValue)

                Else
                    Return "NONE"
                End If
            Catch ex As Exception
                ' After a reported exception the function ends without a Return and gives Nothing.
                Me.myUnexpectedExceptionHandler.HandleException(ex, True)
            End Try


        End Function 'NextIntervalRun end

#End Region

#Region " - - - PUBLIC/PRIVATE FUNCTIONS( ) - - - "

        '--------------------------------------------------------------------------------
        Property ProgramStartTimes() As StartTimes Implements IETProgram.ProgramStartTimes
            Get
                Return Me.myProgramStartTimes
            End Get
            Set(ByVal Value As StartTimes)
                Me.myProgramStartTimes = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter strips the time before storing, and outside loading marks the program
        ''' Modified.
        ''' </summary>
        Public Property FirstDate() As Date
            Get
                Return Me.myFirstDate
            End Get
            Set(ByVal Value As Date)
                Me.myFirstDate = Value.Date
                'Cases 1061,1062
                If (SharedLib.LoadStatusManager.IsLoading = False) Then
                    Me.DataStatus = SharedLib.DataStatus_e.Modified
                End If

            End Set
        End Property

        ''' <summary>
        ''' Stores the date as given, including any time, without changing DataStatus.
        ''' </summary>
        Public Sub SetFirstDate(ByVal fd As Date)
            Try

                Me.myFirstDate = fd


            Catch ex As Exception

            End Try

        End Sub

        Public Property ProgramSchedule() As Schedule
            Get
                Return Me.myProgramSchedule
            End Get
            Set(ByVal Value As Schedule)
                Me.myProgramSchedule = Value
            End Set
        End Property
        Public Property ProgramID() As Integer Implements IETProgram.ProgramID
            Get
                Return Me.myProgramID
            End Get
            Set(ByVal Value As Integer)
                Me.myProgramID = Value
            End Set
        End Property
        Public Property ProgramColor() As Color Implements IETProgram.ProgramColor
            Get
                Return Me.myProgramColor
            End Get
            Set(ByVal Value As Color)
                Me.myProgramColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting the index also resets ProgramColor, so a custom colour must be assigned after
        ''' the index.
        ''' </summary>
        Public Property ProgramIndex() As Integer Implements IETProgram.ProgramIndex
            Get
                Return Me.myProgramIndex
            End Get
            Set(ByVal Value As Integer)
                ' Alpha 120 of 255 makes the programme colours translucent; index 0 uses a darker
                ' gray at alpha 150.
                Dim ctranslucence As Integer = 120

                Me.myProgramIndex = Value

                'Added translucence
                Select Case Value
                    Case 1
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.DarkSeaGreen)
                    Case 2
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.Green)
                    Case 3
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.Yellow)
                    Case 4
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.MediumBlue)
                    Case 5
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.Magenta)
                    Case 6
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.Orange)
                    Case 0
                        Me.ProgramColor = Color.FromArgb(150, Color.Gray)
                    Case Else
                        Me.ProgramColor = Color.FromArgb(ctranslucence, Color.Gray)
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Builds a short schedule summary: weekday mode gives a space-separated list such as "M W
        ''' F", or "NONE" when no day is set; interval mode gives "INT length/remaining"; odd and
        ''' even give fixed words. Any other mode returns Nothing.
        ''' </summary>
        Public ReadOnly Property FormattedDaysToWater() As String
            Get

                Dim DaysList As New List(Of String)

                Select Case ProgramSchedule.SchedMode
                    Case ScheduleMode.weekday_sm
                        ' Index 0 is Sunday, whose text comes from GetString; the other days use
                        ' fixed letters.
                        For i As Integer = 0 To ProgramSchedule.dayOfWeek.Length - 1
                            If i = 0 Then
                                If ProgramSchedule.dayOfWeek(i) Then DaysList.Add(GetString("IMMS_SU_1985"))
                            Else
                                If ProgramSchedule.dayOfWeek(i) Then

                                    Select Case i
                                        Case 1
                                            DaysList.Add("M")
                                        Case 2
                                            DaysList.Add("T")
                                        Case 3
                                            DaysList.Add("W")
                                        Case 4
                                            DaysList.Add("Th")
                                        Case 5
                                            DaysList.Add("F")
                                        Case 6
                                            DaysList.Add("S")
                                    End Select

                                End If
                            End If

                        Next

                        If DaysList.Count > 0 Then
                            ' Join with no delimiter separates items with a single space.
                            Return Join((DaysList.ToArray))
                        Else
                            Return "NONE"
                        End If

                    Case ScheduleMode.interval_sm
                        Return ("INT " & CStr(ProgramSchedule.IntervalLength) & "/" & CStr(ProgramSchedule.RemainingDay))
                    Case ScheduleMode.odd_sm
                        Return "ODD"
                    Case ScheduleMode.even_sm
                        Return "EVEN"

                End Select

            End Get
        End Property

        '--------------------------------------------------------------------------------
        Public Property ProgramName() As String Implements IETProgram.ProgramName
            Get
                Try
                    ' A BProgram reports a name built from its index, for example index 1 gives
                    ' "ProgramA"; the stored name is then used only by ToString.
                    If TypeOf Me Is BProgram Then
                        ' Chr(index + 64) maps 1 to "A" and 2 to "B"; a Chr argument out of range
                        ' throws, and the catch returns "".
                        Dim pn As String = "Program" & Chr(CType(ProgramIndex + 64, Integer))
                        Return pn
                    Else
                        Return Me.myProgramName
                    End If
                Catch ex As Exception
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)

                ' The stored value changes even for BProgram, although its getter does not return
                ' it.
                Me.myProgramName = Value
                'Cases 1061,1062
                If (SharedLib.LoadStatusManager.IsLoading = False) Then
                    Me.DataStatus = SharedLib.DataStatus_e.Modified
                    Me.SendProgramName = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' The getter rebuilds the value from the index on every read, for example index 3 gives
        ''' "PROGRAM C", so what the setter stored is replaced.
        ''' </summary>
        Public Property SafeName() As String
            Get
                Try
                    mySafeName = "PROGRAM " & Chr(CType(ProgramIndex + 64, Integer))

                    Return mySafeName
                Catch ex As Exception
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                mySafeName = value
            End Set
        End Property


        '--------------------------------------------------------------------------------
        Friend Function ClearAllSubEvents() As Object Implements IETProgram.ClearAllSubEvents 'remove all stored subevents
            ' Empties the SubEvents of each band in the program's collection; the bands themselves
            ' stay, and the Object result is never assigned, so it is Nothing.
            Try

                For Each myBand As StartTimeProgramBand In StartTimeProgramBands
                    myBand.SubEvents.Clear() 'remove all
                Next

            Catch ex As Exception
                Dim exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                exceptionHandler.HandleException(ex, True)
            End Try
        End Function

        '--------------------------------------------------------------------------------
#End Region

#Region " - - - ACCESSOR METHODS - - - "
        ''' <summary>
        ''' Returns placeholder text instead of throwing when the program has no controller.
        ''' </summary>
        Public ReadOnly Property ControllerName() As String Implements IETProgram.ControllerName
            Get
                If Me.Controller Is Nothing = False Then
                    Return Me.Controller.ControllerName
                End If
                Return "<No Parent Controller for Program>"
            End Get
        End Property
        ''' <summary>
        ''' Only an ACCProgram can report True, and only when at least one SSG-only runtime has a
        ''' positive duration; zero-length SSG runtimes count as none.
        ''' </summary>
        Public ReadOnly Property HasSSGRuntime() As Boolean Implements IETProgram.HasSSGRuntime
            Get
                If TypeOf Me Is ACCProgram Then
                    Dim col As ICollection = GetFilteredRuntimes(RuntimeFilterType_e.SSG_Only)
                    If col.Count > 0 Then
                        For Each rt As RuntimeBase In col
                            If rt.Duration > 0 Then
                                Return True
                            End If
                        Next
                        Return False
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If

            End Get
        End Property
#End Region


        ''' <summary>
        ''' The default "1/1/2000" and any other string go through CType to Date; a string that is
        ''' not a date throws, is reported, and the function returns the Integer default 0.
        ''' </summary>
        Public Function GetStartTimeProgramBandRuntime(Optional ByVal emuOpt As EmulationOptions_e = EmulationOptions_e.EMU_Simple_e, Optional ByVal fromDate As String = "1/1/2000", Optional ByVal iDay As Integer = 1) As Integer Implements IETProgram.GetStartTimeProgramBandRuntime
            Try
                Return GetProgramDuration(emuOpt, CType(fromDate, Date), iDay)
            Catch ex As Exception
                myUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Function 'GetStartTimeProgramBandRuntime

#Region "ISystemDevice"


        ''' <summary>
        ''' Reuses ProgramID, so device IDs and program IDs share one number.
        ''' </summary>
        Public ReadOnly Property DeviceID As Integer Implements mdlDeclarations.ISystemDevice.DeviceID
            Get
                Return ProgramID
            End Get

        End Property

        ''' <summary>
        ''' Any program that is not a BProgram is reported as an ACC program.
        ''' </summary>
        Public ReadOnly Property DeviceType As DeviceType_e Implements mdlDeclarations.ISystemDevice.DeviceType
            Get
                If TypeOf Me Is BProgram Then
                    Return DeviceType_e.BProgram_t
                Else
                    Return DeviceType_e.ACCProgram_t
                End If

            End Get

        End Property
#End Region

        ''' <summary>
        ''' Only this setter checks the transition; SetDS, SetDataStatus2, SetDataStatusTwo and
        ''' SetDataStatus write the field directly.
        ''' </summary>
        Public Property DataStatus As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
            Get
                Return _DataStatus
            End Get
            Set(ByVal Value As SharedLib.DataStatus_e)

                ' Only transitions that IsNewstatusValid allows are applied. Moving to Modified
                ' also marks the whole system, once the program has a controller on a site.
                If IMMSTools.IsNewstatusValid(_DataStatus, Value) Then
                    _DataStatus = Value

                    If _DataStatus = SharedLib.DataStatus_e.Modified AndAlso Me.Controller IsNot Nothing AndAlso Me.Controller.Site IsNot Nothing Then
                        Me.Controller.Site.System.DataStatus = SharedLib.DataStatus_e.Modified
                    End If
                End If

            End Set
        End Property

        ''' <summary>
        ''' Bypasses both the transition check and the system update.
        ''' </summary>
        Public Sub SetDS(ByVal ds As SharedLib.DataStatus_e)
            _DataStatus = ds
        End Sub

        ''' <summary>
        ''' Stores the given status, then marks the system Modified whatever ds is; without a
        ''' controller or site the exception is swallowed after the field has already changed.
        ''' </summary>
        Public Sub SetDataStatusTwo(ds As SharedLib.DataStatus_e)
            Try
                _DataStatus = ds
                Me.Controller.Site.System.DataStatus = SharedLib.DataStatus_e.Modified
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' ACC programs apply per-weekday on/off patterns and parity exclusions on top of the
        ''' schedule mode, while other programs use the mode alone. Any path without a Return, and
        ''' any swallowed exception, such as CDate failing on "NONE", gives False.
        ''' </summary>
        Public Function RunsToday(ByVal dtVal As DateTime) As Boolean Implements IETProgram.RunsToday
            Try

                Dim sInstruction As String
                If TypeOf Me Is ACCProgram Then 'ODD EVEN INTERVAL

                    Select Case Me.ProgramSchedule.SchedMode
                        Case ScheduleMode.weekday_sm
                            ' DayOfWeek numbers Sunday as 0, which matches dayOfWeek index 0 used
                            ' by the weekday scans.
                            Return Me.ProgramSchedule.dayOfWeek(CInt(dtVal.DayOfWeek))
                        Case ScheduleMode.interval_sm
                            ' For interval mode the exclusion setting chooses the test; with Even
                            ' or Odd exclusion the decision rests on the weekday pattern and the
                            ' date's parity alone.
                            Select Case Me.ProgramSchedule.IntervalOddEvenExclusion
                                Case OddEvenDayExclusion.Even
                                    Dim bArray As BitArray = Schedule.GetOnOffPatternAsBitArray(Me.ProgramSchedule.IntervalOnOffPattern)
                                    Dim DOW As Integer = CType(dtVal.DayOfWeek, Integer)
                                    ' When the pattern has at least as many bits as the DayOfWeek
                                    ' value, that value indexes it directly; only larger values
                                    ' are remapped.
                                    If DOW > bArray.Length Then
                                        If DOW Mod 7 = 0 Then ' 01012013
                                            DOW = 6
                                        Else
                                            DOW = (DOW Mod 7) - 1
                                        End If
                                    End If
                                    If bArray(DOW) = False Then Return False
                                    DOW = dtVal.Day
                                    ' With Even exclusion even calendar days return False, so for
                                    ' example the 4th is off and the 5th is on if its weekday bit
                                    ' is set.
                                    If DOW Mod 2 = 0 Then Return False
                                    Return True
                                Case OddEvenDayExclusion.Odd
                                    Dim bArray As BitArray = Schedule.GetOnOffPatternAsBitArray(Me.ProgramSchedule.IntervalOnOffPattern)
                                    Dim DOW As Integer = CType(dtVal.DayOfWeek, Integer)
                                    If DOW > bArray.Length Then
                                        If DOW Mod 7 = 0 Then ' 01012013
                                            DOW = 6
                                        Else
                                            DOW = (DOW Mod 7) - 1
                                        End If
                                    End If
                                    If bArray(DOW) = False Then Return False
                                    ' Adding 1 makes even days test odd, so with Odd exclusion the
                                    ' 4th returns True and the 5th returns False.
                                    DOW = dtVal.Day + 1
                                    If DOW Mod 2 <> 0 Then Return True
                                    Return False
                                Case OddEvenDayExclusion.None
                                    Dim bArray As BitArray = Schedule.GetOnOffPatternAsBitArray(Me.ProgramSchedule.IntervalOnOffPattern)
                                    Dim DOW As Integer = CType(dtVal.DayOfWeek, Integer)
                                    If DOW > bArray.Length Then
                                        If DOW Mod 7 = 0 Then ' 01012013
                                            DOW = 6
                                        Else
                                            DOW = (DOW Mod 7) - 1
                                        End If
                                    End If '12192014 - Fix for SSG
                                    ' An interval day whose weekday bit is off is treated as not
                                    ' running.
                                    If bArray(DOW) = False Then Return False ' 1/8/2016 OCS mode allows turning off the day of week on interval days EX: Run every 5 days but skip Fridays
                                    'THIS MEANS: it looks like a day IS ON, but, it isn't!
                                    sInstruction = NextIntervalRun(dtVal)
                                    ' NextIntervalRun may return "NONE"; IsDate rejects it before
                                    ' CDate would throw.
                                    If IsDate(sInstruction) Then
                                        If CDate(NextIntervalRun(dtVal)).Date = dtVal.Date Then Return True
                                        Return False
                                    Else
                                        Return False
                                    End If
                            End Select
                        Case ScheduleMode.even_sm
                            ' A date counts only if NextEvenRun returns that same day, that is, an
                            ' even day; the weekday bit from OddEvenOnOffPattern then decides.
                            If CDate(NextEvenRun(dtVal)).Date = dtVal.Date Then
                                Dim onOff As BitArray = Schedule.GetOnOffPatternAsBitArray(Me.ProgramSchedule.OddEvenOnOffPattern)
                                Dim i As Integer = CType(dtVal.DayOfWeek, Integer)
                                If i > onOff.Length Then
                                    If i Mod 7 = 0 Then
                                        i = 6
                                    Else
                                        i = (i Mod 7) - 1
                                    End If
                                End If

                                Return onOff(i)
                            Else
                                Return False
                            End If
                        Case ScheduleMode.odd_sm
                            ' The odd mode reads the same OddEvenOnOffPattern as the even mode,
                            ' after NextOddRun confirms the date itself is odd.
                            If CDate(NextOddRun(dtVal)).Date = dtVal.Date Then
                                Dim onOff As BitArray = Schedule.GetOnOffPatternAsBitArray(Me.ProgramSchedule.OddEvenOnOffPattern)
                                Dim i As Integer = CType(dtVal.DayOfWeek, Integer)
                                If i > onOff.Length Then
                                    If i Mod 7 = 0 Then
                                        i = 7
                                    Else
                                        i = (i Mod 7) - 1
                                    End If
                                End If
                                Return onOff(i)
                            Else
                                Return False
                            End If
                    End Select
                Else

                    ' Non-ACC programs ignore on/off patterns; a mode whose date check fails falls
                    ' through to the end and gives False.
                    Select Case Me.ProgramSchedule.SchedMode '<--assuming SiteMaker ET uses Schedule Property (datetime not needed)
                        Case ScheduleMode.weekday_sm
                            Return Me.ProgramSchedule.dayOfWeek(CInt(dtVal.DayOfWeek))
                        Case ScheduleMode.interval_sm
                            If CDate(NextIntervalRun(dtVal)).Date = dtVal.Date Then Return True
                        Case ScheduleMode.even_sm
                            If CDate(NextEvenRun(dtVal)).Date = dtVal.Date Then Return True
                        Case ScheduleMode.odd_sm
                            If CDate(NextOddRun(dtVal)).Date = dtVal.Date Then Return True
                    End Select
                End If


            Catch ex As Exception

            End Try
        End Function 'RunsToday() 

        ''' <summary>
        ''' Reads the unit from the owning system; a missing controller, site or system is swallowed
        ''' and the enum's zero value is returned.
        ''' </summary>
        Public Function GetFlowUnits() As FlowUnit_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.GetFlowUnits
            Try
                Return Controller.Site.System.WaterFlowUnit
            Catch ex As Exception
            End Try
        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB
            Return Nothing
        End Function
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB
            Return Nothing
        End Function

        Public Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
            Try

            Catch ex As Exception
                myUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Returns immediately while loading, so not even the program's own status changes.
        ''' Otherwise it copies the given status, not just Modified, to the system whenever a
        ''' controller and site exist.
        ''' </summary>
        Public Sub SetDataStatus(ByVal dstatus As SharedLib.DataStatus_e) Implements IProgram.SetDataStatus
            'Cases 1061 1062
            If SharedLib.LoadStatusManager.IsLoading = True Then Return
            Try
                _DataStatus = dstatus
                If Me.Controller IsNot Nothing AndAlso Controller.Site IsNot Nothing Then
                    Me.Controller.Site.System.DataStatus = dstatus
                End If

            Catch ex As Exception
                'Do Nothing here
            End Try
        End Sub

        ''' <summary>
        ''' The ProgramStackOverlapSetting setter raises this flag outside loading.
        ''' </summary>
        Public Property SendHeader As Boolean
            Get
                Return _SendHeader
            End Get
            Set(value As Boolean)
                _SendHeader = value
            End Set
        End Property


        Public Property SendRuntimes As Boolean
            Get
                Return _SendRuntimes
            End Get
            Set(value As Boolean)
                _SendRuntimes = value
            End Set
        End Property

        ''' <summary>
        ''' The ProgramName setter raises this flag outside loading.
        ''' </summary>
        Public Property SendProgramName As Boolean
            Get
                Return _SendProgramName
            End Get
            Set(value As Boolean)
                _SendProgramName = value
            End Set
        End Property
        ''' <summary>
        ''' Writes the field directly, like SetDS, with no check and no system update.
        ''' </summary>
        Public Sub SetDataStatus2(ds As SharedLib.DataStatus_e)
            _DataStatus = ds
        End Sub
        Public ReadOnly Property ParentController As IController Implements IETProgram.ParentController
            Get
                Return Me.Controller
            End Get
        End Property

        ''' <summary>
        ''' Mirrors IsETProgram; GetRuntimeScaleFactor and ScaleETRuntimes both test it.
        ''' </summary>
        Public ReadOnly Property IsEnabledForET As Boolean Implements IETProgram.IsEnabledForET
            Get
                Return Me.IsETProgram
            End Get

        End Property

        ''' <summary>
        ''' Multiplies each runtime's Duration by the factor, for example 600 at 0.8 becomes 480,
        ''' but only for an ET-enabled BProgram; if an exception is swallowed part way through,
        ''' earlier runtimes stay scaled.
        ''' </summary>
        Public Sub ScaleETRuntimes(scaFactor As Double) Implements IETProgram.ScaleETRuntimes
            Try
                If TypeOf Me Is BProgram AndAlso Me.IsEnabledForET Then
                    'Case #7
                    For Each rt As RuntimeBase In Me.Runtimes
                        rt.Duration = rt.Duration * scaFactor

                    Next

                End If
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Combines the name and letter, for example "ProgramC (C)" for a BProgram at index 3.
        ''' </summary>
        Public ReadOnly Property FullName As String Implements IETProgram.FullName
            Get
                Return String.Format("{0} ({1})", Me.ProgramName, Me.ProgramLetter)
            End Get
        End Property
    End Class


End Namespace
