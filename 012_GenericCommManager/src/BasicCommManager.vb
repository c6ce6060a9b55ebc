Imports System.ComponentModel

''' <summary>
''' Base of CommunicationManager. It keeps the DoWork arguments of the running comm worker, so a
''' comm server that finds the command cancelled can set Cancel on them.
''' </summary>
Public Class BasicCommManager

    Public Property WorkerEventArgs As DoWorkEventArgs

End Class
