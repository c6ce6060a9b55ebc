Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    ''' <summary>
    ''' The flow sensor of an ACC controller, one row of the FlowMeters table. Outside loading, each
    ''' stored value's setter marks it Modified, so the controller's save writes it.
    ''' </summary>
    <Serializable()> Public Class FlowMeter
        Implements IACCSensor, ICloneable

        ''' <summary>
        ''' ID, Controller and DataStatus are plain auto-properties. Assigning them never marks the
        ''' meter Modified.
        ''' </summary>
        Public Property ID As Integer
        ''' <summary>
        ''' Starts as an empty string, not Nothing, so a new meter's name can be used as text at
        ''' once.
        ''' </summary>
        Private mFlowMeterName As String = ""
        Public Property FlowMeterName As String
            Get
                Return mFlowMeterName
            End Get
            Set(ByVal Value As String)
                mFlowMeterName = Value
                ' Each stored property follows this pattern. Any assignment marks the meter
                ' Modified, even one that writes back the same value. While
                ' LoadStatusManager.IsLoading is True the status is left untouched, so code that
                ' loads a meter sets DataStatus itself afterwards.
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mFlowMeterType As FlowMeterType_e = FlowMeterType_e.NONE
        Public Property FlowMeterType As FlowMeterType_e
            Get
                Return mFlowMeterType
            End Get
            Set(ByVal Value As FlowMeterType_e)
                mFlowMeterType = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mPipeSize As Integer
        Public Property PipeSize As Integer
            Get
                Return mPipeSize
            End Get
            Set(ByVal Value As Integer)
                mPipeSize = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mDelay As Integer
        Public Property Delay As Integer
            Get
                Return mDelay
            End Get
            Set(ByVal Value As Integer)
                mDelay = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mDomID As Integer
        Public Property DomID As Integer
            Get
                Return mDomID
            End Get
            Set(ByVal Value As Integer)
                mDomID = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mOffset As Double
        Public Property Offset As Double
            Get
                Return mOffset
            End Get
            Set(ByVal Value As Double)
                mOffset = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mKFactor As Double
        Public Property KFactor As Double
            Get
                Return mKFactor
            End Get
            Set(ByVal Value As Double)
                mKFactor = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        ''' <summary>
        ''' A new meter has SendFlowSensor set to True by default.
        ''' </summary>
        Private mSendFlowSensor As Boolean = True
        Public Property SendFlowSensor As Boolean
            Get
                Return mSendFlowSensor
            End Get
            Set(ByVal Value As Boolean)
                mSendFlowSensor = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Public Property Controller As ControllerBase
        ''' <summary>
        ''' This is changed only by direct assignment, by SetDataStatus or by the stored setters.
        ''' </summary>
        Public Property DataStatus As DataStatus_e
        Private mAddress As Integer
        Public Property Address As Integer Implements IACCSensor.Address
            Get
                Return mAddress
            End Get
            Set(ByVal Value As Integer)
                mAddress = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mSensorLocation As SensorLocationType
        Public Property SensorLocation As SensorLocationType Implements IACCSensor.SensorLocation
            Get
                Return mSensorLocation
            End Get
            Set(ByVal Value As SensorLocationType)
                mSensorLocation = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        ''' <summary>
        ''' IsPortA starts True and PortNotSet starts False, so a new meter reports port A.
        ''' </summary>
        Private mIsPortA As Boolean = True
        Public Property IsPortA As Boolean Implements IACCSensor.IsPortA
            Get
                Return mIsPortA
            End Get
            Set(ByVal Value As Boolean)
                mIsPortA = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property
        Private mPortNotSet As Boolean
        Public Property PortNotSet As Boolean Implements IACCSensor.PortNotSet
            Get
                Return mPortNotSet
            End Get
            Set(ByVal Value As Boolean)
                mPortNotSet = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Modified
            End Set
        End Property

        ''' <summary>
        ''' PortNotSet takes precedence over IsPortA. PortNotSet True gives "-" whatever IsPortA
        ''' holds, and otherwise IsPortA True gives "A" and False gives "B". IIf returns Object,
        ''' which is converted back to Char.
        ''' </summary>
        Public ReadOnly Property PortLetter As Char Implements IACCSensor.PortLetter
            Get
                If PortNotSet Then Return "-"c
                Return IIf(IsPortA, "A"c, "B"c)
            End Get
        End Property

        ''' <summary>
        ''' This uses the same precedence as PortLetter: NotSet first, then A or B from IsPortA.
        ''' </summary>
        Public ReadOnly Property PortDesignation As SensorPort_e
            Get
                If PortNotSet Then Return SensorPort_e.NotSet
                Return IIf(IsPortA, SensorPort_e.A, SensorPort_e.B)
            End Get
        End Property

        ''' <summary>
        ''' This has the same effect as assigning DataStatus directly and has no other side effect.
        ''' </summary>
        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            DataStatus = ds
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone makes a shallow copy. The clone refers to the same Controller and
            ' starts with the original's DataStatus, and setting its properties afterwards marks
            ' only the clone Modified.
            Return MemberwiseClone()
        End Function
    End Class
End Namespace
