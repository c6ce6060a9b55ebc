' Gives one runtime for a station or SSG within one program.
Namespace AccCoreFramework
    Public Structure structProgramRuntime
        Public ProgramNo As Byte
        Public StationOrSSGNumber As Int32
        Public StationRuntime As Int32
    End Structure
End Namespace
