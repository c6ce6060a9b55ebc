''' <summary>
''' Holds one recorded irrigation run: the controller, station or SSG and program it came from, when
''' it started, how long it ran and its flow, plus display names for site, controller, station and
''' program. Every value is a plain read/write property with no validation and no logic linking one
''' field to another. StationID and SSGID start at -1, the same value EMUSubEvent reports when an
''' event has no runtime. The previous flow value is stored next to the current one in OldWaterFlow.
''' </summary>
Public Class HistoricalIrrigationEvent

    ''' <summary>
    ''' mHistonalID is exposed as HistID. Both IDs start at 0 until they are assigned.
    ''' </summary>
    Private mHistonalID, mControllerID As Integer
    Private mStationID As Integer = -1
    Private mProgramLocalID As Integer
    Private mStartTime As DateTime
    Private mDuration As Integer
    Private mWaterFlow As Single
    ''' <summary>
    ''' Separate from mStartTime. No code here derives one from the other, so callers must fill in
    ''' both.
    ''' </summary>
    Private myEventDate As DateTime
    ''' <summary>
    ''' Held beside mWaterFlow. Nothing in this class copies one into the other, so the caller
    ''' decides when the old value is recorded.
    ''' </summary>
    Private myOldWaterFlow As Single


    Private myWaterFlowSetting As WaterFlowSetting_e
    Private mSSGID As Integer = -1
    ''' <summary>
    ''' The name fields start as zero-length strings rather than Nothing, so string calls on an
    ''' unset name do not throw.
    ''' </summary>
    Private mSiteName As String = ""
    Private mControllerName As String = ""
    Private mStationName As String = ""
    Private mProgramName As String = ""


    Public Property SiteName() As String
        Get
            Return mSiteName
        End Get
        Set(ByVal Value As String)
            mSiteName = Value
        End Set
    End Property

    Public Property ControllerName() As String
        Get
            Return mControllerName
        End Get
        Set(ByVal Value As String)
            mControllerName = Value
        End Set
    End Property

    Public Property StationName() As String
        Get
            Return mStationName
        End Get
        Set(ByVal Value As String)
            mStationName = Value
        End Set
    End Property

    Public Property ProgramName() As String
        Get
            Return mProgramName
        End Get
        Set(ByVal Value As String)
            mProgramName = Value
        End Set
    End Property


    Public Property SSGID() As Integer
        Get
            Return mSSGID
        End Get
        Set(ByVal Value As Integer)
            mSSGID = Value
        End Set
    End Property

    Public Property WaterFlowSettings() As WaterFlowSetting_e
        Get
            Return myWaterFlowSetting
        End Get
        Set(ByVal Value As WaterFlowSetting_e)
            myWaterFlowSetting = Value
        End Set
    End Property


    Public Property EventDate() As DateTime
        Get
            Return myEventDate
        End Get
        Set(ByVal Value As DateTime)
            myEventDate = Value
        End Set
    End Property

    Public Property WaterFlow() As Single
        Get
            Return mWaterFlow
        End Get
        Set(ByVal Value As Single)
            mWaterFlow = Value
        End Set
    End Property

    Public Property Duration() As Integer
        Get
            Return mDuration
        End Get
        Set(ByVal Value As Integer)
            mDuration = Value
        End Set
    End Property

    Public Property StartTime() As DateTime
        Get
            Return mStartTime
        End Get
        Set(ByVal Value As DateTime)
            mStartTime = Value
        End Set
    End Property

    Public Property ProgramLocalID() As Integer
        Get
            Return mProgramLocalID
        End Get
        Set(ByVal Value As Integer)
            mProgramLocalID = Value
        End Set
    End Property

    Public Property StationID() As Integer
        Get
            Return mStationID
        End Get
        Set(ByVal Value As Integer)
            mStationID = Value
        End Set
    End Property


    ''' <summary>
    ''' Exposes mHistonalID under a shorter name.
    ''' </summary>
    Public Property HistID() As Integer
        Get
            Return mHistonalID
        End Get
        Set(ByVal Value As Integer)
            mHistonalID = Value
        End Set
    End Property

    Public Property ControllerID() As Integer
        Get
            Return mControllerID
        End Get
        Set(ByVal Value As Integer)
            mControllerID = Value
        End Set
    End Property


    Public Property OldWaterFlow() As Single
        Get
            Return myOldWaterFlow
        End Get
        Set(ByVal Value As Single)
            myOldWaterFlow = Value
        End Set
    End Property

End Class
