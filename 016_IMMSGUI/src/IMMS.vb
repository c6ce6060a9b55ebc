Option Explicit On
Option Strict On

Imports App.Irrigation

Public Class IMMS
    ''' <summary>
    ''' Registry key under which GetProductCode looks up the "Product" value that chooses the
    ''' edition in ShowLicenseManager.
    ''' </summary>
    Private Const ProductRegistryKey As String = "Software\Fenlazo Industries\IMMS"

#Region " Splash Screen "
    ''' <summary>
    ''' Shows the plain splash image with a shadow and a minimum duration of 3000, with no drawn
    ''' text; any failure goes to the exception handler and start-up continues.
    ''' </summary>
    Private Shared Sub ShowSplashScreen()
        Try
            SplashLib.SplashWindow.Current.Image = My.Resources.SplashGradient3

            SplashLib.SplashWindow.Current.ShowShadow = True
            SplashLib.SplashWindow.Current.MinimumDuration = 3000
            SplashLib.SplashWindow.Current.Show()
        Catch ex As Exception
            Dim i As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
            i.HandleException(ex, True)
        End Try
    End Sub

    'This alternate version allows customization of the splash screen.
    'NOTE: It assumes the image is 640 x 480.
    Private Shared Sub ShowCustomSplashScreen()
        Try
            SplashLib.SplashWindow.Current.Image = My.Resources.SplashGradient3
            SplashLib.SplashWindow.Current.ShowShadow = True
            SplashLib.SplashWindow.Current.MinimumDuration = 3000

            'Set the customizer to our CustomizeSplashScreen function.
            Dim customizer As New SplashLib.SplashScreenCustomizerEventHandler(AddressOf CustomizeSplashScreen)
            ' The customizer is registered before Show so that CustomizeSplashScreen can draw its
            ' text over the image of the window being shown.
            SplashLib.SplashWindow.Current.SetCustomizer(customizer)

            SplashLib.SplashWindow.Current.Show()
        Catch ex As Exception
            Dim i As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
            i.HandleException(ex, True)
        End Try
    End Sub

    'Handle the event that allows us to alter the splash image.
    Private Shared Sub CustomizeSplashScreen(surface As SplashLib.SplashScreenSurface)
        Dim g As Graphics = surface.Graphics
        Dim u As Rectangle = surface.Bounds
        Dim cp As New RectangleF(u.X, u.Y, u.Width, u.Height)
        Dim em As Integer = 10 'font size
        ' The font family name comes from the localized string table, so both drawing passes rely
        ' on that entry naming a font that can be created.
        Dim fontName As String = GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2")

        Dim shadColor As Color = Color.LightSteelBlue
        Dim fontColor As Color = Color.Black

        ' Text is drawn in two passes at the same positions: first in black with the transform
        ' shifted by half a pixel, then, once the shift is undone, again in the shadow colour on
        ' top of the first pass.
        Try
            'Draw the text.
            g.TranslateTransform(0.5F, 0.5F)

            'Draw ver... and loading text.
            Using br As New SolidBrush(fontColor), boldFont As New Font(fontName, em, FontStyle.Bold, GraphicsUnit.Point), regFont As New Font(fontName, em, FontStyle.Regular, GraphicsUnit.Point)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                'Draw the copyright information.
                Dim copyright As String = String.Format(GenericCommManager.I18n.GetString("FRMG_HUNTERI_970"), Chr(169))
                g.DrawString(copyright, boldFont, CType(br, Brush), New PointF(u.Left + 40, 185))
                'Draw the current version.
                Dim version As String = GetApplicationVersion()
                version = String.Format(GenericCommManager.I18n.GetString("GUIS_VERSION_1098"), ":"c, version)
                g.DrawString(version, boldFont, CType(br, Brush), New PointF(u.Left + 278, 185))
                'Set up the StringFormat class.
                Using sf As New Drawing.StringFormat
                sf.Alignment = Drawing.StringAlignment.Center
                'Set up the pt variable.
                Dim pt As New System.Drawing.Point(CInt(u.Width / 2), 157)
                'Draw the loading string. (v 3.2.6)
                g.DrawString(GenericCommManager.I18n.GetString("GUIS_LOADING_1099"), regFont, CType(br, Brush), pt, sf)
                End Using
            End Using

            ' Undoes the half-pixel shift so the second pass lands on whole pixel coordinates.
            g.TranslateTransform(-0.5F, -0.5F)
            g.SmoothingMode = Drawing2D.SmoothingMode.None

            ' The fonts are created again for this pass because the first Using block has already
            ' disposed of its own.
            Using shadBrush As New SolidBrush(shadColor), boldFont As New Font(fontName, em, FontStyle.Bold, GraphicsUnit.Point), regFont As New Font(fontName, em, FontStyle.Regular, GraphicsUnit.Point)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                'Draw the copyright information.
                Dim copyright As String = String.Format(GenericCommManager.I18n.GetString("FRMG_HUNTERI_970"), Chr(169))
                g.DrawString(copyright, boldFont, CType(shadBrush, Brush), New PointF(u.Left + 40, 185))
                'Draw the current version.
                Dim version As String = GetApplicationVersion()
                version = String.Format(GenericCommManager.I18n.GetString("GUIS_VERSION_1098"), ":"c, version)
                g.DrawString(version, boldFont, CType(shadBrush, Brush), New PointF(u.Left + 278, 185))
                'Set up the StringFormat class.
                Using sf As New Drawing.StringFormat
                sf.Alignment = Drawing.StringAlignment.Center
                'Set up the pt variable.
                Dim pt As New System.Drawing.Point(CInt(u.Width / 2), 157)
                'Draw the loading string. (v 3.2.6)
                g.DrawString(GenericCommManager.I18n.GetString("GUIS_LOADING_1099"), regFont, CType(shadBrush, Brush), pt, sf)
                End Using
            End Using
        Catch ex As Exception
            Dim i As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
            i.HandleException(ex, True)
        End Try
    End Sub

    Public Shared Function GetApplicationVersion() As String
        Try
            GetApplicationVersion = Nothing
            Dim buildnumber As Integer
            Dim major As Integer = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
            Dim minor As Integer = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
            buildnumber = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            Dim revision2 As Integer = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Revision
            Dim revstr As String
            revstr = major & "." & _
                        minor & "." & _
                          buildnumber
            revstr = revstr & "." & revision2
            GetApplicationVersion = revstr
        Catch ex As Exception

        End Try

    End Function
#End Region

    ''' <summary>
    ''' Add a quick security check to see does a settings file exist
    ''' if not and we are running under UAC warn the user to run as administrator
    ''' This will check for both the 2.0 and also the first time running
    ''' the 3.0 builds
    ''' 
    ''' Remember that this is suposed to be an app that DOES NOT use UAC
    ''' </summary>
    ''' <returns>Boolean, result of the check</returns>
    Private Function HasLegacySettings() As Boolean
        ' Returns True only when all of these hold: the common Settings.xml is missing, the OS is
        ' Vista or later, the process is not elevated, and Settings.xml exists in the user's
        ' VirtualStore copy of the IMMS 2 program folder. An exception is reported and the result
        ' is False.
        Try
            Dim os As OperatingSystem
            os = Environment.OSVersion

            Dim settingsFilePath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Settings.xml"
            'If file does not exist
            If IO.File.Exists(settingsFilePath) = False Then
                'if we are running under UAC do some checks
                If (WindowsSecurity.IsVistaOrLater = True) Then
                    If (WindowsSecurity.IsRunningAsAdministrator = False) Then
                        ' With file virtualization, writes by a non-elevated process into Program
                        ' Files are redirected to this per-user VirtualStore folder, so a 2.0
                        ' install's settings would be found here instead of in the program folder.
                        Dim virtualStoreIMMS2AppPath As String = System.Environment.GetFolderPath _
                        (Environment.SpecialFolder.LocalApplicationData) + "\Virtualstore\Program files\IMMS 2"
                        If (IO.Directory.Exists(virtualStoreIMMS2AppPath) = False) Then
                            Return (False)
                        Else
                            ' Add on the 2.0 settings file Must check for this
                            'This is where it is located
                            Dim virtualStoreIMMS2SettingsFilePath As String = virtualStoreIMMS2AppPath + "\Settings.xml"
                            If (IO.File.Exists(virtualStoreIMMS2SettingsFilePath) = True) Then
                                Return (True)
                            Else
                                Return (False)
                            End If
                        End If
                    Else
                        Return (False) 'We are UAC Enabled but running as administrator Do nothing
                    End If
                Else

                    Return (False) 'We are NOT running under UAC
                End If
            End If

            Return (False) 'Default
        Catch ex As Exception
            Dim uh As New L337Toolkit.UnexpectedExceptionHandler("GUISupport")
            uh.HandleException(ex, True)
        End Try
        Return (False)
    End Function

    ''' <summary>
    ''' Ends the process with exit code 0 after a message when the common settings file is absent,
    ''' HasLegacySettings finds 2.0 settings, and the process is not elevated on Vista or later. The
    ''' outer checks repeat conditions HasLegacySettings already requires. Exceptions are swallowed,
    ''' so a failed check lets start-up continue.
    ''' </summary>
    Private Sub CheckSecurity()
        Try
            Dim settingsFilePath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Settings.xml"
            'If file does not exist
            If IO.File.Exists(settingsFilePath) = False Then
                If (HasLegacySettings() = True) Then ' If true so a 2.0 settings folder exists
                    'if we are running under UAC do some checks
                    If (WindowsSecurity.IsVistaOrLater = True) Then
                        If (WindowsSecurity.IsRunningAsAdministrator = False) Then 'We are UAC Enabled but not running as administrator
                            MessageBox.Show(GenericCommManager.I18n.GetString("FRMN_ADMIN_2340"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Environment.Exit ends the process before the previous-instance
                            ' check, the licence dialog or the main form are reached.
                            Environment.Exit(0)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'throw no exceptions
        Finally
            Try
            Catch ex As Exception

            End Try

        End Try
    End Sub


    Public Sub StartUp()
        Try
            CheckSecurity()
            ' SetCompatibleTextRenderingDefault must run before the first window is created, which
            ' is why it comes before the licence dialog, splash screen and main form.
            Application.SetCompatibleTextRenderingDefault(False)

            ' PriorActivated means another instance already exists and was brought forward, so
            ' this one returns without licensing or any form; only None continues, and any other
            ' result also falls through and returns silently.
            Dim check As InstanceCheck_e = StartupModule.CheckPreviousInstance(Application.ProductName)
            Select Case check
                Case InstanceCheck_e.PriorActivated
                    Return

                Case InstanceCheck_e.None
                    ' Run the exe like you would ordinarily

                    ShowLicenseManager()
                    ShowCustomSplashScreen()

                    Try
                        ' Application.Run blocks until the main form closes, so StartUp returns
                        ' only at shutdown.
                        Application.Run(New frmMainGUI)

                    Catch ex As Exception
                        'Test here if this is the simple disposal error being generated here 
                        'By the hidden activation form
                        If (ex.Message Like "Cannot access a disposed object*") Then
                            'Do nothing
                        Else
                            ' Like treats * as a wildcard, so any exception whose message begins
                            ' with that text is dropped; the match depends on the exact wording of
                            ' the message.
                            Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
                            Handler.HandleException(ex, True)
                        End If
                    End Try
                Case Else
                    'Do nothing for now
            End Select

        Catch ex As Exception
            Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
            Handler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Chooses the edition from the stored product code, configures the protection manager for that
    ''' edition, and makes sure the product is registered before the splash screen and main form are
    ''' shown.
    ''' </summary>
    Private Sub ShowLicenseManager()
        Try
            Dim mText As String = String.Format(GenericCommManager.I18n.GetString("GUIS_THISDEM_1100"))
            Dim mManageProtection As New Skydda.ManageProtection()
            mManageProtection.FilePath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath
            Dim strProductEdition As String = Nothing
            'Determine if this build is an Express Tracking or Demo.
            strProductEdition = mManageProtection.GetProductCode(ProductRegistryKey, "Product")
            ' Two product codes set ETEnabled and leave IsDemo as it was, and one sets both flags
            ' and shows the demo message; any other value, including Nothing when no code is
            ' stored, becomes a demo with ETEnabled set.
            Select Case strProductEdition
                Case "CFGUHZIOHQ"
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True
                Case "BDSXLGECAW"
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = False
                Case "KLFCXKSOPW"
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = True
                    MsgBox(mText, MsgBoxStyle.Information, GenericCommManager.I18n.GetString("GUIS_IMMSDEM_1101"))
                Case Else
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = True
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True
                    MsgBox(mText, MsgBoxStyle.Information, GenericCommManager.I18n.GetString("GUIS_IMMSDEM_1101"))
            End Select
            'Set the product edition.
            If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True) And (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = False) Then
                ' The four If blocks cover every pair of ETEnabled and IsDemo values, so exactly
                ' one of them sets AppName, Password, ReferenceLength and RegistrySubKey.
                mManageProtection.AppName = "IMMS-ET"
                mManageProtection.Password = "<LICENSE_PASSWORD_ET>"
                mManageProtection.ReferenceLength = 8
                mManageProtection.RegistrySubKey = "0005"
            End If
            If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = False) And (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = False) Then
                mManageProtection.AppName = "IMMS 2.0"
                mManageProtection.Password = "<LICENSE_PASSWORD_FULL>"
                mManageProtection.ReferenceLength = 8
                mManageProtection.RegistrySubKey = "0001"
            End If
            If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True) And (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = True) Then
                mManageProtection.AppName = "IMMS-ET Demo"
                mManageProtection.Password = "<LICENSE_PASSWORD_ET_DEMO>"
                mManageProtection.ReferenceLength = 8
                mManageProtection.RegistrySubKey = "0006"
            End If
            If (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = False) And (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo = True) Then
                mManageProtection.AppName = "IMMS 2.0 Demo"
                mManageProtection.Password = "<LICENSE_PASSWORD_DEMO>"
                mManageProtection.ReferenceLength = 8
                mManageProtection.RegistrySubKey = "0003"
            End If

            ' If no registration is found, the dialog is shown modally; if the product is still
            ' not authorized afterwards, a message naming AppName appears and End stops the whole
            ' process at once, without normal form shutdown.
            If mManageProtection.Authorize.isRegistered = False Then
                mManageProtection.ShowDialog()
                If mManageProtection.IsAuthorized = False Then
                    MsgBox(String.Format(GenericCommManager.I18n.GetString("GUIS_UNABLET_1102"), mManageProtection.AppName))
                    End
                End If
            End If
        Catch ex As Exception
            ' An exception during licensing is reported and then the process ends, so start-up
            ' stops here instead of going on to the splash screen and main form.
            Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
            Handler.HandleException(ex, True)
            End
        End Try
    End Sub 'ShowLicenseManager 
End Class
