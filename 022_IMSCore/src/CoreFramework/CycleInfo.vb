' Holds the per-cycle simulation records of a runtime and a list that quietly caps and guards
' them. CycleInfos never throws: its indexer returns Nothing for a bad index, its setter ignores
' failed writes, and Add drops a cycle that has no ParentRuntime or arrives once the list already
' holds that runtime's NumberOfCycles. CycleInfo stores the ISimulationEvent status and
' second-based timings, plus links to its parent runtime and neighbouring cycles.
Namespace CoreFramework
Public Class CycleInfos
    Inherits System.Collections.Generic.List(Of CycleInfo)
    Default Public Property Item(ByVal iindex) As CycleInfo
        Get
            Try
                ' Catches an index past the end, e.g. Count 3 and index 3 gives 4 > 3, so Nothing;
                ' a negative index throws below and also yields Nothing.
                If (iindex + 1) > Me.Count Then Return Nothing
                Return MyBase.Item(iindex)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As CycleInfo)
            Try
                ' Assignment cannot grow the list; an out-of-range index is ignored silently.
                MyBase.Item(iindex) = value
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Overloads Sub Add(ByVal ci As CycleInfo)
        Try
            If ci.ParentRuntime Is Nothing Then Return
            ' Caps the list per runtime, e.g. with NumberOfCycles 2 a third Add is dropped without
            ' error.
            If Me.Count >= ci.ParentRuntime.NumberOfCycles Then
                Return
            End If
            MyBase.Add(ci)
        Catch ex As Exception
        End Try
    End Sub
End Class
<Serializable()> Public Class CycleInfo
    Implements ControllerEmulation.ISimulationEvent
    ''' <summary>
    ''' Add does not set NextCycle or PriorCycle, so callers must link them.
    ''' </summary>
    Property NextCycle As CycleInfo
    Property PriorCycle As CycleInfo
    Property ParentRuntime As RuntimeBase
    Property CycleIndex As Integer

    ''' <summary>
    ''' Starts at status value 0 until a simulation assigns one.
    ''' </summary>
    Dim _SIMStatus As ControllerEmulation.SIMStatus_e = 0
    Public Property SIM_Status As ControllerEmulation.SIMStatus_e Implements ControllerEmulation.ISimulationEvent.SIM_Status
        Get
            Return _SIMStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SIMStatus_e)
            _SIMStatus = Value
        End Set
    End Property
    Dim _SIM_Duration_Seconds As Integer
    Public Property SIM_Duration_Seconds As Integer Implements ControllerEmulation.ISimulationEvent.SIM_Duration_Seconds
        Get
            Return _SIM_Duration_Seconds
        End Get
        Set(ByVal Value As Integer)
            _SIM_Duration_Seconds = Value
        End Set
    End Property
    Dim _SIM_NextOKStartTime_SAM As Integer
    Public Property SIM_NextOKStartTime_SAM As Integer Implements ControllerEmulation.ISimulationEvent.SIM_NextOKStartTime_SAM
        Get
            Return _SIM_NextOKStartTime_SAM
        End Get
        Set(ByVal Value As Integer)
            _SIM_NextOKStartTime_SAM = Value
        End Set
    End Property
    Dim _SIM_EndTime_SAM As Integer
    Public Property SIM_EndTime_SAM As Integer Implements ControllerEmulation.ISimulationEvent.SIM_EndTime_SAM
        Get
            Return _SIM_EndTime_SAM
        End Get
        Set(ByVal Value As Integer)
            _SIM_EndTime_SAM = Value
        End Set
    End Property
    Dim _SIM_StartTime_SAM As Integer
    Public Property SIM_StartTime_SAM As Integer Implements ControllerEmulation.ISimulationEvent.SIM_StartTime_SAM
        Get
            Return _SIM_StartTime_SAM
        End Get
        Set(ByVal Value As Integer)
            _SIM_StartTime_SAM = Value
        End Set
    End Property

    ''' <summary>
    ''' ParentRuntime must be non-Nothing here, or CycleInfos.Add will skip this cycle.
    ''' </summary>
    Public Sub New(ByVal rt As RuntimeBase)
        Me.ParentRuntime = rt
    End Sub
End Class
End Namespace
