' Holds firmware and hardware version fields plus an array of installed module records, one
' structModuleInfo for each module.
Namespace AccCoreFramework
	Public Structure structVersion
        Public FirmwareVersion As Int16
        Public EngineeringRevision As Byte
        Public Model As Byte
        Public HVerH As Byte
        Public HVerL As Byte
        Public HEng As Byte
        Public ModuleInfo() As structModuleInfo
    End Structure
End Namespace
