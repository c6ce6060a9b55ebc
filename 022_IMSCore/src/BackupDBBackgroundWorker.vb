#Region " Imports "
Imports System.ComponentModel
Imports System.Threading
Imports SQLMOTools
Imports IMSCore.CoreFramework
Imports System.IO
Imports L337Toolkit

#End Region

''' <summary>
''' Runs one SMO backup of _dbName to _filePath on a BackgroundWorker and relays its percentage as
''' events.
''' </summary>
Public Class BackupDBBackgroundWorker

#Region "Properties and Fields"

    Private WithEvents _smo As SQLSMOFramework
    Private WithEvents _worker As New BackgroundWorker
    Private _percComplete As Integer = 0
    Private WithEvents _priam As CoreFramework.IMMSSystem
    Private _working As Boolean
    Private _filePath As String
    Private _dbName As String

    ' Specifies whether the SQL database service or SQL Service should be restarted or not.
    Private _blnReloadDB As Boolean = False

#End Region

#Region " Events "


    Public Event ProgressChanged(ByVal sender As Object, ByVal perc As Single)
    Public Event WorkCompleted(ByVal sender As Object)

    Private Mgr As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("RestoreManager")

#End Region

#Region " Stop Process "

    ' -----------------------------------------------------------------------------
    '   Function:   StopProcess
    '   Arguments:  none
    '   Abstract:   Stops the background worker
    '   
    '-----------------------------------------------------------------------------

    Public Sub StopProcess()
        Try
            If (_worker IsNot Nothing) Then
                _worker.CancelAsync()
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Public Methods"

    '-------------------------------------------------------------------------
    ' Function:  Start
    ' Arguments: none
    '------------------------------------------------------------------------
    Public Sub Start()
        Try
            ' Resets progress so a reused instance reports from 0.
            _percComplete = 0

            ' Indicates that the backup process began
            _working = True


            ' Performs a backup only if the filepath is valid
            If (_filePath.Length > 0) Then
                ' RunWorkerAsync throws InvalidOperationException while a backup is still running,
                ' and the Catch below handles it. A Nothing path also throws there. With an empty
                ' path nothing starts, so _working is reset and WorkCompleted is raised at once.
                _worker.RunWorkerAsync()
            Else
                _working = False
                RaiseEvent WorkCompleted(Me)
            End If


        Catch ex As Exception

            Mgr.HandleException(ex, True)
        End Try
    End Sub

    '-------------------------------------------------------------------------
    ' subroutine: CancelAsync
    '-------------------------------------------------------------------------

    Public Sub CancelAsync()
        Try
            If (_worker IsNot Nothing) Then
                _worker.CancelAsync()
            End If
        Catch ex As Exception

            Mgr.HandleException(ex, True)

        End Try
    End Sub

    '-------------------------------------------------------------------------
    ' subroutine: New
    ' purpose:  constructor
    '-------------------------------------------------------------------------
    Public Sub New(ByVal sys As IMMSSystem, ByVal filePath As String, ByVal dbName As String, ByVal inc As Integer, ByVal blnReloadDB As Boolean)
        MyBase.New()
        Me._priam = sys

        ' Creates a new SMO object
        _smo = New SQLSMOFramework(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource)

        ' Get the name of the database that is backed up
        Me._dbName = dbName

        ' Get the file path of the backup file 
        Me._filePath = filePath

        ' Performs the backup in a seperate thread so that the user interface is not frozen
        _worker.WorkerReportsProgress = True
        _worker.WorkerSupportsCancellation = True

        ' Specify whether the database service should be reloaded or not
        Me._blnReloadDB = blnReloadDB

    End Sub

#End Region


#Region "Methods"

    Private Sub _smo_PostPercentage(ByVal source As Object, ByVal e As Integer) Handles _smo.PostPercentage
        Try
            ' ReportProgress throws InvalidOperationException unless WorkerReportsProgress is set,
            ' as the constructor does. It passes the value to the context that started the worker,
            ' so ProgressChanged handlers may touch the UI when Start was called from the UI
            ' thread.
            _worker.ReportProgress(e)
        Catch ex As Exception
            Mgr.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " PerformBackup "

    Public Function PerformBackup(ByVal worker As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal data As Object) As Boolean
        Try
            ' Cancellation is checked once, before the backup begins. Nothing here stops a backup
            ' already in progress.
            If (worker.CancellationPending) Then
                e.Cancel = True

            Else

                'Backs up the database
                _smo.BackupDatabase(_dbName, _filePath)

            End If

        Catch ex As Exception
            Mgr.HandleException(ex, True)

        End Try

    End Function

#End Region

#Region "Worker Methods"

    Private Sub _worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        Try

            ' e.Argument is Nothing, because Start calls RunWorkerAsync without an argument.
            e.Result = PerformBackup(worker, e, e.Argument)

        Catch ex As Exception

            Mgr.HandleException(ex, True)

        Finally

        End Try

    End Sub

    Private Sub _worker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _worker.ProgressChanged
        Try
            ' ProgressPercentage widens from Integer to Single for the event.
            RaiseEvent ProgressChanged(Me, e.ProgressPercentage)
        Catch ex As Exception
            Mgr.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs after DoWork ends on any path, including failure or cancellation, and marks the worker
    ''' idle.
    ''' </summary>
    Public Sub EndRestore(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted

        _working = False
        RaiseEvent WorkCompleted(Me)

    End Sub

#End Region

End Class
