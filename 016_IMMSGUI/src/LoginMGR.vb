Imports GenericCommManager.mdlApplicationFeatures

''' <summary>
''' The logged-in user and the passwords he is checked against. The passwords are kept encrypted
''' (EncryptString); LoginHelperElf loads and saves them in the login store.
''' </summary>
Public Class LoginMGR
    ''' <summary>The persistent store of the passwords, the hint and the auto-login flag.</summary>
    Public Shared Property LogStore As New LoginStore()

    Public Property UserType As EnumUserType
    Public Property AdminUserPwd As String
    Public Property ProgramUserPwd As String
    Public Property PasswordHint As String
    Public Property AutoLoginValue As String

    ''' <summary>Takes the passwords from the login store and the user type of the application.</summary>
    Public Sub Initialize()
        AdminUserPwd = LogStore.AUPD
        ProgramUserPwd = LogStore.PUPD
        PasswordHint = LogStore.PINT
        AutoLoginValue = LogStore.AUTL
        UserType = ApplicationFeaturesManager.UserType
    End Sub

    ''' <summary>Sets the (encrypted) password of the user type when both entries agree.</summary>
    Public Sub SetPassword(ByVal pWord As String, ByVal retype As String, ByVal uType As EnumUserType)
        If String.Compare(pWord, retype) <> 0 Then Exit Sub
        If uType = EnumUserType.clsImmsAdministrator Then
            AdminUserPwd = EncryptString(pWord)
        Else
            ProgramUserPwd = EncryptString(pWord)
        End If
    End Sub

    ''' <summary>Makes uType the user of the manager and, when apply is set, of the application.</summary>
    Public Sub VerifyUserPriveleges(ByVal uType As EnumUserType, ByVal apply As Boolean)
        UserType = uType
        If apply Then ApplicationFeaturesManager.UserType = uType
    End Sub

    ''' <summary>A password is 1 to 13 letters or digits (the length the login form allows).</summary>
    Public Shared Function ValidatePassword(ByVal pWord As String) As Boolean
        If pWord Is Nothing Then Return False
        pWord = pWord.Trim()
        Return pWord.Length > 0 AndAlso pWord.Length <= 13 AndAlso pWord.All(Function(c) Char.IsLetterOrDigit(c))
    End Function

    ''' <summary>The stored form of a password: its SHA-256 hash in Base64 (case-sensitive).</summary>
    Public Shared Function EncryptString(ByVal text As String) As String
        Using sha As New System.Security.Cryptography.SHA256Managed()
            Return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(text, ""))))
        End Using
    End Function
End Class

''' <summary>
''' The login store, serialized to LoginStore.xml: the administrator password (AUPD), the program
''' user password (PUPD), the password hint (PINT) and the auto-login flag (AUTL).
''' </summary>
<Serializable()> Public Class LoginStore
    Public Property AUPD As String
    Public Property PUPD As String
    Public Property PINT As String
    Public Property AUTL As String

    ''' <summary>Sets the value of one of the keys AUPD, PUPD, PINT or AUTL.</summary>
    Public Sub WriteValue(ByVal key As String, ByVal value As String)
        Select Case key.ToUpperInvariant()
            Case "AUPD" : AUPD = value
            Case "PUPD" : PUPD = value
            Case "PINT" : PINT = value
            Case "AUTL" : AUTL = value
        End Select
    End Sub
End Class
