Imports AccServerCore
Namespace Global.ControllerComm

Partial Friend Module core
    Partial Friend Interface IControllerCommands

    End Interface
End Module
End Namespace
