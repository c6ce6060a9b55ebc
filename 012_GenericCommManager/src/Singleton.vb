' Provides one process-wide lookup of translated display strings keyed by resource name. Instance
' creates the single object on first use. Its constructor picks the active language from
' Settings.xml, initialCulture.config or the thread culture, and Instance then loads the shared
' TranslationMan table from a binary cache beside the executable. GetValueFromHash answers
' lookups. When the table is empty it fetches rows through spGet_Resources, and PopulateStringHash
' adds them and rewrites the cache so a later start can skip the query. Unknown keys and failures
' fall back to returning the key itself.
Imports L337Toolkit
Imports ITranslation
Imports IMMSLanguageManager
Imports System.Threading
Imports DraraRen.GlobalUtility

''' <summary>
''' The singleton pattern can be implemented in .NET in using Shared construction.
''' The benefit here is that no locking is needed to ensure only one instance of the 
''' object is created.  I chose to create a hash of key/resource values because we were receiving
''' an access violation when retrieving string values from the .resx file w/in VB.NET when
''' the values were changed.  If the value was changed to null then an exception was raised.
''' </summary>
''' <remarks></remarks>
Public Module Singleton
    ''' <summary>
    ''' Translation store reached through Instance. The table is held in a Shared field, so every
    ''' caller sees the same entries whichever language is active.
    ''' </summary>
    Public Class SharedStringHash
        ''' <summary>
        ''' Set once by the first Instance call and then returned unchanged; it is Nothing until
        ''' that first access.
        ''' </summary>
        Private Shared myInstance As SharedStringHash
        ''' <summary>
        ''' Table of TranslationItem entries keyed by resource name. Instance always assigns it,
        ''' even if only to an empty table, so later methods can use Count and ContainsKey without a
        ''' null check.
        ''' </summary>
        Private Shared myHash As TranslationMan
        ''' <summary>
        ''' Relative name appended to the application directory. The same file is read in Instance
        ''' and overwritten in PopulateStringHash.
        ''' </summary>
        Private Const LANGUAGES_BIN_PATH As String = "\Languages.bin"
        Private Const TEST_LANG As translationLanguage = translationLanguage.english
        ''' <summary>
        ''' Instance field, so the field initializer runs before the constructor body and the
        ''' constructor's Catch can already report through it.
        ''' </summary>
        Private _ex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("I18n")

        ''' <summary>
        ''' Holds the enum's default value until the constructor or SetLanguageFromInitialConfig
        ''' assigns one.
        ''' </summary>
        Private _activeLanguage As translationLanguage
        Public Property ActiveLanguage() As translationLanguage
            Get
                Return _activeLanguage
            End Get
            Set(ByVal Value As translationLanguage)
                _activeLanguage = Value
                ' Copies the choice to ApplicationFeaturesManager so code outside this class sees
                ' the same language.
                ApplicationFeaturesManager.Language = Value
            End Set
        End Property

        'refer to the instance of the class you wish to use
        Public Shared ReadOnly Property Instance() As SharedStringHash
            Get
                ' The check and creation are not locked, so correctness depends on the first call
                ' finishing before any concurrent one.
                If myInstance Is Nothing Then 'then lets make one
                    ' The constructor runs here, so the language is settled before the table is
                    ' loaded below.
                    myInstance = New SharedStringHash()
                    ' The cache file sits next to the executable, not in a per-user or shared data
                    ' folder.
                    Dim binFilePath As String = My.Application.Info.DirectoryPath & LANGUAGES_BIN_PATH
                    If System.IO.File.Exists(binFilePath) Then
                        Dim formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        Using str As New System.IO.FileStream(binFilePath, System.IO.FileMode.Open, IO.FileAccess.Read)
                            Try
                                Dim tm As TranslationMan
                                ' The deserialized object is treated as a TranslationMan. Any read
                                ' or format error jumps to the Catch, which starts with an empty
                                ' table instead.
                                tm = formatter.Deserialize(str)
                                If tm IsNot Nothing Then
                                    myHash = tm
                                Else
                                    myHash = New TranslationMan
                                End If
                            Catch ex As Exception
                                ' An empty table later makes GetValueFromHash query the database
                                ' on its first lookup.
                                myHash = New TranslationMan
                                ' A local handler is created because this Shared property cannot
                                ' reach the instance field _ex.
                                Dim _ex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("I18n")
                                _ex.HandleException(ex, True)
                            End Try
                        End Using

                    Else
                        ' If there is no cache file, the table starts empty, with the same
                        ' database fallback on first lookup.
                        myHash = New TranslationMan
                    End If
                End If
                Return myInstance
            End Get
        End Property

        ''' <summary>
        ''' Builds one TranslationItem per row of a resource result set and adds it to the shared
        ''' table. Each field is set inside its own Try, so a failed conversion is reported and the
        ''' row is still added with that field unset. For example, a DBNull StringValue makes CType
        ''' to String throw, and the item is kept with only its English text.
        ''' </summary>
        Public Sub PopulateStringHash(ByVal dt As DataTable)
            Try
                For Each dr As DataRow In dt.Rows
                    Dim ti As New TranslationItem
                    ' Keyed by ResourceName, which is also the key passed to Add below and looked
                    ' up by GetValueFromHash.
                    ti.resourceName = dr("ResourceName").ToString
                    ti.ID = CType(dr("ResourceID"), Integer)
                    Try
                        ' OriginalString fills both the english and originalString fields, so
                        ' English text always comes from the source string column.
                        ti.english = CType(dr("OriginalString"), String)
                    Catch ex As Exception
                        _ex.HandleException(ex, True)
                    End Try
                    Try
                        ti.originalString = CType(dr("OriginalString"), String)
                    Catch ex As Exception
                        _ex.HandleException(ex, True)
                    End Try
                    Try
                        ' Only the active language's field receives StringValue. For example, with
                        ' ActiveLanguage spanish the row fills ti.spanish and leaves the other
                        ' translations empty. When English is active, no case matches and
                        ' StringValue is ignored.
                        Select Case Me.ActiveLanguage
                            Case translationLanguage.spanish
                                ti.spanish = CType(dr("StringValue"), String)
                            Case translationLanguage.french
                                ti.french = CType(dr("StringValue"), String)
                            Case translationLanguage.german
                                ti.german = CType(dr("StringValue"), String)
                            Case translationLanguage.italian
                                ti.italian = CType(dr("StringValue"), String)
                            Case translationLanguage.korean
                                ti.korean = CType(dr("StringValue"), String)
                            Case translationLanguage.chinese
                                ti.chinese = CType(dr("StringValue"), String)
                        End Select
                    Catch ex As Exception
                        _ex.HandleException(ex, True)
                    End Try

                    Try
                        ' If Add throws for a row, the error is reported and the loop moves on to
                        ' the next row.
                        myHash.Add(dr("ResourceName").ToString, ti)
                    Catch ex As Exception
                        _ex.HandleException(ex, True)
                    End Try
                Next
                ' An empty result leaves any existing cache file untouched. Otherwise the whole
                ' table, including entries loaded earlier, is written.
                If dt.Rows.Count > 0 Then
                    Dim formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    ' FileMode.Create truncates an existing file, so the cache holds only this
                    ' serialization. It keeps the translations of whichever language was active
                    ' when it was written.
                    Using str As New System.IO.FileStream(My.Application.Info.DirectoryPath & LANGUAGES_BIN_PATH, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                        formatter.Serialize(str, myHash)
                        formatter = Nothing
                    End Using
                End If
            Catch ex As Exception
                ' Failures outside the per-field Try blocks, such as a null table or a failed
                ' cache write, end the method here. Rows added before the failure stay in the
                ' table.
                _ex.HandleException(ex, True)
            End Try
        End Sub

        Public Function IsPopulated() As Boolean
            ' True once at least one entry is loaded, from either the cache file or
            ' PopulateStringHash.
            If myHash.Count > 0 Then Return True Else Return False
        End Function

        ''' <summary>
        ''' Returns the text for key in the active language. The database is queried only when the
        ''' table is completely empty. A non-empty table that lacks the key returns the key without
        ''' reloading.
        ''' </summary>
        Public Function GetValueFromHash(ByVal key As String) As String
            Try
                If myHash.ContainsKey(key) Then
                    ' stringValue on the stored item picks the field that matches ActiveLanguage.
                    Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                ElseIf myHash.Count <= 0 Then
                    ' VB string comparison treats Nothing and an empty string as equal, so an
                    ' empty connection string also skips this branch.
                    If ApplicationFeaturesManager.CurrentConnectionString <> Nothing Then
                        Using sqlConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                            Dim sqlCmd As New SqlClient.SqlCommand
                            sqlCmd.CommandTimeout = IMMSCommandTimeout
                            Dim dt As New DataTable
                            ' The resource rows come from the stored procedure spGet_Resources
                            ' over the connection opened for this lookup.
                            dt = I18n.DBGetDataTable(sqlConn, sqlCmd, "spGet_Resources", "I'm Not Used.")
                            ' Fills the table and rewrites the cache. If zero rows come back, the
                            ' table stays empty and the next lookup queries again.
                            PopulateStringHash(dt)
                            If myHash.ContainsKey(key) Then
                                Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                            Else
                                ' The key is still missing after a fresh load, so the key doubles
                                ' as the display text.
                                Return key
                            End If
                        End Using
                    ElseIf System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml") Then
                        Dim xmlFile = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"
                        Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))
                        ' This repeats the outer existence check on the same path, so the Else
                        ' below runs only if the file disappears between the two checks.
                        If System.IO.File.Exists(xmlFile) Then
                            Dim settings As DraraRen.GlobalUtility.ImmsSettings
                            Using file As New System.IO.FileStream(xmlFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                                settings = CType(reader.Deserialize(file), DraraRen.GlobalUtility.ImmsSettings)
                            End Using
                            ' The server and database names come from the deserialized settings
                            ' object.
                            Using sqlConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.GetConnString(settings.SQLServerName, settings.ActiveDatabaseName))
                                Dim sqlCmd As New SqlClient.SqlCommand
                                sqlCmd.CommandTimeout = IMMSCommandTimeout
                                Dim dt As New DataTable
                                dt = I18n.DBGetDataTable(sqlConn, sqlCmd, "spGet_Resources", "I'm Not Used.")
                                PopulateStringHash(dt)
                                If myHash.ContainsKey(key) Then
                                    Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                                Else
                                    Return key
                                End If
                            End Using
                        Else
                            ' Fixed names used when no settings file can be read. Note the
                            ' argument order in the GetConnString call below.
                            Dim sqlServerName As String = "IMSData"
                            Dim databaseName As String = "(localhost)\IMMS"
                            Using sqlConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.GetConnString(databaseName, sqlServerName))
                                Dim sqlCmd As New SqlClient.SqlCommand
                                sqlCmd.CommandTimeout = IMMSCommandTimeout
                                Dim dt As New DataTable
                                dt = I18n.DBGetDataTable(sqlConn, sqlCmd, "spGet_Resources", "I'm Not Used.")
                                PopulateStringHash(dt)
                                If myHash.ContainsKey(key) Then
                                    Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                                Else
                                    Return key
                                End If
                            End Using
                        End If
                    ElseIf System.IO.File.Exists(ApplicationFeaturesManager.StartupPath & "\Settings.xml") Then
                        ' Same load sequence as the common-data-folder branch, but reading the
                        ' Settings.xml beside the application.
                        Dim xmlFile = ApplicationFeaturesManager.StartupPath & "\Settings.xml"
                        Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))
                        If System.IO.File.Exists(xmlFile) Then
                            Dim settings As DraraRen.GlobalUtility.ImmsSettings
                            Using file As New System.IO.FileStream(xmlFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                                settings = CType(reader.Deserialize(file), DraraRen.GlobalUtility.ImmsSettings)
                            End Using
                            Using sqlConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.GetConnString(settings.SQLServerName, settings.ActiveDatabaseName))
                                Dim sqlCmd As New SqlClient.SqlCommand
                                sqlCmd.CommandTimeout = IMMSCommandTimeout
                                Dim dt As New DataTable
                                dt = I18n.DBGetDataTable(sqlConn, sqlCmd, "spGet_Resources", "I'm Not Used.")
                                PopulateStringHash(dt)
                                If myHash.ContainsKey(key) Then
                                    Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                                Else
                                    Return key
                                End If
                            End Using
                        Else
                            ' Fixed fallback names, as in the branch above.
                            Dim sqlServerName As String = "IMSData"
                            Dim databaseName As String = "(localhost)\IMMS"
                            Using sqlConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.GetConnString(databaseName, sqlServerName))
                                Dim sqlCmd As New SqlClient.SqlCommand
                                sqlCmd.CommandTimeout = IMMSCommandTimeout
                                Dim dt As New DataTable
                                dt = I18n.DBGetDataTable(sqlConn, sqlCmd, "spGet_Resources", "I'm Not Used.")
                                PopulateStringHash(dt)
                                If myHash.ContainsKey(key) Then
                                    Return myHash.Item(key).stringValue(Me.ActiveLanguage)
                                Else
                                    Return key
                                End If
                            End Using
                        End If
                    Else
                        ' No way to reach a database was found, so the raw key is shown.
                        Return key
                    End If
                End If
                ' Reached when the table has entries but none for key.
                Return key

            Catch ex As Exception
                ' Any exception, including a failed query or an unreadable settings file, is
                ' reported and the key is returned as the display string.
                _ex.HandleException(ex, True)
                ' Any exception, including a failed query or an unreadable settings file, is
                ' reported and the key is returned as the display string.
                Return key
            End Try
        End Function

        ''' <summary>
        ''' Sets ActiveLanguage from initialCulture.config in the application directory, falling
        ''' back to the current thread culture. The first line containing "language" anywhere, in
        ''' any case, is used. For example, "  Language=German " is trimmed, becomes "German" once
        ''' "language=" is removed case-insensitively, and matches german. Any exception is caught
        ''' and discarded, leaving the language unchanged.
        ''' </summary>
        Public Sub SetLanguageFromInitialConfig()
            Try
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\initialCulture.config") Then
                    Using sReader As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\initialCulture.config")
                        Dim language As String = ""
                        Dim valueStr As String
                        While sReader.EndOfStream = False
                            valueStr = sReader.ReadLine()
                            'trim the junk
                            valueStr = valueStr.Trim()
                            'is it language?
                            If InStr(valueStr, "language", CompareMethod.Text) > 0 Then
                                'parse out the junk
                                language = Replace(valueStr, "language=", "", 1, -1, CompareMethod.Text)
                                ' Only the first matching line counts. Later lines are never read.
                                Exit While
                            End If
                        End While
                        'ok now we have a string get enumated and return
                        If Len(language) > 0 Then
                            ' Names are compared case-insensitively against the seven supported
                            ' languages. An unrecognized name falls through to the thread culture.
                            If String.Compare(language, "english", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.english
                            ElseIf String.Compare(language, "spanish", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.spanish
                            ElseIf String.Compare(language, "korean", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.korean
                            ElseIf String.Compare(language, "chinese", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.chinese
                            ElseIf String.Compare(language, "italian", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.italian
                            ElseIf String.Compare(language, "german", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.german
                            ElseIf String.Compare(language, "french", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.french
                            Else
                                ' For example, a culture name of "ko-KR" makes LanguageCultHelper
                                ' return korean.
                                Dim thisCult As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
                                'Check for english culture code
                                If thisCult.Length > 0 Then
                                    Dim langHelper As New LanguageCultHelper(thisCult)
                                    Me.ActiveLanguage = langHelper.Language
                                Else
                                    ' An empty culture name means the invariant culture, which is
                                    ' treated as English.
                                    Me.ActiveLanguage = translationLanguage.english
                                End If
                            End If
                        Else
                            Dim thisCult As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
                            'Check for english culture code
                            If thisCult.Length > 0 Then
                                Dim langHelper As New LanguageCultHelper(thisCult)
                                Me.ActiveLanguage = langHelper.Language
                            Else
                                Me.ActiveLanguage = translationLanguage.english
                            End If
                        End If
                    End Using
                Else
                    ' Without the config file the thread culture alone decides, with English for
                    ' an empty culture name.
                    Dim cult As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
                    If cult.Length > 0 Then
                        Dim langHelper As New LanguageCultHelper(cult)
                        Me.ActiveLanguage = langHelper.Language
                    Else
                        Me.ActiveLanguage = translationLanguage.english
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Maps a culture name to a supported language by its two-letter prefix. For example,
        ''' "fr-CA" matches "fr-*" and gives french. A non-empty name with no matching prefix, such
        ''' as "ja-JP", leaves _language at the enum's default value.
        ''' </summary>
        Public Class LanguageCultHelper
            ''' <summary>
            ''' Assigned here but not read by the members shown.
            ''' </summary>
            Private _cult As String = "en"
            Private _language As translationLanguage

            Public Sub New(ByVal strCult As String)
                If Len(strCult) > 0 Then
                    ' Like needs the hyphen, so a neutral name such as "en" with no region suffix
                    ' matches none of the patterns.
                    If strCult Like "en-*" Then
                        _language = translationLanguage.english
                    ElseIf strCult Like "es-*" Then
                        _language = translationLanguage.spanish
                    ElseIf strCult Like "ko-*" Then
                        _language = translationLanguage.korean
                    ElseIf strCult Like "zh-*" Then
                        _language = translationLanguage.chinese
                    ElseIf strCult Like "it-*" Then
                        _language = translationLanguage.italian
                    ElseIf strCult Like "de-*" Then
                        _language = translationLanguage.german
                    ElseIf strCult Like "fr-*" Then
                        _language = translationLanguage.french
                    End If
                Else
                    ' Only an empty culture name maps directly to English.
                    _language = translationLanguage.english
                End If
            End Sub

            Public ReadOnly Property Language() As translationLanguage
                Get
                    Return _language
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Chooses the initial language. Settings.xml in the common application data folder takes
        ''' precedence over the one in the startup folder. A Language value naming one of the seven
        ''' supported languages, in any case, is used directly. A missing file, empty value or
        ''' unknown name defers to SetLanguageFromInitialConfig.
        ''' </summary>
        Public Sub New()
            Try
                Dim xmlSer As Xml.Serialization.XmlSerializer
                Dim settingsFile As String = ""
                If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml") Then
                    settingsFile = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"
                Else
                    settingsFile = ApplicationFeaturesManager.StartupPath & "\Settings.xml"
                End If
                xmlSer = New Xml.Serialization.XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))

                If System.IO.File.Exists(settingsFile) Then
                    Using file As New IO.FileStream(settingsFile, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim settingsLanguage As String
                        ' Reading the settings file here does not affect the table. Instance loads
                        ' that only after this constructor returns.
                        Dim settings As DraraRen.GlobalUtility.ImmsSettings = CType(xmlSer.Deserialize(file), DraraRen.GlobalUtility.ImmsSettings)
                        xmlSer = Nothing 'cleanup
                        settingsLanguage = settings.Language
                        If Len(settingsLanguage) > 0 Then
                            If String.Compare(settingsLanguage, "english", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.english
                            ElseIf String.Compare(settingsLanguage, "spanish", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.spanish
                            ElseIf String.Compare(settingsLanguage, "korean", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.korean
                            ElseIf String.Compare(settingsLanguage, "chinese", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.chinese
                            ElseIf String.Compare(settingsLanguage, "italian", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.italian
                            ElseIf String.Compare(settingsLanguage, "german", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.german
                            ElseIf String.Compare(settingsLanguage, "french", True) = 0 Then
                                Me.ActiveLanguage = translationLanguage.french
                            Else
                                SetLanguageFromInitialConfig()
                            End If
                        Else
                            SetLanguageFromInitialConfig()
                        End If
                    End Using
                Else
                    SetLanguageFromInitialConfig()
                End If
            Catch ex As Exception
                ' A settings file that cannot be deserialized is reported, and ActiveLanguage
                ' keeps its default value because SetLanguageFromInitialConfig is not called on
                ' this path.
                _ex.HandleException(ex, True)
            End Try
        End Sub
    End Class
End Module
