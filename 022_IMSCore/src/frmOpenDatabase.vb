' Shows a progress form while a database-open delegate runs on a background worker, then closes
' when the work ends. Init must run before the form loads, because Load starts the worker that
' invokes the delegate Init stores.
Imports L337Toolkit
Imports System.Globalization
Imports System.Threading

Public Class frmOpenDatabase

    Private WithEvents _worker As New System.ComponentModel.BackgroundWorker
    Private _excp As New L337Toolkit.UnexpectedExceptionHandler("frmRestoreDB")
    Private _backupFileName As String
    Private _dbDelegate As CoreFramework.DatabaseFunctions.OpenDBDelegate
    Private _set As ImmsSettings

    Private WithEvents _priam As CoreFramework.IMMSSystem
    Private WithEvents _tmr As New System.Windows.Forms.Timer

    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try
            ' Progress is simulated at 0.1 per tick; exceptions from the control are swallowed so
            ' ticking continues.
            Me.CtlProgressBar1.Percentage += 0.1
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByRef settingsObj As ImmsSettings, ByVal ofd As CoreFramework.DatabaseFunctions.OpenDBDelegate)
        Try
            _priam = sys
            _dbDelegate = ofd
            _set = settingsObj

            ' WithEvents rebinds the Handles clauses to this new worker, so its events still reach
            ' the form.
            _worker = New System.ComponentModel.BackgroundWorker
            _worker.WorkerReportsProgress = True
            _worker.WorkerSupportsCancellation = True
        Catch ex As Exception
            _excp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmBackup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _tmr.Start()
            _worker.RunWorkerAsync()
        Catch ex As Exception
            _excp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork
        Try
            Dim newCulture As String = "en-US"
            ' Sets the en-US culture on the worker thread, so the delegate formats and parses
            ' independently of machine settings.
            Thread.CurrentThread.CurrentCulture = New CultureInfo(newCulture)
            Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture

            _dbDelegate.Invoke(_backupFileName)
        Catch ex As Exception
            _excp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted
        Try
            ' Runs on the UI thread, so controls are touched directly; stopping the timer first
            ' keeps it from ticking against a closing form.
            _tmr.Stop()
            Me.CtlProgressBar1.Percentage = 0
            Me.Close()
        Catch ex As Exception
            _excp.HandleException(ex, True)
        End Try
    End Sub

End Class
