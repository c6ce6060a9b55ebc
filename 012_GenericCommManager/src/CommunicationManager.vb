Imports System.IO
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports L337Toolkit
Imports DraraRen.GlobalUtility
Imports mdlApplicationFeatures
Imports mdlDeclarations
Imports ControllerEmulation

''' <summary>
''' Wraps the two servers behind ICommServer and holds the shared comm state; most catch blocks in
''' it pass the exception to _ex and carry on, so failures show up as missing results, not as thrown
''' errors.
''' </summary>
Public Class CommunicationManager
    Inherits BasicCommManager
    Implements ICommServer

    ''' <summary>
    ''' Raised with True by DoCommCommand once a command has passed its setup, and with False in
    ''' DoCommCommand's Finally; both raises happen on the worker thread.
    ''' </summary>
    Public Event CommStatusChange(ByVal sender As Object, ByVal blnActive As Boolean)
    ''' <summary>
    ''' Raised in DoCommCommand's Finally after IsCommunicating is cleared, so handlers may start a
    ''' new command.
    ''' </summary>
    Public Event CommFinished(ByVal sender As Object)
    ''' <summary>
    ''' Raised from RunWorkerCompleted only when the worker run reports Cancelled.
    ''' </summary>
    Public Event CommCancelled(ByVal sender As Object)
    ''' <summary>
    ''' Raised by RaiseCancelEvent; this class does not handle it itself.
    ''' </summary>
    Public Event PerformCancellation(ByVal sender As Object)
    ''' <summary>
    ''' Carries the moment a system-class alarm or sync action finished, despite the parameter name
    ''' it is a Date.
    ''' </summary>
    Public Event PostLastAlarmSyncTime(ByVal sender As Object, ByVal strTime As Date)
    Public Event PostLastAutoSyncTime(ByVal sender As Object, ByVal strTime As Date)
    ''' <summary>
    ''' Raised after any synch action (system, auto, site or controller), whether or not it was
    ''' cancelled along the way.
    ''' </summary>
    Public Event CreateHistoricalIrrigationEvents(ByVal sender As Object, ByVal strTime As Date)
    Public Event ClearDownloadSuccessFlags(ByVal sender As Object)
    ''' <summary>
    ''' Raised once at the end of each command-class branch in DoCommCommand, with the report for
    ''' that run.
    ''' </summary>
    Public Event PostLastCommReport(ByVal sender As Object, ByVal comReport As CommTransmissionReport)
    ''' <summary>
    ''' Raised by SilentSaveAndBackup before each command; handlers run on the worker thread because
    ''' RaiseEvent calls them directly.
    ''' </summary>
    Public Event PerformSilentSaveAndBackup(ByVal sender As Object)


    ''' <summary>
    ''' Relayed only from the conventional server.
    ''' </summary>
    Public Event PostDetailedProgressInfo(ByVal sender As Object, ByVal strMSG As String)
    ''' <summary>
    ''' Raised by ExecuteCommCommand before its busy check, so listeners also see it for a call that
    ''' is then rejected.
    ''' </summary>
    Public Event CommStarting(ByVal sender As Object)
    ''' <summary>
    ''' Raised after every worker run, cancelled or not, after CommCancelled where that applies.
    ''' </summary>
    Public Event CommWorkerFinished(ByVal sender As Object)
    ''' <summary>
    ''' The activity type passed on is fixed by which server asked, not taken from the server's own
    ''' argument.
    ''' </summary>
    Public Event ConfigureCommListener(ByVal sender As Object, ByVal csa As CommServerActivityType_e)
    Public Event ForcedDisconnect(ByVal sender As Object)

    ''' <summary>
    ''' WithEvents so the Handles clauses below attach to whatever server is assigned; replacing the
    ''' server rewires them to the new instance.
    ''' </summary>
    Private WithEvents _convServer As IConventionalCommServer
    Private WithEvents _accServer As IACCComServer
    ''' <summary>
    ''' WithEvents so the manager's PerformTask event reaches DoSystemTask.
    ''' </summary>
    Private WithEvents _TaskMGR As TaskManager
    ''' <summary>
    ''' Given to the TaskManager, both servers and the queue timer; whether it is Nothing decides in
    ''' DoTask between silent enqueueing and a countdown dialog.
    ''' </summary>
    Private _synchronizingObject As Object
    ''' <summary>
    ''' Created by the field initializer; the constructor turns on progress reporting and
    ''' cancellation for this instance only.
    ''' </summary>
    Private WithEvents _commWorker As New BackgroundWorker
    ''' <summary>
    ''' Holds e.Result of the last worker run that was not cancelled.
    ''' </summary>
    Private _commResult As CommActionResult_e
    Private _SynchLogger As AutoSynchLogger
    Private _activeCommand As CommAction
    Private _comCancelled As Boolean
    Private _isAutoSynch As Boolean
    Private _cancelledPressed As Boolean
    ''' <summary>
    ''' Both timestamps start at construction time and are overwritten at the start and end of each
    ''' command.
    ''' </summary>
    Private _commStartedTime As Date = Now
    Private _commEndedTime As Date = Now
    ''' <summary>
    ''' Incremented for each failure item either server posts and reset to zero at the start of
    ''' DoCommCommand.
    ''' </summary>
    Private _totalFailCount As Integer
    ''' <summary>
    ''' Typed as Object and read late-bound (SyncStartTime, SyncInterval, LastSyncDate and so on),
    ''' so a missing member fails only at run time.
    ''' </summary>
    Private _sysObject As Object
    Private WithEvents _frmAutoSynchCountdown As frmAutoSyncCountdown
    ''' <summary>
    ''' Failure items from both servers for the current run; its Count becomes TotalFailures in
    ''' CompileTransmissionReport.
    ''' </summary>
    Private _commFailureItems As New CommFailureItems
    Private _ex As New UnexpectedExceptionHandler("CommMGR")
    Private _cancelPerformed As Boolean
    ''' <summary>
    ''' Commands waiting for the worker: DoTask adds them, the queue timer removes one per tick, and
    ''' any assignment to ComCancelled empties it.
    ''' </summary>
    Private _queuedTasks As New QueuedCommands
    Private _queue As New Queue
    ''' <summary>
    ''' Activity type stamped onto items from AddCommMSGToList; DoCommCommand sets it before each
    ''' server runs, while items posted by the servers carry their own type.
    ''' </summary>
    Private _comsvractivitytype As CommServerActivityType_e
    ''' <summary>
    ''' DoCommCommand sets this back to Idle when a command ends.
    ''' </summary>
    Private _comStatus As CommStatus = CommStatus.Idle
    ''' <summary>
    ''' Set True only once DoCommCommand is running on the worker thread, after its backup step, and
    ''' cleared in its Finally; AutoSynchronizeSystem and the queue timer check _commWorker.IsBusy
    ''' instead, which is True from RunWorkerAsync onward.
    ''' </summary>
    Private _iscommunicating As Boolean


#Region "property access routines"
    ''' <summary>
    ''' Readonly property to enable reference to the commworker outside of CommunicationManager so that event handlers can be attached, etc.
    ''' </summary>
    ''' <value>a System.ComponentModel.BackgroundWorker object</value>
    Public Property BackGroundWorker As BackgroundWorker
        Get
            ' Returns the same worker whose DoWork and RunWorkerCompleted are handled below, so
            ' external handlers run alongside these.
            Return _commWorker
        End Get
        Set(ByVal value As BackgroundWorker)
            ' Assigning a worker moves the WithEvents handlers to it; a run already in progress on
            ' the old worker continues.
            _commWorker = value
        End Set
    End Property

    ''' <summary>
    ''' Only broadcasts PerformCancellation and swallows exceptions from its handlers; unlike
    ''' CancelCommunication it does not touch the worker or ComCancelled.
    ''' </summary>
    Public Sub RaiseCancelEvent()
        Try
            RaiseEvent PerformCancellation(Me)
        Catch ex As Exception

        End Try
    End Sub


    Public Property IsCommunicating() As Boolean
        Get
            Return _iscommunicating
        End Get
        Set(ByVal Value As Boolean)
            _iscommunicating = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a TaskManager on the current SynchronizingObject, copies SyncIntervalFactor from
    ''' sysObj, stores the system, registers the sync tasks and writes the manager back to
    ''' sysObj.ComMGR.TaskMGR; the timer is not started until StartTaskMGR.
    ''' </summary>
    Public Sub InitializeTaskMGR(ByRef sysObj As Object)
        Try
            _TaskMGR = New TaskManager(SynchronizingObject)
            _TaskMGR.SyncIntervalFactor = sysObj.SyncIntervalFactor
            ' Must come before InitializeSystemTasks, which does nothing while _sysObject is
            ' Nothing; the SystemObject setter also passes an ISystem on to the conventional
            ' server.
            SystemObject = sysObj
            InitializeSystemTasks(_TaskMGR)
            ' Late-bound; if sysObj has no ComMGR member this throws into the catch after the
            ' tasks are already registered.
            SystemObject.ComMGR.TaskMGR = _TaskMGR
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub StartTaskMGR()
        Try
            ' Before InitializeTaskMGR there is no manager and starting or stopping is a no-op.
            If _TaskMGR IsNot Nothing Then
                _TaskMGR.StartTimer()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub StopTaskMGR()
        Try
            If _TaskMGR IsNot Nothing Then
                _TaskMGR.StopTimer()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the system's SyncInterval into a task schedule: Daily gives a daily task, None gives
    ''' interval type None, and any other value is used as a minute count; for example a
    ''' SyncInterval whose numeric value is 60, neither Daily nor None, becomes a ByMinute task with
    ''' IntervalValue 60 starting at SyncStartTime.
    ''' </summary>
    Private Sub AddAutoSyncTask(ByVal tskMGR As TaskManager)
        Try
            Dim tsk As New AutoSyncTask
            tsk.Parent = tskMGR
            ' Late-bound read from the system object, which InitializeTaskMGR has already stored.
            tsk.StartTime = _sysObject.SyncStartTime

            If _sysObject.SyncInterval = SyncInterval_e.Daily Then
                tsk.IntervalType = IntervalType.Daily

            ElseIf _sysObject.syncinterval = SyncInterval_e.None Then
                tsk.IntervalType = IntervalType.None
                ' The enum's own value is kept as IntervalValue even though the interval type is
                ' None.
                tsk.IntervalValue = _sysObject.SyncInterval
            Else
                tsk.IntervalType = IntervalType.ByMinute
                tsk.IntervalValue = _sysObject.SyncInterval
            End If
            tskMGR.SystemTasks.Add(tsk)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same mapping as the auto-sync task, except that UseAutoSync maps to interval type None.
    ''' </summary>
    Private Sub AddAlarmSyncTask(ByVal tskMGR As TaskManager)
        Try
            Dim tsk As New AlarmSyncTask
            tsk.Parent = tskMGR
            tsk.StartTime = _sysObject.AlarmSyncStartTime

            If _sysObject.AlarmSyncInterval = AlarmSyncInterval_e.Daily Then
                tsk.IntervalType = IntervalType.Daily
            ElseIf _sysObject.AlarmSyncInterval = AlarmSyncInterval_e.UseAutoSync Then
                tsk.IntervalType = IntervalType.None
                tsk.IntervalValue = _sysObject.AlarmSyncInterval
            Else
                tsk.IntervalType = IntervalType.ByMinute
                tsk.IntervalValue = _sysObject.AlarmSyncInterval
            End If
            tskMGR.SystemTasks.Add(tsk)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Registers an hourly SiCiWaterDeficitAdjustTask anchored at midnight; DoSystemTask takes no
    ''' action when this task type fires.
    ''' </summary>
    Private Sub AddSiCiWaterDeficitUpdateTask(ByVal tskMGR As TaskManager)
        Try
            Dim tsk As New SiCiWaterDeficitAdjustTask
            tsk.Parent = tskMGR
            tsk.StartTime = "12:00 AM"

            tsk.IntervalType = IntervalType.Hourly
            tskMGR.SystemTasks.Add(tsk)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the manager's system tasks and re-adds the auto- and alarm-sync tasks, so a repeated
    ''' call replaces them rather than duplicating; with no system object the existing tasks are
    ''' left as they were.
    ''' </summary>
    Private Sub InitializeSystemTasks(ByVal tskMGR As TaskManager)
        Try
            If _sysObject IsNot Nothing Then
                tskMGR.SystemTasks.Clear()
                AddAutoSyncTask(tskMGR)
                AddAlarmSyncTask(tskMGR)

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property TaskMGR() As TaskManager
        Get
            Return _TaskMGR
        End Get
        Set(ByVal Value As TaskManager)
            ' Assigning a manager here rewires the PerformTask handler to it, but does not add any
            ' system tasks.
            _TaskMGR = Value

        End Set
    End Property


    Public Property SynchronizingObject() As Object
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal Value As Object)
            ' Also pushed to both servers, so the servers must already be assigned; the
            ' constructor keeps this order.
            _synchronizingObject = Value
            ACCCommServer.SynchronizingObject = Value
            ConventionalCommServer.SynchronizingObject = Value
        End Set
    End Property
    Public Property SystemObject() As Object
        Get
            Return _sysObject
        End Get
        Set(ByVal Value As Object)
            ' Stored before the type test, so a non-ISystem value is kept here but not given to
            ' the conventional server.
            _sysObject = Value
            Dim testSystem As ISystem
            If TypeOf (Value) Is ISystem Then 'build 3.80
                testSystem = Value
                ' Only the conventional server is handed the system here; the ACC server is not.
                _convServer.SetSystemRef(testSystem)
            End If
        End Set
    End Property
    ''' <summary>
    ''' DoCommCommand replaces this report with a new one for every run, so it holds only items
    ''' posted before the first command.
    ''' </summary>
    Private _lastCommReport As New CommTransmissionReport
    Public Property LastCommReport() As CommTransmissionReport Implements ICommServer.LastCommReport
        Get
            Return _lastCommReport
        End Get
        Set(ByVal value As CommTransmissionReport)
            _lastCommReport = value
        End Set
    End Property
    Public Property ComStatus() As CommStatus
        Get
            Return _comStatus
        End Get
        Set(ByVal value As CommStatus)
            _comStatus = value
        End Set
    End Property
    Public Property [Logger]() As AutoSynchLogger
        Get
            Return _SynchLogger
        End Get
        Set(ByVal value As AutoSynchLogger)
            _SynchLogger = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Performs an alarm check on all systems.
    ''' </summary>
    Public Function RunAlarmSync() As Boolean
        ' Saves history and runs an alarm-sync check; AutoSynchronizeSystem silently skips when no
        ' system is set or the worker is busy.
        Try
            SaveHistory()
            AutoSynchronizeSystem(True)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Returns True whenever nothing threw, even if AutoSynchronizeSystem skipped the sync.
    ''' </summary>
    Public Function RunAutoSync(ByVal isAlarmCheck As Boolean) As Boolean
        Try
            SaveHistory()
            AutoSynchronizeSystem(isAlarmCheck)
            Return True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Builds a system-level alarm-sync or auto-sync command and starts it at once, bypassing
    ''' QueuedTasks; with no system object or a busy worker the request is dropped rather than
    ''' deferred.
    ''' </summary>
    Public Overloads Sub AutoSynchronizeSystem(Optional ByVal isAlarmSync As Boolean = False)
        'initiate a global system synch
        'it's been decided that the CommMGRx should be responsible for keeping the count of what has been synched successfully

        Try
            Dim cmd As New CommAction
            If isAlarmSync Then
                cmd.Action = CommActionType_e.AlarmSyncCheck
            Else
                cmd.Action = CommActionType_e.AutoSyncCheck
            End If
            ' IsAutoSync is later copied into the report summary by CompileTransmissionReport.
            cmd.IsAutoSync = True
            If SystemObject Is Nothing Then
                Exit Sub
            End If
            cmd.DevRef = SystemObject
            cmd.DevType = DeviceType_e.SystemType
            ' With ISACCOnly False, the SystemAction branch of DoCommCommand may also run the
            ' conventional server for non-alarm actions.
            cmd.ISACCOnly = False
            ' Checked before ActiveCommand is assigned, because that setter pushes the command
            ' into the servers and would replace the one a running worker is using.
            If _commWorker.IsBusy Then
                Exit Sub
            End If
            ActiveCommand = cmd
            ExecuteCommCommand()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    Public Sub SaveHistory()
        Try

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property ConventionalCommServer() As IConventionalCommServer
        Get
            Return _convServer
        End Get
        Set(ByVal Value As IConventionalCommServer)
            ' Rewires the WithEvents handlers to the new server; the Parent link set in the
            ' constructor is not set here.
            _convServer = Value
        End Set
    End Property
    Public Property ACCCommServer() As IACCComServer
        Get
            Return _accServer
        End Get
        Set(ByVal Value As IACCComServer)
            _accServer = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a listener item from a message and an optional site and controller, read late-bound
    ''' for FullName, SiteID and ControllerID, and records it tagged with the current
    ''' CommServerActivityType; a NullReferenceException is dropped silently while other errors go
    ''' to the handler.
    ''' </summary>
    Public Sub AddCommMSGToList(ByVal strMessage As String, ByVal msgType As CommMSGType_e, Optional ByVal oSite As Object = Nothing, Optional ByVal oCtlr As Object = Nothing, Optional ByVal boldFont As Boolean = False)
        Try
            ' Items from this method are always at indent 0.
            Dim indent As Integer = 0
            Dim cli As New CommListenerItem
            cli.Message = strMessage
            cli.CommMSGType = msgType
            cli.SiteRef = oSite
            cli.ControllerRef = oCtlr
            Dim strSiteName As String
            Dim strCtlrName As String
            If oSite IsNot Nothing Then
                strSiteName = oSite.FullName
            Else
                strSiteName = ""
            End If
            If oCtlr IsNot Nothing Then
                Try
                    strCtlrName = oCtlr.FullName
                Catch ex As Exception

                End Try
            Else
                strCtlrName = ""
            End If
            If oSite IsNot Nothing Then
                cli.SiteID = oSite.SiteID
                cli.SiteName = oSite.FullName
            Else
                ' -1 is the ID used when no site or controller is given, with an empty name
                ' alongside it.
                cli.SiteID = -1
                cli.SiteName = strSiteName
            End If
            If oCtlr IsNot Nothing Then
                cli.ControllerID = oCtlr.ControllerID
                cli.ControllerName = oCtlr.FullName
            Else
                cli.ControllerID = -1
                cli.ControllerName = strCtlrName
            End If
            cli.Time = Now
            cli.Indent = indent
            AddCommListenerItem(cli, CommServerActivityType)
        Catch exr As NullReferenceException

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises PerformSilentSaveAndBackup; DoCommCommand calls this on the worker thread and ignores
    ''' any failure.
    ''' </summary>
    Private Function SilentSaveAndBackup() As Boolean
        Try
            RaiseEvent PerformSilentSaveAndBackup(Me)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    Private Sub StartCommWorkerThread()
        Try
            ' Each run gets a fresh ID taken from a GUID's 32-bit hash code.
            ActiveCommand.CommandID = Guid.NewGuid.GetHashCode
            Dim cmd As Object = ActiveCommand
            ' If the worker is already busy nothing happens, but the command stays assigned as
            ' ActiveCommand.
            If Not _commWorker.IsBusy Then
                ' The argument passed here is not read by DoWork; DoCommCommand reads
                ' ActiveCommand, so that property must not change until the run has picked it up.
                _commWorker.RunWorkerAsync(cmd)
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the cancellation flags, stamps the start time, raises CommStarting and starts the
    ''' worker; it returns Failed only while IsCommunicating, and otherwise returns the enum's zero
    ''' value without waiting, since the real result arrives in RunWorkerCompleted.
    ''' </summary>
    Public Function ExecuteCommCommand() As CommActionResult_e Implements ICommServer.ExecuteCommCommand
        Try
            _cancelledPressed = False
            HasComCancelledItem = False
            ' The ComCancelled setter also clears QueuedTasks, so starting any command, even one
            ' rejected just below, discards every command still waiting in the queue.
            ComCancelled = False
            CommStartedTime = Now
            SignalCommStart(Me)
            If IsCommunicating Then
                Return CommActionResult_e.Failed
            End If
            StartCommWorkerThread()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Public flag reset to False at the start of each ExecuteCommCommand.
    ''' </summary>
    Public HasComCancelledItem As Boolean

#End Region

#Region "Private Methods"

    Private Sub UpdateItems()
        Try


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the main command name, the failure count and the auto-sync flag into the current
    ''' report's summary, overwriting any values DoCommCommand put there; ActiveCommand being
    ''' Nothing throws into the catch.
    ''' </summary>
    Private Sub CompileTransmissionReport(Optional ByVal clearPrior As Boolean = True)
        Try
            If LastCommReport IsNot Nothing Then
                LastCommReport.SimpleSummary.MainCommand = ActiveCommand.ToString
                LastCommReport.SimpleSummary.TotalFailures = _commFailureItems.Count
                LastCommReport.SimpleSummary.IsAutoSync = ActiveCommand.IsAutoSync
            End If
            UpdateItems()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Sub EnableButtons()
        Try

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "CommServer Event Handlers"
    'Each server will give us some sort of report on its progress
    'We need to be able to save these reports sequentially to view them
    'Later.
    'The information presented initially will be culled from these  items.

    Private Property CommServerActivityType() As CommServerActivityType_e
        Get
            Return _comsvractivitytype
        End Get
        Set(ByVal value As CommServerActivityType_e)
            ' Set by DoCommCommand before each server runs, so AddCommMSGToList tags its items
            ' with the server in use.
            _comsvractivitytype = value
        End Set
    End Property

    ''' <summary>
    ''' Links both servers back to this manager, turns on worker progress and cancellation, passes
    ''' threadObj on through SynchronizingObject and starts a one-second timer that drains
    ''' QueuedTasks; a Nothing server makes the first dereference throw and skips the remaining
    ''' setup, including the timer.
    ''' </summary>
    Public Sub New(ByVal convServ As IConventionalCommServer, ByVal accServ As IACCComServer, ByVal threadObj As Object)
        Try
            ' Assigning the WithEvents fields attaches this class's handlers to the servers'
            ' events.
            _accServer = accServ
            _convServer = convServ
            _accServer.Parent = Me
            _convServer.Parent = Me
            _commWorker.WorkerReportsProgress = True
            _commWorker.WorkerSupportsCancellation = True
            SynchronizingObject = threadObj
            ' A System.Timers.Timer with a SynchronizingObject raises Elapsed on that object's
            ' thread; with Nothing, Elapsed runs on a thread-pool thread.
            _queueTmr = New Timers.Timer(1000)
            _queueTmr.SynchronizingObject = threadObj
            ' Polling starts at construction; each tick waits until a system object is set before
            ' taking anything from the queue.
            _queueTmr.Start()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both servers receive the same selected device regardless of its type.
    ''' </summary>
    Public Sub SetSelectedObject(ByVal sysDevice As Object) Implements ICommServer.SetSelectedObject
        Try
            ACCCommServer.SetSelectedObject(sysDevice)
            ConventionalCommServer.SetSelectedObject(sysDevice)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property ActiveCommand() As CommAction Implements ICommServer.ActiveCommand
        Get
            Return _activeCommand
        End Get
        Set(ByVal value As CommAction)
            ' Stored before the Nothing check, so assigning Nothing clears the manager's command
            ' but leaves each server's command as it was.
            _activeCommand = value
            If value Is Nothing Then
                Exit Property
            End If
            ' ACC actions go only to the ACC server, conventional actions only to the conventional
            ' server, and every other class, such as SystemAction, to both.
            If value.CommActionClass = CommActionClass_e.ACCAction Then
                ACCCommServer.ActiveCommand = value
            ElseIf value.CommActionClass = CommActionClass_e.ConventionalAction Then
                ConventionalCommServer.ActiveCommand = value
            Else
                ACCCommServer.ActiveCommand = value
                ConventionalCommServer.ActiveCommand = value
            End If
        End Set
    End Property

    Public Property CommStartedTime() As Date
        Get
            Return _commStartedTime
        End Get
        Set(ByVal value As Date)
            _commStartedTime = value
        End Set
    End Property
    Public Property CommEndedTime() As Date
        Get
            Return _commEndedTime
        End Get
        Set(ByVal value As Date)
            _commEndedTime = value
        End Set
    End Property
    Public Property ComCancelled() As Boolean Implements ICommServer.ComCancelled
        Get
            Return _comCancelled
        End Get
        Set(ByVal Value As Boolean)

            ' Any assignment, True or False, is pushed to both servers and then empties
            ' QueuedTasks.
            _comCancelled = Value
            Try
                If ACCCommServer IsNot Nothing Then
                    ACCCommServer.ComCancelled = Value
                End If
                ' DoEvents lets pending window messages on the calling thread run between the two
                ' server assignments.
                Application.DoEvents()

                If ConventionalCommServer IsNot Nothing Then
                    ConventionalCommServer.ComCancelled = Value
                End If
                Application.DoEvents()
                Try
                    ' Locks the queue's ICollection.SyncRoot while clearing it.
                    SyncLock CType(QueuedTasks, ICollection).SyncRoot
                        QueuedTasks.Clear()
                    End SyncLock

                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try

        End Set
    End Property

    Public Property IsAutoSynch() As Boolean Implements ICommServer.IsAutoSynch
        Get
            Return _isAutoSynch
        End Get
        Set(ByVal Value As Boolean)
            _isAutoSynch = Value
        End Set
    End Property

    Public Sub ComFinished() Implements ICommServer.ComFinished
    End Sub

    ''' <summary>
    ''' Relayed from both servers with this manager as the sender.
    ''' </summary>
    Public Event LEDStatusCh(ByVal sender As Object, ByVal ledStatus As mdlShared.LEDCommStatus_e) Implements ICommServer.LEDStatusCh
    ''' <summary>
    ''' Forwards every item to PostCommListenerItem listeners, but while ComCancelled is True only
    ''' ComCancelled-type messages are recorded in LastCommReport; Nothing items are ignored
    ''' altogether.
    ''' </summary>
    Private Sub AddCommListenerItem(ByVal cli As CommListenerItem, ByVal csa As CommServerActivityType_e)
        Try
            If cli Is Nothing Then
                Exit Sub
            End If
            If LastCommReport IsNot Nothing Then
                If ComCancelled = False Then
                    LastCommReport.ListenerItems.Add(cli)
                Else
                    If cli.CommMSGType = CommMSGType_e.ComCancelled Then
                        LastCommReport.ListenerItems.Add(cli)
                    End If
                End If
            End If
            RaiseEvent PostCommListenerItem(Me, cli, csa)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Exceptions from listeners are ignored here, as the inline comment explains.
    ''' </summary>
    Private Sub _accServer_ConfigureCommServer(ByVal sender As Object, ByVal csa As CommServerActivityType_e) Handles _accServer.ConfigureCommServer
        Try
            RaiseEvent ConfigureCommListener(Me, CommServerActivityType_e.ACCCommunication)
        Catch ex As Exception
            'if you get an exception here, don't do anything.  This is simply because of a lack of necessary control in another area.  it doesn't affect processing.
        End Try
    End Sub
    Private Sub _accServer_LEDStatusCh(ByVal sender As Object, ByVal ledStatus As mdlShared.LEDCommStatus_e) Handles _accServer.LEDStatusCh
        Try
            RaiseEvent LEDStatusCh(Me, ledStatus)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Items from both servers go through AddCommListenerItem, so the same cancellation filter
    ''' applies to them.
    ''' </summary>
    Private Sub _accServer_PostCommListenerItem(ByVal sender As Object, ByVal cli As CommListenerItem, ByVal csa As CommServerActivityType_e) Handles _accServer.PostCommListenerItem
        Try

            AddCommListenerItem(cli, csa)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Event PostCommListenerItem(ByVal sender As Object, ByVal cli As CommListenerItem, ByVal csa As CommServerActivityType_e) Implements ICommServer.PostCommListenerItem

    Private Sub _convServer_ConfigureCommServer(ByVal sender As Object, ByVal csa As CommServerActivityType_e) Handles _convServer.ConfigureCommServer
        Try
            RaiseEvent ConfigureCommListener(Me, CommServerActivityType_e.LegacyCommunication)
        Catch ex As Exception
            'if you get an exception here, don't do anything.  This is simply because of a lack of necessary control in another area.  it doesn't affect processing.
        End Try
    End Sub
    Private Sub _convServer_LEDStatusCh(ByVal sender As Object, ByVal ledStatus As mdlShared.LEDCommStatus_e) Handles _convServer.LEDStatusCh
        Try
            RaiseEvent LEDStatusCh(Me, ledStatus)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _convServer_PostCommListenerItem(ByVal sender As Object, ByVal cli As CommListenerItem, ByVal csa As CommServerActivityType_e) Handles _convServer.PostCommListenerItem
        Try

            AddCommListenerItem(cli, csa)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Failure items from the servers are collected in _commFailureItems by the handlers below;
    ''' this class does not raise the event itself.
    ''' </summary>
    Public Event PostCommFailureItem(ByVal sender As Object, ByVal cfi As CommFailureItem) Implements ICommServer.PostCommFailureItem
    Private Sub _accServer_PostCommFailureItem(ByVal sender As Object, ByVal cfi As CommFailureItem) Handles _accServer.PostCommFailureItem
        Try

            ' The counter and the list grow together and are both reset at the start of
            ' DoCommCommand; only the list's Count reaches the report.
            _totalFailCount += 1
            _commFailureItems.Add(cfi)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _convServer_PostCommFailureItem(ByVal sender As Object, ByVal cfi As CommFailureItem) Handles _convServer.PostCommFailureItem
        Try
            _totalFailCount += 1
            _commFailureItems.Add(cfi)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a system auto-sync at once, refusing while IsCommunicating; unlike
    ''' AutoSynchronizeSystem it checks neither the worker's IsBusy nor whether SystemObject is
    ''' Nothing, and leaves ISACCOnly at its default.
    ''' </summary>
    Public Sub DoSystemSync()
        Try
            If IsCommunicating Then Exit Sub

            Dim cmd As New CommAction
            cmd.DevRef = SystemObject
            cmd.Action = CommActionType_e.AutoSyncCheck
            cmd.IsAutoSync = True
            cmd.DevType = DeviceType_e.SystemType 'for now
            ActiveCommand = cmd
            ExecuteCommCommand()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Task Manager Event Handlers"

    ''' <summary>
    ''' Its Elapsed event is handled by _queueTmr_Tick; the interval and SynchronizingObject are set
    ''' in the constructor.
    ''' </summary>
    Private WithEvents _queueTmr As System.Timers.Timer

    ''' <summary>
    ''' Turns an alarm-sync or auto-sync task into a system-level command and enqueues it for the
    ''' queue timer, never starting the worker directly; other task types produce nothing.
    ''' </summary>
    Public Function DoTask(ByVal tsk As BasicTask) As Boolean
        Try

            Dim cmd As New CommAction

            If TypeOf (tsk) Is AlarmSyncTask Then
                ' With no synchronizing object the command is queued without asking, after closing
                ' open modal forms.
                If SynchronizingObject Is Nothing Then
                    cmd.DevRef = SystemObject
                    cmd.Action = CommActionType_e.AlarmSyncCheck
                    cmd.DevType = DeviceType_e.SystemType
                    cmd.IsAutoSync = True
                    KillOpenForms()
                    QueuedTasks.Enqueue(cmd)
                Else
                    ' ShowDialog blocks this call until the countdown dialog closes; only an OK
                    ' result queues the command, and Using disposes the dialog afterwards.
                    Using frm As New frmAutoSyncCountdown
                        frm.StartPosition = FormStartPosition.CenterScreen
                        frm.CommActionType = CommActionType_e.AlarmSyncCheck
                        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            cmd.DevRef = SystemObject
                            cmd.Action = CommActionType_e.AlarmSyncCheck
                            cmd.DevType = DeviceType_e.SystemType
                            cmd.IsAutoSync = True
                            ' Closes the modal forms still open before queuing, so the queued sync
                            ' runs with no modal dialog left open.
                            KillOpenForms()
                            QueuedTasks.Enqueue(cmd)
                        End If
                    End Using

                End If
            ElseIf TypeOf (tsk) Is AutoSyncTask Then
                If SynchronizingObject Is Nothing Then
                    cmd.DevRef = SystemObject
                    cmd.Action = CommActionType_e.AutoSyncCheck
                    cmd.IsAutoSync = True
                    cmd.DevType = DeviceType_e.SystemType
                    KillOpenForms()
                    QueuedTasks.Enqueue(cmd)
                Else
                    Using frm As New frmAutoSyncCountdown
                        frm.StartPosition = FormStartPosition.CenterScreen
                        frm.CommActionType = CommActionType_e.AutoSyncCheck
                        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            cmd.DevRef = SystemObject
                            cmd.Action = CommActionType_e.AutoSyncCheck
                            cmd.IsAutoSync = True
                            cmd.DevType = DeviceType_e.SystemType
                            KillOpenForms()
                            QueuedTasks.Enqueue(cmd)
                        End If
                    End Using
                End If
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try

            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Hides the form through BeginInvoke on the form's own thread and returns without waiting;
    ''' BeginInvoke needs the form's handle to exist.
    ''' </summary>
    Public Shared Sub HideForm(ByVal frm As Form)
        Try
            If frm IsNot Nothing Then
                ' The form passed as the delegate argument is dropped by relaxed delegate
                ' conversion, because Hide takes no parameters.
                frm.BeginInvoke(New HideFormDelegate(AddressOf frm.Hide), frm)
            End If
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("CommMGR")
            ueh.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Main forms are left open, comm status windows are only hidden, and any other form has Close
    ''' queued on its own thread and is then disposed from the calling thread.
    ''' </summary>
    Public Shared Sub KillForm(ByVal frm As Form)
        Try
            If TypeOf (frm) Is IMainForm Then Exit Sub
            If TypeOf (frm) Is ICommStatusWindow Then
                HideForm(frm)
                Exit Sub
            End If
            If frm IsNot Nothing Then
                frm.BeginInvoke(New KillFormDelegate(AddressOf frm.Close))
            End If
            Try
                ' Dispose runs right after Close has been queued, and any exception from it is
                ' ignored.
                If Not (TypeOf (frm) Is ICommStatusWindow) Then frm.Dispose()
            Catch
            End Try
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("CommMGR")
            ueh.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Closes every open modal form through KillForm.
    ''' </summary>
    Private Sub KillOpenForms()
        Try
            If Application.OpenForms.Count > 0 Then
                Dim frm As Form
                ' Walks the collection from the end so indices stay valid if forms drop out of
                ' OpenForms during the loop.
                For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
                    frm = Application.OpenForms.Item(i)
                    If frm IsNot Nothing Then
                        If frm.Modal Then
                            KillForm(frm)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Alarm sync runs only when idle and is otherwise dropped; auto-sync runs through DoTask when
    ''' idle, replaces a running alarm sync, and is dropped while any other command runs.
    ''' </summary>
    Private Sub DoSystemTask(ByVal tsk As BasicTask)
        ' do the command passed by the task
        Try
            If TypeOf tsk Is SystemTask Then
                If TypeOf tsk Is AlarmSyncTask Then
                    If Not IsCommunicating Then
                        DoTask(tsk)
                    End If
                ElseIf TypeOf tsk Is AutoSyncTask Then
                    If Not IsCommunicating Then
                        DoTask(tsk)
                    Else
                        ' An auto-sync takes priority over an alarm sync that is running: it is
                        ' handed to the system's own queue and the current run is cancelled.
                        If ActiveCommand.Action = CommActionType_e.AlarmSyncCheck Then
                            Dim act As New CommAction
                            act.Action = CommActionType_e.AutoSyncCheck
                            act.DevRef = SystemObject
                            act.IsAutoSync = True
                            ' It goes to the system's queue rather than QueuedTasks because the
                            ' ComCancelled assignment two lines down empties QueuedTasks; this
                            ' cast needs the system object to implement IETSystem.
                            CType(SystemObject, IETSystem).AddCmdToQueue(act)
                            ' CancelAsync only sets the worker's CancellationPending; the servers
                            ' learn of the cancellation through the ComCancelled setter on the
                            ' next line.
                            CancelCommunication()
                            ComCancelled = True
                        End If
                    End If
                ElseIf TypeOf (tsk) Is SiCiWaterDeficitAdjustTask Then
                    'this task gets done elsewhere -- see mdlCommunication
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _TaskMGR_PerformTask(ByVal sender As Object, ByVal tsk As BasicTask) Handles _TaskMGR.PerformTask
        Try
            ' Every task the manager fires goes through DoSystemTask, which filters by task type.
            DoSystemTask(tsk)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region


    Public Event PostCommCancelled(ByVal sender As Object) Implements ICommServer.PostCommCancelled

    Private Sub _convServer_EnableReportButton(ByVal sender As Object) Handles _convServer.EnableReportButton
        Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Event PostReportForPrinting(ByVal sender As Object, ByVal dataObj As Object, ByVal colMaps As ControllerEmulation.ColInfoCollection) Implements ICommServer.PostReportForPrinting

    ''' <summary>
    ''' Re-raises with the caller's sender, not this manager.
    ''' </summary>
    Public Sub PrintReport(ByVal sender As Object, ByVal dataObj As Object, ByVal colMaps As ControllerEmulation.ColInfoCollection)
        RaiseEvent PostReportForPrinting(sender, dataObj, colMaps)
    End Sub

    ''' <summary>
    ''' Collects the ET source controllers a command needs: a single controller gives itself when it
    ''' is its own ET source, or else the system's source for its ETSourceID with
    ''' requiresSeparateConnectPass set; a site or the whole system gives each distinct ETSource
    ''' once. A Nothing command or device, or an unlisted device type, gives an empty collection,
    ''' and an exception gives Nothing.
    ''' </summary>
    Private Function GetUniqueETSourcesFromActiveCMD(ByVal cmd As CommAction, ByRef requiresSeparateConnectPass As Boolean) As Collections.ObjectModel.Collection(Of IETController)
        'assume that most of the time, there will be a many to 1 relationship between controllers and etsources
        'the primary purpose of this function is to find all ET sources associated with the list of ACC controllers in the CommActions action argument
        Try
            requiresSeparateConnectPass = False
            Dim etSources As New Collections.ObjectModel.Collection(Of ControllerEmulation.IETController)
            ' Used as a set of ETSourceIDs already added; key and value are the same ID.
            Dim uniqueIDs As New Generic.Dictionary(Of Integer, Integer)
            If cmd Is Nothing Then Return etSources
            If cmd.DevRef Is Nothing Then Return etSources
            Select Case cmd.DevType
                Case DeviceType_e.ACCControllerType
                    Dim ets As IETController = cmd.DevRef
                    ' For example a controller with ControllerID 12 and ETSourceID 12 is its own
                    ' source, while ETSourceID 7 makes the system look up controller 7.
                    If ets.ETSourceID = ets.ControllerID Then
                        etSources.Add(ets)
                    Else
                        requiresSeparateConnectPass = True
                        'not in the same site -- we need to find the ET source
                        Dim sys As IETSystem = SystemObject
                        ' If the lookup returns Nothing the collection stays empty but the flag
                        ' remains True.
                        Dim etc As IETController = sys.GetETSource(ets.ETSourceID)
                        If etc IsNot Nothing Then
                            etSources.Add(etc)
                        End If

                    End If
                    Return etSources
                Case DeviceType_e.ControllerType
                    Dim ets As IETController = cmd.DevRef
                    If ets.ETSourceID = ets.ControllerID Then
                        etSources.Add(ets)
                    Else
                        requiresSeparateConnectPass = True
                        'not in the same site -- we need to find the ET source
                        Dim sys As IETSystem = SystemObject
                        Dim etc As IETController = sys.GetETSource(ets.ETSourceID)
                        If etc IsNot Nothing Then
                            etSources.Add(etc)
                        End If

                    End If
                    Return etSources
                Case DeviceType_e.ACCLocationType
                    ' A location-type device that is not an IETSite gives an empty collection.
                    If TypeOf (cmd.DevRef) Is IETSite Then 'site
                        Dim s As IETSite = cmd.DevRef
                        Dim ctlrs As Collection(Of IETController) = s.GetControllers
                        For Each ctlr As IETController In ctlrs
                            If ctlr.ETSource IsNot Nothing Then
                                ' For example controllers whose sources have IDs 4, 4 and 9 give
                                ' two entries, 4 and 9, in the order first seen.
                                If uniqueIDs.ContainsKey(ctlr.ETSource.ETSourceID) = False Then
                                    etSources.Add(ctlr.ETSource)
                                    uniqueIDs.Add(ctlr.ETSource.ETSourceID, ctlr.ETSource.ETSourceID)
                                End If
                            End If
                        Next
                        Return etSources
                    Else
                        Return etSources
                    End If
                Case DeviceType_e.LocationType 'site
                    If TypeOf (cmd.DevRef) Is IETSite Then 'site
                        Dim s As IETSite = cmd.DevRef
                        Dim ctlrs As Collection(Of IETController) = s.GetControllers
                        For Each ctlr As IETController In ctlrs
                            If ctlr.ETSource IsNot Nothing Then
                                If uniqueIDs.ContainsKey(ctlr.ETSource.ETSourceID) = False Then
                                    etSources.Add(ctlr.ETSource)
                                    uniqueIDs.Add(ctlr.ETSource.ETSourceID, ctlr.ETSource.ETSourceID)
                                End If
                            End If
                        Next
                        Return etSources
                    Else
                        Return etSources
                    End If
                Case DeviceType_e.SystemType
                    Dim sys As IETSystem = SystemObject
                    ' Sites whose controller collection is Nothing are skipped; a Nothing site
                    ' collection throws into the catch, and the method returns Nothing.
                    Dim sites As Collection(Of IETSite) = sys.GetSites
                    For Each s As IETSite In sites
                        Dim controllers As Collection(Of IETController) = s.GetControllers
                        If controllers IsNot Nothing Then
                            For Each ctlr As IETController In controllers
                                If ctlr.ETSource IsNot Nothing Then
                                    If uniqueIDs.ContainsKey(ctlr.ETSource.ETSourceID) = False Then
                                        etSources.Add(ctlr.ETSource)
                                        uniqueIDs.Add(ctlr.ETSource.ETSourceID, ctlr.ETSource.ETSourceID)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    Return etSources

                Case Else
                    Return etSources
            End Select
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Rolls an ET log over once it passes 5,000,000 bytes by moving it into the data folder under
    ''' a timestamped name; smaller files stay in place.
    ''' </summary>
    Private Sub MoveETLog(ByVal strPath As String)
        Try
            ' For a missing file, reading Length throws FileNotFoundException, which the outer
            ' catch handles.
            Dim fi As New FileInfo(strPath)

            Dim strHour As String
            Dim strMinute As String
            Dim strSecond As String
            ' Hour is on the 24-hour clock, so at 15:07:05 the time part of the name becomes
            ' 1507.05.pm; month and day are not zero-padded.
            If Date.Now.Hour.ToString.Length = 1 Then
                strHour = "0" & Date.Now.Hour.ToString
            Else
                strHour = Date.Now.Hour
            End If
            If Date.Now.Minute.ToString.Length = 1 Then
                strMinute = "0" & Date.Now.Minute.ToString
            Else
                strMinute = Date.Now.Minute
            End If
            Dim strAMPM As String
            If Date.Now.Hour < 12 Then
                strAMPM = "am"
            Else
                strAMPM = "pm"
            End If
            ' Format with "00" pads the seconds in the same way as the manual padding of hour and
            ' minute above.
            strSecond = Format(Date.Now.Second, "00")
            If fi.Length > 5000000 Then

                Try
                    Dim strDataPath As String = GetDataPath()
                    ' MoveTo throws if a file with the same name already exists, for example after
                    ' two rollovers within one second; the inner catch handles it.
                    fi.MoveTo(strDataPath & "\ETComm_" & Date.Now.Month & "." & Date.Now.Day & "." & Date.Now.Year & "_" & strHour & strMinute & "." & strSecond & "." & strAMPM & ".log")

                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the data folder by the entry assembly's name: one name pattern gets a fixed folder
    ''' under CommonApplicationData, a second uses the startup folder, and any other gets a folder
    ''' under CommonApplicationData named after the assembly, created if missing; errors return
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetDataPath() As String
        Try
            ' GetEntryAssembly returns Nothing when there is no managed entry assembly; the next
            ' line then throws and the method returns Nothing.
            Dim assy As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            Dim assyName As reflection.AssemblyName
            assyName = assy.GetName
            If assyName.Name Like "IMMS*" Then
                ' A failure to create the folder is ignored here and the path is still returned.
                Try
                    If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS") Then
                        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS")
                    End If
                Catch ex As Exception

                End Try
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS"
            ElseIf assyName.Name Like "Surveyor*" Then
                Return Application.StartupPath
            Else
                If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & assyName.Name) Then
                    Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & assyName.Name)
                End If
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & assyName.Name
            End If
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("ACCClasses")
            ueh.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' NotSupported means the ET feature is off; NotApplicable, the zero value, means the command
    ''' asked for nothing or there was nothing to query.
    ''' </summary>
    Private Enum ETRainRetrievalResult
        NotApplicable
        Success
        Failed
        Cancelled
        NotSupported
    End Enum
    ''' <summary>
    ''' When ET is enabled and the command asks for an ET check, groups the command's enabled ET
    ''' sources under their enabled parent sites, fetches ET and rain for those sites through the
    ''' ACC server, and if not cancelled pushes the values down to every dependent controller; with
    ''' no enabled site the function ends without a Return and yields NotApplicable.
    ''' </summary>
    Private Function DoETRainCommands(ByVal cmd As CommAction) As ETRainRetrievalResult
        Try
            If ApplicationFeaturesManager.ETEnabled = False Then Return ETRainRetrievalResult.NotSupported
            If cmd.IsETCheckRetrieveRequired = True Then
                Dim oneSiteETSource As Boolean = False
                Dim etSite As IETSite
                Dim siteHash As New Generic.Dictionary(Of Integer, IETSite)
                Try
                    ' Writes a header to the ET log; a logging failure here does not stop the
                    ' retrieval.
                    WriteToETLog(GetApplicationVersion, False, False)
                    WriteToETLog("---------------------------------------------", False, False)
                    If cmd.DevRef IsNot Nothing Then
                        WriteToETLog("Executing function DoETRainCommands for " & cmd.DevRef.ToString, False, False)
                    Else
                        WriteToETLog("Executing function DoETRainCommands", False, False)
                    End If
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try
                WriteToETLog("Gathering Unique ET Sources in System", False, False)
                Dim etSources As Collections.ObjectModel.Collection(Of IETController) = GetUniqueETSourcesFromActiveCMD(cmd, oneSiteETSource)
                ' Clears the ET sources of every site before they are reassigned below, so each
                ' run starts from empty per-site lists; this needs the system object to implement
                ' IETSystem.
                CType(SystemObject, IETSystem).ClearETSiteETSources()
                If etSources IsNot Nothing Then
                    For Each etc As IETController In etSources
                        ' Starts True, so a source whose commenabled cannot be read late-bound is
                        ' treated as enabled once the exception is logged.
                        Dim enabled As Boolean = True
                        Try
                            enabled = CObj(etc).commenabled
                        Catch ex As Exception
                            _ex.HandleException(ex, True)
                        End Try
                        If enabled = True Then
                            WriteToETLog("Unique ET source <" & etc.ToString & "> is enabled", False, False)
                            Dim parentSite As IETSite
                            Dim o As Object = CType(etc, IController).GetParentSite
                            Try
                                ' The same variable is reused for the parent site; if that read
                                ' fails, the controller's value carries over.
                                enabled = o.commenabled
                            Catch ex As Exception
                                _ex.HandleException(ex, True)
                            End Try
                            If enabled Then
                                ' Parents that are not IETSite are skipped silently.
                                If TypeOf (o) Is IETSite Then
                                    parentSite = o
                                    ' For example sources A and B in site 3: A is added to the
                                    ' site and the site is stored under ID 3, then B is added to
                                    ' that stored site, which ends with A and B.
                                    If siteHash.ContainsKey(parentSite.SiteID) = False Then
                                        'If sitehash doesn't contain the parentsite object, then make it
                                        parentSite.ETSources.Add(etc)
                                        siteHash.Add(parentSite.SiteID, parentSite)
                                    Else
                                        'If the parentsite is already present in sitehash, then just update its itemarray
                                        Dim targetParentSite As IETSite = siteHash.Item(parentSite.SiteID)
                                        If targetParentSite IsNot Nothing Then
                                            targetParentSite.ETSources.Add(etc)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            WriteToETLog("Unique ET source <" & etc.ToString & "> is disenabled", False, False)
                        End If
                    Next
                    If siteHash IsNot Nothing Then
                        If siteHash.Count > 0 Then
                            Try
                                If siteHash.Count = 1 Then
                                    If ActiveCommand.IsForSync Then
                                    Else
                                    End If
                                Else
                                    Select Case ActiveCommand.CommandLevel
                                        Case CommandLevel_e.SystemLevel
                                        Case CommandLevel_e.SiteLevel
                                        Case CommandLevel_e.ControllerLevel

                                    End Select
                                End If
                            Catch ex As Exception
                                _ex.HandleException(ex, True)
                            End Try
                            ' The site dictionary travels as CmdData so the ACC server receives
                            ' the grouped sites; ParentCommand links back to the original command.
                            Dim ETRainCmd As New CommAction
                            ETRainCmd.ParentCommand = cmd
                            ETRainCmd.DevRef = ActiveCommand.DevRef
                            ETRainCmd.DevType = ActiveCommand.DevType
                            ETRainCmd.CmdData = siteHash
                            If siteHash.Count > 0 Then
                                ETRainCmd.Action = CommActionType_e.SystemGetETandRainAccumulation
                                ' Set directly on the ACC server, so the manager's ActiveCommand
                                ' still refers to cmd while the retrieval runs.
                                ACCCommServer.ActiveCommand = ETRainCmd
                                WriteToETLog("Ready to execute ACCCommServer.ExecuteCommCommand() for SystemGetETandRainAccumulation", False, False)
                                ' Runs synchronously on the current thread, which during
                                ' DoCommCommand is the worker thread.
                                Dim res As CommActionResult_e = ACCCommServer.ExecuteCommCommand
                                ' A cancellation during retrieval returns Failed without any
                                ' trickle-down.
                                If ComCancelled = False Then
                                    Try
                                        For Each el As KeyValuePair(Of Integer, IETSite) In siteHash
                                            etSite = el.Value
                                            If etSite IsNot Nothing Then
                                                Dim ctlrs As ICollection(Of IETController) = etSite.GetControllers
                                                If ctlrs IsNot Nothing Then
                                                    For Each etc As IETController In ctlrs
                                                        Dim ets As ICollection(Of IETController) = CType(SystemObject, IETSystem).GetAllETDependents(etc.ControllerID)
                                                        If ets IsNot Nothing Then
                                                            For Each ctlr As IETController In ets
                                                                Dim isDebug As Boolean = ctlr.HasSeparateDebugFile
                                                                WriteToETLog("Performing ETTrickledown for controller " & CType(ctlr, IController).ControllerName, False, isDebug)
                                                                ACCCommServer.DoETTrickleDown(ctlr)
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    Catch ex As Exception
                                        _ex.HandleException(ex, True)
                                    End Try
                                Else
                                    Return ETRainRetrievalResult.Failed
                                End If
                                ' Only the retrieval command's result decides Success; errors
                                ' during trickle-down are logged and do not change it.
                                Select Case res
                                    Case CommActionResult_e.Success
                                        Return ETRainRetrievalResult.Success
                                    Case Else
                                        Return ETRainRetrievalResult.Failed
                                End Select
                            Else
                                Return ETRainRetrievalResult.NotApplicable
                            End If
                        End If
                    End If
                End If
            Else
                Return ETRainRetrievalResult.NotApplicable
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                WriteToETLog("---------------------------------------------", False, False)
                ' Restores cmd as ActiveCommand, which pushes it back into the servers after the
                ' retrieval command replaced the ACC server's command.
                ActiveCommand = cmd
            Catch ex As Exception

            End Try
        End Try
    End Function
    Private Shared Function GetApplicationVersion() As String
        Try
            Dim ver As Integer
            Dim revis As Integer
            Dim majorVer As Integer
            Dim minorVer As Integer
            majorVer = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Major
            minorVer = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Minor
            ver = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Build
            revis = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Revision
            Dim strAppVersion As String = majorVer & "." & minorVer & "." & ver & "." & revis
            Return strAppVersion
        Catch ex As Exception

        End Try

    End Function

    Public Sub SignalCommStart(ByVal obj As CommunicationManager)
        Try
            ' Raised on whatever thread called ExecuteCommCommand, before the worker starts.
            RaiseEvent CommStarting(obj)
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("CommMGR")
            ueh.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread: resets counts and the report, backs up, marks the manager as
    ''' communicating, runs ET retrieval and the command on the server(s) for its class, compiles
    ''' the report and raises history events; its Finally always clears IsCommunicating and raises
    ''' the end events.
    ''' </summary>
    Private Function DoCommCommand(ByVal e As DoWorkEventArgs) As CommActionResult_e
        Try
            ' Port enumeration returns straight from the ACC server without resets, backup or
            ' start events, yet the Finally still runs and raises CommStatusChange False and
            ' CommFinished.
            If ActiveCommand.Action = CommActionType_e.ReturnAvailablePorts Then
                SetSelectedObject(ActiveCommand.DevRef)
                Return ACCCommServer.ExecuteCommCommand()
            End If
            ' Reset for every run so the report counts only this command's failures.
            _totalFailCount = 0
            _commFailureItems.Clear() 'clear all the failure items (per CommMGR)
            Try

                ' Hands the worker's DoWorkEventArgs to WorkerEventArgs; any error while resetting
                ' the server counters is ignored.
                WorkerEventArgs = e
                ACCCommServer.FailedCount = 0
                ConventionalCommServer.FailedCount = 0
                ConventionalCommServer.CommAttempted = False
            Catch
            End Try
            Dim cmd As CommAction = ActiveCommand

            ' Resets cancellation for this run; through the setter it also empties QueuedTasks
            ' again.
            ComCancelled = False
            _cancelPerformed = False
            ' A fresh report for each run; items recorded before this point stay in the previous
            ' report.
            LastCommReport = New CommTransmissionReport
            LastCommReport.SimpleSummary.MainCommand = ActiveCommand.ToString

            If cmd Is Nothing Then
                Return CommActionResult_e.NoCommand
            End If

            SetSelectedObject(cmd.DevRef)

            Try
                SilentSaveAndBackup()
            Catch exb As Exception
                'sometimes a silent backup fails
            End Try
            ' Raised on the worker thread, so UI handlers must marshal to their own thread.
            RaiseEvent CommStatusChange(Me, True)
            ' From here to the Finally, IsCommunicating makes ExecuteCommCommand, DoSystemSync and
            ' DoSystemTask refuse new work.
            IsCommunicating = True
            RaiseEvent ClearDownloadSuccessFlags(Me)
            'We need to be able to keep track of the last device that was communicated with
            Try
                ' Late-bound; a system without LastCommDevice is ignored.
                SystemObject.LastCommDevice = ActiveCommand.DevRef
            Catch ex As Exception

            End Try

            Select Case cmd.CommActionClass
                Case CommActionClass_e.ACCAction
                    LastCommReport.TransmissionType = CommServerActivityType_e.ACCCommunication
                    CommServerActivityType = CommServerActivityType_e.ACCCommunication
                    'do weather check and make sure nothing is preventing this call for ETCheck
                    Dim res As ETRainRetrievalResult
                    ' The ET result is not used to decide anything; a cancellation during
                    ' retrieval is caught by the ComCancelled check below.
                    res = DoETRainCommands(cmd)
                    If ComCancelled = False Then
                        If ACCCommServer IsNot Nothing Then
                            ' Reassigned because DoETRainCommands gave the ACC server its own
                            ' retrieval command.
                            ACCCommServer.ActiveCommand = cmd
                            If cmd.IsETRainGetOnly = False Then
                                ' Assigning the function name sets the return value; when it is
                                ' skipped, for example for ET/rain-only commands, the result is
                                ' the enum's zero value.
                                DoCommCommand = ACCCommServer.ExecuteCommCommand
                            End If

                        End If
                    End If

                    RaiseEvent PostLastCommReport(Me, LastCommReport)
                Case CommActionClass_e.ConventionalAction
                    LastCommReport.TransmissionType = CommServerActivityType_e.LegacyCommunication
                    CommServerActivityType = CommServerActivityType_e.LegacyCommunication
                    Dim res As ETRainRetrievalResult
                    res = DoETRainCommands(cmd)
                    If ComCancelled = False Then
                        If ConventionalCommServer IsNot Nothing Then
                            ConventionalCommServer.ActiveCommand = cmd
                            If cmd.IsETRainGetOnly = False Then
                                DoCommCommand = ConventionalCommServer.ExecuteCommCommand
                            End If
                        End If
                    End If
                    RaiseEvent PostLastCommReport(Me, LastCommReport)
                Case CommActionClass_e.SystemAction
                    ' A system action replaces the report created above, so MainCommand set
                    ' earlier is lost until CompileTransmissionReport writes it again.
                    LastCommReport = New CommTransmissionReport
                    LastCommReport.TransmissionType = CommServerActivityType_e.Mixed
                    Dim etRes As ETRainRetrievalResult
                    etRes = DoETRainCommands(cmd)
                    'make sure no et type stuff is messing with this command
                    If ComCancelled = False Then
                        If ACCCommServer IsNot Nothing Then
                            CommServerActivityType = CommServerActivityType_e.ACCCommunication
                            ACCCommServer.ActiveCommand = cmd
                            ' The ACC server runs only when the system has ACC controllers and the
                            ' command is not ET/rain-only.
                            If CType(SystemObject, IETSystem).HasACCControllers AndAlso cmd.IsETRainGetOnly = False Then
                                'only do it if there's something to do
                                DoCommCommand = ACCCommServer.ExecuteCommCommand()


                            End If
                        End If
                    End If
                    ' The conventional part and the timestamps are skipped if either the manager
                    ' or the conventional server is flagged cancelled.
                    If ComCancelled = False AndAlso ConventionalCommServer.ComCancelled = False Then
                        ' Alarm checks and ACC-only commands never reach the conventional server.
                        If ActiveCommand.Action <> CommActionType_e.AlarmSyncCheck AndAlso ActiveCommand.ISACCOnly = False Then
                            If CType(SystemObject, IETSystem).HasSiCiControllers Then
                                If ConventionalCommServer IsNot Nothing Then
                                    CommServerActivityType = CommServerActivityType_e.LegacyCommunication
                                    ConventionalCommServer.ActiveCommand = cmd
                                    ' When both servers run, this overwrites the ACC result, so
                                    ' the function returns the conventional server's result.
                                    DoCommCommand = ConventionalCommServer.ExecuteCommCommand()
                                End If
                            End If
                        End If
                        Dim summary As New CommSimpleSummary
                        ' Sums both servers' FailedCount into an Int16; a sum above 32767 throws,
                        ' the outer catch handles it, and the time stamps below are skipped.
                        summary.TotalFailures = CType(ACCCommServer.FailedCount + ConventionalCommServer.FailedCount, Int16)
                        summary.MainCommand = ActiveCommand.GetNameForGUI
                        LastCommReport.SimpleSummary = summary
                        Dim ts As Date = Now
                        ' Alarm actions record only the alarm time; system and auto sync record
                        ' both times; date and time are stored as the same full timestamp string.
                        Select Case cmd.Action
                            Case CommActionType_e.AlarmSyncCheck, CommActionType_e.SystemReportModeAlarms
                                RaiseEvent PostLastAlarmSyncTime(Me, ts)
                                SystemObject.LastAlarmSyncDate = ts.ToString
                                SystemObject.LastAlarmSyncTime = ts.ToString
                            Case CommActionType_e.SystemSynch, CommActionType_e.AutoSyncCheck
                                RaiseEvent PostLastAlarmSyncTime(Me, ts)
                                RaiseEvent PostLastAutoSyncTime(Me, ts)
                                SystemObject.LastSyncDate = ts.ToString
                                SystemObject.LastSyncTime = ts.ToString

                            Case Else
                        End Select
                    End If
                    ' Raised even when the run was cancelled and the conventional part skipped.
                    RaiseEvent PostLastCommReport(Me, LastCommReport)
            End Select
            Try
            Catch ex As Exception

            End Try
            ' Overwrites the summary's main command and failure total with ActiveCommand.ToString
            ' and the collected failure items.
            CompileTransmissionReport()
            EnableButtons()
            ' History events follow every synch action regardless of cancellation.
            Select Case cmd.Action
                Case CommActionType_e.SystemSynch, CommActionType_e.AutoSyncCheck, CommActionType_e.SiteSynch, CommActionType_e.ControllerSynch
                    Dim dt As Date = Now
                    RaiseEvent CreateHistoricalIrrigationEvents(Me, dt)
            End Select
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                If ActiveCommand IsNot Nothing Then
                    If ActiveCommand.DevRef IsNot Nothing Then
                        If TypeOf (ActiveCommand.DevRef) Is IETController Then
                            Try


                            Catch exsc As Exception
                                _ex.HandleException(exsc, True)
                            End Try

                        End If
                    End If
                End If
                ' Runs on every exit, including early Returns and exceptions, so listeners always
                ' learn that the run ended.
                CommEndedTime = Now
                IsCommunicating = False
                RaiseEvent CommStatusChange(Me, False)
                RaiseEvent CommFinished(Me)
                ComStatus = CommStatus.Idle

            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try
    End Function
    Public Property QueuedTasks() As QueuedCommands
        Get
            Return _queuedTasks
        End Get
        Set(ByVal value As QueuedCommands)
            ' Replacing the queue changes which one the timer drains and which one ComCancelled
            ' clears.
            _queuedTasks = value
        End Set
    End Property
    ''' <summary>
    ''' Only requests cancellation; the run ends when DoCommCommand returns, and RunWorkerCompleted
    ''' reports Cancelled only if DoWorkEventArgs.Cancel was set.
    ''' </summary>
    Public Sub CancelCommunication()
        Try
            If _commWorker.IsBusy Then
                _commWorker.CancelAsync()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread, which does not take the UI thread's culture, so the configured
    ''' culture is applied for each run; "usewindows", compared case-insensitively, keeps the
    ''' thread's own culture, and an invalid name is logged while the run continues.
    ''' </summary>
    Private Sub _commWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _commWorker.DoWork
        Try
            If String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then
                Try
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try
                Try
                    System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try
            End If
            ' Stored as e.Result and read by RunWorkerCompleted.
            e.Result = DoCommCommand(e)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the synchronization context captured by RunWorkerAsync,
    ''' which is the UI thread when the run was started from it.
    ''' </summary>
    Private Sub _commWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _commWorker.RunWorkerCompleted
        Try
            'signals the end of a comm cycle
            If e.Cancelled = False Then
                ' Result is read only when not cancelled, because reading Result of a cancelled
                ' run throws InvalidOperationException.
                _commResult = e.Result
            Else
                If e.Cancelled = True Then
                    RaiseEvent CommCancelled(Me)
                End If
            End If
            RaiseEvent CommWorkerFinished(Me)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _convServer_PostDetailedProgressInfo(ByVal sender As Object, ByVal strMSG As String) Handles _convServer.PostDetailedProgressInfo
        Try
            RaiseEvent PostDetailedProgressInfo(Me, strMSG)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Once a second, if the worker is idle and a system is set, takes one queued command and
    ''' starts it through ExecuteCommCommand.
    ''' </summary>
    Private Sub _queueTmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _queueTmr.Elapsed
        Try
            'checks the queued communication to see if anything is in line to be done
            If _commWorker.IsBusy = False Then
                If SystemObject IsNot Nothing Then
                    If QueuedTasks.Count > 0 Then
                        ' Dequeued before execution, so a command that ExecuteCommCommand rejects
                        ' is not put back; that call also clears whatever remains in the queue.
                        Dim cmd As CommAction = QueuedTasks.Dequeue()
                        If cmd IsNot Nothing Then
                            ActiveCommand = cmd
                            ExecuteCommCommand()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _accServer_ForcedDisconnect(ByVal sender As Object) Handles _accServer.ForcedDisconnect
        Try
            ' Relays a forced disconnect from the ACC server; exceptions from listeners are
            ' ignored.
            RaiseEvent ForcedDisconnect(Me)
        Catch ex As Exception

        End Try
    End Sub
#Region "Delegates"
    ''' <summary>
    ''' Its Form parameter only carries the argument given to BeginInvoke; KillFormDelegate matches
    ''' the parameterless Form.Close.
    ''' </summary>
    Private Delegate Sub HideFormDelegate(ByVal frm As Form)
    Private Delegate Sub KillFormDelegate()
#End Region

End Class
