' Runs a database backup on a background worker while this dialog shows its progress, and lets the
' user stop it or close the dialog. Init must be called before the form is shown, because it
' creates the worker that the Shown handler starts. Progress reports from the worker update the
' message text, marshalled to the UI thread. Separately, a timer advances the bar on its own
' schedule. On completion the timer stops, the button changes from Cancel to OK and WorkCompleted
' is raised to listeners.
Option Explicit On 
Option Strict Off

Imports L337Toolkit

Public Class frmBackupDB

    ''' <summary>
    ''' Created in Init; the WithEvents binding wires its ProgressChanged and WorkCompleted events
    ''' to SetProgress and _backup_WorkCompleted.
    ''' </summary>
    Private WithEvents _backup As BackupDBBackgroundWorker
    Private _exHandler As New L337Toolkit.UnexpectedExceptionHandler("frmBackupDB")
    Private _blnMyCancel As Boolean
    Private _dbToBackup As String
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Drives the bar independently of the worker's reported percentage; started on Load and
    ''' stopped in FinalizeBackup.
    ''' </summary>
    Private WithEvents _tmr As New System.Windows.Forms.Timer

    Private Sub InitializeElements()  ' Convenience method for InitializeComponent
        Try
            With New GenericCommManager.I18n
                btnOK.Text = .GetString("FRMA_CANCEL_149")
                CtlProgressBar1.Message = .GetString("FRMB_BACKING_1906")
                Me.Text = .GetString("FRMB_CREATEB_1907")
            End With
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try

    End Sub


#End Region

#Region " Custom Events "

    Public Event Cancelled(ByVal sender As Object)
    Public Event WorkCompleted(ByVal sender As Object)
    Public Event BackupStarting(ByVal sender As Object)

    Private _blnArchiveDB As Boolean
    Private _blnReloadDB As Boolean

#End Region

#Region " Properties "

    Public Property ReloadDB() As Boolean
        Get
            Return _blnReloadDB
        End Get
        Set(ByVal Value As Boolean)
            _blnReloadDB = Value
        End Set
    End Property

    Public Property ArchiveDB() As Boolean
        Get
            Return _blnArchiveDB
        End Get
        Set(ByVal Value As Boolean)
            _blnArchiveDB = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The same button reads Cancel while work runs and OK afterwards; if a worker exists it is
    ''' asked to stop, and the dialog closes either way.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not _blnMyCancel Then
            If Not _backup Is Nothing Then
                _backup.StopProcess()
            End If
        End If
        Me.Close()

    End Sub

#Region " Methods "

    ''' <summary>
    ''' Stores the reload and archive flags locally, but only the reload flag and inc go to the
    ''' worker.
    ''' </summary>
    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByVal filePath As String, _
                                          ByVal dbName As String, ByVal inc As Integer, ByVal blnReload As Boolean, _
                                          ByVal blnArchive As Boolean)


        _dbToBackup = filePath
        _backup = New BackupDBBackgroundWorker(sys, filePath, dbName, inc, blnReload)
        _blnReloadDB = blnReload
        _blnArchiveDB = blnArchive
    End Sub

    ''' <summary>
    ''' Progress events can arrive on the worker's thread, so when InvokeRequired is true this
    ''' re-invokes itself on the UI thread with perc boxed in an object array.
    ''' </summary>
    Private Sub UpdateRecord(ByVal perc As Integer)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New SetRecordCallback(AddressOf UpdateRecord)
                Me.Invoke(d, New Object() {perc})
            Else
                CtlProgressBar1.Message = String.Format(GenericCommManager.I18n.GetString("FRMB_BACKING_1908"), perc)
            End If

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetProgress(ByVal sender As Object, ByVal perc As Single) Handles _backup.ProgressChanged
        Try
            ' CInt rounds to the nearest integer with ties to even, so 42.5 becomes 42 and 42.6
            ' becomes 43.
            UpdateRecord(CInt(perc))
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmBackupDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _tmr.Start()

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Callbacks "

    Private Delegate Sub SetRecordCallback(ByVal perc As Integer)
    Private Delegate Sub FinalizationCallback()

    ''' <summary>
    ''' Uses the same self-marshalling as UpdateRecord; Invoke blocks the calling worker thread
    ''' until the UI-thread pass finishes.
    ''' </summary>
    Private Sub FinalizeBackup()
        If Me.InvokeRequired = True Then
            Me.Invoke(New FinalizationCallback(AddressOf FinalizeBackup))
        Else
            Try
                CtlProgressBar1.Percentage = 0
                CtlProgressBar1.Message = GenericCommManager.I18n.GetString("FRMB_DATABAS_1909")

                _tmr.Stop()
                btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
                RaiseEvent WorkCompleted(Me)

            Catch ex As Exception
                _exHandler.HandleException(ex, True)
            End Try
        End If

    End Sub

    Private Sub _backup_WorkCompleted(ByVal sender As Object) Handles _backup.WorkCompleted
        Try
            FinalizeBackup()
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub _tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        ' Adds 0.1 per tick whatever the real progress is; at the Forms timer's default 100 ms
        ' interval that is 1 per second.
        CtlProgressBar1.Percentage += 0.1
    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        Try
            InitializeElements()
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Starting on Shown rather than Load means the dialog is already visible; BackupStarting is
    ''' raised first so listeners react before the worker begins.
    ''' </summary>
    Private Sub _shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try

            RaiseEvent BackupStarting(Me)
            _backup.Start()
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try

    End Sub

End Class
