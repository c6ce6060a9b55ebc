Imports GenericCommManager.mdlApplicationFeatures
Imports L337Toolkit
Imports Microsoft.Win32

Public Class LoginHelperElf

    ' Make custom path for windows registry
    Private Const frmssubkey As String = "SOFTWARE\EXAMPLE VENDOR\IMMS\Security" ' Sets external key value.
    Private Const frmsAUPD As String = "AUPD"
    Private Const Frmspupd As String = "PUPD"

    Private _Manager As LoginMGR
    ''' <summary>
    ''' Reference to the manager object we are helping
    ''' </summary>
    Public Property Manager() As LoginMGR
        Get
            Return _Manager
        End Get
        Set(ByVal value As LoginMGR)
            _Manager = value
        End Set
    End Property

    Public ReadOnly Property LogStoreRef() As LoginStore
        Get
            Return LoginMGR.LogStore
        End Get
    End Property

    Public Sub New(ByVal mgr As LoginMGR)
        Manager = mgr
    End Sub

    ''' <summary>
    ''' Resets the Admin user password to the default value "ADMIN" (not casesensitive)
    ''' in the persistant store. For a program user the program user password setting
    ''' is set to "NoNe" meaning no password is required to open the program. This is an
    ''' intentional mis-spelling of None to avoid an accidental collision. For an
    ''' administrator the program user password setting is set to "NOPASS".
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearIMMS1UserPassword()
        Try
            Dim pword As String
            Const DefaultAdministratorPassword As String = "ADMIN"

            If Manager.UserType = EnumUserType.Administrator Then
                'set admin password to default
                pword = LoginMGR.EncryptString(DefaultAdministratorPassword)
                Try
                    Me.LogStoreRef.WriteValue(frmsAUPD, pword)
                    'set Program user password to default
                    pword = LoginMGR.EncryptString("NOPASS")
                    Me.LogStoreRef.WriteValue(Frmspupd, pword)
                    Me.SaveLoginStoreToDisk()

                Catch ex As Exception

                End Try
            Else
                'set admin password to default
                Dim defaultProgramPassword As String = LoginMGR.EncryptString(DefaultAdministratorPassword)
                Try
                    Me.LogStoreRef.WriteValue(frmsAUPD, defaultProgramPassword)
                    'set Program user password to No Password
                    defaultProgramPassword = LoginMGR.EncryptString("NoNe")
                    Me.LogStoreRef.WriteValue(Frmspupd, defaultProgramPassword)
                    Me.SaveLoginStoreToDisk()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Load the login data from the login store into the login manager.
    ''' </summary>
    ''' <param name="logmgr">The login manager object that is containing the discovered or set
    ''' data points by whom-ever is using the maanger to work with the login store.  
    ''' The login manager is what is referred to when an authentication is requested.</param>
    ''' <returns>Returns true if the store file is found and loaded; if it was not found, the result
    ''' of reading the values from the registry.</returns>
    ''' <remarks></remarks>
    Public Function LoadLoginStore(ByVal logmgr As LoginMGR) As Boolean
        ' New style is to use serialized login store.
        Try
            If Not System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\" & "LoginStore.xml") Then
                ' If serialized login store does not exist then
                ' lets create one and set with current registry values.
                Dim bl As Boolean = LoadLoginStoreFromRegistry(logmgr)

                ' Now serialize the login object.
                With Me.LogStoreRef
                    .AUPD = logmgr.AdminUserPwd
                    .PUPD = logmgr.ProgramUserPwd
                    .PINT = logmgr.PasswordHint
                    .AUTL = logmgr.AutoLoginValue
                    ' Serialize the results.
                    Me.SaveLoginStoreToDisk()
                    Return bl
                End With
            Else
                ' Not null so load from store.
                ' Open and return store data from file 
                Dim sLogStore As LoginStore = Me.LogStoreRef
                Dim fname As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\" & "LoginStore.xml"
                Dim srl = New System.Xml.Serialization.XmlSerializer(GetType(LoginStore))
                Using fstr As IO.FileStream = New IO.FileStream(fname, IO.FileMode.Open, IO.FileAccess.Read)
                    ' Deserialize the object from the file stream.
                    sLogStore = CType(srl.Deserialize(fstr), LoginStore)
                    ' Hang on to the new value
                    LoginMGR.LogStore = sLogStore
                    ' Get the read store.
                    logmgr.AdminUserPwd = sLogStore.AUPD
                    logmgr.ProgramUserPwd = sLogStore.PUPD
                    logmgr.PasswordHint = sLogStore.PINT
                    logmgr.AutoLoginValue = sLogStore.AUTL
                    LoginMGR.LogStore = sLogStore
                End Using

                Dim lHelp As New LoginHelperElf(logmgr)
                ' setup helper elf
                If lHelp.CheckAutoLogin Then
                    logmgr.UserType = EnumUserType.Administrator
                    ApplicationFeaturesManager.UserType = EnumUserType.Administrator
                Else
                    logmgr.UserType = EnumUserType.ProgramUser
                    ApplicationFeaturesManager.UserType = EnumUserType.ProgramUser
                End If

                Return True
            End If

        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Save the login data to the login store.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveLoginStoreToDisk()
        Try
            Dim srl = New System.Xml.Serialization.XmlSerializer(GetType(LoginStore))
            Using fstr As IO.FileStream = New IO.FileStream(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\" & "LoginStore.xml", IO.FileMode.Create, IO.FileAccess.Write)
                ' Serialize the login store to the file stream.
                srl.Serialize(fstr, Me.LogStoreRef)

                'Flush the stream.
                fstr.Flush()

                'Close the file stream.
                fstr.Close()
            End Using
        Catch ex As Exception
            ' Show Message that CurrentUserAppData Directory failed.
            Dim ueh As New UnexpectedExceptionHandler("IMSCore.Module1")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Used to find the user type of the user that is already logged in. 
    ''' This code performs system level data recovery actions until the persistence layer
    ''' work is completed.
    ''' </summary>
    ''' <param name="logmgr">Pass a reference to the existing login manager that is in-use.</param>
    ''' <returns>Returns true if the values were able to be found and returns false in error
    ''' or if the values could not be found.</returns>
    ''' <remarks></remarks>
    Private Function LoadLoginStoreFromRegistry(ByVal logmgr As LoginMGR) As Boolean
        Try
            ' Get all relevant values for login store from the registry.

            logmgr.AdminUserPwd = ReadRegistryValue("AUPD")
            logmgr.ProgramUserPwd = ReadRegistryValue(Frmspupd)
            logmgr.AutoLoginValue = ReadRegistryValue("AUTL")
            logmgr.PasswordHint = ReadRegistryValue("PINT")
            Dim lHelp As New LoginHelperElf(logmgr)
            If lHelp.CheckAutoLogin Then
                logmgr.UserType = EnumUserType.Administrator
                ApplicationFeaturesManager.UserType = EnumUserType.Administrator
            Else
                logmgr.UserType = EnumUserType.ProgramUser
                ApplicationFeaturesManager.UserType = EnumUserType.ProgramUser
            End If
            Return True
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try

    End Function

    Friend Function ReadRegistryValue(ByVal rKey As String) As String
        Try
            Dim str As String
            ' Get value for key.
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(frmssubkey, False)
            ' Set value to login store.
            str = CType(regKey?.GetValue(rKey), String)
            Return str
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sets the auto-login statement to enabled when true is passed into the login manager.
    ''' </summary>
    ''' <param name="bValue">Pass true to enable auto-login.  False disables it.</param>
    ''' <remarks></remarks>
    Friend Sub SetAutoLogin(ByVal bValue As Boolean)
        Try
            If bValue Then
                ' Add meterial for serialized store.
                LogStoreRef.WriteValue("AUTL", "333")
            Else
                Me.LogStoreRef.WriteValue("AUTL", "0")
            End If

            Me.SaveLoginStoreToDisk()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SetAdminPassword(ByVal pWord As String)
        Try
            Me.LogStoreRef.WriteValue(frmsAUPD, pWord)
            Me.SaveLoginStoreToDisk()
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SetProgramPassword(ByVal pWord As String)
        Try
            Me.LogStoreRef.WriteValue(Frmspupd, pWord)
            Me.SaveLoginStoreToDisk()
        Catch ex As Exception

        End Try
    End Sub

    Friend Function IsAutoLoginEnabled() As Boolean
        Try
            If Not (Len(Me.LogStoreRef.AUTL) > 0) Then ' Means empty or nullish.
                Me.LogStoreRef.AUTL = "0"
                Me.SaveLoginStoreToDisk()
                Return False
            End If
            If Me.LogStoreRef.AUTL = "333" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function PasswordsExist() As Boolean
        Try
            Dim supword As String = Me.LogStoreRef.AUPD
            Dim puPword As String = Me.LogStoreRef.PUPD

            If supword Is Nothing And puPword Is Nothing Then
                Return False
            End If

            If Len(supword) = 0 And Len(puPword) = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks the login store for a match against the password.
    ''' </summary>
    ''' <param name="pWord">Pass in the candidate password to try to match.</param>
    ''' <returns>Returns true if the password matches a password in the login store.
    ''' It returns false if the password could not be matched or could not be read.</returns>
    ''' <remarks>Never set pWord to a null string, because if the password is 'NoNE'
    ''' in the password store it will be automatically matched as NoNE is a deliberate
    ''' misspelling of 'None'.  This code assumes that no password is stored as None
    ''' in the store.</remarks>
    Friend Function MatchesStoredPassword(ByVal pWord As String) As Boolean
        Try

            Dim EncodedString As String = LoginMGR.EncryptString((pWord))
            Dim _PasswordMatch As Boolean = False

            If String.Compare(EncodedString, Me.LogStoreRef.PUPD, True) = 0 Then
                'ProgramPasswords Match
                Return True
            Else
                If String.Compare(EncodedString, Me.LogStoreRef.AUPD, True) = 0 Then
                    'Administrator passwords match
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sets the password into the persistence layer.
    ''' Encrypts the string before passing it to the persistence layer method.
    ''' </summary>
    ''' <param name="pWord"></param>
    ''' <remarks>Never set pWord to a null string.  If set accidentally
    ''' to pWord = "" it is interpretted as setting the password for the 
    ''' user to 'No' password.</remarks>
    Public Sub SetPassword(ByVal pWord As String)
        Try
            ' Checks over the given string, to make sure it does not consist of strictly invalid characters.
            If LoginMGR.ValidatePassword(pWord) Then
                ' Encrypt the string
                Dim EncodedString As String = LoginMGR.EncryptString(pWord)
                'Set the Encrypted string to the Admin-User password in the login store
                Me.LogStoreRef.WriteValue(frmsAUPD, EncodedString)
                Me.SaveLoginStoreToDisk()
            End If
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the hint from the password into the persistence layer.
    ''' </summary>
    ''' <param name="pHint">Pass in the Hint that is to be used.</param>
    ''' <remarks></remarks>
    Public Sub SetHint(ByVal pHint As String)
        Try
            Me.LogStoreRef.WriteValue("PINT", pHint)
            Me.SaveLoginStoreToDisk()
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("frmLoginMonsta")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the current store for the auto-login keys and if it finds tham enabled
    ''' returns true when asked if auto-login is enabled.
    ''' </summary>
    ''' <returns>Returns true when auto-login is found to be enabled.</returns>
    ''' <remarks></remarks>
    Friend Function CheckAutoLogin() As Boolean
        Try
            Try
                Return IsAutoLoginEnabled()
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
