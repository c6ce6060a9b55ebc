Imports IMMSGUI
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports System.Threading
Imports System.Resources
Imports System.Reflection
Imports System.IO
Imports System.Text
Imports System.Diagnostics
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolBars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc

Imports SMGraphicObjects.SMGraphicObjects
Imports System.IO.Path


Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.XmlCommandStrings
Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlApplicationVersionControl
Imports L337Toolkit.PostProcessEventHandlers
Imports L337Toolkit.ProgramExecution
Imports L337Toolkit.UnexpectedExceptionHandler
Imports Infragistics.Documents.Report.Document
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Excel
Imports IMMSGUI.IMSOpcodes_vb6


Namespace Global.App.Irrigation
Friend Module StartupModule

    'API call to retrieve the current number of milliseconds elapsed since the system was started.
    Declare Ansi Function TimeGetTime Lib "winmm.dll" Alias "timeGetTime" () As UInteger
    Public Declare Function OpenIcon Lib "user32.dll" Alias "OpenIcon" (ByVal hWnd As Long) As Long
    Public Declare Function SetForegroundWindow Lib "user32.dll" Alias "SetForegroundWindow" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' Returns the text after "SQLServer=" in SQLServer.config next to the executable. For example,
    ''' "SQLServer = HOST\INST" gives "HOST\INST". Only the first 20 lines are scanned. The key
    ''' match ignores case. The first line with a value wins.
    ''' </summary>
    Public Function GetSqlServerSetting() As String
        'Reads a string from the ini file.
        Dim f As String
        Dim l As Integer
        Dim x As String
        Dim s() As String
        Const kl As Integer = 20

        Try

            If File.Exists(Global.IMMSGUI.My.Application.Info.DirectoryPath + "\SQLServer.config") Then
                Using sr As New StreamReader(Global.IMMSGUI.My.Application.Info.DirectoryPath + "\SQLServer.config")
                    Do Until sr.EndOfStream Or l >= kl
                        x = sr.ReadLine
                        If InStr(Replace(x, " ", ""), "SQLServer=", CompareMethod.Text) > 0 Then
                            ' RemoveEmptyEntries drops the empty part after a bare "SQLServer=",
                            ' so that line is skipped and scanning goes on. A value containing "="
                            ' keeps only the text before its next "=".
                            s = x.Split(New String() {"="}, StringSplitOptions.RemoveEmptyEntries)
                            If s.Length > 1 Then
                                f = Trim(s(1))
                                Return f
                            End If
                        End If
                        l += 1
                    Loop
                End Using
            End If
            ' Reached when the file is missing, or when no usable line appears within the limit.
            ' If an exception is handled before this line, f is still Nothing, so Nothing is
            ' returned instead of "".
            f = ""

        Catch ex As Exception
            Dim exh As New UnexpectedExceptionHandler("GUISupport")
            exh.HandleException(ex, True)
        End Try

        Return f

    End Function


    'Copies the directory and files from the source to all the directories and files at the destination and also if recursive overwrite flag is encountered will
    'find all subfolders underneath the source folder and copy them at the respective subfolder within the destination folder

    Private Sub copyDirectory(ByVal fromDirPath As String, ByVal toDirPath As String, ByVal recursive As Boolean)
        ' If a target file already exists, CopyTo overwrites it, so a repeated copy goes on
        ' with the remaining files and folders.
        Dim sPath As New DirectoryInfo(fromDirPath)

        Dim sfi() As FileInfo
        Dim sFile As FileInfo
        Dim dChildPath As String
        Dim tempPath As String

        Dim sChildren() As DirectoryInfo
        Dim sChild As DirectoryInfo

        Try

            'Nothing to copy when the source does not exist
            If Not sPath.Exists Then
                Exit Sub
            End If

            'Get the children of fromDirPath before-hand so we can use it later
            ' Prior to copying the files so new directories don't get copied twice.
            sChildren = sPath.GetDirectories

            'Ensure destination exists
            If Not Directory.Exists(toDirPath) Then
                Directory.CreateDirectory(toDirPath)
            End If

            'Copy the all the files.
            sfi = sPath.GetFiles()

            For Each sFile In sfi
                tempPath = System.IO.Path.Combine(toDirPath, sFile.Name)
                sFile.CopyTo(tempPath, True)
            Next

            'Copy the child folders.
            If recursive Then
                For Each sChild In sChildren
                    dChildPath = System.IO.Path.Combine(toDirPath, sChild.Name)
                    copyDirectory(sChild.FullName, dChildPath, recursive)
                Next
            End If
        Catch ex As Exception
            Dim exh As New UnexpectedExceptionHandler("GUISupport")
            exh.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Checks for more than one instance of package in memory hierarchy, at launch time, there is a multiple instance used to launch golf
    ''' Should be checked for opening the IMMS.exe and these others...
    ''' also handles bringing app to top of window under cursor, when opening multiple instances of same program
    ''' </summary>
    ''' <remarks>needed to make imms run like a package. Will not run multiple instances of applications that should not run more that one instance</remarks>
    Public Function CheckPreviousInstance(ByVal appName As String) As IMMSGUI.InstanceCheck_e
        ' Processes named "IMMS" are counted. If there is one or none, this returns None.
        ' Otherwise the window of the first other process whose major file version is not 1 is
        ' restored and brought to the front.
        Dim priorInstance As Long
        Dim prior As Diagnostics.Process
        Dim bResult As Boolean
        Dim strFileLogName As String

        Try

            prior = New Process

            strFileLogName = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\CheckPrevInstance.log"

            Try
            Catch ex As Exception
                'not handling execeptions for now
            End Try

            Dim ary() As Process
            'there is issue testing from programming environment, so should be OK...
            ary = Process.GetProcessesByName("IMMS")
            If ary.Length = 1 Then
                Return IMMSGUI.InstanceCheck_e.None
            ElseIf ary.Length > 1 Then
                'the previous instance may be a little filter like golf
                For Each p As Process In ary
                    ' Instances with major file version 1 are ignored, so they never stop this one
                    ' from starting.
                    Dim isVersionOne As Boolean = False
                    Try
                        isVersionOne = p.MainModule.FileVersionInfo.FileMajorPart = 1
                    Catch ex As System.ComponentModel.Win32Exception
                        ' The module of this process cannot be read, so its version is not 1.
                    End Try
                    If Not isVersionOne Then
                        If p.Id <> Process.GetCurrentProcess.Id Then
                            ' The handle is zero when that process has no main window, and the
                            ' result is then None.
                            priorInstance = p.MainWindowHandle.ToInt32
                            Exit For
                        End If
                    End If
                Next
            Else
                Return IMMSGUI.InstanceCheck_e.None
            End If


            'is this the 1st instance of a non PM app?
            If priorInstance <> 0 Then
                ' OpenIcon restores a minimized window before it is brought to the front. Neither
                ' result is checked.
                bResult = OpenIcon(priorInstance) <> 0
                bResult = SetForegroundWindow(priorInstance) <> 0
                ' The End statement that follows terminates this process at once, so this value
                ' never reaches a caller.
                CheckPreviousInstance = IMMSGUI.InstanceCheck_e.PriorActivated
                End
            Else
                Return IMMSGUI.InstanceCheck_e.None
            End If

        Catch ex As Exception
            Dim exh As New UnexpectedExceptionHandler("GuiSupport")
            exh.HandleException(ex, True)
        Finally
            Try
            Catch ex As Exception
                Dim exh As New UnexpectedExceptionHandler("GuiSupport")
                exh.HandleException(ex, True)
            End Try
        End Try

    End Function

    ''' <summary>The program's entry point: RunApplication does the start.</summary>
    <STAThread()> Public Sub Main()
        RunApplication()
    End Sub

    <STAThread()> Public Sub RunApplication()
        Dim u As New UnexpectedExceptionHandler("Main")

        Try

            ' A thread's Name can be set only once, and a second assignment throws. This must
            ' therefore run only once on this thread.
            System.Threading.Thread.CurrentThread.Name = "IMMSMainThread"
            System.Diagnostics.Debug.Assert(System.Threading.Thread.CurrentThread.Name = "IMMSMainThread")
            Dim i As IMMSGUI.IMMS
            i = New IMMSGUI.IMMS

            ' These folders are created parent first, before StartUp runs.
            ' Directory.CreateDirectory does nothing when a folder already exists.
            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS")
            End If

            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS\Data") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS\Data")
            End If

            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS\Data\Bak") Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Fenlazo Industries\IMMS\Data\Bak")
            End If

            i.StartUp()
        Catch ex As Exception
            u.HandleException(ex, True)
        End Try

    End Sub
#Region "Thread Exception Handler Class - Handles mainthread"

    Friend Class ThreadExceptionHandlers
        Private Function ShowThreadExceptionDialog(ByVal ex As Exception) As DialogResult
            Dim errorMsg As String = GenericCommManager.I18n.GetString("GUIS_UNHANDL_1097")
            Dim dialogText As String
            ' The resource text must hold placeholders for these eleven arguments, {0} to {10}, or
            ' String.Format throws.
            dialogText = String.Format(errorMsg, vbCrLf, vbCrLf, ex.Message, vbCrLf, vbCrLf, ex.GetType().ToString(), vbCrLf, vbCrLf, "Stack Trace:", vbCrLf, ex.StackTrace)
            ' Returns the Abort, Retry or Ignore choice, and the caller decides what to do with
            ' it.
            Return MessageBox.Show(dialogText, GenericCommManager.I18n.GetString("GUIS_APPLICA_1096"), MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
        End Function  'ShowThreadExceptionDialog

        'Unhandled exceptions raised in the main thread are directed here, Actually in the VB world that Is just about everything! (Weird enough)
        Public Sub OnThreadException(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
            Try
                Dim u As New UnexpectedExceptionHandler("GUISupport")
                ' Exceptions raised in CellUIElementBase are dropped silently. If TargetSite is
                ' Nothing, this line throws and control goes to the Catch below.
                If t.Exception.TargetSite.DeclaringType.Name = "CellUIElementBase" Then
                    Return
                End If

                u.HandleException(t.Exception, True)

            Catch
                ' Any failure inside the handler ends the application. Application.Exit sits in
                ' Finally so it runs even if the message box fails.
                Try
                    MessageBox.Show(I18n.GetString("GUIS_FATALER_1095"), I18n.GetString("GUIS_FATALER_1095"), MessageBoxButtons.OK, MessageBoxIcon.Stop)

                Finally
                    Application.Exit()
                End Try
            End Try

        End Sub
    End Class

#End Region


End Module
End Namespace
