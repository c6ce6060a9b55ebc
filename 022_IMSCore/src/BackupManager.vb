Option Strict On
Option Explicit On

#Region " Imports "

Imports System.Threading
Imports System.Timers
Imports L337Toolkit
Imports SQLMOTools
Imports System.IO
#End Region

Public Class BackupManager

#Region "Member Variables"

    Private mErrMgr As New UnexpectedExceptionHandler("cBackupManager")
    Private _mgrMaster As CoreFramework.IMMSSystem
    Private syncObject As Object = New Object
    Private WithEvents _smo As SQLSMOFramework
    Protected _timer As TimerWrapper

#End Region

#Region "Events"

    Public Event PerformBackup(ByVal sender As Object, ByVal strBackupPath As String)

#End Region

#Region "Properties"

    Public Property IMMSObj() As CoreFramework.IMMSSystem

        Get
            Return _mgrMaster
        End Get

        Set(ByVal value As CoreFramework.IMMSSystem)
            _mgrMaster = value

        End Set

    End Property

#End Region


#Region " Class TimerWrapper "

    Public Class TimerWrapper
        Public counter As Integer = 0
        Public tmr As System.Threading.Timer
    End Class

#End Region

#Region " CheckStatus "

    ''' <summary>
    ''' Runs on a thread-pool thread every 60 s, starting at once. Exceptions are caught here
    ''' because one escaping a timer callback ends the process.
    ''' </summary>
    Sub CheckStatus(ByVal state As Object)
        Try
            DoDailyBackup()
        Catch ex As Exception
            mErrMgr.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "Constructor / Destructors"

    Public Sub New(ByVal imsobj As CoreFramework.IMMSSystem)

        MyBase.New()
        Try
            Me._mgrMaster = imsobj

            ' Initialize timer object. Create a Timer object, automatically
            ' set to start immediately.
            _timer = New TimerWrapper()
            ' Create the delegate that invokes methods for the timer.
            Dim timerDelegate As _
                New System.Threading.TimerCallback(AddressOf CheckStatus)

            ' Create a Timer object, automatically set to start immediately.
            Dim tmr As New System.Threading.Timer(timerDelegate, _timer, 0, 60000)

            ' Keeping the timer referenced in a field stops it from being garbage collected, which
            ' would end the minute checks.
            _timer.tmr = tmr

            ' Creates a new SMO object
            _smo = New SQLSMOFramework(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource)

        Catch ex As Exception
            mErrMgr.HandleException(ex, True)

        End Try
    End Sub

#End Region

#Region "Public Methods"

    Public Sub DoDailyBackup()


        Try
            ' Timer callbacks can overlap when a run takes longer than the period. The lock makes
            ' them run one at a time.
            SyncLock syncObject

                Dim currentTime As String = Format$(Now, "H:mm")

                Dim backupTime As String = Format$(_mgrMaster.BackupTime, "H:mm")

                ' Both sides use H:mm, so they match for the whole backup minute, e.g. 2:05 from
                ' 02:05:00 to 02:05:59. With a 60 s period, one tick normally falls in that
                ' minute.
                If (String.Compare(currentTime, backupTime, True) = 0) Then
                    ' Get the name of the database that is backed up
                    Try
                        ' Example: DatabasePath C:\Data\Plant.mdf gives dbName Plant and the file
                        ' Monday_Plant_SQL.bak. The day name follows the current culture, so the
                        ' same name recurs every seven days.
                        Dim dbName As String = Path.GetFileNameWithoutExtension(_mgrMaster.DatabasePath)

                        'Set the backup file name as the current day, database name and .bak
                        Dim backupFileName As String = Format(Now, "dddd") & "_" & dbName & "_SQL" & ".bak"

                        ' Get the path where the file is copied
                        Dim backupPath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & backupFileName

                        ' Do not start a backup when CCNO is communicating
                        If _mgrMaster.IsCommunicating = False Then
                            ' Handlers run on the timer's thread-pool thread, not the UI thread. A
                            ' backup skipped while communicating gets no retry that day unless
                            ' another tick falls in the same minute.
                            RaiseEvent PerformBackup(Me, backupPath)
                        End If

                    Catch ex As Exception

                        mErrMgr.HandleException(ex, True)

                    Finally


                    End Try

                End If

            End SyncLock

        Catch ex As Exception

            mErrMgr.HandleException(ex, True)

        End Try

    End Sub

#End Region

End Class
