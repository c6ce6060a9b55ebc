''' <summary>
''' Parameterless callback that RunEmulator takes ByRef to notify the interface.
''' </summary>
Public Delegate Sub NotifyGUI()
