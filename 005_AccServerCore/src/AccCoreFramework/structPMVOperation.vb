' Describes four PMVs with identical field sets (module number, location, address and state),
' written out for each PMV instead of as an array. Adding a fifth PMV means adding four fields,
' and code that reads them must name each one.
Namespace AccCoreFramework
    Public Structure structPMVOperation
        Public PMV1ModuleNumber As Byte
        Public PMV1Location As enumPMVLocation
        Public PMV1Address As Byte
        Public PMV1State As enumPMVState
        Public PMV2ModuleNumber As Byte
        Public PMV2Location As enumPMVLocation
        Public PMV2Address As Byte
        Public PMV2State As enumPMVState
        Public PMV3ModuleNumber As Byte
        Public PMV3Location As enumPMVLocation
        Public PMV3Address As Byte
        Public PMV3State As enumPMVState
        Public PMV4ModuleNumber As Byte
        Public PMV4Location As enumPMVLocation
        Public PMV4Address As Byte
        Public PMV4State As enumPMVState
    End Structure
End Namespace
