Imports GenericCommManager

Namespace CoreFramework
    ''' <summary>
    ''' One of the two pump/master valves (PMV1, PMV2) of an ACC controller, picked like a station
    ''' for a manual start.
    ''' </summary>
    <Serializable()> Public Class PMVObject
        Implements ISystemDevice, IManualStationStart

        Public Property Name As String = ""
        Public Property Number As Integer
        Public Property RuntimeInSeconds As Short Implements IManualStationStart.RuntimeInSeconds

        Public ReadOnly Property FullName As String
            Get
                Return "(" & Format(Number, "000") & ") " & Name
            End Get
        End Property

        Public ReadOnly Property DeviceType() As DeviceType_e Implements ISystemDevice.DeviceType
            Get
                Return DeviceType_e.ACCPMVType
            End Get
        End Property

        Public ReadOnly Property DeviceID() As Integer Implements ISystemDevice.DeviceID
            Get
                Return Number
            End Get
        End Property

        Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements ISystemDevice.GetFlowUnits
        End Function
    End Class

    ''' <summary>
    ''' The PMVs of an ACC controller.
    ''' </summary>
    <Serializable()> Public Class PMVObjects
        Inherits List(Of PMVObject)
    End Class
End Namespace
