' Declares loading and saving an IMMSSystem by database name, each returning a Boolean.
Namespace IMMSDataAccess
    Public Interface IIMMSDataAccess

#Region "System Methods"

        ''' <summary>
        ''' ByRef lets an implementation replace the caller's system object.
        ''' </summary>
        Function LoadSystem(ByRef sys As CoreFramework.IMMSSystem, ByVal databasename As String) As Boolean
        Function SaveSystem(ByRef sys As CoreFramework.IMMSSystem, ByVal databasename As String) As Boolean

#End Region

    End Interface
End Namespace
