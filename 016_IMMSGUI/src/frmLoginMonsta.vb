Option Strict Off
Option Explicit On 

Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures

''' <summary>
''' Login and password dialog: the LoginManager property must be set before ShowDialog, because each
''' LoginHelperElf and every password change in SetPasswordLevel and btnOK_Click work on
''' pm_LoginManger.
''' </summary>
Public Class frmLoginMonsta
    Private pc_verrMgr As New L337Toolkit.UnexpectedExceptionHandler("frmLogin")
    Private mb_isSuccessfulLogin As Boolean
    Private mb_validateOldPassword As Boolean = True
    ''' <summary>
    ''' Set by the ShowDialog overload; it picks which Case in btnOK_Click handles the OK press.
    ''' </summary>
    Private me_UserType As GenericCommManager.mdlApplicationFeatures.EnumUserType
    ''' <summary>
    ''' Set to True only by btnClear_Click. SetPasswordLevel then stores an unmatched password as
    ''' the administrator one instead of the program user one.
    ''' </summary>
    Private mbIgnorePassword As Boolean
    ''' <summary>
    ''' Form size captured by the ShowDialog overload and restored in the Load handler. If the base
    ''' ShowDialog is called directly, this field still holds its default size when Load applies it.
    ''' </summary>
    Private mss_DefaultSize As Drawing.Size
    ''' <summary>
    ''' Holds the validateOldPassword argument. When True, GetPassword skips the retype comparison,
    ''' and btnOK_Click uses this flag to decide whether to change a password when mbIgnorePassword
    ''' is False.
    ''' </summary>
    Private mb_DisplayResetPasswords As Boolean
    Private pm_LoginManger As LoginMGR

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Load up the translationTable
        anh()
    End Sub

#End Region

#Region "Properties"
    Public Property LoginManager() As LoginMGR
        Get
            Return pm_LoginManger
        End Get
        Set(ByVal m_LoginManger As LoginMGR)
            Me.pm_LoginManger = m_LoginManger
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Shows the login dialog for an administrator or a program user; validateOldPassword says
    ''' whether the password given is checked against the stored ones (a login) rather than
    ''' set as a new one with its retype.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal isAdministrator As Boolean, ByVal validateOldPassword As Boolean) As DialogResult
        ' An administrator request maps to clsImmsAdministrator, and anything else maps to
        ' clsImmsUser.
        me_UserType = If(isAdministrator, EnumUserType.clsImmsAdministrator, EnumUserType.clsImmsUser)
        mb_DisplayResetPasswords = validateOldPassword
        ' Taken before the dialog opens, so the Load handler can undo any enlargement that
        ' btnClear_Click made earlier.
        mss_DefaultSize = Me.Size
        ' The auto-login check box reflects the stored setting before the user sees the form, so
        ' pressing OK without touching it keeps that setting.
        LoadPasswordHintCheckbox()
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' Copies the helper's auto-login state into chkAutoLogin. No return value is assigned, so the
    ''' function always returns False, and ShowDialog ignores the result.
    ''' </summary>
    Private Function LoadPasswordHintCheckbox() As Boolean
        Try
            Dim hlpr As New LoginHelperElf(Me.LoginManager)

            If hlpr.IsAutoLoginEnabled() = True Then
                chkAutoLogin.Checked = True
            Else
                chkAutoLogin.Checked = False
            End If
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally
        End Try

    End Function

    Public ReadOnly Property LogInSuccessful() As Boolean
        Get
            Return mb_isSuccessfulLogin
        End Get
    End Property


    Private Sub btnPasswordHint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPasswordHint.Click
        Try
            ' Reads the stored hint and shows it in lblOutput. An empty hint shows a translated
            ' notice instead.
            Dim str As String = LoginMGR.LogStore.PINT

            If Len(str) = 0 Then
                lblOutput.Text = I18n.GetString("FRML_THEREIS_994")
            Else
                lblOutput.Text = str
            End If
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Applies an entered password and returns True if the session becomes administrator. Any
    ''' exception is reported, and the function then returns the Boolean default, False.
    ''' </summary>
    Private Function SetPasswordLevel(ByVal npw As String, ByVal hlpr As LoginHelperElf) As Boolean


        Try

            Dim cmppw As String
            Dim newPW As String = CType(npw.Clone, String)

            ' The password is upper-cased before it is encrypted, so the comparison with
            ' AdminUserPwd ignores case. For example, "secret" is encrypted as "SECRET".
            newPW = newPW.ToUpper()
            cmppw = LoginMGR.EncryptString(newPW)
            ' The comparison ignores case, so any casing of "nopass" takes this branch. The
            ' program user password becomes NOPASS, the administrator password becomes NoNe, both
            ' are saved through the helper, and the session becomes administrator.
            If String.Compare(newPW, "nopass", True) = 0 Then
                pm_LoginManger.SetPassword(newPW, newPW, EnumUserType.clsImmsUser)
                pm_LoginManger.SetPassword("NoNe", "NoNe", EnumUserType.clsImmsAdministrator)
                hlpr.SetAdminPassword(pm_LoginManger.AdminUserPwd)
                hlpr.SetProgramPassword(pm_LoginManger.ProgramUserPwd)

                pm_LoginManger.UserType = EnumUserType.clsImmsAdministrator
                ApplicationFeaturesManager.UserType = EnumUserType.clsImmsAdministrator
                SetPasswordLevel = True
            ElseIf String.Compare(cmppw, pm_LoginManger.AdminUserPwd) = 0 Then
                pm_LoginManger.SetPassword(newPW, newPW, EnumUserType.clsImmsAdministrator)
                pm_LoginManger.SetPassword("NoNe", "NoNe", EnumUserType.clsImmsUser)
                hlpr.SetAdminPassword(pm_LoginManger.AdminUserPwd)
                hlpr.SetProgramPassword(pm_LoginManger.ProgramUserPwd)
                pm_LoginManger.UserType = EnumUserType.clsImmsAdministrator
                ApplicationFeaturesManager.UserType = EnumUserType.clsImmsAdministrator
                SetPasswordLevel = True
            Else
                ' After Reset Password, an unmatched entry becomes the new administrator password
                ' and the program user password is reset to NoNe. Otherwise, only the program user
                ' password is replaced. In both cases the session drops to user level.
                If mbIgnorePassword = True Then
                    pm_LoginManger.SetPassword("NoNe", "NoNe", EnumUserType.clsImmsUser)

                    pm_LoginManger.SetPassword(newPW, newPW, EnumUserType.clsImmsAdministrator)

                    hlpr.SetProgramPassword(pm_LoginManger.ProgramUserPwd)
                    hlpr.SetAdminPassword(pm_LoginManger.AdminUserPwd)
                Else
                    pm_LoginManger.SetPassword(newPW, newPW, EnumUserType.clsImmsUser)
                    hlpr.SetProgramPassword(pm_LoginManger.ProgramUserPwd)
                End If


                pm_LoginManger.UserType = EnumUserType.clsImmsUser
                ApplicationFeaturesManager.UserType = EnumUserType.clsImmsUser
                SetPasswordLevel = False
            End If

        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)

        Finally

        End Try
    End Function


    ''' <summary>
    ''' Fills every visible caption and the window title from I18n string keys. A lookup failure is
    ''' reported through pc_verrMgr and leaves the remaining captions at their designer text.
    ''' </summary>
    Private Sub anh()
        Try
            Me.lblPassword.Text = I18n.GetString("FRML_ENTERPA_981")
            Me.btnPasswordHint.Text = I18n.GetString("FRML_PASSWOR_982")
            Me.Label1.Text = I18n.GetString("FRML_CLEARIM_983")
            Me.chkAutoLogin.Text = I18n.GetString("FRML_IGNOREP_984")
            Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
            Me.btnClear.Text = I18n.GetString("FRML_RESETPA_985")
            Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            Me.lblhint.Text = I18n.GetString("FRML_PASSWOR_982")
            Me.lblRetype.Text = I18n.GetString("FRML_RETYPEP_986")
            Me.lblNewOrEnterPass.Text = I18n.GetString("FRML_PASSWOR_987")
            Me.lblUserType.Text = I18n.GetString("FRML_LEAVEEN_988")
            Me.Text = I18n.GetString("FRML_IMMSLOG_989")
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally

        End Try
    End Sub

#Region "Password Form"

    ''' <summary>
    ''' Returns the trimmed new password, or "" when it fails LoginMGR.ValidatePassword or, in
    ''' set-new mode, differs from the retype box. Callers treat "" as "stay open".
    ''' </summary>
    Private Function GetPassword(ByVal hlpr As LoginHelperElf) As String
        Try
            If LoginMGR.ValidatePassword(Me.txtnew.Text) = True Then
                'Password is the correct length and format


                Try
                    ' The retype comparison runs only when mb_DisplayResetPasswords is False,
                    ' which is when the dialog sets a new password instead of checking one.
                    If mb_DisplayResetPasswords <> True Then
                        'Make sure that the NEW and RE-TYPED passwords match
                        If (Trim(Me.txtnew.Text) <> Trim(Me.txtretype.Text)) Then
                            'Give info on what prevents completion
                            MessageBox.Show(I18n.GetString("FRML_THERETY_999"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return ""
                        Else
                            'everything clears out, so the form can be closed or it can re-display new passwords
                        End If
                    End If
                Catch ex As System.Exception

                Finally

                End Try
                ' Trimmed, matching the trimmed comparison above, so "abc " and "abc" count as the
                ' same password.
                GetPassword = Trim(Me.txtnew.Text)

            Else
                'Password format is incorrect
                GetPassword = ""
            End If
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally
        End Try
    End Function

#End Region

#End Region

#Region "Event Handlers"
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the stored program user password through the helper and turns off auto-login. It then
    ''' enables the password panel and enlarges the form to 482 by 269, so a new password can be
    ''' typed. The mbIgnorePassword flag set here changes how btnOK_Click and SetPasswordLevel treat
    ''' the next entry.
    ''' </summary>
    Private Sub btnClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClear.Click
        Dim hlpr As New LoginHelperElf(Me.LoginManager)
        Try
            mbIgnorePassword = True
            hlpr.ClearIMMS1UserPassword()
            chkAutoLogin.Checked = False
            chkAutoLogin.Enabled = False
            Me.pnlPassword.Enabled = True
            Me.Size = New System.Drawing.Size(482, 269)
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim hlpr As New LoginHelperElf(Me.LoginManager)

        Try
            'Used for adding a password or HINT for a password
            If txthint.Text <> "" Then
                hlpr.SetHint(txthint.Text)
            End If

            'User is checked to Ignore Password
            If chkAutoLogin.Checked = True Then ' The Password will be set to "NOPASS"
                ' Auto-login stores NOPASS through SetPassword with user type 0 and grants
                ' administrator rights without reading the password boxes. Both stored passwords
                ' are then written back through the helper.
                pm_LoginManger.SetPassword("NOPASS", "NOPASS", 0)
                pm_LoginManger.UserType = EnumUserType.clsImmsAdministrator
                ApplicationFeaturesManager.UserType = EnumUserType.clsImmsAdministrator
                hlpr.SetAutoLogin(True)
                hlpr.SetProgramPassword(pm_LoginManger.ProgramUserPwd)
                hlpr.SetAdminPassword(pm_LoginManger.AdminUserPwd)
            Else 'Ignore password is not checked

                'Turn Off ignore password
                hlpr.SetAutoLogin(False)

                Select Case me_UserType
                    Case EnumUserType.clsImmsAdministrator

                        ' After Reset Password, the entry is applied without a confirmation
                        ' message. When neither flag is set, an administrator OK changes no
                        ' password and the form simply closes.
                        If mbIgnorePassword = True Then
                            Dim flag_LoadPasswordClick As Boolean
                            Dim strpassword As String

                            'load the password from the screen
                            strpassword = GetPassword(hlpr)

                            If strpassword.Length > 0 Then
                                flag_LoadPasswordClick = SetPasswordLevel(strpassword, hlpr)
                            Else
                                ' Leaving the sub before Me.Close keeps the dialog open, so the
                                ' user can correct an invalid or mismatched password.
                                Exit Sub
                            End If
                        ElseIf mb_DisplayResetPasswords = True Then
                            Dim str As String
                            str = GetPassword(hlpr)
                            If str.Length > 0 Then
                                If (SetPasswordLevel(str, hlpr) = True) Then
                                    MessageBox.Show(I18n.GetString("FRML_ADMINIS_995"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(I18n.GetString("FRML_NORMALU_997"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                Exit Sub
                            End If
                        End If
                    Case EnumUserType.clsImmsUser
                        ' For a program user, both paths apply the entry and report whether it
                        ' gave administrator or normal access. The report is the same message pair
                        ' that the administrator reset path uses.
                        If mbIgnorePassword = True Then
                            Dim strpassword As String

                            'load the password from the screen
                            strpassword = GetPassword(hlpr)

                            If strpassword.Length > 0 Then
                                If (SetPasswordLevel(strpassword, hlpr) = True) Then
                                    MessageBox.Show(I18n.GetString("FRML_ADMINIS_995"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(I18n.GetString("FRML_NORMALU_997"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                Exit Sub
                            End If
                        ElseIf mb_DisplayResetPasswords = True Then
                            Dim str As String
                            str = GetPassword(hlpr)
                            If str.Length > 0 Then
                                If (SetPasswordLevel(str, hlpr) = True) Then
                                    MessageBox.Show(I18n.GetString("FRML_ADMINIS_995"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(I18n.GetString("FRML_NORMALU_997"), I18n.GetString("FRML_IMMSINF_996"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                Exit Sub
                            End If
                        End If
                End Select
            End If
            ' Reached only after the hint, auto-login or password step has finished without an
            ' early exit.
            Me.Close()

        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally

        End Try
    End Sub

    Private Sub frmLogin_Load_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Restores the size captured by the ShowDialog overload, then puts the cursor in the
            ' new-password box.
            Me.Size = mss_DefaultSize
            txtnew.Focus()
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally
        End Try
    End Sub

    Private Sub txtnew_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtnew.KeyDown
        Try
            ' Pressing Enter in the password box runs the same path as clicking OK, including its
            ' early exits.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.Enter Then
                btnOK.PerformClick()
            End If
        Catch ex As System.Exception
            pc_verrMgr.HandleException(ex, True)
        Finally
        End Try
    End Sub

#End Region

End Class
