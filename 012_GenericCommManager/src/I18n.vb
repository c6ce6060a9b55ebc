' Gathers static helpers for translated UI text, font and COM-port names, and SQL Server access.
' Translated strings come from a process-wide shared hash that PopulateStringHash fills once from
' the spGet_Resources procedure. Until that hash is filled, GetString and GetFontStyle fall back
' to returning keys or fixed defaults. GetSqlConnection picks a connection string from memory or
' from a Settings.xml file, and the next-index functions combine it with DBGetDataTable to derive
' a new id from a stored procedure's result. The remaining helpers convert COM-port values to and
' from text, test strings for pure ASCII and map culture names to SQL collation names.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Imports mdlApplicationFeatures.ApplicationFeaturesManager
Imports DraraRen.GlobalUtility

Imports L337Toolkit


''' <summary>
''' Every member is Shared and the class declares no fields, so all translation state lives in the
''' singletons it reads.
''' </summary>
Public Class I18n

    ''' <summary>
    ''' Reads the language straight from the shared string hash, so it reflects whatever that
    ''' singleton currently holds, populated or not.
    ''' </summary>
    Shared Function GetActiveLanguage() As ITranslation.translationLanguage
        Return Singleton.SharedStringHash.Instance.ActiveLanguage
    End Function

    ''' <summary>
    ''' Returns the same literal that GetString and GetStringMap use as their fallback for
    ''' FNT_FAMILY_* keys, so the two must be kept in step.
    ''' </summary>
    Public Shared Function GetSansSerifName() As String
        Return "Microsoft Sans Serif"
    End Function

    ''' <summary>
    ''' Resolves a key through the shared hash, and on a miss or any error it returns the key
    ''' itself, so callers always get a displayable string.
    ''' </summary>
    Shared Function GetString(ByVal Key As String) As String
        Dim error_handler As New UnexpectedExceptionHandler("I18n")
        Try
            ' Before PopulateStringHash has run, no lookup is attempted: font-family keys get the
            ' fixed sans-serif name and every other key comes back unchanged, e.g.
            ' "FNT_FAMILY_LABEL" gives "Microsoft Sans Serif".
            If Not Singleton.SharedStringHash.Instance.IsPopulated Then
                If Key Like "FNT_FAMILY_*" Then
                    Return "Microsoft Sans Serif"
                Else : Return Key
                End If
            Else
                Dim value As String

                value = Singleton.SharedStringHash.Instance.GetValueFromHash(Key)
                ' In Visual Basic, comparing a String with Nothing by = treats Nothing as an empty
                ' string, so an empty translation is handled the same as a missing one and raises
                ' the exception.
                If (Nothing = value) Then
                    Throw New ApplicationException("Translation Key [" & Key & "] not found")
                Else
                    ' Stored values are trimmed, so padding in the resource table never reaches
                    ' the caller.
                    Return Trim(value)
                End If
            End If
        Catch e As Exception
            ' The throw above lands here, so a missing key is reported through the handler and
            ' then answered with the key text rather than an exception.
            error_handler.HandleException(e, True)
            Return Key
        End Try

    End Function

    ''' <summary>
    ''' Follows the same populated check, fallback and key-on-error rules as GetString, but reads
    ''' from the map translator and passes the Language value to the lookup.
    ''' </summary>
    Public Shared Function GetStringMap(ByVal Key As String) As String
        Dim error_handler As New UnexpectedExceptionHandler("I18n")
        Try
            If Not IMMSLanguageManager.MapSharedTranslator.Instance.IsPopulated Then
                If Key Like "FNT_FAMILY_*" Then
                    Return "Microsoft Sans Serif"
                Else : Return Key
                End If
            Else
                Dim value As String
                value = IMMSLanguageManager.MapSharedTranslator.Instance.GetValueFromHash(Key, Language)
                If (Nothing = value) Then
                    Throw New ApplicationException("Map Translation Key [" & Key & "] not found")
                Else
                    Return Trim(value)
                End If
            End If
        Catch e As Exception
            error_handler.HandleException(e, True)
            Return Key
        End Try

    End Function

    ''' <summary>
    ''' Takes its text from the main translation hash instead of the map translator; the extra Try
    ''' makes sure the key is returned if anything still escapes GetString.
    ''' </summary>
    Public Shared Function GetStringMapUsingMainBin(ByVal Key As String) As String
        Dim val As String

        Try
            val = GetString(Key)
        Catch ex As Exception
            val = Key
        End Try

        Return val

    End Function

    ''' <summary>
    ''' Loads the shared hash only once per process; later calls do nothing, even with a different
    ''' connection.
    ''' </summary>
    Public Shared Sub PopulateStringHash(ByRef conn As SqlConnection)
        If Not Singleton.SharedStringHash.Instance.IsPopulated Then
            Dim oCmd As New SqlCommand
            oCmd.CommandTimeout = IMMSCommandTimeout

            Dim dt As DataTable

            dt = New DataTable
            ' The procedure name is run as command text with the default command type, which SQL
            ' Server accepts because the name is the whole batch. The connection is opened if
            ' needed and left open for the caller to close.
            dt = DBGetDataTable(conn, oCmd, "spGet_Resources")

            Singleton.SharedStringHash.Instance.PopulateStringHash(dt)
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection only when it is Closed, binds the command to it and fills a new table.
    ''' The connection is not closed afterwards, so the caller owns its lifetime. The catalog
    ''' argument is not read.
    ''' </summary>
    Public Shared Function DBGetDataTable(ByRef conn As SqlConnection, ByRef cmd As SqlCommand, ByVal strSQL As String, Optional ByVal catalog As String = "I'm Not Used.") As DataTable
        Dim error_handler As New UnexpectedExceptionHandler("DBGetDataTable")
        Dim da As SqlDataAdapter

        Dim dt As New DataTable
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            cmd.CommandText = strSQL
            cmd.Connection = conn
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
            da = Nothing
        Catch ex As Exception
            ' Errors are rethrown unchanged, so handling is left to callers such as the next-index
            ' functions.
            Throw
        Finally
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Builds a time string and converts it to a DateTime by implicit conversion, then formats only
    ''' the AM/PM designator. For example "PM" becomes "12:00 PM" and then "PM" in the current
    ''' culture. Input that cannot be read as a time makes the conversion throw.
    ''' </summary>
    Public Shared Function FormatAMPMValue(ByVal strValue As String) As String
        Dim dtValue As New DateTime()
        dtValue = "12:00 " & strValue
        Dim retVal As String = dtValue.ToString("tt")
        Return retVal
    End Function


    ''' <summary>
    ''' Round-trips the text through the ASCII encoding; any character outside 7 bits comes back as
    ''' '?', so "Café" returns as "Caf?" and the comparison fails.
    ''' </summary>
    Shared Function IsASCII(ByVal strText As String) As Boolean

        ' Convert the string into ASCII bytes; characters outside 7 bits are replaced.
        Dim asciiBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(strText)

        ' Convert the bytes back into a string.
        Dim asciiString As String = System.Text.Encoding.ASCII.GetString(asciiBytes)

        ' Now check to see if any funny ASCII-izations occurred.
        If asciiString = strText Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Keeps the original name when it is pure ASCII and otherwise substitutes the caller's
    ''' fallback, e.g. a name with an accented letter yields SafeName.
    ''' </summary>
    Public Shared Function GetHardwareSafeName(ByVal Original As String, ByVal SafeName As String) As String
        If (IsASCII(Original)) Then
            Return Original
        Else
            Return SafeName
        End If
    End Function

    ''' <summary>
    ''' Tries three sources in order: the connection string already held in memory, Settings.xml in
    ''' the common application data folder, and Settings.xml in the program folder. The connection
    ''' is returned unopened, and the caller must open and dispose it. If none of the sources
    ''' exists, the result is Nothing.
    ''' </summary>
    Public Shared Function GetSqlConnection() As SqlClient.SqlConnection

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '               LAST CONNECTION STRING USED IN CURRENT SESSION'S MEMORY
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If (Not mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString = Nothing) Then
            ' A connection string already held in memory wins over any settings file on disk.
            Return New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
        End If

        ' If a file doesn't exist yet, don't puke...
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '               CSIDL_COMMON_APPDATA  SETTINGS.XML FILE
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If File.Exists(mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Settings.xml") Then

            Dim xti_path As String = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Settings.xml"
            Dim xs As XmlSerializer = New XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))

            ' Now deserialize the settings file into the ImmsSettings object
            If File.Exists(xti_path) = True Then
                Using xtr As FileStream = New FileStream(xti_path, FileMode.Open, FileAccess.Read)
                    Dim objImmsSettings As DraraRen.GlobalUtility.ImmsSettings
                    ' Deserialization is not wrapped in a Try, so a malformed settings file throws
                    ' to the caller.
                    objImmsSettings = CType(xs.Deserialize(xtr), DraraRen.GlobalUtility.ImmsSettings)

                    Return New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(objImmsSettings.SQLServerName, objImmsSettings.ActiveDatabaseName))
                End Using
            Else
                ' Reached only if the file disappears between the outer and inner existence
                ' checks; then fixed default server and database names are used.
                Dim sDB As String = "IMSData"
                Dim sServer As String = "(localhost)\IMMS"
                Return New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(sServer, sDB))
            End If

        ElseIf File.Exists(My.Application.Info.DirectoryPath + "\Settings.xml") Then
            Dim xti_path As String = My.Application.Info.DirectoryPath + "\Settings.xml"
            Dim xs As XmlSerializer = New XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))

            ' Now deserialize the settings file into the ImmsSettings object
            If File.Exists(xti_path) = True Then
                Using xtr As FileStream = New FileStream(xti_path, FileMode.Open, FileAccess.Read)
                    Dim objImmsSettings As DraraRen.GlobalUtility.ImmsSettings
                    objImmsSettings = CType(xs.Deserialize(xtr), DraraRen.GlobalUtility.ImmsSettings)

                    Return New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(objImmsSettings.SQLServerName, objImmsSettings.ActiveDatabaseName))
                End Using
            Else
                Dim sDB As String = "IMSData"
                Dim sServer As String = "(localhost)\IMMS"
                Return New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(sServer, sDB))
            End If

        End If

        'If no settings data exists yet, return null.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 when the procedure yields no rows, the first column of the last row plus one
    ''' otherwise, and 0 on any failure, so callers must treat 0 as an error. If GetSqlConnection
    ''' returns Nothing, the State check throws inside the Try and the result is 0.
    ''' </summary>
    Shared Function GetNextCusomManualIndex() As Integer
        Dim conn As SqlClient.SqlConnection = GetSqlConnection()

        Dim error_handler As New UnexpectedExceptionHandler("GetNextCusomManualIndex")
        Dim dt As New DataTable
        Dim cmd As New SqlCommand()
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmd.CommandTimeout = IMMSCommandTimeout
            cmd.CommandText = "spGet_CustomManualsCount"
            cmd.CommandType = CommandType.StoredProcedure
            ' DBGetDataTable assigns the same procedure name again, so the StoredProcedure command
            ' type set here is what makes it run as a procedure call.
            dt = DBGetDataTable(conn, cmd, cmd.CommandText)

            If (dt.Rows.Count() = 0) Then
                Return 1    ' If this is our first custom manual, Then set the id to 1
            End If

            Dim lastCustomManual As Integer = 0
            ' Each pass overwrites the value, so only the last row counts; a last row holding 5
            ' gives 6. A DBNull or non-numeric value fails the implicit conversion and ends in the
            ' Catch.
            For Each row As DataRow In dt.Rows()
                lastCustomManual = row(0)
                lastCustomManual += 1
            Next
            cmd.Dispose()
            Return lastCustomManual
        Catch ex As Exception
            error_handler.HandleException(ex, True)
            Return 0
        Finally
            ' The Finally also runs after the early Return 1, so the connection is disposed on
            ' every path.
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Follows the same rules as GetNextCusomManualIndex with spGet_SSGsCount: 1 for no rows, last
    ''' row's first column plus one, 0 on error.
    ''' </summary>
    Shared Function GetNextSSGIndex() As Integer
        Dim conn As SqlClient.SqlConnection = GetSqlConnection()

        Dim error_handler As New UnexpectedExceptionHandler("GetNextCusomManualIndex")
        Dim dt As New DataTable
        Dim cmd As New SqlCommand()
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmd.CommandTimeout = IMMSCommandTimeout
            cmd.CommandText = "spGet_SSGsCount"
            cmd.CommandType = CommandType.StoredProcedure
            dt = DBGetDataTable(conn, cmd, cmd.CommandText)

            If (dt.Rows.Count() = 0) Then
                Return 1    ' If this is our first SSG Then set the id to 1
            End If

            Dim lastSSG As Integer = 0
            For Each row As DataRow In dt.Rows()
                lastSSG = row(0)
                lastSSG += 1
            Next
            cmd.Dispose()
            Return lastSSG
        Catch ex As Exception
            error_handler.HandleException(ex, True)
            Return 0
        Finally
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same pattern with spGet_ProgramsCount; for example a last row of 12 yields 13, and a failure
    ''' yields 0.
    ''' </summary>
    Shared Function GetNextProgramIndex() As Integer
        Dim conn As SqlClient.SqlConnection = GetSqlConnection()

        Dim error_handler As New UnexpectedExceptionHandler("GetNextCusomManualIndex")
        Dim dt As New DataTable
        Dim cmd As New SqlCommand()
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            cmd.CommandTimeout = IMMSCommandTimeout
            cmd.CommandText = "spGet_ProgramsCount"
            cmd.CommandType = CommandType.StoredProcedure
            dt = DBGetDataTable(conn, cmd, cmd.CommandText)

            If (dt.Rows.Count() = 0) Then
                Return 1    ' If this is our first Program Then set the id to one
            End If

            Dim lastProgram As Integer = 0
            For Each row As DataRow In dt.Rows()
                lastProgram = row(0)
                lastProgram += 1
            Next
            cmd.Dispose()
            Return lastProgram
        Catch ex As Exception
            error_handler.HandleException(ex, True)
            Return 0
        Finally
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same pattern with spGet_StationsCount; no rows gives 1, and a connection or query failure
    ''' gives 0 after the handler runs.
    ''' </summary>
    Shared Function GetNextStationIndex() As Integer
        Dim conn As SqlClient.SqlConnection = GetSqlConnection()

        Dim error_handler As New UnexpectedExceptionHandler("GetNextCusomManualIndex")
        Dim dt As New DataTable
        Dim cmd As New SqlCommand()
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            'get station count using sp with cmd
            cmd.CommandTimeout = IMMSCommandTimeout
            cmd.CommandText = "spGet_StationsCount"
            cmd.CommandType = CommandType.StoredProcedure
            dt = DBGetDataTable(conn, cmd, cmd.CommandText)

            If (dt.Rows.Count() = 0) Then
                Return 1    ' If this is our first station, Then set the id to 1
            End If

            Dim lastStation As Integer = 0
            For Each row As DataRow In dt.Rows()
                lastStation = row(0)
                lastStation += 1
            Next
            cmd.Dispose()
            Return lastStation
        Catch ex As Exception
            error_handler.HandleException(ex, True)
            Return 0
        Finally
            If conn IsNot Nothing Then conn.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Maps each port from Comm_1 to Comm_16 to its translation key. Any other value, such as None,
    ''' falls through and returns String.Empty.
    ''' </summary>
    Public Shared Function GetComportLocalizedString(ByVal cpw As mdlShared.ComportEnumWrapper) As String
        Dim strReturnString As String = String.Empty
        If cpw.Value = mdlShared.CommPort_e.Comm_1 Then
            strReturnString = I18n.GetString("I18N_COM1_2166")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_2 Then
            strReturnString = I18n.GetString("I18N_COM2_2167")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_3 Then
            strReturnString = I18n.GetString("I18N_COM3_2168")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_4 Then
            strReturnString = I18n.GetString("I18N_COM4_2169")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_5 Then
            strReturnString = I18n.GetString("I18N_COM5_2170")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_6 Then
            strReturnString = I18n.GetString("I18N_COM6_2171")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_7 Then
            ' Returns at once instead of assigning, which gives the same result as the other
            ' branches.
            Return I18n.GetString("I18N_COM7_2172")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_8 Then
            strReturnString = I18n.GetString("I18N_COM8_2173")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_9 Then
            strReturnString = I18n.GetString("I18N_COM9_2174")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_10 Then
            strReturnString = I18n.GetString("I18N_COM10_2175")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_11 Then
            strReturnString = I18n.GetString("I18N_COM11_2176")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_12 Then
            strReturnString = I18n.GetString("I18N_COM12_2177")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_13 Then
            strReturnString = I18n.GetString("I18N_COM13_2178")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_14 Then
            strReturnString = I18n.GetString("I18N_COM14_2179")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_15 Then
            strReturnString = I18n.GetString("I18N_COM15_2180")
        ElseIf cpw.Value = mdlShared.CommPort_e.Comm_16 Then
            strReturnString = I18n.GetString("I18N_COM16_2181")
        End If

        Return strReturnString
    End Function

    ''' <summary>
    ''' Turns "COM3" into "Comm_3" with a case-insensitive replace, so "com3" works too, then parses
    ''' that text as an enum name. Empty input, text without COM, or text that is not an exact
    ''' member name such as "COM3 (USB)" gives None.
    ''' </summary>
    Public Shared Function GetComportEnumValue(ByVal strSelected As String) As mdlShared.ComportEnumWrapper
        Dim retEnum As New mdlShared.ComportEnumWrapper
        If Len(strSelected) > 0 Then
            If (InStr(strSelected, "COM", vbTextCompare) > 0) Then
                Dim strComport As String = CType(strSelected.Clone, String)
                strComport = Replace(strComport, "COM", "Comm_", , , vbTextCompare)
                Try
                    ' The parsed enum goes through CInt and is converted back to the enum type on
                    ' assignment.
                    Dim parsedPort As mdlShared.CommPort_e = CInt([Enum].Parse(GetType(mdlShared.CommPort_e), strComport))
                    retEnum.Value = parsedPort
                Catch ex As Exception
                    retEnum.Value = mdlShared.CommPort_e.None
                End Try
            Else
                retEnum.Value = mdlShared.CommPort_e.None
            End If
        Else
            retEnum.Value = mdlShared.CommPort_e.None
        End If

        Return retEnum
    End Function

    ''' <summary>
    ''' Returns Regular for anything it cannot match, including unknown keys.
    ''' </summary>
    Public Shared Function GetFontStyle(ByVal key As String) As System.Drawing.FontStyle
        ' If the translation table isn't populated, just return whatever was 
        ' found in the resource bundle.
        '
        If (Not Singleton.SharedStringHash.Instance.IsPopulated) Then
            ' Without translations, the style is chosen by comparing the key name itself
            ' case-insensitively.
            If String.Compare(key, "FNT_STYLE_BOLD", True) = 0 Then
                Return System.Drawing.FontStyle.Bold
            ElseIf String.Compare(key, "FNT_STYLE_ITALIC", True) = 0 Then
                Return System.Drawing.FontStyle.Italic
            ElseIf String.Compare(key, "FNT_STYLE_REGULAR", True) = 0 Then
                Return System.Drawing.FontStyle.Regular
            Else
                Return System.Drawing.FontStyle.Regular
            End If
        End If

        ' With translations, the key's translated text is compared with the translated style
        ' names. Bold is tested first, so if two styles share a translation, Bold wins.
        Dim fs As String = GetString(key)
        If (fs = GetString("FNT_STYLE_BOLD")) Then
            Return System.Drawing.FontStyle.Bold
        ElseIf (fs = GetString("FNT_STYLE_ITALIC")) Then
            Return System.Drawing.FontStyle.Italic
        ElseIf (fs = GetString("FNT_STYLE_REGULAR")) Then
            Return System.Drawing.FontStyle.Regular
        End If
        ' Somehow nothing was found in the resource bundle, so just return Regular.
        '
        Return System.Drawing.FontStyle.Regular
    End Function

    ''' <summary>
    ''' The exact "en-US" test must come before the "en-*" pattern, or US English would get the
    ''' general Latin collation. Unlisted cultures such as "ja-JP" fall back to Latin1_General_BIN,
    ''' and a Nothing culture throws on Equals.
    ''' </summary>
    Public Shared Function GetMSSQLCollationForCulture(ByVal culture As String) As String
        If (culture.Equals("en-US")) Then
            Return "SQL_Latin1_General_CP1_CI_AS"
        ElseIf (culture Like "en-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (culture Like "es-*") Then
            Return "Modern_Spanish_CI_AS"
        ElseIf (culture Like "ko-*") Then
            Return "Korean_Wansung_CI_AS"
        ElseIf (culture Like "zh-*") Then
            Return "Chinese_PRC_CI_AS"
        ElseIf (culture Like "it-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (culture Like "de-*") Then
            Return "Latin1_General_CI_AS"
        ElseIf (culture Like "fr-*") Then
            Return "French_CI_AS"
        End If


        ' The fallback is a binary collation, so comparisons under it are case- and
        ' accent-sensitive, unlike the CI_AS collations above.
        Return "Latin1_General_BIN"
    End Function
End Class
