Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    ''' <summary>
    ''' The flow sensor of an ACC controller, one row of the FlowMeters table. It has no dirty flag:
    ''' the controller writes it with its own save.
    ''' </summary>
    <Serializable()> Public Class FlowMeter
        Implements IACCSensor, ICloneable

        Public Property ID As Integer
        Public Property FlowMeterName As String = ""
        Public Property FlowMeterType As FlowMeterType_e = FlowMeterType_e.NONE
        Public Property PipeSize As Integer
        Public Property Delay As Integer
        Public Property DomID As Integer
        Public Property Offset As Double
        Public Property KFactor As Double
        Public Property SendFlowSensor As Boolean = True
        Public Property Controller As ControllerBase
        Public Property DataStatus As DataStatus_e
        Public Property Address As Integer Implements IACCSensor.Address
        Public Property SensorLocation As SensorLocationType Implements IACCSensor.SensorLocation
        Public Property IsPortA As Boolean = True Implements IACCSensor.IsPortA
        Public Property PortNotSet As Boolean Implements IACCSensor.PortNotSet

        Public ReadOnly Property PortLetter As Char Implements IACCSensor.PortLetter
            Get
                If PortNotSet Then Return "-"c
                Return IIf(IsPortA, "A"c, "B"c)
            End Get
        End Property

        Public ReadOnly Property PortDesignation As SensorPort_e
            Get
                If PortNotSet Then Return SensorPort_e.NotSet
                Return IIf(IsPortA, SensorPort_e.A, SensorPort_e.B)
            End Get
        End Property

        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            DataStatus = ds
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class
End Namespace
