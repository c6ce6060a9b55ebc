' Moves an installation's data out of the program folder, or out of its per-user VirtualStore
' copy, into a shared application data folder, and points the SQL Server databases at the moved
' files. MoveDataFiles runs only while the shared folder has no Settings.xml. In that case it
' rewrites the settings there, copies logs, MapIni.xml and Reports, moves SupportRequests, picks a
' SQL Server, detaches databases, moves the Data files and reattaches the active database. Most
' steps have their own Try, so a failing step is logged or reported and the next step still runs.
' Option Compare Text makes the string comparisons in this file ignore case.
Option Compare Text

Imports L337Toolkit
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System.IO
Imports SQLMOTools
Imports DraraRen.GlobalUtility
Imports IMSCore.IMMSSQLDBAccess
Imports GenericCommManager.mdlApplicationFeatures
Imports App.Irrigation

Partial Public Class frmMainGUI

    ''' <summary>
    ''' Moves per-install data into the shared application data folder. It also detaches the
    ''' user databases whose files lie in the install's Data folder, moves their files and
    ''' reattaches the active database. Progress steps run from 10 to 100.
    ''' </summary>
    Public Sub MoveDataFiles()
        ' Exceptions that no inner block catches end the migration at that point and go to the
        ' handler at the bottom. This includes a failed DetachDB, which skips the file moves and
        ' the final attach.
        Try
            ' Builds the shared folder tree level by level, down to Data\Bak, before anything is
            ' copied into it. The Maps and Bak moves below target subfolders of Data.
            If (System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                           "\Fenlazo Industries\IMMS")) = False Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                                   "\Fenlazo Industries\IMMS")
            End If
            If (System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                          "\Fenlazo Industries\IMMS\Data")) = False Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                                  "\Fenlazo Industries\IMMS\Data")
            End If
            If (System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                          "\Fenlazo Industries\IMMS\Data\Bak")) = False Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                                  "\Fenlazo Industries\IMMS\Data\Bak")
            End If
            ' Settings.xml is written to the shared folder only when the source folder had one. An
            ' install without a Settings.xml therefore goes through the whole migration again on
            ' every call.
            If (System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml")) = False Then
                ' The log opens in append mode, so repeated runs add to one file. AutoFlush puts
                ' each line on disk at once, so lines written before a later failure are kept.
                Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\MoveData.log", True)
                    writer.AutoFlush = True
                    ' These defaults are used when no old Settings.xml is found; otherwise they
                    ' are replaced by the values read from it.
                    Dim currentServer As String = StartupModule.GetSqlServerSetting()
                    Dim currentDB As String = "IMSData"
                    Dim myOSDescription As OperatingSystem = Environment.OSVersion
                    Dim appDirectory As String
                    ' On Vista and later, Program Files writes by a process without elevation can
                    ' be redirected into the user's VirtualStore, so that copy is used when the
                    ' folder exists. The admin check is only logged and does not change which
                    ' folder is used.
                    If (WindowsSecurity.IsVistaOrLater()) Then
                        WriteLogLine("VistaOrHigher = True", writer)
                        If (CheckSecurityAccess() = False) Then
                            WriteLogLine("IsAdmin = false", writer)

                        Else
                            WriteLogLine("IsAdmin = true ", writer)

                        End If
                        appDirectory = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) &
                                                                               "\Virtualstore\Program files\IMMS 2"
                        If System.IO.Directory.Exists(appDirectory) = False Then
                            appDirectory = Application.StartupPath
                        End If
                        ' Log writes throughout are wrapped in their own Try so that a logging
                        ' failure never stops a copy or move step.
                        Try
                            WriteLogLine("OSVersion --> " & myOSDescription.VersionString, writer)
                            WriteLogLine("App Directory --> " & appDirectory & " - exists = " & Directory.Exists(appDirectory), writer)


                        Catch ex As Exception
                        End Try
                    Else
                        WriteLogLine("IsVistaOrHigher = false ", writer)
                        appDirectory = Application.StartupPath
                    End If
                    If (System.IO.File.Exists(appDirectory & "\Settings.xml") = True) Then
                        Try
                            WriteLogLine("Settings.xml file found -> " & appDirectory & "\Settings.xml", writer)
                        Catch ex As Exception
                        End Try
                        ' The old settings supply the server and active database names.
                        ' ActiveDatabasePath is then pointed at the .mdf that the later steps
                        ' place in the shared Data folder. For example, ActiveDatabaseName "Farm1"
                        ' gives <shared>\Data\Farm1.mdf.
                        Dim xmlSerialized As XmlSerializer = New XmlSerializer(GetType(ImmsSettings))
                        Dim settings As ImmsSettings
                        ' The Using closes the source file before the delete further down tries to
                        ' remove it.
                        Using fsReader As FileStream = New FileStream(appDirectory & "\Settings.xml", FileMode.Open, FileAccess.Read)
                            settings = CType(xmlSerialized.Deserialize(fsReader), ImmsSettings)
                            currentServer = settings.SQLServerName
                            currentDB = settings.ActiveDatabaseName
                        End Using
                        settings.ActiveDatabasePath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & settings.ActiveDatabaseName & ".mdf"
                        WriteLogLine("Settings -> " & settings.ActiveDatabasePath, writer)
                        ' FileMode.Create overwrites any file already there. Once this write
                        ' succeeds, later calls skip the whole migration.
                        Using fsWriter As FileStream = New FileStream(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml", FileMode.Create, FileAccess.Write)
                            xmlSerialized.Serialize(fsWriter, settings)
                        End Using
                        Try
                            ' A failed delete is reported, but the migration continues. The new
                            ' shared Settings.xml already exists, so the gate still holds on the
                            ' next call.
                            File.Delete(appDirectory & "\Settings.xml")
                        Catch ex As Exception
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                            ueh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            WriteLogLine("Settings.xml does not exists -> " & appDirectory & "\Settings.xml", writer)
                        Catch ex As Exception
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                            ueh.HandleException(ex, True)
                        End Try
                    End If
                    Try
                        ' All subfolders are searched, and each log is copied, not moved, into the
                        ' root of the shared folder by file name alone. If GetFiles throws, for
                        ' example on a missing folder, no logs are copied and the progress step at
                        ' 10 is skipped.
                        Dim logsCollection As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(appDirectory, FileIO.SearchOption.SearchAllSubDirectories, "*.log")
                        ShowSegmentMessage("<Logs>")
                        ' Progress 10 is reported even when no log files were found.
                        UpdateProgress(10)
                        If logsCollection.Count > 0 Then
                            Try
                                WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving all log files", writer)
                            Catch ex As Exception
                            End Try
                            For Each logFile As String In logsCollection
                                ' Example: <appDirectory>\Logs\a.log becomes <shared>\a.log. A
                                ' second a.log from another subfolder is skipped because the first
                                ' one now exists.
                                Dim targetFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\" & Path.GetFileName(logFile)
                                Try
                                    If File.Exists(targetFilePath) = False Then
                                        Try
                                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Copying file -> " & targetFilePath, writer)
                                        Catch ex As Exception
                                        End Try
                                        ' The existence check above means an existing target is
                                        ' never overwritten, despite the overwrite flag.
                                        File.Copy(logFile, targetFilePath, True)
                                    End If
                                Catch ex As Exception
                                    Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                                    ueh.HandleException(ex, True)
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                        ueh.HandleException(ex, True)
                    End Try

                    ' MapIni.xml is copied only when the shared folder lacks one; the source file
                    ' stays where it is.
                    If (System.IO.File.Exists(appDirectory & "\MapIni.xml")) = True Then
                        Dim targetFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\MapIni.xml"
                        Try
                            If File.Exists(targetFilePath) = False Then
                                Try
                                    WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Copying file -> " & targetFilePath, writer)
                                Catch ex As Exception
                                End Try
                                File.Copy((appDirectory & "\MapIni.xml"), targetFilePath, True)
                            End If
                        Catch ex As Exception
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                            ueh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - MapIni.xml file doesn't exists -> " & appDirectory & "\MapIni.xml", writer)
                        Catch ex As Exception
                        End Try
                    End If


                    ' Reports is copied and the source stays in place, unlike SupportRequests
                    ' below, which is moved. Progress 20 appears only when the folder exists.
                    If Directory.Exists(appDirectory & "\Reports") Then
                        Try
                            Try
                                ShowSegmentMessage("<Reports>")
                                UpdateProgress(20)
                                WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving 'Reports' folder", writer)
                            Catch ex As Exception
                            End Try
                            My.Computer.FileSystem.CopyDirectory(appDirectory & "\Reports", ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports")
                        Catch ex As Exception
                            ' A failed copy is reported and the remaining steps still run.
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                            ueh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - 'Reports' folder doesn't exists -> " & appDirectory & "\Reports", writer)
                        Catch ex As Exception
                        End Try
                    End If
                    ' MoveDirectory removes the source folder, so the support requests exist only
                    ' in the shared folder afterwards. Progress 30 appears only when the folder
                    ' exists.
                    If Directory.Exists(appDirectory & "\SupportRequests") Then
                        Try
                            Try
                                ShowSegmentMessage("<SupportRequests>")
                                UpdateProgress(30)
                                WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving 'SupportRequests' folder", writer)
                            Catch ex As Exception
                            End Try
                            My.Computer.FileSystem.MoveDirectory(appDirectory & "\SupportRequests", ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests")
                        Catch ex As Exception
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                            ueh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - 'SupportRequests' folder doesn't exists -> " & appDirectory & "\SupportRequests", writer)
                        Catch ex As Exception
                        End Try
                    End If

                    ' With no server from the settings or the startup setting, a local named
                    ' instance is assumed.
                    If Len(currentServer) = 0 Then currentServer = "(local)\IMMS"
                    Try
                        WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Changing the path back to --> " & Application.StartupPath, writer)
                    Catch ex As Exception
                    End Try
                    ' From here on, database files are looked for under the program's own folder.
                    ' The VirtualStore copy used above for settings, logs, MapIni.xml, Reports and
                    ' SupportRequests is no longer searched.
                    appDirectory = Application.StartupPath
                    Dim smoFramework As SQLSMOFramework = Nothing
                    Try
                        Dim sourceServers As Collections.Generic.List(Of String)
                        Dim sourceServer As String
                        Dim collectionContainSourceServer As Boolean
                        Dim sourceInstance As String
                        Dim sourceServerParts() As String
                        ShowSegmentMessage("<Listing SQL Servers>")
                        Try
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Listing SQL Servers", writer)
                        Catch ex As Exception
                        End Try

                        ' When the list is empty, currentServer keeps its value and is used as is.
                        sourceServers = SQLSMOFramework.ListServers()
                        If sourceServers.Count > 0 Then
                            collectionContainSourceServer = False
                            Try
                                ' The instance name is the part after the backslash; for example
                                ' "(local)\IMMS" gives "IMMS". A server without a backslash leaves
                                ' sourceInstance empty, so nothing can match and the first listed
                                ' server is used.
                                If InStr(currentServer, "\") > 0 Then
                                    sourceServerParts = Split(currentServer, "\")
                                    sourceInstance = sourceServerParts(1)
                                End If


                            Catch ex As Exception
                                Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                                ueh.HandleException(ex, True)
                            End Try
                            Try
                                For Each sourceServer In sourceServers
                                    ' Servers are matched by instance name only, ignoring the
                                    ' machine part, so "PC01\IMMS" matches "(local)\IMMS". Listed
                                    ' servers without an instance are skipped.
                                    If InStr(sourceServer, "\") > 0 Then
                                        sourceServerParts = Split(sourceServer, "\")
                                        Dim instance As String = sourceServerParts(1)
                                        If Len(sourceInstance) > 0 Then
                                            If String.Compare(sourceInstance, instance, True) = 0 Then
                                                collectionContainSourceServer = True
                                            End If
                                        End If
                                    End If
                                Next
                            Catch ex As Exception
                                Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                                ueh.HandleException(ex, True)
                            End Try
                            ' On a match, currentServer is kept exactly as read, not replaced by
                            ' the listed name. Without a match, the first listed server is used.
                            If collectionContainSourceServer = False Then
                                currentServer = sourceServers.Item(0)
                                ShowSegmentMessage("<SQL Server set to '" & currentServer & "'>")
                                Try
                                    WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - SQL Server set to '" & currentServer & "'", writer)
                                Catch ex As Exception
                                End Try
                            Else
                                ShowSegmentMessage("<SQL Server found '" & currentServer & "'>")
                                Try
                                    ' This log line has no " - " separator after the timestamp,
                                    ' unlike the other lines.
                                    WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & "SQL Server found '" & currentServer & "'", writer)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        ' If listing the servers or creating this object throws, smoFramework
                        ' stays Nothing and the whole database phase below is skipped.
                        smoFramework = New SQLSMOFramework(currentServer)
                    Catch ex As Exception
                        Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                        ueh.HandleException(ex, True)
                    End Try
                    ' A reachable master database serves as a connection check. Without it, no
                    ' database is detached, no Data file is moved and nothing is attached, so the
                    ' files stay where they were.
                    If smoFramework IsNot Nothing AndAlso smoFramework.DatabaseExists("master") Then
                        Try
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Detaching active database '" & currentDB & "'", writer)
                        Catch ex As Exception
                        End Try
                        ShowSegmentMessage("<Detaching Databases>")
                        UpdateProgress(50)
                        ' The active database is detached by its name alone, whatever folder its
                        ' files are in. It must be detached before its .mdf and .ldf can be moved.
                        If smoFramework.DatabaseExists(currentDB) Then IMMSSQL2005DBAccess.DetachDB(currentDB, currentServer)

                        ' The other user databases are detached next. Their files are among those
                        ' moved below, and they are not attached again in this method.
                        Dim allDbs As Collections.Generic.List(Of String) = smoFramework.GetDatabaseNames
                        If allDbs.Count > 0 Then
                            For Each thisDb As String In allDbs
                                ' System databases stay attached, and so does any database
                                ' whose .mdf is not in the install's Data folder, such as
                                ' another application's: only files from there are moved
                                ' below. The names are compared without regard to case.
                                If String.Compare(thisDb, "master", True) <> 0 And _
                                    String.Compare(thisDb, "model", True) <> 0 And _
                                    String.Compare(thisDb, "msdb", True) <> 0 And _
                                    String.Compare(thisDb, "tempdb", True) <> 0 And _
                                    File.Exists(appDirectory & "\Data\" & thisDb & ".mdf") Then
                                    Try
                                        WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Detaching database '" & thisDb & "'", writer)
                                    Catch ex As Exception
                                    End Try
                                    IMMSSQL2005DBAccess.DetachDB(thisDb, currentServer)
                                End If

                            Next
                        End If


                        Try
                            ' Maps and Bak are moved before the recursive database file
                            ' search. This way their files travel with their folders instead
                            ' of being flattened into Data. Errors in these two moves are
                            ' reported.
                            If Directory.Exists(appDirectory & "\Data\Maps") Then
                                Try
                                    ShowSegmentMessage("<Maps>")
                                    ' Progress 60 appears only when a Maps folder exists.
                                    UpdateProgress(60)
                                    WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving 'Maps' folder", writer)
                                Catch ex As Exception

                                End Try
                                Try
                                    ' The shared Data folder already exists, created at the top of
                                    ' the method, so only Maps itself is moved into it.
                                    My.Computer.FileSystem.MoveDirectory((appDirectory & "\Data\Maps"), (ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps"))
                                Catch ex As Exception
                                    Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                                    ueh.HandleException(ex, True)
                                End Try
                            End If


                            If Directory.Exists(appDirectory & "\Data\Bak") Then
                                Try
                                    ShowSegmentMessage("<Bak>")
                                    ' Progress 70 appears only when a Bak folder exists.
                                    UpdateProgress(70)
                                    WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving 'Bak' folder", writer)
                                Catch ex As Exception

                                End Try
                                Try
                                    ' The target Data\Bak was created at the top of the method, so
                                    ' this call moves into an existing folder. Errors are
                                    ' reported, and the database file moves still follow.
                                    My.Computer.FileSystem.MoveDirectory((appDirectory & "\Data\Bak"), (ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak"))
                                Catch ex As Exception
                                    Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmGUI")
                                    ueh.HandleException(ex, True)
                                End Try
                            End If

                            ' Files from any subfolder land directly in the shared Data
                            ' folder. When a file of that name is already there, the source
                            ' stays where it is. A missing Data folder makes GetFiles throw,
                            ' which skips the moves; the attach step below still runs.
                            Dim dbFilesCollection As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(appDirectory & "\Data", FileIO.SearchOption.SearchAllSubDirectories, "*.mdf")
                            Try
                                ShowSegmentMessage("<Database files (mdf, ldf, mdb)>")
                                ' Progress 90 is reported once the .mdf search has succeeded, even
                                ' when no files were found.
                                UpdateProgress(90)
                                WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Moving data files (mdf, ldf, mdb) ", writer)
                            Catch ex As Exception

                            End Try
                            If dbFilesCollection IsNot Nothing AndAlso dbFilesCollection.Count > 0 Then
                                For Each dbFile As String In dbFilesCollection
                                    ' Example: <startup>\Data\Sub\Farm1.mdf becomes
                                    ' <shared>\Data\Farm1.mdf.
                                    Dim targetFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & Path.GetFileName(dbFile)
                                    Try
                                        If File.Exists(targetFilePath) = False Then
                                            ' A move that fails, for example on a file that is
                                            ' still in use, is reported, and the loop goes on to
                                            ' the next file. The file then stays in the old Data
                                            ' folder.
                                            File.Move(dbFile, targetFilePath)
                                        End If
                                    Catch ex As Exception
                                        Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUISupport")
                                        ueh.HandleException(ex, True)
                                    End Try
                                Next
                            End If


                            ' Log files follow the data files under the same rules: flattened by
                            ' name, skipped when the target exists, and each failure reported on
                            ' its own.
                            dbFilesCollection = My.Computer.FileSystem.GetFiles(appDirectory & "\Data", FileIO.SearchOption.SearchAllSubDirectories, "*.ldf")

                            If dbFilesCollection IsNot Nothing AndAlso dbFilesCollection.Count > 0 Then
                                For Each dbFile As String In dbFilesCollection
                                    Dim targetFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & Path.GetFileName(dbFile)
                                    Try
                                        If File.Exists(targetFilePath) = False Then
                                            File.Move(dbFile, targetFilePath)
                                        End If
                                    Catch ex As Exception
                                        Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUISupport")
                                        ueh.HandleException(ex, True)
                                    End Try
                                Next
                            End If

                            ' .mdb files are moved under the same rules, but no database is
                            ' detached or attached for them.
                            dbFilesCollection = My.Computer.FileSystem.GetFiles(appDirectory & "\Data", FileIO.SearchOption.SearchAllSubDirectories, "*.mdb")
                            If dbFilesCollection IsNot Nothing AndAlso dbFilesCollection.Count > 0 Then
                                For Each dbFile As String In dbFilesCollection
                                    Dim targetFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & Path.GetFileName(dbFile)
                                    Try
                                        If File.Exists(targetFilePath) = False Then
                                            File.Move(dbFile, targetFilePath)
                                        End If
                                    Catch ex As Exception
                                        Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUISupport")
                                        ueh.HandleException(ex, True)
                                    End Try
                                Next
                            End If
                            ShowSegmentMessage("<Attaching database>")

                            ' Progress 100 and the attach log line come before the attach itself,
                            ' whose outcome is not logged here.
                            UpdateProgress(100)
                            WriteLogLine(Format(Now, "yyyy-M-dd H:mm:ss tt") & " - Attaching database --> " & currentDB, writer)
                        Catch ex As Exception
                            ' An error anywhere in the move block lands here, and the attach after
                            ' this Try still runs, possibly against files that were not moved.
                            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUISupport")
                            ueh.HandleException(ex, True)
                        End Try
                        ' Only the active database is attached again. The other databases
                        ' detached above, whose files were moved into the shared Data folder,
                        ' stay detached until File>Open attaches them from there.
                        IMMSSQL2005DBAccess.AttachDB(currentDB, currentServer)
                    End If
                End Using
            End If
        Catch ex As Exception
            ' Last handler for the whole migration. The Using above has already closed the log
            ' file by the time it runs.
            Dim ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUISupport")
            ueh.HandleException(ex, True)
        End Try
    End Sub

End Class
