Namespace CoreFramework
    ''' <summary>
    ''' Members that a verifiable object exposes: violation records plus flow and window violation
    ''' flags, each with its own start and end dates.
    ''' </summary>
    Public Interface IVerify
        ''' <summary>
        ''' Neither function declares a return type, so under non-strict VB each returns Object.
        ''' </summary>
        Function ClearViolationData()
        ''' <summary>
        ''' Identifies the offending entity by both a type string and a Long ID, and dates the
        ''' violation with explicit start and end values.
        ''' </summary>
        Function AddViolation(ByVal EntityType As String, ByVal entityID As Long, ByVal ViolationLevel As ViolationLevel_e, ByVal ViolationType As ViolationType_e, ByVal ViolationStart As Date, ByVal ViolationEnd As Date)
        Property Violations() As VerificationViolations
        Property Ver_SimFlow() As Single
        Property Ver_Exclude() As Boolean
        Property Ver_FlowViolation() As Boolean
        Property Ver_FlowViolationStart() As Date
        Property Ver_FlowViolationEnd() As Date
        ''' <summary>
        ''' The only read-only member, so implementers supply a getter alone.
        ''' </summary>
        ReadOnly Property Ver_WaterFlow() As Single
        Property Ver_WindowViolation() As Boolean
        Property Ver_WindowViolationEnd() As Date
        Property Ver_WindowViolationStart() As Date
        Property Ver_IsRunning() As Boolean
    End Interface
    ''' <summary>
    ''' With no explicit values, members number 0 (SystemLevel) through 3 (ProgramLevel) in declared
    ''' order.
    ''' </summary>
    Public Enum ViolationLevel_e
        SystemLevel
        SiteLevel
        ControllerLevel
        ProgramLevel
    End Enum
End Namespace
