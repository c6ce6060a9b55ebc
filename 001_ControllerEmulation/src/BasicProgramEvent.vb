''' <summary>
''' Holds the scheduling data of one program event as plain fields behind read/write properties,
''' with no validation or logic of its own. Identity fields tie it to a program, start time and
''' event, while date and second-count fields say when it should run. Subclasses such as EMUSubEvent
''' read these values to compute an emulated start and to order events. It is marked Serializable so
''' it can go through .NET serialization.
''' </summary>
<Serializable()> _
Public Class BasicProgramEvent
    Private mProgIndex As Integer
    Private mEventID As Integer
    Private mProgramID As Integer
    Private mStartTimeID As Integer
    Private mDuration As Integer
    Private mParentStartTime As StartTime
    Private mStartDate As Date
    ''' <summary>
    ''' Kept as text rather than a Date because EMUSubEvent.CompareTo treats the value "OFF" as a
    ''' special case that sorts ahead of every dated event.
    ''' </summary>
    Private mRunDate As String
    Private mStartTimeDesired As Date
    ''' <summary>
    ''' A count of seconds. EMUSubEvent subtracts Duration from it, clamps the result at zero, and
    ''' adds that offset to its band's emulated start time.
    ''' </summary>
    Private mStartTimeSAM As Integer
    Private mStatus As ProgramEventStatus_e = ProgramEventStatus_e.NotFinished_e ' program event is not considered finished

    Public Property ProgramIndex() As Integer
        Get
            Return Me.mProgIndex
        End Get
        Set(ByVal Value As Integer)
            Me.mProgIndex = Value
        End Set
    End Property
    Public Property Status() As ProgramEventStatus_e
        Get
            Return Me.mStatus
        End Get
        Set(ByVal Value As ProgramEventStatus_e)
            Me.mStatus = Value
        End Set
    End Property

    Private mStartTimeEmulated As Date
    ''' <summary>
    ''' Overridable because EMUSubEvent replaces it with a value computed from its band, so that
    ''' subclass never reads the stored field.
    ''' </summary>
    Public Overridable Property StartTimeEmulated() As Date
        Get
            Return Me.mStartTimeEmulated
        End Get
        Set(ByVal Value As Date)
            Me.mStartTimeEmulated = Value
            With Me.ParentStartTime
            End With
        End Set
    End Property

    ''' <summary>
    ''' Object reference to the owning StartTime. EMUSubEvent.Clone shares this same object rather
    ''' than duplicating it.
    ''' </summary>
    Public Property ParentStartTime() As StartTime
        Get
            Return Me.mParentStartTime
        End Get
        Set(ByVal Value As StartTime)
            Me.mParentStartTime = Value
        End Set
    End Property

    Public Property StartTimeID() As Integer
        Get
            Return Me.mStartTimeID
        End Get
        Set(ByVal Value As Integer)
            Me.mStartTimeID = Value
        End Set
    End Property

    Public Property EventID() As Integer
        Get
            Return Me.mEventID
        End Get
        Set(ByVal Value As Integer)
            Me.mEventID = Value
        End Set
    End Property


    Public Property ProgramID() As Integer
        Get
            Return Me.mProgramID
        End Get
        Set(ByVal Value As Integer)
            Me.mProgramID = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridable. EMUSubEvent subtracts it from StartTimeSAM and treats the difference as
    ''' seconds, so it must use the same unit as StartTimeSAM.
    ''' </summary>
    Public Overridable Property Duration() As Integer
        Get
            Return Me.mDuration
        End Get
        Set(ByVal Value As Integer)
            Me.mDuration = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the date part counts in EMUSubEvent ordering and in the sort keys; the time of day
    ''' stored here is ignored there.
    ''' </summary>
    Public Property StartDate() As Date
        Get
            Return Me.mStartDate
        End Get
        Set(ByVal Value As Date)
            Me.mStartDate = Value
        End Set
    End Property

    Public Property RunDate() As String
        Get
            Return Me.mRunDate
        End Get
        Set(ByVal Value As String)
            Me.mRunDate = Value
        End Set
    End Property
    Public Property StartTimeDesired() As Date
        Get
            Return Me.mStartTimeDesired
        End Get
        Set(ByVal Value As Date)
            Me.mStartTimeDesired = Value
        End Set
    End Property

    Public Property StartTimeSAM() As Integer
        Get
            Return Me.mStartTimeSAM
        End Get
        Set(ByVal Value As Integer)
            Me.mStartTimeSAM = Value
        End Set
    End Property

End Class
