Namespace CoreFramework
    ''' <summary>
    ''' The controllers' default EmulationReactor: runs a controller's emulator off the calling
    ''' thread, one run at a time. The main window puts its own reactor in place.
    ''' </summary>
    Public Module IsaterThreadManager
        Private ReadOnly _runLock As New Object

        Public Sub queueDelegate(ByVal ctlr As ControllerBase)
            Threading.ThreadPool.QueueUserWorkItem(
                Sub(state)
                    SyncLock _runLock
                        ctlr.Emulator.RunEmulator(Nothing)
                    End SyncLock
                End Sub)
        End Sub
    End Module
End Namespace
