Namespace CoreFramework
    Public Interface IVerify
        ''' <summary>
        ''' Neither function declares a return type, so under non-strict VB each returns Object.
        ''' </summary>
        Function ClearViolationData()
        Function AddViolation(ByVal EntityType As String, ByVal entityID As Long, ByVal ViolationLevel As ViolationLevel_e, ByVal ViolationType As ViolationType_e, ByVal ViolationStart As Date, ByVal ViolationEnd As Date)
    End Interface
    Public Enum ViolationLevel_e
        SystemLevel
        SiteLevel
        ControllerLevel
        ProgramLevel
    End Enum
End Namespace
