Namespace CoreFramework
    ''' <summary>
    ''' The station and program capacity of a controller, as its type and rules give it.
    ''' </summary>
    Public Interface IStationCounter
        ReadOnly Property MaxStationCount() As Integer
        ReadOnly Property MinStationCount() As Integer
        ReadOnly Property StationModuleCount() As Integer
        ReadOnly Property ProgramSlots() As Integer
    End Interface
End Namespace
