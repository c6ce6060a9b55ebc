' Holds one station's settings: name, pump use, cycle and soak times, learned-flow data, overflow
' percentage and flow delay. Most numbers are Int16, limited to -32768 through 32767, while
' LearnedFlow is an Int32.
Namespace AccCoreFramework
    Public Structure structSingleStationParameters
        Public Number As Int16
        Public Name As String
        Public UsePump1 As Boolean
        Public UsePump2 As Boolean
        Public CycleTime As Int16
        Public SoakTime As Int16
        Public IsFlowLearned As Boolean
        Public UseLearnedFlow As enumLearnedFlow
        Public LearnedFlow As Int32
        Public MaxOverflowPercentage As Int16
        Public FlowDelay As Int16
        Public Reserved As Int16
        Public SafeName As String
    End Structure
End Namespace
