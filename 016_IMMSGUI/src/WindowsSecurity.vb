''' <summary>
''' Windows elevation helpers: a major-version check, an administrator-role test on the current
''' identity, a shield overlay for a button, and a relaunch of this executable through the shell's
''' runas verb. Once the new process starts, RestartElevated exits the current application.
''' </summary>
Module WindowsSecurity
    Public Declare Function SendMessage Lib "user32" _
            Alias "SendMessage" (ByVal hWnd As IntPtr, _
            ByVal msg As UInt32, ByVal wParam As UInt32, _
            ByVal lParam As UInt32) As UInt32

    Friend Const BcmFirst As Int32 = &H1600
    Friend Const BcmSetShield As Int32 = &H160C

    Friend Function IsVistaOrLater() As Boolean
        ' Version 6 or above counts as true, so 10 returns True and 5 returns False.
        If System.Environment.OSVersion.Version.Major < 6 Then Return False
        Return True


    End Function

    Friend Function IsRunningAsAdministrator() As Boolean
        Dim windowsIdentity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim principal As New System.Security.Principal.WindowsPrincipal(windowsIdentity)

        Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    Friend Sub ApplyShieldToButton(ByVal btn As Button)
        ' Only system-rendered buttons draw the shield, so the style is set before the message is
        ' sent.
        btn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Dim uiShield As UInt32 = &HFFFF
        SendMessage(btn.Handle, BcmSetShield, 0, uiShield)
    End Sub

    Friend Sub RestartElevated()

        Dim startInfo As New System.Diagnostics.ProcessStartInfo
        Try
            startInfo.UseShellExecute = True
            startInfo.WorkingDirectory = System.Environment.CurrentDirectory
            startInfo.FileName = Application.ExecutablePath

            startInfo.Verb = "runas"
            startInfo.Arguments = "restart"
            ' A Win32Exception here shows a message and returns before Application.Exit, so this
            ' instance keeps running; any other exception is reported and the application still
            ' exits.
            Try
                Dim elevatedProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(startInfo)
            Catch ex As System.ComponentModel.Win32Exception
                MessageBox.Show("RestartingElevated Error! ---> " & ex.Message.ToString, "", MessageBoxButtons.OK)
                Exit Sub
            End Try
        Catch ex As Exception
            Dim exceptionHandler As L337Toolkit.UnexpectedExceptionHandler
            exceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("WindowsSecurity")
            exceptionHandler.HandleException(ex, True)
        End Try
        Application.Exit()
    End Sub

End Module
