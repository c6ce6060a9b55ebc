' Records unhandled exceptions in an append-only text log and, unless the caller asks only to log,
' shows them in a message box. The constructors choose a log file from the entry assembly's name
' and version, or from a caller-given suffix in the other mode. When size limiting is on, they
' move a log over 5,000,000 bytes aside under a timestamped name so a new one starts.
' HandleException works out the log path again by the same rules rather than reading the one
' chosen at construction, so the constructor matters only for rotation and the module name. Writes
' from all instances go through one shared lock.
Imports System.Windows.Forms

Public Class UnexpectedExceptionHandler
    ' Threads that log at the same time write the file one after the other.
    Private Shared ReadOnly LogLock As New Object
    ''' <summary>
    ''' Text shown on the Module line of each entry; every public constructor overwrites this
    ''' placeholder.
    ''' </summary>
    Private ModuleName As String = "[No module name set]"
    ''' <summary>
    ''' Chooses between the two path schemes: False derives the log location from the entry
    ''' assembly, True puts it in the startup folder with _exFileName in its name.
    ''' </summary>
    Private _IsSuperman As Boolean
    ''' <summary>
    ''' Suffix inserted into the log name in the startup-folder scheme; for example "Net" gives
    ''' UnexpectedException_Net.log.
    ''' </summary>
    Private _exFileName As String
    ''' <summary>
    ''' Current log path; each constructor branch overwrites it, and every HandleException call
    ''' overwrites it again.
    ''' </summary>
    Private g_ExceptionLogFileName As String

    ''' <summary>
    ''' Private so callers must supply a module name through one of the public constructors.
    ''' </summary>
    Private Sub New()
        'you cannot use this method.
    End Sub

    ''' <summary>
    ''' Main constructor: it records the mode and suffix, then, only when IsSizeLimited is True,
    ''' resolves the log path and rotates an oversized log. The outer Try swallows any failure,
    ''' including a missing entry assembly, and leaves the object with whatever fields were already
    ''' set.
    ''' </summary>
    Public Sub New(ByVal strModule As String, ByVal IsSizeLimited As Boolean, ByVal IsSuperman As Boolean, Optional ByVal exFileName As String = "")
        Dim ThisAssemblyName As System.Reflection.AssemblyName
        Dim ThisAssembly As System.Reflection.Assembly
        Dim FI As System.IO.FileInfo
        Dim path As String
        Dim strVersion As String
        Dim ioEx As Exception
        Dim generalEx As Exception

        Try
            Me._IsSuperman = IsSuperman
            Me._exFileName = exFileName

            If IsSuperman = False Then
                Me.ModuleName = strModule
                If IsSizeLimited = True Then
                    ' The entry assembly is the process's startup executable, so the name tested
                    ' below belongs to the host program, not to this library.
                    ThisAssembly = System.Reflection.Assembly.GetEntryAssembly()
                    ThisAssemblyName = ThisAssembly.GetName

                    ' Rotated logs from this branch are moved into this shared folder, whichever
                    ' folder the live log is in.
                    path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia"
                    ' Default that stays in place when the version test below finds no usable
                    ' version string.
                    g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\UnexpectedException.log"

                    If ThisAssemblyName.Name Like "IMMS*" Then
                        ' Yields major.minor.build; an empty result skips the test below and keeps
                        ' the shared-folder default.
                        strVersion = GetApplicationVersion()

                        Try
                            If Len(strVersion) > 0 Then
                                If strVersion Like "2.4.*" Or strVersion Like "2.2.*" Then
                                    g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
                                Else
                                    g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS\UnexpectedException.log"
                                    ' Only this branch creates its folder; the other named folders
                                    ' must already exist, or the later append in HandleException
                                    ' fails.
                                    If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS") Then
                                        System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS")
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf ThisAssemblyName.Name Like "Surveyor*" Then
                        g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\Surveyor\SurveyorUnexpectedException.log"
                    ElseIf ThisAssemblyName.Name Like "CADImport*" Then
                        g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\CADImport\UnexpectedException.log"
                    Else
                        ' Any other host writes its log beside its own executable.
                        g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
                    End If

                    FI = New System.IO.FileInfo(g_ExceptionLogFileName)
                    If FI.Exists = True Then
                        ' 5,000,000 bytes is the rotation threshold; at or below it the file keeps
                        ' growing.
                        If FI.Length > 5000000 Then
                            Try
                                ' The new name joins month.day.year_ and then the hour and minute
                                ' with no separator or padding. If MoveTo fails, the error is kept
                                ' in a local and ignored, and the old log stays in use.
                                FI.MoveTo(path + "\UnexpectedException_" + DateTime.Now.Month.ToString + "." + DateTime.Now.Day.ToString + "." + DateTime.Now.Year.ToString + "_" + DateTime.Now.Hour.ToString + DateTime.Now.Minute.ToString + ".log")
                            Catch ex As Exception
                                generalEx = ex
                            End Try
                        End If
                    End If

                End If
            Else
                Me.ModuleName = strModule
                If IsSizeLimited = True Then
                    ' Startup-folder scheme: the suffix keeps the logs of different callers apart.
                    g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException_" + exFileName + ".log"
                    FI = New System.IO.FileInfo(g_ExceptionLogFileName)
                    If FI.Exists = True Then
                        If FI.Length > 5000000 Then
                            Try
                                ' Same rotation as the other branch, but the rotated file stays in
                                ' the startup folder and keeps the suffix in its name.
                                FI.MoveTo(Application.StartupPath + "\UnexpectedException_" + exFileName + "_" + DateTime.Now.Month.ToString + "." + DateTime.Now.Day.ToString + "." + DateTime.Now.Year.ToString + "_" + DateTime.Now.Hour.ToString + DateTime.Now.Minute.ToString + ".log")
                            Catch ex As Exception
                                ioEx = ex
                            End Try
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Behaves like the main constructor with IsSuperman False, so the log path follows the entry
    ''' assembly's name and version.
    ''' </summary>
    Public Sub New(ByVal strModule As String, ByVal IsSizeLimited As Boolean)
        Dim ThisAssemblyName As System.Reflection.AssemblyName
        Dim ThisAssembly As System.Reflection.Assembly
        Dim FI As System.IO.FileInfo
        Dim path As String
        Dim strVersion As String
        Dim generalEx As Exception

        Try
            Me.ModuleName = strModule
            If IsSizeLimited = True Then
                ThisAssembly = System.Reflection.Assembly.GetEntryAssembly()
                ThisAssemblyName = ThisAssembly.GetName

                path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia"
                g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\UnexpectedException.log"

                If ThisAssemblyName.Name Like "IMMS*" Then
                    strVersion = GetApplicationVersion()

                    Try
                        If Len(strVersion) > 0 Then
                            If strVersion Like "2.4.*" Or strVersion Like "2.2.*" Then
                                g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
                            Else
                                g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS\UnexpectedException.log"
                                If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS") Then
                                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS")
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf ThisAssemblyName.Name Like "Surveyor*" Then
                    g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\Surveyor\SurveyorUnexpectedException.log"
                ElseIf ThisAssemblyName.Name Like "CADImport*" Then
                    g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\CADImport\UnexpectedException.log"
                Else
                    g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
                End If

                FI = New System.IO.FileInfo(g_ExceptionLogFileName)
                If FI.Exists = True Then
                    If FI.Length > 5000000 Then
                        Try
                            FI.MoveTo(path + "\UnexpectedException_" + DateTime.Now.Month.ToString + "." + DateTime.Now.Day.ToString + "." + DateTime.Now.Year.ToString + "_" + DateTime.Now.Hour.ToString + DateTime.Now.Minute.ToString + ".log")
                        Catch ex As Exception
                            generalEx = ex
                        End Try
                    End If
                End If

            End If


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets only the module name. No rotation happens, and because _IsSuperman stays False,
    ''' HandleException uses the assembly-based path.
    ''' </summary>
    Public Sub New(ByVal strModule As String)
        ModuleName = strModule
    End Sub

    Public Shared Function GetApplicationVersion() As String
        Dim major As Integer
        Dim minor As Integer
        Dim build As Integer
        Dim revision As Integer
        Dim version As String

        Try
            major = System.Reflection.Assembly.GetEntryAssembly().GetName().Version.Major
            minor = System.Reflection.Assembly.GetEntryAssembly().GetName().Version.Minor
            build = System.Reflection.Assembly.GetEntryAssembly().GetName().Version.Build
            revision = System.Reflection.Assembly.GetEntryAssembly().GetName().Version.Revision

            version = CStr(major) + "." + CStr(minor) + "." + CStr(build)

            Return version

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Resolves the log path by the rules of the chosen mode, appends the message and stack trace
    ''' under the shared lock, then shows a box unless LogOnly is True. These Try blocks have only
    ''' empty Finally parts and the assembly lookup sits outside them, so an error while building or
    ''' writing the entry reaches the caller.
    ''' </summary>
    Public Sub HandleException(ByVal e As Exception, Optional ByVal LogOnly As Boolean = False)
        Dim ThisAssemblyName As System.Reflection.AssemblyName
        Dim ThisAssembly As System.Reflection.Assembly
        ThisAssembly = System.Reflection.Assembly.GetEntryAssembly()
        ThisAssemblyName = ThisAssembly.GetName

        If Me._IsSuperman = False Then
            ' Recomputed here with the same name and version rules as the constructor, instead of
            ' being read from the field the constructor set.
            g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\UnexpectedException.log"

            If ThisAssemblyName.Name Like "IMMS*" Then
                Dim strVersion = GetApplicationVersion()

                Try
                    If Len(strVersion) > 0 Then
                        ' Here 2.4.x and 2.2.x builds log next to the executable.
                        If strVersion Like "2.4.*" Or strVersion Like "2.2.*" Then
                            g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
                        Else
                            g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS\UnexpectedException.log"
                            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS") Then
                                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\IMMS")
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            ElseIf ThisAssemblyName.Name Like "Surveyor*" Then
                g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\Surveyor\SurveyorUnexpectedException.log"
            ElseIf ThisAssemblyName.Name Like "CADImport*" Then
                g_ExceptionLogFileName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\CADImport\UnexpectedException.log"
            Else
                g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException.log"
            End If

            Try
                Dim caption As String
                ' Shared by the log entry and the message box; only the log gets the stack trace.
                Dim msg As String = "Timestamp: " + Now + vbNewLine + "Exception: " + e.Message + vbNewLine + "Module: " + ModuleName + vbNewLine + "Method: " + e.TargetSite.Name + vbNewLine

                With System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
                    caption = "Unexpected Exception. Version " + .Major.ToString + "." + .Minor.ToString + "." + Format(.Revision, "0000")
                End With

                SyncLock LogLock
                    ' Opened in append mode, which creates the file if it is absent; the lock
                    ' keeps concurrent entries from interleaving.
                    Using logStream As New System.IO.StreamWriter(g_ExceptionLogFileName, True)
                        Dim LogMsg As String = msg + "Stack: " + e.StackTrace + vbNewLine
                        logStream.WriteLine(LogMsg)
                        logStream.Flush()
                        logStream.Close()
                    End Using
                End SyncLock

                'Only show the message to the user if it is NOT being logged only.
                If Not LogOnly Then
                    ' The modal box blocks the calling thread until the user dismisses it.
                    MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Finally
            End Try
        Else
            ' Startup-folder mode rebuilds the same suffixed name that the constructor used.
            g_ExceptionLogFileName = Application.StartupPath + "\UnexpectedException_" + Me._exFileName + ".log"
            Try
                Dim caption As String
                Dim msg As String = "Timestamp: " + Now + vbNewLine + "Exception: " + e.Message + vbNewLine + "Module: " + ModuleName + vbNewLine + "Method: " + e.TargetSite.Name + vbNewLine

                With System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
                    caption = "Unexpected Exception. Version " + .Major.ToString + "." + .Minor.ToString + "." + Format(.Revision, "0000")
                End With

                SyncLock LogLock
                    Using logStream As New System.IO.StreamWriter(g_ExceptionLogFileName, True)
                        Dim LogMsg As String = msg + "Stack: " + e.StackTrace + vbNewLine
                        logStream.WriteLine(LogMsg)
                        logStream.Flush()
                        logStream.Close()
                    End Using
                End SyncLock

                'Only show the message to the user if it is NOT being logged only.
                If Not LogOnly Then
                    MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends the text as one line to a fixed debug file in the shared application data folder,
    ''' creating that folder first if needed. Unlike HandleException it takes no lock and swallows
    ''' every error, so a failed write is silent.
    ''' </summary>
    Public Sub WriteToDebugFile(ByVal text As String)
        Try
            Dim logFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia\Turn.dbg"
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia") Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\GarviNia")
            End If

            Using logStream As New System.IO.StreamWriter(logFile, True)
                logStream.WriteLine(text)
                logStream.Flush()
                logStream.Close()
            End Using
        Catch ex As Exception

        End Try
    End Sub
End Class
