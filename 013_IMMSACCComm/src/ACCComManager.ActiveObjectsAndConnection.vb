' Holds the communication server's selection state and opens connections for the active command.
' The selection state covers the selected system, site, controller, program, runtime and station,
' plus the active command with its attempt, failure and cancel flags. SetSelectedObject fills the
' typed selection slots from whatever object is passed in. _initializeComVars needs ActiveCommand
' and Parent to be set first, since it reads ActiveCommand.DevRef to clear per-controller timeout
' counts and clears Parent.LastCommReport failures before resetting retries, statistics and
' counters. _connect checks site and controller enablement, then takes a modem, hardwire, GPRS
' proxy or TCP path chosen from the PortSettings, reporting through UpdateGUI and
' LogActionResults. _getETandRainFromSources drives _connect once per ET site and then queries
' each ET source controller until ComCancelled turns True, while Disconnect closes the link and
' clears the site's controller timeout counts.
Imports System.Text
Imports IMSCore
Imports AccServerCore
Imports ControllerEmulation
Imports System.Threading
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlShared
Imports GenericCommManager.mdlApplicationFeatures
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports DraraRen.GlobalUtility
Imports IMSCore.IMMSTools
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region "System Variables"

    'ACC communication server

#Region "Active objects"

    'COM actions from other classes
    Public WithEvents RootCommand As GenericCommManager.mdlDeclarations.CommAction

    ''' <summary>
    ''' Currently active object
    ''' </summary>
    ''' <remarks></remarks>
    Private _activeDeviceRef As Object
    ''' <summary>
    ''' Typed slots filled by SetSelectedObject and read through the Friend properties below; each
    ''' keeps its last value until overwritten, so selecting a site leaves the previous controller,
    ''' program and station in place.
    ''' </summary>
    Private activeSystemRef As IMSCore.CoreFramework.IMMSSystem
    Private activeSiteRef As IMSCore.CoreFramework.SiteACC
    Private activeControllerRef As IMSCore.CoreFramework.ACCController
    Private activeProgramRef As IMSCore.CoreFramework.ACCProgram
    Private activeStartTimeRef As ControllerEmulation.StartTime
    Private activeRunTimeRef As IMSCore.CoreFramework.RuntimeBase
    Private activeStationRef As IMSCore.CoreFramework.Station
#End Region

    ''' <summary>
    ''' Untyped holder for the current device; SetSelectedObject does not touch it, so it can differ
    ''' from the typed slots above.
    ''' </summary>
    Public Property ActiveDeviceRef() As Object
        Set(ByVal Value As Object)
            _activeDeviceRef = Value
        End Set
        Get
            Return _activeDeviceRef
        End Get
    End Property

    Friend Property ActiveSystem() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return activeSystemRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            activeSystemRef = Value
        End Set
    End Property

    Friend Property ActiveSite() As IMSCore.CoreFramework.SiteACC
        Get
            Return activeSiteRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.SiteACC)
            activeSiteRef = Value
        End Set
    End Property

    Friend Property ActiveController() As IMSCore.CoreFramework.ACCController
        Get
            Return activeControllerRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ACCController)
            activeControllerRef = Value
        End Set
    End Property

    Friend Property ActiveProgram() As IMSCore.CoreFramework.ACCProgram
        Get
            Return activeProgramRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ACCProgram)
            activeProgramRef = Value
        End Set
    End Property


    Friend Property ActiveStartTime() As ControllerEmulation.StartTime
        Get
            Return activeStartTimeRef
        End Get
        Set(ByVal Value As ControllerEmulation.StartTime)
            activeStartTimeRef = Value
        End Set
    End Property

    Friend Property ActiveRunTime() As IMSCore.CoreFramework.RuntimeBase
        Get
            Return activeRunTimeRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.RuntimeBase)
            activeRunTimeRef = Value
        End Set
    End Property

    Friend Property ActiveStation() As IMSCore.CoreFramework.StationACC
        Get
            Return activeStationRef
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.StationACC)
            activeStationRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this class's active objects (system,site,ctr,runtime) based on
    ''' 'sysDevice'
    ''' </summary>
    ''' <param name="sysDevice"></param>
    ''' <remarks></remarks>
    Public Sub SetSelectedObject(ByVal sysDevice As Object) Implements ICommServer.SetSelectedObject
        Try
            ' Dispatches on the runtime type in the order below and runs only the first matching
            ' branch. Selecting a program derives controller and then site from it: a program on
            ' controller C of site S sets ActiveProgram, ActiveController = C and ActiveSite = S.
            ' Nothing or an unrecognised type leaves every slot unchanged.
            If TypeOf sysDevice Is IMSCore.CoreFramework.ACCController Then
                ActiveController = sysDevice
                ' A controller without a Site makes ActiveSite Nothing; the system slot is not
                ' derived here and changes only when a system itself is selected.
                ActiveSite = ActiveController.Site
            ElseIf TypeOf sysDevice Is IMSCore.CoreFramework.SiteACC Then
                ActiveSite = sysDevice
            ElseIf TypeOf sysDevice Is IMSCore.CoreFramework.IMMSSystem Then
                ActiveSystem = sysDevice
            ElseIf TypeOf sysDevice Is IMSCore.CoreFramework.ACCProgram Then
                ActiveProgram = sysDevice
                ActiveController = ActiveProgram.Controller
                ActiveSite = ActiveController.Site
            ElseIf TypeOf sysDevice Is IMSCore.CoreFramework.RuntimeBase Then
                ActiveRunTime = sysDevice
            ElseIf TypeOf sysDevice Is IMSCore.CoreFramework.StationACC Then
                ActiveStation = sysDevice
            End If

        Catch ex As Exception
            ' A program whose Controller is Nothing fails on the Site lookup and ends here; slots
            ' already assigned before the failure keep their new values.
            mUnknownExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

    'PUBLIC  -  ACTIVE COMMAND OBJECT
    Dim activeAction As GenericCommManager.mdlDeclarations.CommAction

    ''' <summary>ACTIVE COMMAND - written from CORE, for a SINGLE controller</summary>
    ''' <remarks></remarks>
    Public Property ActiveCommand() As GenericCommManager.mdlDeclarations.CommAction Implements GenericCommManager.mdlDeclarations.IACCComServer.ActiveCommand
        Get
            Return activeAction
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.CommAction)
            activeAction = Value
            ' Mirrors the command into the WithEvents field so any handlers declared with Handles
            ' RootCommand now receive events from the new command and no longer from the old one.
            RootCommand = Value

        End Set
    End Property


    Private _directMode As Boolean

    Public Property DirectMode() As Boolean
        Get
            Return _directMode
        End Get
        Set(ByVal value As Boolean)
            _directMode = value
        End Set
    End Property

    'PUBLIC  -  NUMBER OF COM ATTEMPTS
    Dim totalCommAttempts As Short
    ''' <summary>UPDATED EACH TIME COM IS ATTEMPTED</summary>
    ''' <value>number of com attempts (retries)</value>
    ''' <remarks></remarks>
    Public Property CommAttemptCount() As Short
        Get
            Return totalCommAttempts
        End Get
        Set(ByVal Value As Short)
            totalCommAttempts = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed through IACCComServer.FailedCount; _initializeComVars does not reset it, unlike the
    ''' attempt and retry counters.
    ''' </summary>
    Dim mintFailedComCount As Short
    Public Property FailedCount() As Short Implements GenericCommManager.mdlDeclarations.IACCComServer.FailedCount
        Get
            Return mintFailedComCount
        End Get
        Set(ByVal Value As Short)
            mintFailedComCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Per-command counters zeroed by _initializeComVars, kept apart from FailedCount and
    ''' CommAttemptCount.
    ''' </summary>
    Private _comFailCounter As Short
    Private _retryCounter As Integer

#End Region

#Region "_InitializeComVars"
    ''' <summary>
    ''' initialize communication properties for a new command
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _initializeComVars()
        ' ActiveCommand and Parent are both dereferenced below; if either is missing, the
        ' exception handler takes over and the remaining resets are skipped.
        Try
            ' Going through the property also mirrors False into CommServer.CommCancelled;
            ' PostCommCancelled is raised only for True, so clearing here raises no event.
            ComCancelled = False
            CommServer.CommCancelled = False


            'clear values from last communication
            AccCommServer.ClearLastSentAndReturned()

            ' Statistics are wiped and then re-enabled so the counts gathered cover only this
            ' command.
            AccCommServer.ACoreRef.ClearStats()
            AccCommServer.ACoreRef.STATS_KeepStats = True

            'THIS IS HOW MANY TIMES WE WILL END UP RE-SENDING THE COMMAND.
            AccCommServer.CommRetries = 3

            ' Drops failures recorded by the previous session so the parent's report lists only
            ' this command's failures.
            Parent.LastCommReport.CommFailures.Clear()


            _comFailCounter = 0

            ' Timeout counts are cleared for every controller the command can reach: a site clears
            ' its own controllers, a single controller clears itself, and a system clears the
            ' controllers of each of its sites. A Nothing DevRef or any other type clears none.
            If ActiveCommand.DevRef Is Nothing Then
            ElseIf TypeOf ActiveCommand.DevRef Is SiteBase Then
                'site communication initiated
                'clear COM timeouts from all site's controllers
                For Each c As ControllerBase In CType(ActiveCommand.DevRef, SiteBase).SiteControllers
                    c.ConsecutiveTimeouts = 0
                Next


            ElseIf TypeOf ActiveCommand.DevRef Is ControllerBase Then
                'single controller communication initiated
                'clear COM timeouts
                CType(ActiveCommand.DevRef, ControllerBase).ConsecutiveTimeouts = 0

            ElseIf TypeOf ActiveCommand.DevRef Is IMMSSystem Then
                'system -level communication initiated
                'clear COM timeouts from all controllers
                For Each st As SiteBase In CType(ActiveCommand.DevRef, IMMSSystem).SystemSites
                    For Each c As ControllerBase In st.SiteControllers
                        c.ConsecutiveTimeouts = 0
                    Next
                Next
            End If

            ' Attempt and retry counters restart at zero, so the first _increaseComAttempt call
            ' makes CommAttemptCount 1.
            CommAttemptCount = 0
            _retryCounter = 0


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try


    End Sub
#End Region


#Region "_increaseComAttempt"
    ''' <summary>
    ''' Needed for timing
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _increaseComAttempt()
        ' Adds one through the property, counting from the zero set by _initializeComVars: 1 after
        ' the first attempt, 2 after the second, and so on.
        CommAttemptCount += 1
    End Sub
#End Region

#Region "Communication from Core - Properties and Events"
    'governs ACC communication between ACC and IMMS

    Private blnCommCancelled As Boolean
    ''' <summary>
    ''' Indicates that communication for this session has been cancelled
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ComCancelled() As Boolean Implements GenericCommManager.mdlDeclarations.IACCComServer.ComCancelled
        Get
            Return blnCommCancelled
        End Get
        Set(ByVal Value As Boolean)
            blnCommCancelled = Value
            ' Keeps the CommServer's own flag in step so code watching either flag sees the same
            ' cancellation state.
            CommServer.CommCancelled = Value
            ' Only a cancellation raises PostCommCancelled; clearing the flag, as
            ' _initializeComVars does, is silent.
            If Value Then
                RaiseEvent PostCommCancelled(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether the ACTIVE action is from the interval scheduler.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Dim blnIsAutoSynch As Boolean

    Public Property IsAutoSynch() As Boolean Implements GenericCommManager.mdlDeclarations.IACCComServer.IsAutoSynch
        Get
            Return blnIsAutoSynch
        End Get
        Set(ByVal Value As Boolean)
            blnIsAutoSynch = Value
        End Set
    End Property

    'LED toggle event

#End Region

#Region "Shared Com Resources"

    Public Sub ComFinished() Implements Global.GenericCommManager.mdlDeclarations.IACCComServer.ComFinished
        ' Runs after each session and only raises LEDStatusCh with CommDisconnected; closing the
        ' link is done through Disconnect.
        Try
            'This IS CALLED AFTER EACH SESSION IS COMPLETED
            RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.CommDisconnected)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Connection IMPLEMENTATION"

#Region "-Property Parent"
    Private _parent As CommunicationManager
    ''' <summary>
    ''' Owning CommunicationManager; _initializeComVars reads its LastCommReport, so it must be
    ''' assigned before a command starts.
    ''' </summary>
    Public Property Parent() As GenericCommManager.CommunicationManager Implements GenericCommManager.mdlDeclarations.IACCComServer.Parent
        Get
            Return _parent
        End Get
        Set(ByVal Value As CommunicationManager)
            _parent = Value
        End Set
    End Property
#End Region

#Region "-Runtime Properties"
    'COM SESSION LOG
    Private _lastCommsesslog As CommTransmissionReport
    ''' <summary>
    ''' Latest session report exposed through IACCComServer; it is a separate object from
    ''' Parent.LastCommReport, whose failures _initializeComVars clears.
    ''' </summary>
    Public Property LastCommReport() As GenericCommManager.mdlDeclarations.CommTransmissionReport Implements GenericCommManager.mdlDeclarations.IACCComServer.LastCommReport
        Get
            Return _lastCommsesslog
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.CommTransmissionReport)
            _lastCommsesslog = Value
        End Set
    End Property
#End Region


#Region "ET retrieval"

    ''' <summary>
    ''' Connects to each ET site of the command and retrieves ET and rain
    ''' from the site's ET sources
    ''' </summary>
    ''' <param name="o">command holding the ET sites</param>
    ''' <returns><c>true</c> if all sources were retrieved</returns>
    ''' <remarks></remarks>
    Private Function _getETandRainFromSources(ByVal o As GenericCommManager.mdlDeclarations.CommAction) As Boolean
        Dim readings As AccServerCore.AccCoreFramework.structETSensorReadings
        Dim blnAllRetrieved As Boolean
        Dim ps As PortSettings
        Dim etSites As Dictionary(Of Integer, ControllerEmulation.IETSite)
        Dim st As SiteBase
        Dim ctrl As ControllerBase

        Try
            ' Starts at True and drops to False when any site fails to connect or any source
            ' controller fails to answer. An empty dictionary, or a command without the expected
            ' CmdData, therefore returns True.
            blnAllRetrieved = True
            ' Acts only when DevRef is set and CmdData is a dictionary of ET sites keyed by
            ' integer; otherwise nothing is contacted.
            If Not o.DevRef Is Nothing AndAlso Not o.CmdData Is Nothing AndAlso
                TypeOf o.CmdData Is Dictionary(Of Integer, ControllerEmulation.IETSite) AndAlso
                TypeOf o.CmdData Is Dictionary(Of Integer, ControllerEmulation.IETSite) Then

                etSites = CType(o.CmdData, Dictionary(Of Integer, ControllerEmulation.IETSite))
                For Each kv As KeyValuePair(Of Integer, ControllerEmulation.IETSite) In etSites
                    ' Each IETSite is treated as a SiteBase; a value of another type throws, and
                    ' the handler then makes the whole call return False.
                    st = CType(kv.Value, SiteBase)
                    ps = IMSCore.IMMSTools.GetACCSitePortSettings(st)
                    ' Stores the port settings on the command so the command carries the settings
                    ' of the site currently being contacted.
                    o.PortSettings = ps
                    ' Each site goes through _connect with its enablement checks and GUI messages;
                    ' a failed connection marks the result False but moves on to the next site.
                    If _connect(ps, False) Then
                        For Each src As ControllerEmulation.IETController In st.ETSources
                            ctrl = CType(src, ControllerBase)
                            ' Cleared before the request so a controller that fails shows False
                            ' rather than a result left from an earlier run.
                            ctrl.ETandRainRetrieved = False
                            If SendControllerGetET(o, CType(ctrl, ACCController), True, readings) Then
                                ctrl.ETandRainRetrieved = True
                                ' On success the last retrieval time becomes the RetrievalTime,
                                ' and the log line records that new value.
                                ctrl.ETandRainRetrievalPoint.RetrievalTime = ctrl.ETandRainRetrievalPoint.LastRetrievalTime
                                WriteToCommLog(ctrl.Site.FullName & ", " & ctrl.FullName &
                                    ": Updating ET RetrievalTime property (GetETandRainFromSources) = " &
                                    ctrl.ETandRainRetrievalPoint.RetrievalTime, False, ctrl.HasSeparateDebugFile)
                            Else
                                blnAllRetrieved = False
                            End If
                            ' Cancellation is honoured at boundaries: the inner loop stops after
                            ' the current controller, and the check below stops the outer loop
                            ' after the current site. The result then reflects only what was
                            ' attempted.
                            If ComCancelled Then
                                Exit For
                            End If
                        Next
                    Else
                        blnAllRetrieved = False
                    End If
                    If ComCancelled Then
                        Exit For
                    End If
                Next
            End If
            _getETandRainFromSources = blnAllRetrieved

        Catch ex As Exception
            ' Any exception makes the whole retrieval count as failed, even if some controllers
            ' already succeeded.
            _getETandRainFromSources = False
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region


#Region "Transmission related"


    'WHEN EXPORTING DATABASE WITH MODEM CONNECTION
    'MODEM PORT-MONITOR WOULD FAIL
    Public Sub Disconnect(Optional ByVal ps As PortSettings = Nothing)
        ' The link is closed first; if that throws, the outer handler runs and the timeout reset
        ' is skipped.
        Try
            _accCommServer.Disconnect(False)

            Try
                ' Without settings or a site reference, only the disconnect happens; otherwise
                ' every controller on that site gets ConsecutiveTimeouts = 0 in its own Try, so a
                ' reset failure is reported separately.
                If Not ps Is Nothing AndAlso Not ps.SiteRef Is Nothing Then
                    'ESSENTIAL RESET: a failure at one controller
                    'blocked the rest of the site controllers
                    For Each c As ControllerBase In CType(ps.SiteRef, SiteBase).SiteControllers
                        c.ConsecutiveTimeouts = 0
                    Next
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#End Region


#Region "-IACCComServer Implementation"

    ''' <summary>
    ''' Checks whether communication is enabled for the device of the active command:
    ''' the controller itself, or the site and at least one of its controllers
    ''' =&gt; don't attempt communication otherwise
    ''' </summary>
    ''' <param name="o"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _checkComEnabledBeforeDial(ByVal o As PortSettings) As Boolean
        ' Number of enabled controllers found in the query/system branch.
        Dim intCount As Integer

        Try
            ' Station start requests pass without any enablement check; _connect exempts them from
            ' its site check as well.
            If Me.ActiveCommand.Action = CommActionType_e.RequestStation_StartCurrent Then
                Return True
            End If

            If Not ActiveCommand Is Nothing Then
                With ActiveCommand
                    ' A command level not listed, a Nothing DevRef or a DevRef of another type
                    ' falls out of the Select, and the function returns its default False, as it
                    ' does after an exception.
                    Select Case .CommandLevel

                        Case CommandLevel_e.Controller_IMMS_ACTION
                            If Not .DevRef Is Nothing Then
                                If TypeOf .DevRef Is ControllerBase Then
                                    If CType(.DevRef, ControllerBase).CommEnabled Then
                                        Return True
                                    End If
                                    Return False
                                ElseIf TypeOf .DevRef Is CustomManual Then
                                    If CType(CType(.DevRef, CustomManual).Controller, ControllerBase).CommEnabled Then
                                        Return True
                                    End If
                                    Return False
                                End If
                            End If
                        ' Query and system commands are judged by the site in the port settings:
                        ' the site must be enabled and at least one of its controllers too. An
                        ' enabled site with three controllers, one enabled, returns True; with
                        ' none enabled it returns False, and a disabled site returns False.
                        Case CommandLevel_e.Controller_IMMS_QUERY, CommandLevel_e.System_IMMS
                            'check if at least one controller on the site is enabled
                            If Not o Is Nothing AndAlso Not o.SiteRef Is Nothing AndAlso TypeOf o.SiteRef Is SiteBase Then
                                If CType(o.SiteRef, SiteBase).CommEnabled Then
                                    For Each c As ControllerBase In CType(o.SiteRef, SiteBase).SiteControllers
                                        If c.CommEnabled Then
                                            intCount += 1
                                        End If
                                    Next
                                    If intCount > 0 Then
                                        Return True
                                    End If
                                    Return False
                                End If
                                Return False
                            End If
                    End Select
                End With
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

#End Region


    'PORT MONITOR
    ''' <summary>
    ''' IMPORTANT-ENABLE MODEM LOCK WHEN ATTEMPTING CON..INITIALLY
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Private boolModemLockEnabled As Boolean

    ''' <summary>
    ''' Passed to OpenPortModem as the lock flag; when ACC settings exist, it also triggers a GUI
    ''' notice showing the clamped timeout.
    ''' </summary>
    Public Property ModemLockEnabled() As Boolean
        Get
            Return boolModemLockEnabled
        End Get
        Set(ByVal Value As Boolean)
            boolModemLockEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Connects depending on what kind of connection (modem,serial,tcp,gprs) and
    ''' port settings (<paramref name="o"/>) are provided
    ''' </summary>
    ''' <param name="o">Connection settings</param>
    ''' <returns><c>true</c> if connected; <c>false</c> connection failed</returns>
    ''' <remarks></remarks>
    Private Function _connect(ByVal o As PortSettings, Optional ByVal noLog As Boolean = False) As Boolean
        ' blnFailIsCancelled marks the one failure that has already reported its own reason, so
        ' the Finally block does not add the generic 'Unable to open' message.
        Dim blnSuccess, blnFailIsCancelled As Boolean

        Try

            ' A disabled site stops every command except a station start request. This is the only
            ' early exit that sets blnFailIsCancelled; every other False return, including one
            ' after an exception, also gets the Finally message.
            If ActiveCommand.Action <> CommActionType_e.RequestStation_StartCurrent AndAlso o.SiteRef.commenabled = False Then
                'DO NOT EXECUTE THE COMMAND
                UpdateGUI("Site Communications is Disabled", CommMSGType_e.ReportedActionFailed, CType(o.SiteRef, SiteBase), Nothing, True)
                blnFailIsCancelled = True
                _connect = False
                Exit Function
            End If

            ' And binds tighter than AndAlso, so this reads (neither TcpIP nor GPRSProxy) AndAlso
            ' PortNumber = 0. A modem or serial setting without a port number returns False here
            ' with only the Finally message, while TCP and GPRS ignore the port number.
            If Not o.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.TcpIP And
                   Not o.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.GPRSProxy AndAlso
                   o.PortNumber = 0 Then
                _connect = False
                Exit Function
            End If

            ' For query and system commands this needs the site and at least one controller
            ' enabled; for controller actions it needs the target controller enabled.
            If Not _checkComEnabledBeforeDial(o) Then
                'controller disablement has forced check to fail
                UpdateGUI("Controller(s) on Site are disabled", CommMSGType_e.ReportedActionFailed, CType(o.SiteRef, SiteBase), Nothing, True)

                UpdateGUI("--> Com not attempted for Site", CommMSGType_e.ReportedActionFailed, CType(o.SiteRef, SiteBase), Nothing, True)

                UpdateGUI(ActiveCommand.Action, ActiveCommand.DevRef, CType(o.SiteRef, SiteBase), Nothing, Nothing, "")

                _connect = False
                Exit Function
            End If

            'DISPLAY COMM::CONNECTION SESSION LOG LINES
            Try
                ' The log banner sits in its own Try so a logging failure does not stop the
                ' connection attempt.
                AccCommServer.WriteToLog("", True)
                AccCommServer.WriteToLog("-------------------------SITE CONNECTION--------------------------------", False)
                AccCommServer.WriteToLog("Trying to Connect to " & CType(o.SiteRef, SiteBase).FullName, False)
                AccCommServer.WriteToLog("------------------------------------------------------------------------", False)
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try

            ' Reset on every call so the proxy flag is True only when this call takes the
            ' GPRSProxy branch below.
            CommServer.UseGPRSProxy = False

            ' Modem settings are handled entirely inside this branch, and every path through it
            ' leaves the function, so the hardwire and TCP code below never sees a modem.
            If o.IsModem Then
                'MODEM CONNECTION
                If Len(o.PhoneNumber) > 0 Then
                    UpdateGUI("Dialing " & o.SiteRef.ToString, CommMSGType_e.GeneralMessage, CType(o.SiteRef, SiteBase), Nothing, False)

                    Dim sComPortDescriptSrt As String = "#: " & o.PhoneNumber &
                        ", Baud: " & o.BaudRate &
                        ", " & GetPortDescription(o)

                    UpdateGUI("Settings = <" + sComPortDescriptSrt + ">",
                             CommMSGType_e.GeneralMessageDebug, CType(o.SiteRef, SiteBase), Nothing, True)


                    ' Cleared before dialling so the text parsed after a successful connect comes
                    ' from this dial only.
                    CommServer.ModemConnectedAt = ""


                    Dim cmd As String = o.ModemString

                    Dim acc As DraraRen.GlobalUtility.ACCSettings = CommServer.GetACCSettings
                    ' Without ACC settings, the lock timeout is MODEMLOCK_MAX_SEC. Otherwise the
                    ' configured ModemLockTimeout is clamped: a value below MODEMLOCK_MIN_SEC is
                    ' raised to it, and one above MODEMLOCK_MAX_SEC is lowered to it.
                    Dim modemlockSeconds As Integer = DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC

                    If Not acc Is Nothing Then
                        modemlockSeconds = acc.ModemLockTimeout
                        If modemlockSeconds < DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC Then modemlockSeconds = DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC
                        If modemlockSeconds > DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC Then modemlockSeconds = DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC

                        If ModemLockEnabled Then
                            UpdateGUI(
                                GenericCommManager.I18n.GetString("MODEM_PERSIST_CON_2343") & ", " &
                                    GenericCommManager.I18n.GetString("FORM_TIMEOUT_42") & "=" & modemlockSeconds, CommMSGType_e.ReportedActionFailed, CType(o.SiteRef, SiteBase), Nothing, True)
                        End If

                    End If

                    ' Both OK_e and Connect_e count as connected.
                    Dim resp As ModemResponses = CommServer.OpenPortModem(o.BaudRate, o.PortNumber, True, cmd, ModemLockEnabled, modemlockSeconds)

                    'do not send AT and OK acknowledgments here
                    Select Case resp
                        Case ModemResponses.OK_e
                            blnSuccess = True
                            Exit Select
                        Case ModemResponses.Connect_e
                            blnSuccess = True
                            Exit Select
                        Case ModemResponses.Busy_e, ModemResponses.NoDialtone_e,
                            ModemResponses.NoCarrier_e, ModemResponses.Error_e,
                            ModemResponses.Timeout_e
                            ' Error_e returns at once, so unlike Busy_e, NoDialtone_e, NoCarrier_e
                            ' and Timeout_e it is neither stored in ErrorObject nor passed to
                            ' LogActionResults; the Finally block still reports it. A response
                            ' outside the listed cases leaves blnSuccess False and is logged like
                            ' the others.
                            If resp = ModemResponses.Error_e Then
                                _connect = False
                                Exit Function
                            End If
                            blnSuccess = False
                            Exit Select
                    End Select
                    If blnSuccess = False Then
                        ' The modem response is kept in ErrorObject so LogActionResults can report
                        ' why the dial failed.
                        o.ErrorObject = resp
                        LogActionResults(o, RootCommand, Nothing, Nothing)
                    Else
                        UpdateGUI("Connected to Site '" & o.SiteRef.ToString & "'",
                                 CommMSGType_e.ReportedActionSuccess, CType(o.SiteRef, SiteBase), Nothing, True)

                        ' Extracts the CONNECT text that followed the dial command. For
                        ' ModemConnectedAt = "ATDT123 OK CONNECT 9600", splitting on "ATDT123"
                        ' leaves " OK CONNECT 9600", trimmed to "OK CONNECT 9600" (15 chars);
                        ' CONNECT starts at 4, so Right keeps 15-4+1 = 12 chars, "CONNECT 9600".
                        ' If the dial string is absent, the whole text is shown instead.
                        If Len(CommServer.ModemConnectedAt) > 0 Then
                            Try
                                If InStr(CommServer.ModemConnectedAt, "ATDT" & o.PhoneNumber, CompareMethod.Text) > 0 Then
                                    Dim strResult As String()
                                    Dim strResult2 As String
                                    strResult = Split(CommServer.ModemConnectedAt, "ATDT" & o.PhoneNumber,
                                        -1, CompareMethod.Text)
                                    If strResult.Length > 1 Then
                                        strResult2 = Trim(strResult(1))
                                        ' The presence test is case-sensitive while the position
                                        ' lookup ignores case; both find the same place when
                                        ' CONNECT is in capitals.
                                        If InStr(strResult2, "CONNECT", CompareMethod.Binary) > 0 Then
                                            Try
                                                strResult2 = Right(strResult2, Len(strResult2) -
                                                    InStr(strResult2, "CONNECT", CompareMethod.Text) + 1)
                                                UpdateGUI(strResult2, CommMSGType_e.GeneralMessageDebug, Nothing, Nothing, False)
                                            Catch ex As Exception
                                                'trivial if fails
                                            End Try
                                        End If
                                    End If
                                Else
                                    UpdateGUI(CommServer.ModemConnectedAt, CommMSGType_e.GeneralMessageDebug, CType(o.SiteRef, SiteBase), Nothing, True)
                                End If

                            Catch ex As Exception
                                'DO NOTHING IF THIS FAILS
                            End Try
                        End If
                    End If
                    _connect = blnSuccess
                    Exit Function
                Else
                    ' With no phone number nothing is dialled: the failure is logged, _connect
                    ' stays at its default False, and the Finally message follows.
                    LogActionResults(o, RootCommand, Nothing, Nothing)
                    Exit Function
                End If
            End If

            ' Hardwire opens the serial port with the settings' write delay and also leaves the
            ' function on every path.
            If o.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.hardwire Then

                UpdateGUI("Connecting to " + o.SiteRef.ToString +
                         " via hardwire", CommMSGType_e.GeneralMessage, CType(o.SiteRef, SiteBase), Nothing, False)

                Dim strBaud As String
                strBaud = "Baud: " & o.BaudRate & ", " & GetPortDescription(o)

                ' For a hardwire connection, success is the return value of _connect. The baud
                ' description is used only in the success message.
                blnSuccess = CommServer.OpenPort(o.BaudRate, o.PortNumber, o.UseWriteDelay, False)

                If Not blnSuccess Then
                    LogActionResults(o, RootCommand, Nothing, Nothing)
                Else
                    UpdateGUI("Connected :   <" + strBaud + ">",
                             CommMSGType_e.ReportedActionSuccess, CType(o.SiteRef, SiteBase), Nothing, False)
                End If

                _connect = blnSuccess
                Exit Function
            End If

            ' Any type that is neither modem nor hardwire is connected over TCP. GPRSProxy
            ' additionally sets the proxy flag and copies the proxy address, port and URL from the
            ' application features before the same connectTCP call.
            If o.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.GPRSProxy Then
                CommServer.UseGPRSProxy = True

                _accCommServer.GPRSProxyIP = ApplicationFeaturesManager.GPRSProxyIP
                _accCommServer.GPRSProxyPort = ApplicationFeaturesManager.GPRSProxyPort
                _accCommServer.GPRSurl = ApplicationFeaturesManager.GPRSProxyURL

                UpdateGUI("Connecting to " + o.SiteRef.ToString + " - GPRSProxy: " +
                         o.ToString, CommMSGType_e.GeneralMessage, CType(o.SiteRef, SiteBase), Nothing, False)
            Else
                UpdateGUI("Connecting to " + o.SiteRef.ToString + " - TCPIP: " +
                         o.ToString, CommMSGType_e.GeneralMessage, CType(o.SiteRef, SiteBase), Nothing, False)
            End If

            CommServer.connectTCP(o.IpPort, o.IpAddress)

            ' Success is read back from IsTCPConnected after connectTCP rather than from a return
            ' value.
            If Not CommServer.IsTCPConnected Then
                LogActionResults(o, RootCommand, Nothing, Nothing)
                blnSuccess = False
            Else
                UpdateGUI("Connected :   <" + o.IpAddress.ToString + ">",
                         CommMSGType_e.ReportedActionSuccess, CType(o.SiteRef, SiteBase), Nothing, False)
                blnSuccess = True
            End If
            _connect = blnSuccess

        Catch ex As Exception
            ' An exception leaves _connect at its default False, so the Finally message is shown.
            mUnknownExceptionHandler.HandleException(ex, True)


        Finally
            Try
                ' Finally runs even after Exit Function, so every unsuccessful exit except the
                ' disabled-site one reports 'Unable to open' with the connection type's name from
                ' CommType_e.
                If Not blnSuccess And Not blnFailIsCancelled Then
                    UpdateGUI(CommActionType_e.RequestConnection, o.SiteRef,
                        CType(o.SiteRef, SiteBase), Nothing, Nothing, "Unable to open: " &
                        [Enum].GetName(GetType(CommType_e), o.ConnectionType))
                End If

            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try

        End Try
    End Function

End Class
