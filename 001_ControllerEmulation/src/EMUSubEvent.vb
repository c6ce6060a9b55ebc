' Extends a program event with the emulator's per-cycle data (flow, soak time, scheduling flags)
' and links it to its runtime, start-time band and previous sibling event. The emulated start is
' not stored; each read computes it from the band's start date and emulated time of day plus an
' offset of StartTimeSAM minus Duration. CompareTo puts "OFF" run dates first, then orders by
' station LocalID, start date, emulated start and StartTimeSAM. The comparers in
' SortEmuByStartThenStation.vb use the same station and start data. Clone makes a shallow copy
' that shares the linked objects.
Imports System
Imports L337Toolkit

<Serializable()> _
Public Class EMUSubEvent
    Inherits BasicProgramEvent
    Implements IComparable
    ''' <summary>
    ''' The previous sibling is kept both as an ID and as an object. Nothing here keeps the two in
    ''' step, so callers set each one.
    ''' </summary>
    Private mPreviousSiblingEventID As Int32
    ''' <summary>
    ''' Starts at 1 for a new event until a caller assigns it.
    ''' </summary>
    Private mLocalID As Integer = 1
    Private mWaterFlow As Single
    Private mSoakDuration As Integer
    Private mNextCycleOKTimeToSched As Integer
    Private mNextRuntimeOKTimeToSched As Integer
    Private mEventScheduled As Boolean
    ''' <summary>
    ''' Runtime through which the event reaches its StationDevice. StationID, SSGID,
    ''' StationDeviceTypeName, CompareTo and both sort comparers read the device this way.
    ''' </summary>
    Private myRunTime As IRuntime
    ''' <summary>
    ''' The band supplies the start date and emulated time of day that StartTimeEmulated builds on.
    ''' It must be set before that getter is read, because the getter dereferences it.
    ''' </summary>
    Private mStartTimeBand As StartTimeProgramBand
    Private mPreviousSiblingEvent As EMUSubEvent

    Public Property WaterFlow() As Single
        Get
            Return mWaterFlow
        End Get
        Set(ByVal Value As Single)
            mWaterFlow = Value
        End Set
    End Property

    Public Property ParentStartTimeBand() As StartTimeProgramBand
        Get
            Return mStartTimeBand
        End Get
        Set(ByVal Value As StartTimeProgramBand)
            mStartTimeBand = Value
        End Set
    End Property

    ''' <summary>
    ''' Computed on every read from the band. For example, a band emulated at 06:00:00 with
    ''' StartTimeSAM 900 and Duration 300 gives an offset of 600 s, so the result is 06:10:00 on the
    ''' band's start date.
    ''' </summary>
    Public Overrides Property StartTimeEmulated() As Date
        Get
            ' A SAM smaller than Duration would move the start before the band begins. For
            ' example, 200 - 300 = -100 is clamped to 0, so the result is the band's own start
            ' time.
            Dim startTime As Integer = Me.StartTimeSAM - Me.Duration
            If startTime < 0 Then
                startTime = 0
            End If
            ' Takes the band's StartDate at midnight, adds the band's emulated time of day in
            ' seconds, then adds the clamped offset. Any time of day held in the band's StartDate
            ' is dropped.
            Return DateAdd(Microsoft.VisualBasic.DateInterval.Second, startTime, ParentStartTimeBand.StartDate.Date.AddSeconds(ParentStartTimeBand.StartTimeEmulated.TimeOfDay.TotalSeconds))
        End Get
        Set(ByVal Value As Date)
        End Set
    End Property

    Public Property PreviousSiblingEvent() As EMUSubEvent
        Get
            Return mPreviousSiblingEvent
        End Get
        Set(ByVal Value As EMUSubEvent)
            mPreviousSiblingEvent = Value
        End Set
    End Property

    Public Overridable Property ParentRuntTime() As IRuntime
        Get
            Return myRunTime
        End Get
        Set(ByVal Value As IRuntime)
            myRunTime = Value
        End Set
    End Property

    Public Property EventScheduled() As Boolean
        Get
            Return mEventScheduled
        End Get
        Set(ByVal Value As Boolean)
            mEventScheduled = Value
        End Set
    End Property

    Public Property NextRuntimeOKTimeToSched() As Integer
        Get
            Return mNextRuntimeOKTimeToSched
        End Get
        Set(ByVal Value As Integer)
            mNextRuntimeOKTimeToSched = Value
        End Set
    End Property

    Public Property NextCycleOKTimeToSched() As Integer
        Get
            Return mNextCycleOKTimeToSched
        End Get
        Set(ByVal Value As Integer)
            mNextCycleOKTimeToSched = Value
        End Set
    End Property

    Public Property SoakDuration() As Integer
        Get
            Return mSoakDuration
        End Get
        Set(ByVal Value As Integer)
            mSoakDuration = Value
        End Set
    End Property

    Public Property PreviousSiblingEventID() As Integer
        Get
            Return mPreviousSiblingEventID
        End Get
        Set(ByVal Value As Integer)
            mPreviousSiblingEventID = Value
        End Set
    End Property

    Public Property LocalID() As Integer
        Get
            Return mLocalID
        End Get
        Set(ByVal Value As Integer)
            mLocalID = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the runtime class name of StationDevice, so only classes named exactly Station or SSG
    ''' are recognised. A Nothing device gives the type name "Nothing" and ends in the
    ''' invalid-device text.
    ''' </summary>
    Public ReadOnly Property StationDeviceTypeName() As String
        Get
            If ParentRuntTime IsNot Nothing Then
                If TypeName(ParentRuntTime.StationDevice) = "Station" Then
                    Return "Station"
                ElseIf TypeName(ParentRuntTime.StationDevice) = "SSG" Then
                    Return "SSG"
                Else
                    Return "<Invalid Station Device>"
                End If
            Else
                Return "<Not Linked>"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 when the event has no runtime, the same value SSGID uses for that case.
    ''' </summary>
    Public ReadOnly Property StationID() As Integer
        Get
            If ParentRuntTime IsNot Nothing Then
                With ParentRuntTime.StationDevice
                    Return .StationID
                End With
            Else
                Return -1
            End If
        End Get
    End Property

    Public ReadOnly Property SSGID() As Integer
        Get
            If ParentRuntTime IsNot Nothing Then
                With ParentRuntTime.StationDevice
                    Return .SSGID
                End With
            Else
                Return -1
            End If
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Order: "OFF" run dates first, then station LocalID ascending, then the date part of
    ''' StartDate, then StartTimeEmulated, then StartTimeSAM. A lower station ID always returns -1,
    ''' whatever the dates.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' If obj is not an EMUSubEvent, or any step throws (for example a missing runtime or
        ' band), the function falls off its end and returns 0, so that pair counts as equal.
        Try
            If TypeOf obj Is EMUSubEvent Then
                Dim emu2 As EMUSubEvent = CType(obj, EMUSubEvent)
                Dim stdate2 As DateTime
                Dim sdate1 As DateTime
                ' Two "OFF" events compare equal. An "OFF" event sorts before any event with
                ' another run date.
                If Me.RunDate = "OFF" Then
                    If emu2.RunDate = "OFF" Then
                        Return 0
                    Else
                        Return -1
                    End If
                Else
                    If emu2.RunDate = "OFF" Then
                        Return 1
                    End If
                    ' Converting to a string and back through DateValue keeps only the date. Note
                    ' that sdate1 holds the other event's date and stdate2 this event's.
                    sdate1 = DateValue(CType(emu2.StartDate, String))
                    stdate2 = DateValue(CType(Me.StartDate, String))
                    ' Station comes first: a higher LocalID on this event returns 1 before any
                    ' date is looked at.
                    If Me.ParentRuntTime.StationDevice.LocalID > emu2.ParentRuntTime.StationDevice.LocalID Then
                        Return 1
                    Else
                        If Me.ParentRuntTime.StationDevice.LocalID = emu2.ParentRuntTime.StationDevice.LocalID Then
                            If Date.Compare(stdate2, sdate1) > 0 Then
                                Return 1
                            ElseIf Date.Compare(stdate2, sdate1) = 0 Then
                                ' Same station and day, so emulated start times decide. This reads
                                ' StartTimeEmulated on both events, which needs both bands to be
                                ' set.
                                If Date.Compare(Me.StartTimeEmulated, emu2.StartTimeEmulated) > 0 Then
                                    Return 1
                                ElseIf Date.Compare(Me.StartTimeEmulated, emu2.StartTimeEmulated) = 0 Then
                                    ' Last tie-breaker. Equal SAM values on the same station, day
                                    ' and emulated start give 0.
                                    If Me.StartTimeSAM > emu2.StartTimeSAM Then
                                        Return 1
                                    ElseIf Me.StartTimeSAM = emu2.StartTimeSAM Then
                                        Return 0
                                    Else
                                        Return -1
                                    End If
                                Else
                                    Return -1
                                End If
                            Else
                                Return -1
                            End If
                        Else
                            Return -1
                        End If
                    End If
                End If
            End If
        Catch ee As Exception
        End Try
    End Function

    ''' <summary>
    ''' Shallow copy: value fields are copied, while the runtime, start time, band and previous
    ''' sibling stay shared with the original, so changing those objects affects both. Returns
    ''' Nothing if any step throws.
    ''' </summary>
    Public Shadows Function Clone() As EMUSubEvent
        Try
            Dim myClone As New EMUSubEvent
            myClone.Duration = Me.Duration
            myClone.EventID = Me.EventID
            myClone.EventScheduled = Me.EventScheduled
            myClone.LocalID = Me.LocalID
            myClone.NextCycleOKTimeToSched = Me.NextCycleOKTimeToSched
            myClone.NextRuntimeOKTimeToSched = Me.NextRuntimeOKTimeToSched
            myClone.ParentRuntTime = Me.ParentRuntTime
            myClone.ParentStartTime = Me.ParentStartTime
            myClone.ParentStartTimeBand = Me.ParentStartTimeBand
            myClone.PreviousSiblingEvent = Me.PreviousSiblingEvent
            myClone.PreviousSiblingEventID = Me.PreviousSiblingEventID
            myClone.ProgramID = Me.ProgramID
            myClone.RunDate = Me.RunDate
            myClone.SoakDuration = Me.SoakDuration
            myClone.StartDate = Me.StartDate
            myClone.StartTimeDesired = Me.StartTimeDesired
            ' The guard avoids reading the computed getter when there is no band, since that
            ' getter dereferences the band.
            If Me.ParentStartTimeBand IsNot Nothing Then
                myClone.StartTimeEmulated = Me.StartTimeEmulated
            End If
            myClone.StartTimeID = Me.StartTimeID
            myClone.StartTimeSAM = Me.StartTimeSAM
            myClone.Status = Me.Status
            myClone.WaterFlow = Me.WaterFlow
            Return myClone
        Catch ee As Exception
        End Try
    End Function
End Class
