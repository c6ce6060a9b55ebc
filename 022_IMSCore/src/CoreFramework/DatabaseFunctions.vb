' Creates, copies, attaches and saves SQL Server databases for an IMMSSystem, and keeps
' ImmsSettings and the system's DatabasePath pointing at the chosen database. CreateSQLDB and
' CopySQLDB both ask DBCreation.DoesSQLDBExist about the target name first and then branch on the
' answer. They either build a new database (empty or copied from a backup), attach .mdf/.ldf files
' found in the Data folder, or switch to a database that is already online. Each successful branch
' sets ActiveDatabaseName, ActiveDatabasePath and priam.DatabasePath together, so all three name
' the same database. SaveSQLDB writes the system to the database named by ActiveDatabasePath and
' only then calls SaveSettingsXML, which persists the settings to Settings.xml. Failures mostly
' come back as False or an empty table rather than as exceptions.
Option Strict On
Option Explicit On

Imports DraraRen.GlobalUtility
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlShared
Imports L337Toolkit
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.xml.serialization
Imports System.IO
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Net.Sockets
Imports SMLinkManager
Imports IMSCore.IMMSSQLDBAccess

Imports DraraRen.clsDBStreamer

Namespace CoreFramework
Public Module DatabaseFunctions
    Private lock_object As New Object()

    Public Enum ExistingDBFoundOptions
        Cancel
        OpenExisting
        ReplaceExisting
        CreateNewDB
    End Enum

    Public Delegate Function OpenDBDelegate(ByVal dbPath As String) As Boolean

    ''' <summary>
    ''' Serializes the settings to Settings.xml in the common application data folder after
    ''' refreshing several fields from priam and ApplicationFeaturesManager. Any failure goes to
    ''' UnexpectedExceptionHandler instead of reaching the caller.
    ''' </summary>
    Public Sub SaveSettingsXML(ByRef settingsObj As ImmsSettings, ByRef priam As IMMSSystem)

        Dim writer As XmlSerializer
        Try
            writer = New XmlSerializer(GetType(ImmsSettings))
            Try
                ' Derives the name from the path, so ...\Data\Farm1.mdf gives "Farm1". A failure
                ' here, for example from a malformed path, is ignored and the old name is kept.
                settingsObj.ActiveDatabaseName = System.IO.Path.GetFileNameWithoutExtension(settingsObj.ActiveDatabasePath)
            Catch ex As Exception
            End Try
            ' FileMode.Create truncates an existing Settings.xml, so the file always holds only
            ' the latest serialization.
            Using xmlStream As New FileStream(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml", FileMode.Create, FileAccess.Write)
                ' These values are copied in just before serializing so that the file reflects the
                ' live system and feature settings rather than whatever was loaded earlier.
                settingsObj.SyncIntervalFactor = priam.SyncIntervalFactor
                settingsObj.ControllerAddress = priam.ACCHardwireTestAddress
                settingsObj.ACCFlowDetailDays = ApplicationFeaturesManager.ACCFlowDetailDays
                settingsObj.GraphicsEnabled = ApplicationFeaturesManager.GraphicsEnabled
                writer.Serialize(xmlStream, settingsObj)
                xmlStream.Flush()
                xmlStream.Close()

            End Using
        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("IMSCore.Module1")
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Function SaveSQLDB(ByRef settingsObj As ImmsSettings, ByRef priam As IMMSSystem) As Boolean
        Try
            Dim dbName As String = System.IO.Path.GetFileNameWithoutExtension(settingsObj.ActiveDatabasePath)
            ' The catalog is the file name of ActiveDatabasePath without its extension, so the
            ' path ...\Data\Farm1.mdf writes to the database Farm1.
            Using dbConnection As New SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source =" & settingsObj.SQLServerName & "; Integrated Security=true; Pooling='true'; Initial Catalog=" & dbName))
                ' The connection is handed over as created here, and this method never opens it.
                ' WriteToDB catches its own errors and reports a failed write as False.
                If Not priam.WriteToDB(dbConnection) Then Return False
                ' Settings are written only after WriteToDB reports success, so a failed
                ' database write leaves Settings.xml as it was.
                SaveSettingsXML(settingsObj, priam)

            End Using

            ' SaveSettingsXML handles its own exceptions, so True here means the database write
            ' succeeded; it does not show that Settings.xml was written.
            Return True
        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("Module1")
            handler.HandleException(ex, True)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Lists the databases on serverName by running sp_helpdb against master with Windows
    ''' authentication. It returns one row per database as a DataTable.
    ''' </summary>
    Public Function GetDatabasesOnServer(ByVal serverName As String) As DataTable
        Try
            Dim connString As String = ApplicationFeaturesManager.ConvertConnString("Data Source =" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master")
            Using conn As New SqlConnection(connString)
                ' A freshly constructed SqlConnection is closed, so Open always runs here.
                If (conn.State <> ConnectionState.Open) Then
                    conn.Open()


                End If

                Dim da As SqlDataAdapter
                Dim sql As String = "exec sp_helpdb"
                da = New SqlDataAdapter(sql, conn)
                Dim dt As New DataTable
                da.Fill(dt)
                da.Dispose()
                Return dt
            End Using
        Catch ex As Exception
            ' Any failure, such as an unreachable server, yields an empty table, which callers
            ' cannot tell apart from a server with no databases.
            Return New DataTable
        End Try

    End Function

    ''' <summary>
    ''' What happens depends on what DoesSQLDBExist reports for dbName: copy through a backup,
    ''' attach detached files, or switch to an existing online database. Returns False on
    ''' UnknownError, a failed backup, copy or attach, or any exception.
    ''' </summary>
    Public Function CopySQLDB(ByRef dbName As String, ByVal curDBName As String, ByRef settingsObj As ImmsSettings, ByRef priam As IMMSSystem, _
                              ByVal blnSaveAll As Boolean) As Boolean
        ' Holds the .mdf and .ldf paths handed to AttachDB in the DataFileExist branch.
        Dim attachFiles As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        Try
            Dim serverName As String = settingsObj.SQLServerName
            Dim activeDBName As String = settingsObj.ActiveDatabaseName
            ' Built from ApplicationFeaturesManager.DataSource, while DoesSQLDBExist and the SMO
            ' tools below are given settingsObj.SQLServerName.
            Dim connString As String = ApplicationFeaturesManager.GetConnString(ApplicationFeaturesManager.DataSource, "master")
            Using masterConn As New SqlConnection(connString)
                Dim dbFolder As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"
                Dim dbCreate As New DBCreation(connString)
                masterConn.Close()
                ' Every branch that switches databases assumes the files live in the Data folder
                ' and are named after dbName.
                Dim existDB As SQLMOTools.SMODeclarations.DBExistsEnum = dbCreate.DoesSQLDBExist(dbName, serverName)
                Select Case existDB
                    Case SQLMOTools.SMODeclarations.DBExistsEnum.DoesNotExist
                        Dim bkupName As String
                        Dim featureTools As New SQLMOTools.SQLSMOFramework(settingsObj.SQLServerName)
                        ' The backup file has a fixed name and is deleted first, so each copy
                        ' starts from a fresh backup of curDBName rather than appending to an
                        ' older one.
                        bkupName = "dbCopy.bak"
                        Dim bkupPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & bkupName
                        If (System.IO.File.Exists(bkupPath)) Then
                            System.IO.File.Delete(bkupPath)
                        End If
                        ' The backup must succeed before CopyDatabase runs, because the copy
                        ' restores from bkupPath into the new name. Either failure returns False
                        ' and leaves the settings unchanged.
                        If Not featureTools.BackupDatabase(curDBName, bkupPath) Then Return False
                        If Not featureTools.CopyDatabase(curDBName, dbName, bkupPath) Then Return False
                        'Set directory
                        settingsObj.ActiveDatabasePath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".mdf"
                        ' The settings and priam are updated only after both SMO steps have
                        ' succeeded.
                        settingsObj.ActiveDatabaseName = dbName
                        priam.DatabasePath = settingsObj.ActiveDatabasePath
                        Return True
                    ' The database is not online, but its data file is present. Both files are
                    ' expected as Data\<dbName>.mdf and Data\<dbName>.ldf, so for "Farm1" the
                    ' paths are Data\Farm1.mdf and Data\Farm1.ldf.
                    Case SQLMOTools.SMODeclarations.DBExistsEnum.DataFileExist
                        Dim sMDFFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".mdf"
                        Dim sLDFFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".ldf"
                        attachFiles.Add(sMDFFile)
                        attachFiles.Add(sLDFFile)


                        Dim featureTools As New SQLMOTools.SQLSMOFramework(serverName)
                        If featureTools.AttachDB(dbName, attachFiles) Then
                            settingsObj.ActiveDatabaseName = dbName
                            settingsObj.ActiveDatabasePath = dbFolder & "\" & dbName & ".mdf"
                            priam.DatabasePath = settingsObj.ActiveDatabasePath
                            Return True
                        Else
                            Return False
                        End If

                    ' The database is already online, so nothing is created or attached; only the
                    ' active database is switched.
                    Case SQLMOTools.SMODeclarations.DBExistsEnum.Exists
                        settingsObj.ActiveDatabaseName = dbName
                        settingsObj.ActiveDatabasePath = dbFolder & "\" & dbName & ".mdf"
                        priam.DatabasePath = settingsObj.ActiveDatabasePath
                        Return True

                    Case SQLMOTools.SMODeclarations.DBExistsEnum.ServerError
                        Return False

                    ' Any other result leaves the Select without returning and reaches the Return
                    ' True below.
                    Case Else

                End Select
            End Using
            ' Reached only for a DoesSQLDBExist result that no case above returns on, because
            ' every handled case returns inside the Select.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Makes dbName the active database. It creates the database if it is absent, attaches its
    ''' files if only they exist, or switches to it if it is online. When a new database is created,
    ''' blnSaveAll chooses between saving the whole current system into it or resetting priam to a
    ''' blank system first.
    ''' </summary>
    Public Function CreateSQLDB(ByRef dbName As String, ByRef settingsObj As ImmsSettings, ByRef priam As IMMSSystem, ByVal blnSaveAll As Boolean) As Boolean
        Dim attachFiles As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        Try
            Dim serverName As String = settingsObj.SQLServerName
            Dim activeDBName As String = settingsObj.ActiveDatabaseName
            Using masterConn As New SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source =" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master"))
                Dim dbFolder As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"
                Dim dbCreate As New DBCreation(ApplicationFeaturesManager.ConvertConnString("Data Source =" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master"))
                ' The same classification as in CopySQLDB. Here the DoesNotExist branch creates an
                ' empty database instead of copying one.
                Dim existDB As SQLMOTools.SMODeclarations.DBExistsEnum = dbCreate.DoesSQLDBExist(dbName, serverName)
                Select Case existDB
                    Case SQLMOTools.SMODeclarations.DBExistsEnum.DoesNotExist
                        If dbCreate.CreateDB(dbFolder, dbName) Then
                            ' NewMDFPath comes from CreateDB, so the settings point at wherever it
                            ' actually put the data file.
                            settingsObj.ActiveDatabasePath = dbCreate.NewMDFPath
                            settingsObj.ActiveDatabaseName = dbName
                            priam.DatabasePath = dbCreate.NewMDFPath
                            Try
                                masterConn.Close()
                            Catch ex As Exception
                            End Try
                            ' This connects to the new database itself, not master. It is handed
                            ' to SaveDataToEmptySQLDB without being opened here.
                            Using conn As New SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source =" & serverName & "; Integrated Security=true; Pooling='true'; Initial Catalog=" & dbName))
                                If Not IO.Directory.Exists(dbFolder) Then
                                    IO.Directory.CreateDirectory(dbFolder)
                                End If
                                ' With blnSaveAll the whole in-memory system is copied into the
                                ' new database. The path is then set to Data\<dbName>.mdf,
                                ' replacing the NewMDFPath value set above.
                                If (blnSaveAll) Then
                                    IMMSSQL2005DBAccess.SaveDataToEmptySQLDB(conn, priam)
                                    settingsObj.ActiveDatabaseName = dbName
                                    settingsObj.ActiveDatabasePath = dbFolder & "\" & dbName & ".mdf"
                                    priam.DatabasePath = settingsObj.ActiveDatabasePath
                                Else
                                    ' Without blnSaveAll, the caller's priam is reset in place
                                    ' before saving, so after this call the application holds an
                                    ' empty system named dbName. It has no sites, notes or
                                    ' non-water windows, no comm ports, a daily sync at 12:00 AM,
                                    ' empty specialist details and empty comm reports.
                                    priam.SystemSites.Clear()
                                    priam.NonWaterWindows.Clear()
                                    priam.NotesList.Clear()
                                    priam.ACCHardwirePort = CommPort_e.NONE
                                    priam.ModemPort = CommPort_e.NONE
                                    priam.CCCPort = CommPort_e.NONE
                                    priam.SyncInterval = SyncInterval_e.daily
                                    priam.SyncStartTime = "12:00 AM"
                                    priam.SpecialistAccount = ""
                                    priam.SpecialistAddress = ""
                                    priam.SpecialistEMail = ""
                                    priam.SpecialistFax = ""
                                    priam.SpecialistName = ""
                                    priam.SpecialistPhone = ""
                                    priam.AlarmSyncInterval = AlarmSyncInterval_e.UseAutoSync
                                    priam.LastCommReport = Nothing
                                    priam.MixedCommCommReports = New CommTransmissionReports
                                    priam.LegacyCommReports = New CommTransmissionReports
                                    priam.ACCCommReports = New CommTransmissionReports
                                    ' The reset system takes the database name as its own, so a
                                    ' database created as "Farm2" starts with SystemName "Farm2".
                                    priam.SystemName = dbName
                                    IMMSSQL2005DBAccess.SaveDataToEmptySQLDB(conn, priam)
                                End If

                                ' True follows the save unconditionally in both paths. Only an
                                ' exception, caught at the end, turns this branch into False.
                                Return True
                            End Using
                        Else
                            Return False
                        End If
                    ' This branch behaves exactly as in CopySQLDB. The attach must succeed before
                    ' any settings change.
                    Case SQLMOTools.SMODeclarations.DBExistsEnum.DataFileExist


                        Dim sMDFFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".mdf"
                        Dim sLDFFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".ldf"
                        attachFiles.Add(sMDFFile)
                        attachFiles.Add(sLDFFile)


                        Dim featureTools As New SQLMOTools.SQLSMOFramework(serverName)
                        If featureTools.AttachDB(dbName, attachFiles) Then
                            settingsObj.ActiveDatabaseName = dbName
                            settingsObj.ActiveDatabasePath = dbFolder & "\" & dbName & ".mdf"
                            priam.DatabasePath = settingsObj.ActiveDatabasePath
                            Return True
                        Else
                            Return False
                        End If

                    Case SQLMOTools.SMODeclarations.DBExistsEnum.Exists
                        'Set directory
                        settingsObj.ActiveDatabaseName = dbName
                        settingsObj.ActiveDatabasePath = dbFolder & "\" & dbName & ".mdf"
                        priam.DatabasePath = settingsObj.ActiveDatabasePath
                        Return True

                    Case SQLMOTools.SMODeclarations.DBExistsEnum.ServerError
                        Return False

                    ' An unlisted result falls through to the Return True below without changing
                    ' any settings.
                    Case Else

                End Select
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Accepts a name only if it is non-empty, does not start with a character IsNumeric accepts,
    ''' and contains only hyphens, ASCII digits, ASCII letters, underscores or character 127. For
    ''' example, "Farm_1" and "North-Field" pass, while "1Farm", "My Farm" and "Farm.db" fail.
    ''' </summary>
    Public Function IsDatabaseNameValid(ByVal strName As String) As Boolean
        Dim strCurChar As Char


        ' If an exception occurs, the Catch falls off the end of the function without a Return, so
        ' the result is the Boolean default, False.
        Try
            ' Len returns 0 for Nothing as well as for "", so both are rejected here.
            If Len(strName) > 0 Then
                ' Only the first character is tested, so digits are allowed anywhere after it, as
                ' in "Farm1".
                If Not IsNumeric(strName.Chars(0)) Then
                    For Each strCurChar In strName
                        ' A space, code 32, would also fail the range test below. This check
                        ' rejects it early.
                        If Asc(strCurChar) = 32 Then 'Flunk if we find a space
                            Return False
                        End If

                        ' The accepted codes are 45 (-), 48-57 (0-9), 65-90 (A-Z), 95 (_), 97-122
                        ' (a-z) and 127. Anything else, including '.', '\' and characters outside
                        ' ASCII, returns False at the first occurrence.
                        If Asc(strCurChar) = 45 Or _
                           (Asc(strCurChar) >= 48 And _
                           Asc(strCurChar) <= 57) Or _
                           (Asc(strCurChar) >= 65 And _
                           Asc(strCurChar) <= 90) Or _
                           Asc(strCurChar) = 95 Or _
                           (Asc(strCurChar) >= 97 And _
                           Asc(strCurChar) <= 122) Or _
                           Asc(strCurChar) = 127 Then
                            'They're safe
                        Else
                            'Flunk characters we don't accept
                            Return False
                        End If
                    Next
                Else
                    Return False
                End If
            Else
                Return False
            End If
            ' Reached only when every character passed the loop.
            Return True
        Catch ex As Exception
        End Try
    End Function

End Module
End Namespace
