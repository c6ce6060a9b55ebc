' A public module, so its constants are usable unqualified throughout the project.
Imports System.Drawing

Public Module IMMSConstants

#Region "Shared constants"

    Public Const MAX_SSGS As Integer = 20

#End Region 'Class Constants

End Module
