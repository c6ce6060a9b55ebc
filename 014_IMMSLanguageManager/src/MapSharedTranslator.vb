' Keeps one shared map of translated strings, read once from a binary file in the application
' directory. The Instance property creates the object and fills the map on first access.
' GetStringMap goes through Instance, so callers need no setup step. A missing, empty or
' unreadable file leaves the map empty, and lookups then return their keys unchanged.
Imports L337Toolkit
Imports ITranslation
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Public Class MapSharedTranslator
  
    Private Shared myInstance As MapSharedTranslator
    Private Shared myHash As TranslationMan

    ''' <summary>
    ''' Only the first access reads the file. Later accesses return the same object and map for the
    ''' life of the process.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As MapSharedTranslator
        Get
            If myInstance Is Nothing Then
                myInstance = New MapSharedTranslator()
                Dim sPath As String = My.Application.Info.DirectoryPath & MAPLANGUAGES_BIN_PATH
                If (File.Exists(sPath)) Then
                    Dim formatter As New BinaryFormatter
                    Using fs As New FileStream(sPath, FileMode.Open, FileAccess.Read)
                        Try
                            Dim aHash As TranslationMan = DirectCast(formatter.Deserialize(fs), TranslationMan)

                            If aHash IsNot Nothing Then
                                myHash = aHash
                            Else
                                myHash = New TranslationMan
                            End If

                        Catch ex As Exception
                            ' Any read or cast failure falls back to an empty map and reports the
                            ' exception. The Using block still closes the stream.
                            myHash = New TranslationMan
                            Dim _unEx As New UnexpectedExceptionHandler("I18n")
                            _unEx.HandleException(ex, True)
                        End Try
                    End Using
                Else
                    myHash = New TranslationMan
                End If
            End If

            Return myInstance
        End Get
    End Property

    ''' <summary>
    ''' Reads myHash, which only Instance assigns, so this must be reached through Instance.
    ''' </summary>
    Public Function IsPopulated() As Boolean
        Return myHash.Count > 0
    End Function

    Private _ex As New UnexpectedExceptionHandler("LanguageManager")


    Private Const MAPLANGUAGES_BIN_PATH As String = "\MapLanguages.bin"
    Private Const TEST_LANG As translationLanguage = translationLanguage.english

  
    Public Function GetValueFromHash(ByVal key As String, ByVal elang As translationLanguage) As String

        Try
            If (myHash.ContainsKey(key)) Then
                Return CStr(myHash.Item(key).stringValue(elang))
            Else
                'If no translation exists, pass the key to the local language manager
                Return key
            End If
        Catch ex As Exception
            Return ex.ToString()
        End Try
    End Function

    Public Sub New()
        Try

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Shared Function GetStringMap(ByVal Key As String, ByVal elang As translationLanguage) As String
        Try
            ' With an empty map, font family keys get a fixed family name so callers still have a
            ' usable font. Every other key comes back as is.
            If Not Instance.IsPopulated() Then
                If Key Like "FNT_FAMILY_*" Then
                    Return "Microsoft Sans Serif"
                Else
                    Return Key
                End If

            Else

                Dim myString As String = Instance.GetValueFromHash(Key, elang)
                ' For strings, comparing with Nothing is also true for an empty string. So an
                ' entry whose selected language is blank turns "BTN_OK" into "BTN_OKerror". A key
                ' absent from the map comes back unchanged from GetValueFromHash instead.
                If Nothing = myString Then
                    Return Key + "error"
                Else
                    Return myString
                End If

            End If

        Catch ex As Exception
            Return Key + "error"
        End Try
    End Function

End Class
