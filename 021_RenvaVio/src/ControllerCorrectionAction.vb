''' <summary>
''' The correction a communication check offers for a controller whose type or station count differs
''' from what was read back (ControllerCommCheckInfo.CorrectionAction).
''' </summary>
Public Enum ControllerCorrectionAction
    NONE = 0
    ACCToACCDecoder
    ACCDecoderToACC
    ChangeStationCount
End Enum
