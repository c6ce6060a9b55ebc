Namespace CoreFramework
    ''' <summary>
    ''' The ACC flow settings that a station, a station group and their grid row share.
    ''' </summary>
    Public Interface IACCStationProperties
        Property FlowDesignation() As IMMSEnums.ACCFlowDesignation_e
        Property DecoderPowerFactor() As Single
        Property FlowAlarmDelay() As Integer
        Property FlowLimitPercentage() As Integer
        Property MasterValve2() As Boolean
    End Interface
End Namespace
