' Defines two violation kinds, flow and non-water-window, with fixed values 0 and 1.
Namespace CoreFramework
    Public Enum ViolationType_e
        FlowViolation = 0
        NonWaterWindowViolation = 1
    End Enum
End Namespace
