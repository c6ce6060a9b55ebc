' Stands in for Skydda, the outside licence-protection library of IMMS. No licence server or key
' can be had here, so this stand-in always refuses: no edition is ever registered or authorized,
' and its registration dialog only says so.

''' <summary>Whether the edition named by AppName is registered on this machine: never, here.</summary>
Public Class Authorization
    Public ReadOnly Property isRegistered As Boolean
        Get
            Return False
        End Get
    End Property
End Class

Public Class ManageProtection
    Public Property FilePath As String
    Public Property AppName As String
    Public Property Password As String
    Public Property ReferenceLength As Integer
    Public Property RegistrySubKey As String

    Public ReadOnly Property Authorize As New Authorization()

    ''' <summary>Always False: this stand-in authorizes nothing.</summary>
    Public ReadOnly Property IsAuthorized As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>The product code stored under HKEY_LOCAL_MACHINE\keyName, or "" when there is none.</summary>
    Public Function GetProductCode(ByVal keyName As String, ByVal valueName As String) As String
        Try
            Using key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyName)
                If key IsNot Nothing Then Return CStr(key.GetValue(valueName, ""))
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>The registration dialog: it can only tell that no licence can be registered here.</summary>
    Public Sub ShowDialog()
        MessageBox.Show(AppName & ": this copy is not registered, and no licence can be registered here.",
                        AppName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
    End Sub
End Class
