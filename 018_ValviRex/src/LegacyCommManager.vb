Option Strict Off
Option Explicit On

Imports System.Collections.Specialized
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports GenericCommManager
Imports GenericCommManager.BasicTypes
Imports GenericCommManager.mdlShared
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports System.Text
Imports GenericCommManager.mdlApplicationFeatures
Imports System.IO
Imports System.IO.Ports
Imports L337Toolkit
Imports GenericCommManager.mdlShared.LEDCommStatus_e
Imports IMSCore
Imports System.ComponentModel
Imports ControllerEmulation
Imports ControllerEmulation.IMMSControllerRules


''' <summary>
''' Implements IConventionalCommServer. One instance owns a single SerialPort that every hub it
''' creates shares, and it tracks the hub in use in _hubPtr so that serial events and hub events
''' reach the right site.
''' </summary>
Public Class LegacyCommManager
    Implements IConventionalCommServer

    Public Event ACCLEDchange(ByVal Rec As Boolean, ByVal Xmit As Boolean)
    ''' <summary>
    ''' Raised with this manager as sender at the start and at the end of StartCommunications, in
    ''' both cases only when SuppressDialog is False.
    ''' </summary>
    Public Event CommunicationStatusChange(ByVal sender As Object)

    Public Enum EnumControllerStatus
        eNothingHappenedC
        eProgramDownload
        eCommandDownload
    End Enum

    ''' <summary>
    ''' Result of AddHubToBuffer. The values start at 1, so a zero value matches none of them;
    ''' AddHubToBuffer itself returns only CommPassed, CommPortInvalid, CommPhoneNumberNotSet or
    ''' CommTestError.
    ''' </summary>
    Public Enum ComPortResponse
        LoopTestPassed = 1
        LoopTestTimeOut = 2
        CommPassed = 3
        CommInUse = 4
        CommPortInvalid = 5
        CommTestError = 6
        CommPhoneNumberNotSet = 7
    End Enum

#Region "Private variable definitions"
    Private _autoSync As Boolean
    Private _errors As New GenericCommErrors
    Private _oRootCommand As CommAction
    ''' <summary>
    ''' Hub of the site that StartCommunications is working on. WithEvents binds its LED and message
    ''' events to the handlers at the end of the class, and the serial port handlers forward to it.
    ''' It is reassigned for each processed site and not cleared afterwards, so it keeps pointing at
    ''' the last site processed.
    ''' </summary>
    Private WithEvents _hubPtr As clsHub
    Private _commAttemptCount As Short
    ''' <summary>
    ''' Counts failures reported through OnCommErrorRaised. Only IncrementFailureCount and the
    ''' FailedCount setter change it, so it accumulates across runs unless a caller resets it;
    ''' ExecuteCommCommand posts the failed summary whenever it is above zero.
    ''' </summary>
    Private _failedCount As Short
    ''' <summary>
    ''' Single serial port shared by every clsHub this instance creates. AddHubToBuffer hands it to
    ''' each new hub, and its DataReceived, ErrorReceived and PinChanged events are forwarded to
    ''' _hubPtr.
    ''' </summary>
    Public WithEvents oCommPort As SerialPort
    Private _lastCommReport As New CommTransmissionReport
    ''' <summary>
    ''' Rows for the communication report. StartCommunications clears them at the start of each run,
    ''' and WriteToCommReportItemsColl adds to them.
    ''' </summary>
    Private _comReportItems As New ComReportItems
    Private _synchronized As Boolean
    ''' <summary>
    ''' Set True in StartCommunications as soon as a marked controller is reached, even when that
    ''' controller is disabled and nothing is sent to it; ExecuteCommCommand reads it to decide
    ''' whether to post the finished message.
    ''' </summary>
    Private _commAttempted As Boolean
    Private _System As IMMSSystem
    Private _activeSite As SiteBase
    Private _activeController As BController 'abstracts the BaseController from Sync manager. This unbinds sync manager from the Data Model
    Private _activeProgram As BProgram
    Private _activeStartTime As StartTime
    Private _runTime As RuntimeBase
    Private _activeStation As Station
    ''' <summary>
    ''' Backing field for ComCancelled. The send loop polls it between sites, between controllers
    ''' and after every SendProgram call.
    ''' </summary>
    Private _comCancelled As Boolean
    Private _commAction As CommAction
    ''' <summary>
    ''' Shared command word array. ConfigureCommandBuffer resets it to one element holding 0. The
    ''' Convert methods append words to it, and builders then insert the controller's config number
    ''' at index 0 before AddDataToControllerBuffer writes every element to the hub. Many methods
    ''' share it, so any builder that does not reset it first appends to whatever a previous builder
    ''' left in it.
    ''' </summary>
    Private _commandBuffer() As Integer
    Private _suppressDialog As Boolean
    Private _syncAccumalateMessages As Boolean
    Private _parent As CommunicationManager
    ''' <summary>
    ''' Starts True for each new instance and is cleared once the constructor has tried to delete
    ''' ControllerData.log, so each construction deletes the previous log file.
    ''' </summary>
    Private _debugLog As Boolean = True
    ''' <summary>
    ''' Given to every new clsHub as its SynchronizingObject in AddHubToBuffer; the property only
    ''' stores it.
    ''' </summary>
    Private _synchronizingObject As Object
    ''' <summary>
    ''' Every Catch that reports an error goes through this handler, with the tag SyncMGR and True
    ''' as the second argument.
    ''' </summary>
    Private _unexpectedException As New UnexpectedExceptionHandler("SyncMGR")
#End Region

#Region "IConventionalCommServer Interface Events "
    Public Event LEDStatusCh(ByVal obj As Object, ByVal status As LEDCommStatus_e) Implements ICommServer.LEDStatusCh
    Public Event PostCommListenerItem(ByVal obj As Object, ByVal msg As CommListenerItem, ByVal csat As CommServerActivityType_e) Implements ICommServer.PostCommListenerItem
    Public Event PostCommFailureItem(ByVal obj As Object, ByVal commFailure As CommFailureItem) Implements ICommServer.PostCommFailureItem
    Public Event PostCommCancelled(ByVal obj As Object) Implements ICommServer.PostCommCancelled
    Public Event EnableReportButton(ByVal obj As Object) Implements IConventionalCommServer.EnableReportButton
    Public Event PostReportForPrinting(ByVal obj As Object, ByVal dataObj As Object, ByVal colMaps As ColInfoCollection) Implements ICommServer.PostReportForPrinting
    Public Event PostDetailedProgressInfo(ByVal obj As Object, ByVal msg As String) Implements IConventionalCommServer.PostDetailedProgressInfo
    Public Event ConfigureCommServer(ByVal caller As Object, ByVal activityType As CommServerActivityType_e) Implements IConventionalCommServer.ConfigureCommServer
#End Region

#Region "LegacyCommManager Container Object Bindings-System,Subsystem,ActiveController, ActiveProgram and etc."
    Public Property ActiveSite() As SiteBase
        Get
            Return _activeSite
        End Get
        Set(ByVal Value As SiteBase)
            _activeSite = Value
        End Set
    End Property

    Public Property ActiveController() As BController
        Get
            Return _activeController
        End Get
        Set(ByVal Value As BController)
            _activeController = Value
        End Set
    End Property

    Public Property ActiveProgram() As BProgram
        Get
            Return _activeProgram
        End Get
        Set(ByVal Value As BProgram)
            _activeProgram = Value
        End Set
    End Property

    Public Property ActiveStation() As Station
        Get
            Return _activeStation
        End Get
        Set(ByVal Value As Station)
            _activeStation = Value
        End Set
    End Property

    Public Property ActiveStartTime() As StartTime
        Get
            Return _activeStartTime
        End Get
        Set(ByVal Value As StartTime)
            _activeStartTime = Value
        End Set
    End Property

    Public Property ActiveRunTime() As RuntimeBase
        Get
            Return _runTime
        End Get
        Set(ByVal Value As RuntimeBase)
            _runTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Root of the data model. StartCommunications, SynchronizeDatabase and most system-level Sync
    ''' methods read System.SystemSites without a Nothing check, so System must be set first,
    ''' directly or through SetSystemRef or SetSelectedObject. Only SynchronizeSystem tests it.
    ''' </summary>
    Public Property System() As IMMSSystem
        Get
            Return _System
        End Get
        Set(ByVal Value As IMMSSystem)
            _System = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to each hub created in AddHubToBuffer; this property only stores it.
    ''' </summary>
    Public Property SynchronizingObject() As Object Implements IConventionalCommServer.SynchronizingObject
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal value As Object)
            _synchronizingObject = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Entry point for one command. It takes ActiveCommand, starts a new log collection, raises
    ''' ConfigureCommServer, dispatches on Action to the matching builder or Sync method, and then
    ''' posts one summary message to listeners. Most Sync methods run the whole transmission
    ''' themselves through StartSystemCommunications, so the hub work, alarm import and report are
    ''' finished by the time the summary is chosen. Returns pCmdDataUndefined when no command is
    ''' set.
    ''' </summary>
    Public Function ExecuteCommCommand() As CommActionResult_e Implements IConventionalCommServer.ExecuteCommCommand

        'Clear the Comm Log before we start off
        Dim cmdActionElement As CommAction = ActiveCommand
        ' A new collection is created for each command. The Finally block passes this same
        ' collection to WriteCommLogItemsToStreamWriter, so the log written out covers only this
        ' command, even when an exception was handled.
        _commLogCollection = New StringCollection()

        ' Raised before the Nothing test below, so listeners are told a command started even when
        ' the method then returns pCmdDataUndefined.
        RaiseEvent ConfigureCommServer(Me, CommServerActivityType_e.ExecuteCommandInitiated)

        If cmdActionElement Is Nothing Then Return CommActionResult_e.pCmdDataUndefined

        Try
            Select Case cmdActionElement.Action
                Case CommActionType_e.OpenCom
                    ' The command must be a BasicAction; otherwise the cast throws and the outer
                    ' Catch reports it. OpenCom only marks sites or compiles data and does not
                    ' transmit anything.
                    Me.OpenCom(CType(cmdActionElement, BasicAction).DeviceID, CType(cmdActionElement, BasicAction).DevType)

                ' CloseCom and CommandPrinting do no work here but still reach the summary message
                ' and ComFinished below.
                Case CommActionType_e.CloseCom

                Case CommActionType_e.SendProgram
                    ' The four Send* cases append words for ActiveProgram, ActiveRunTime,
                    ' ActiveStartTime or ActiveStation to _commandBuffer. They do not reset the
                    ' buffer, queue it on a hub or start communications, so the words stay in
                    ' _commandBuffer until a later builder resets it.
                    ConvertProgramParameters(_commandBuffer)

                Case CommActionType_e.SendRuntimes
                    ConvertRuntimeParameters(_commandBuffer)

                Case CommActionType_e.SendStartTimes
                    ConvertStartTimeParameters(_commandBuffer)

                Case CommActionType_e.SendStationsDelays
                    ConvertStationParameters(_commandBuffer, 0)

                ' These three action values share the full-system path. In StartCommunications
                ' only SyncSystem and SynchronizeSystem reach the full-program case; AutoSyncCheck
                ' takes the Case Else path there, which sends without compiling a program.
                Case CommActionType_e.SyncSystem, CommActionType_e.SynchronizeSystem, CommActionType_e.AutoSyncCheck
                    Me.SynchronizeSystem()

                Case CommActionType_e.SyncSystemStopStations
                    Me.SyncSystemStopStations()

                Case CommActionType_e.SyncSystemDateTime
                    Me.SyncSystemDateTime()

                Case CommActionType_e.SyncSystemOnOff
                    Me.SyncSystemOnOff()

                Case CommActionType_e.SyncSystemRainOffDays
                    Me.SyncSystemRainOffDays()

                Case CommActionType_e.SyncSystemSeasonAdjust
                    Me.SyncSystemSeasonAdjust()

                Case CommActionType_e.SyncLocationDateTime
                    Me.SyncLocationDateTime(ActiveSite)

                Case CommActionType_e.SyncLocationSeasonAdjust
                    Me.SyncLocationSeasonAdjust()

                Case CommActionType_e.SyncLocationOnOff
                    Me.SyncLocationOnOff(ActiveSite)

                Case CommActionType_e.SyncLocationRainOffDays
                    Me.SyncLocationRainOffDays()

                Case CommActionType_e.SyncLocationStopStations
                    Me.SyncLocationStopStations(ActiveSite)

                Case CommActionType_e.SyncLocation
                    Me.SyncLocation(ActiveSite)

                Case CommActionType_e.SyncController
                    Me.SyncController()

                Case CommActionType_e.SyncControllerDateTime
                    ' These three actions create the site hub here, because the methods they call
                    ' only mark the controller and start communications. ActiveController must be
                    ' set and its Site must be a SiteConventional; otherwise the cast throws and
                    ' the Catch reports it.
                    AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
                    Me.SyncControllerDateTime(ActiveController)

                Case CommActionType_e.SyncControllerOnOff
                    AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
                    Me.SyncControllerOnOff(ActiveController)

                ' ControllerProgrammableOff shares the rain-off path, so its CmdData must also
                ' convert to a number of days.
                Case CommActionType_e.SyncControllerRainOff, CommActionType_e.ControllerProgrammableOff
                    Me.SyncControllerRainOff()

                Case CommActionType_e.SyncControllerRepair
                    Me.SyncControllerRepair()

                Case CommActionType_e.SyncControllerResetSensor
                    Me.SyncControllerResetSensor()

                Case CommActionType_e.SyncSRRRunProgram
                    Me.SyncSRRRunProgram()

                Case CommActionType_e.SyncSRRRunStation
                    Me.SyncSRRRunStation()

                Case CommActionType_e.SyncControllerSeasonAdjust
                    Me.SyncControllerSeasonAdjust()

                Case CommActionType_e.SyncSRRStopStations
                    AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
                    Me.SyncSRRStopStations(ActiveController)

                Case CommActionType_e.CommandPrinting

            End Select

            ' Order of precedence: any counted failure gives the failed message, even if some
            ' controllers succeeded. Otherwise an attempted run that was not cancelled gives
            ' finished, and otherwise a cancelled run gives cancelled. A run that neither
            ' attempted nor was cancelled posts nothing. FailedCount is read as accumulated and is
            ' not reset here.
            If FailedCount > 0 Then
                SyncHubMessage(I18n.GetString("SYNC_SICISYN_1172"), CommMSGType_e.MSG_TYPE_FAILED, Nothing)

            ElseIf CommAttempted AndAlso Not ComCancelled Then
                If Not ComCancelled Then
                    SyncHubMessage(I18n.GetString("SYNC_SICISYN_1173"), CommMSGType_e.MSG_TYPE_FINISHED, Nothing)
                Else
                    SyncHubMessage(I18n.GetString("SYNC_SICISYN_1174"), CommMSGType_e.MSG_TYPE_CANCELLED, Nothing)
                End If

            ElseIf ComCancelled Then
                SyncHubMessage(I18n.GetString("SYNC_SICISYN_1174"), CommMSGType_e.MSG_TYPE_CANCELLED, Nothing)
            End If

            ComFinished()

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        Finally
            'Write the Comm Log file out
            WriteCommLogItemsToStreamWriter(_commLogCollection)
        End Try
    End Function

#Region "Synchronize Operations Implementation"
    ''' <summary>
    ''' Marks the site and every typed controller for transmission, then runs communications. No
    ''' stop command is built here: StartCommunications sees a stop-stations action and calls
    ''' CompileControllerStopStations for each marked controller just before sending to it.
    ''' </summary>
    Public Sub SyncLocationStopStations(ByVal osite As SiteConventional)
        Dim i As Integer
        Dim ctlr As BController
        Try
            'Sync All Controllers At a Location
            If osite Is Nothing Then Exit Sub

            ' Replaces the site's hub with a fresh one and marks the site. This must come before
            ' anything is queued for the site, because data queued earlier belonged to the
            ' replaced hub.
            AddHubToBuffer(osite, SynchronizingObject)

            Try
                If osite.SiteControllers.Count > 0 Then
                    For i = 0 To osite.SiteControllers.Count - 1
                        ctlr = CType(osite.SiteControllers(i), BController)
                        ' Controllers of type None stay unmarked, so the send loop skips them.
                        If ctlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                            ctlr.MarkedForTransmission = True
                        End If
                    Next
                End If

                StartSystemCommunications()
            Catch ex As Exception
                _unexpectedException.HandleException(ex, True)
            End Try

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies rain-off to ActiveSite using a RainOffDays value taken from ActiveCommand.CmdData.
    ''' The day count is clamped to 0..7, and zero turns the site on instead. For PROC and ICC
    ''' controllers the rain-off words are built and queued on the site hub. Communications start
    ''' here only for a location-level command; SyncSystemRainOffDays calls this once per site and
    ''' starts a single run itself.
    ''' </summary>
    Public Sub SyncLocationRainOffDays()
        Dim cmdController() As Integer
        Dim iCommand As Integer
        Dim rainDaysData As RainOffDays 'Value Type gen object
        Dim iRainDays As Integer
        Dim SubCtlr As ControllerBase
        Dim j As Integer

        Try
            'Set Command Buffer Failure Size
            ConfigureCommandBuffer()
            ' CmdData must be a RainOffDays; any other value makes the cast throw, and the Catch
            ' reports it before anything is queued.
            rainDaysData = CType(ActiveCommand.CmdData, RainOffDays)

            iRainDays = rainDaysData.SiCiRainOffDays

            ' Clamps to 0..7: for example 10 becomes 7, and -2 becomes 0, which then takes the
            ' turn-on path.
            If iRainDays > 7 Then iRainDays = 7
            If iRainDays < 0 Then iRainDays = 0
            ' Zero days queues an eSystemOn for every typed controller through TurnSiteOn and
            ' returns without writing RainOffDays on any controller.
            If iRainDays = 0 Then
                TurnSiteOn(CType(ActiveSite, SiteConventional))
                If ActiveCommand.CommandLevel = CommandLevel_e.LocationLevel Then
                    StartSystemCommunications()
                End If
                Exit Sub 'If Zero rain days specified then Close Command Interface after sending OnCommand
            End If

            AddHubToBuffer(CType(ActiveSite, SiteConventional), SynchronizingObject)
            If ActiveSite.SiteControllers.Count > 0 Then
                For j = 0 To ActiveSite.SiteControllers.Count - 1
                    SubCtlr = ActiveSite.SiteControllers(j)
                    If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        ' ActiveController is reassigned for each controller, so after the loop it
                        ' refers to the last typed controller of this site.
                        ActiveController = CType(SubCtlr, BController)
                        ActiveController.RainOffDays = CShort(iRainDays)
                        ' Only PROC and ICC controllers get rain-off words built here.
                        Select Case ActiveController.ControllerType
                            Case IMMSEnums.ControllerType_e.PROC
                                RomGen.PROC_ROMMap(cmdController, _
                                    RomGen.EnumControllerCommand.eSetRainOff, iRainDays)
                            Case IMMSEnums.ControllerType_e.ICC
                                RomGen.ICC_ROMMap(cmdController, _
                                    RomGen.EnumControllerCommand.eSetRainOff, iRainDays)
                        End Select

                        ' This test relies on the numeric order of ControllerType_e: only types
                        ' after SRC are queued. SRC controllers still get the RainOffDays value
                        ' set above, but nothing is sent to them here.
                        If ActiveController.ControllerType > IMMSEnums.ControllerType_e.SRC Then
                            iCommand = RomGen.GetConfigNumber(ActiveController.ControllerType, 0)
                            ' Each queued message starts with the controller type's config number,
                            ' inserted at index 0 ahead of the RainOff words. Every builder in
                            ' this class produces the same layout.
                            InsertItemInArray(cmdController, 0, iCommand)
                            AddControllerToBuffer(ActiveController)
                            AddDataToControllerBuffer(ActiveController, cmdController)
                        End If
                    End If
                Next
            End If

            ' At other command levels the data stays queued on the hubs, and the calling
            ' system-level method starts the run.
            If ActiveCommand.CommandLevel = CommandLevel_e.LocationLevel Then
                StartSystemCommunications()
            End If

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Queues an eSystemOn message for each typed controller of the site, SRC included, on a
    ''' freshly created site hub. It does not start communications; SyncLocationRainOffDays does
    ''' that for location-level commands.
    ''' </summary>
    Public Sub TurnSiteOn(ByVal osite As SiteConventional)
        Dim SubCtlr As BController
        Dim i As Integer
        Dim command As RomGen.EnumControllerCommand
        Dim iCommand As Integer

        Try
            AddHubToBuffer(osite, SynchronizingObject)

            If osite.SiteControllers.Count > 0 Then
                For i = 0 To osite.SiteControllers.Count - 1

                    SubCtlr = CType(osite.SiteControllers(i), BController)
                    If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        ' Resets the buffer for each controller, so each message holds only that
                        ' controller's words.
                        ConfigureCommandBuffer()  'set the internal command buffer size and boundary
                        command = RomGen.EnumControllerCommand.eSystemOn
                        Select Case SubCtlr.ControllerType
                            Case IMMSEnums.ControllerType_e.SRC
                                RomGen.SRC_ROMMap(_commandBuffer, command)
                            Case IMMSEnums.ControllerType_e.PROC
                                RomGen.PROC_ROMMap(_commandBuffer, command)
                            Case IMMSEnums.ControllerType_e.ICC
                                RomGen.ICC_ROMMap(_commandBuffer, command)
                        End Select

                        ' Passes 0 as the second argument. The SRR paths instead pass
                        ' ControllerType + 8 as the first argument.
                        iCommand = RomGen.GetConfigNumber(SubCtlr.ControllerType, 0)

                        InsertItemInArray(_commandBuffer, 0, iCommand)

                        AddControllerToBuffer(SubCtlr)
                        AddDataToControllerBuffer(SubCtlr, _commandBuffer)
                    End If
                Next
            End If

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only marks the site and its typed controllers. StartCommunications compiles the on or off
    ''' words for each controller from the OnOffCommandData in ActiveCommand.CmdData, so the command
    ''' must carry that type.
    ''' </summary>
    Public Sub SyncLocationOnOff(ByVal osite As SiteConventional)
        Dim i As Integer
        Dim SubCtlr As BController

        Try
            AddHubToBuffer(osite, SynchronizingObject)
            If osite.SiteControllers.Count > 0 Then
                For i = 0 To osite.SiteControllers.Count - 1
                    SubCtlr = CType(osite.SiteControllers(i), BController)
                    If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        SubCtlr.MarkedForTransmission = True
                    End If
                Next
            End If
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Applies season adjust to every PROC and ICC controller at ActiveSite, using SiCiSeasonAdjust
    ''' from a SeasonAdjustValues command. The percentage is sent together with each controller's
    ''' ValveDelay and is also stored on the controller. The three guards return silently when the
    ''' command, the site or the data is absent or of the wrong type.
    ''' </summary>
    Public Sub SyncLocationSeasonAdjust()  'solar
        'Set the current active site at the begining of loop
        'to ensure that ActiveSite object remains valid through the loop
        Dim cmdController() As Integer
        Dim iCommand As Integer
        Dim seasAdj As SeasonAdjustValues  'Value Type gen Object
        Dim iSeasAdjPct As Integer
        Dim ctlr As BController
        Dim j As Integer

        Try
            If ActiveCommand Is Nothing Then Exit Sub
            If ActiveSite Is Nothing Then Exit Sub
            If ActiveCommand.CmdData Is Nothing OrElse Not TypeOf ActiveCommand.CmdData Is SeasonAdjustValues Then Exit Sub

            seasAdj = CType(ActiveCommand.CmdData, SeasonAdjustValues)
            iSeasAdjPct = seasAdj.SiCiSeasonAdjust

            AddHubToBuffer(CType(ActiveSite, SiteConventional), SynchronizingObject)
            If ActiveSite.SiteControllers.Count > 0 Then
                For j = 0 To ActiveSite.SiteControllers.Count - 1
                    ctlr = CType(ActiveSite.SiteControllers(j), BController)
                    ' Resets the shared buffer once per controller, even for None controllers,
                    ' although the words themselves are built in the local cmdController.
                    ConfigureCommandBuffer() 'set the internal command buffer size and boundary
                    If ctlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        Select Case ctlr.ControllerType
                            Case IMMSEnums.ControllerType_e.PROC
                                RomGen.PROC_ROMMap(cmdController, _
                                    RomGen.EnumControllerCommand.eSetControllerParameters, iSeasAdjPct, ctlr.ValveDelay)
                            Case IMMSEnums.ControllerType_e.ICC
                                RomGen.ICC_ROMMap(cmdController, _
                                    RomGen.EnumControllerCommand.eSetControllerParameters, iSeasAdjPct, ctlr.ValveDelay)
                        End Select

                        ' Same ordering rule as rain-off: only types after SRC are updated and
                        ' queued, and ActiveController ends on the last such controller.
                        If ctlr.ControllerType > IMMSEnums.ControllerType_e.SRC Then
                            ctlr.SeasonAdjust = iSeasAdjPct
                            ActiveController = ctlr
                            iCommand = RomGen.GetConfigNumber(ctlr.ControllerType, 0)

                            InsertItemInArray(cmdController, 0, iCommand)

                            AddControllerToBuffer(ctlr)
                            AddDataToControllerBuffer(ActiveController, cmdController)
                        End If
                    End If
                Next j
            End If

            If ActiveCommand.CommandLevel = CommandLevel_e.LocationLevel Then
                StartSystemCommunications()
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing time-related is computed here. CompileControllerDateTime reads Now separately for
    ''' each controller inside the send loop, so each controller gets the clock as of its own
    ''' transmission.
    ''' </summary>
    Public Sub SyncLocationDateTime(ByVal ositeObj As SiteConventional)
        'Marks every eligible controller at the site so that the
        'time of day is sent to each of them
        Dim SubCtlr As BController
        Dim i As Integer

        Try
            AddHubToBuffer(ositeObj, SynchronizingObject)
            If ositeObj.SiteControllers.Count > 0 Then
                For i = 0 To ositeObj.SiteControllers.Count - 1
                    SubCtlr = CType(ositeObj.SiteControllers(i), BController)
                    If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        SubCtlr.MarkedForTransmission = True
                    End If
                Next
            End If
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' MarkLocationForSync also makes osite the ActiveSite and gives it a new hub. Communications
    ''' start here only for a location-level command; SynchronizeSystem calls this for each site and
    ''' then starts one run.
    ''' </summary>
    Public Sub SyncLocation(ByVal osite As SiteConventional)
        Try
            MarkLocationForSync(osite)

            If ActiveCommand.CommandLevel = CommandLevel_e.LocationLevel Then
                StartSystemCommunications()
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Controller Level Sync Methods"

    ''' <summary>
    ''' Full program download for the controller in ActiveCommand.DevRef, which must be a
    ''' BController. This method only marks the controller. Because SyncController is one of the
    ''' full-sync actions, StartCommunications builds the whole program through
    ''' GenerateRoutineSendProgram.
    ''' </summary>
    Public Sub SyncController()
        Try
            ConfigureCommandBuffer() 'Set the command buffer size and initialize
            ActiveController = CType(ActiveCommand.DevRef, BController)
            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
            ActiveController.MarkedForTransmission = True
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Queues a KillIF for ActiveController's address on the given hub. CByte throws an
    ''' OverflowException for a LocalID outside 0..255; there is no Catch here, so the caller's
    ''' handler reports it.
    ''' </summary>
    Public Sub AddRepairCommandToBuffer(ByVal hub As clsHub)
        Dim iCmdIndex As Integer
        With hub
            iCmdIndex = ActiveController.LocalID
            .KillIF(CByte(iCmdIndex))
        End With
    End Sub

    ''' <summary>
    ''' The order matters. AddHubToBuffer first replaces the site hub; then the controller is
    ''' registered with the SRR interface code and the repair command is queued on that new hub;
    ''' only then does the run start. ActiveSite is updated so that the HubInterface read below
    ''' belongs to the controller's own site.
    ''' </summary>
    Public Sub SyncControllerRepair()
        Try
            ConfigureCommandBuffer() 'Set the command buffer size and initialize

            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
            ActiveSite = ActiveController.Site
            AddControllerToBuffer(ActiveController, True)
            AddRepairCommandToBuffer(CType(ActiveSite.HubInterface, clsHub))
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    Public Sub SyncControllerResetSensor()
        Try
            ConfigureCommandBuffer()
            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
            ' The controller is registered with the SRR interface code, and then the sensor
            ' command is queued on this site's hub. By parameter position the 15 is passed as
            ' iTrigDelay; the sensor id, command, sensor type and active delay are all 0.
            AddControllerToBuffer(ActiveController, True)
            'ResetSensor Type Val =  15 (decimal) = +F (hex)
            AddCommandsToControllerBuffer(0, 0, 0, &HF, 0)
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only marks the controller. ExecuteCommCommand creates the site hub before calling this, and
    ''' the on or off words are compiled in the send loop.
    ''' </summary>
    Public Sub SyncControllerOnOff(ByVal ctlr As BController)
        Try
            ctlr.MarkedForTransmission = True
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' At controller level, rain-off takes CmdData as a plain number rather than a RainOffDays
    ''' object, and the value is not clamped: a CmdData of 3 stores 3 in RainOffDays and sends 3
    ''' days. A value that CShort cannot convert throws, and the Catch reports it before anything is
    ''' queued. The buffer reset runs outside the Try.
    ''' </summary>
    Public Sub SyncControllerRainOff()
        ConfigureCommandBuffer()
        Dim cmdController() As Integer
        Dim iCommand As Integer
        Dim iRainDays As Integer
        Try
            If ActiveCommand.CmdData Is Nothing Then Exit Sub

            ActiveController.RainOffDays = CShort(ActiveCommand.CmdData)
            iRainDays = CInt(ActiveCommand.CmdData)

            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetRainOff, iRainDays)
                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetRainOff, iRainDays)
            End Select

            iCommand = RomGen.GetConfigNumber(ActiveController.ControllerType, 0)
            InsertItemInArray(cmdController, 0, iCommand)

            ' The hub is created after the words are built but before the controller and data are
            ' queued, so the queued items land on the new hub.
            ActiveSite = ActiveController.Site
            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)
            AddControllerToBuffer(ActiveController, False)
            AddDataToControllerBuffer(ActiveController, cmdController)
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Discards the shared buffer and leaves one element at index 0 with value 0. Builders append
    ''' after it and later insert the config number at index 0.
    ''' </summary>
    Private Sub ConfigureCommandBuffer()
        Try
            ReDim _commandBuffer(0)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts one station manually through the SRR command set. CmdData must implement
    ''' IManualStationStart and also be a Station, because both casts are applied. CInt converts
    ''' RuntimeInSeconds to whole minutes and rounds halves to even: 90 s gives 1.5 and then 2, 150
    ''' s gives 2.5 and then 2, and 20 s gives 0.
    ''' </summary>
    Public Sub SyncSRRRunStation()
        ConfigureCommandBuffer()  'Set the default command buffer size and initialize the array of integers
        Dim cmdController() As Integer
        Dim rsm As RomGen.EnumSRRInstructions
        Dim iDuration As Integer
        Dim iStationID As Integer
        Try
            If ActiveCommand Is Nothing Then Exit Sub
            If ActiveCommand.CmdData Is Nothing Then Exit Sub
            If Not TypeOf ActiveCommand.CmdData Is IManualStationStart Then Exit Sub

            iDuration = CInt(CType(ActiveCommand.CmdData, IManualStationStart).RuntimeInSeconds / 60)
            ' iStationID first carries the station's LocalID into SRRCommand and is then reused
            ' for the config number.
            iStationID = CType(ActiveCommand.CmdData, Station).LocalID
            ActiveSite = ActiveController.Site

            rsm = RomGen.EnumSRRInstructions.eManualStationOn
            RomGen.SRRCommand(cmdController, rsm, iStationID, iDuration)

            ' ControllerType + 8, converted to EnumConfigNumbers, is the same mapping the other
            ' SRR paths use. This call passes the station id as the second argument, where the
            ' others pass 0.
            iStationID = RomGen.GetConfigNumber(CType(ActiveController.ControllerType + 8, mdlDeclarations.EnumConfigNumbers), iStationID)

            InsertItemInArray(cmdController, 0, iStationID)

            AddHubToBuffer(CType(ActiveSite, SiteConventional), SynchronizingObject)

            AddControllerToBuffer(ActiveController, True)
            AddDataToControllerBuffer(ActiveController, cmdController)

            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only marks the controller. StartCommunications compiles the all-stations-end SRR command for
    ''' it, because SyncSRRStopStations is one of its stop-stations actions.
    ''' </summary>
    Public Sub SyncSRRStopStations(ByVal ctlr As BController)
        Try
            ctlr.MarkedForTransmission = True

            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' CmdData is cast to SeasonAdjustValues without a type test, so any other value throws and is
    ''' reported. The percentage is stored on ActiveController first, and the words read it back
    ''' from there together with ValveDelay. Only PROC and ICC controllers produce words.
    ''' </summary>
    Public Sub SyncControllerSeasonAdjust()  'requires -decimal value- Season adjustor Seasonal Percent
        ConfigureCommandBuffer() 'Set the command buffer size and initialize
        Dim cmdController() As Integer
        Dim iCommand As Integer
        Dim iSeasAdjPct As Integer
        Dim seasAdj As SeasonAdjustValues

        Try
            Dim o As Object = ActiveCommand.CmdData
            seasAdj = CType(o, SeasonAdjustValues)
            iSeasAdjPct = seasAdj.SiCiSeasonAdjust

            ActiveController.SeasonAdjust = iSeasAdjPct

            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(cmdController, _
                    RomGen.EnumControllerCommand.eSetControllerParameters, ActiveController.SeasonAdjust, ActiveController.ValveDelay)
                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(cmdController, _
                    RomGen.EnumControllerCommand.eSetControllerParameters, ActiveController.SeasonAdjust, ActiveController.ValveDelay)
            End Select

            iCommand = RomGen.GetConfigNumber(ActiveController.ControllerType, 0)

            InsertItemInArray(cmdController, 0, iCommand)

            ActiveSite = ActiveController.Site
            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)

            AddControllerToBuffer(ActiveController, False)

            AddDataToControllerBuffer(ActiveController, cmdController)
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts all stations of one program through the SRR command set. ProgramIndex is 1-based and
    ''' the command takes a 0-based number: index 3 becomes 2, and index 0 would become -1 and is
    ''' raised to 0. The hub is replaced and the controller registered with the SRR code before the
    ''' words are queued.
    ''' </summary>
    Public Sub SyncSRRRunProgram()
        Dim cmdController() As Integer
        Dim iProgramNumber As Integer
        Dim rsm As RomGen.EnumSRRInstructions
        Dim prog As BProgram
        Try
            If ActiveCommand Is Nothing Then
                Exit Sub
            End If
            If ActiveCommand.CmdData Is Nothing Then
                Exit Sub
            End If
            If Not TypeOf ActiveCommand.CmdData Is BProgram Then
                Exit Sub
            End If
            prog = CType(ActiveCommand.CmdData, BProgram)

            'get the program Index requested for the Start_Prog control command
            iProgramNumber = prog.ProgramIndex - 1
            If iProgramNumber < 0 Then iProgramNumber = 0

            ConfigureCommandBuffer()

            AddHubToBuffer(CType(ActiveController.Site, SiteConventional), SynchronizingObject)

            AddControllerToBuffer(ActiveController, True)

            rsm = RomGen.EnumSRRInstructions.eManualAllStationsStart
            RomGen.SRRCommand(cmdController, rsm, iProgramNumber)

            ' The variable is reused: once SRRCommand has consumed the program number, it is
            ' overwritten by the config number that goes at the front.
            iProgramNumber = RomGen.GetConfigNumber(CType(ActiveController.ControllerType + 8, mdlDeclarations.EnumConfigNumbers), 0)

            InsertItemInArray(cmdController, 0, iProgramNumber)

            AddDataToControllerBuffer(ActiveController, cmdController)
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only marks the controller; the clock words are compiled in the send loop, and
    ''' ExecuteCommCommand has already created the site hub.
    ''' </summary>
    Public Sub SyncControllerDateTime(ByVal ctlr As BController)
        Try
            ctlr.MarkedForTransmission = True
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "System Level Sync Methods"
    ''' <summary>
    ''' Synchronizes every conventional site. SyncLocation marks each site, its typed controllers
    ''' and a new hub, and then a single StartCommunications call sends to all of them.
    ''' Non-conventional sites are skipped, and nothing happens at all when System is Nothing.
    ''' </summary>
    Public Sub SynchronizeSystem()
        Dim i As Integer
        Dim objSiteSync As SiteBase

        Try
            ConfigureCommandBuffer() 'Set the default command buffer size and initialize the array of integers

            If Me.System IsNot Nothing Then
                If Me.System.SystemSites.Count > 0 Then
                    For i = 0 To Me.System.SystemSites.Count - 1
                        objSiteSync = Me.System.SystemSites.Item(i)
                        If TypeOf objSiteSync Is SiteConventional Then
                            ActiveSite = objSiteSync
                            SyncLocation(CType(objSiteSync, SiteConventional))
                        End If
                    Next
                End If
                StartCommunications()
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every typed controller on every conventional site, so StartCommunications sends each
    ''' one its clock. ActiveSite is left on the last conventional site. Without an active command
    ''' the method returns before doing anything.
    ''' </summary>
    Public Sub SyncSystemDateTime()
        Dim i As Integer
        Dim objSiteSync As SiteBase
        Dim SubCtlr As BController
        Dim j As Integer
        Try
            If ActiveCommand Is Nothing Then Exit Sub

            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    objSiteSync = Me.System.SystemSites.Item(i)
                    If TypeOf objSiteSync Is SiteConventional Then
                        ActiveSite = objSiteSync
                        AddHubToBuffer(CType(objSiteSync, SiteConventional), SynchronizingObject)
                        If objSiteSync.SiteControllers.Count > 0 Then
                            For j = 0 To objSiteSync.SiteControllers.Count - 1
                                SubCtlr = CType(objSiteSync.SiteControllers(j), BController)
                                If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                                    SubCtlr.MarkedForTransmission = True
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same marking as the date/time variant; the on or off data is compiled for each controller
    ''' during the send from OnOffCommandData. ActiveSite is not changed here.
    ''' </summary>
    Public Sub SyncSystemOnOff()
        Dim i As Integer
        Dim objSiteSync As SiteBase
        Dim SubCtlr As BController
        Dim j As Integer

        Try
            ConfigureCommandBuffer() 'Set the default command buffer size and initialize the array of integers

            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    objSiteSync = Me.System.SystemSites.Item(i)
                    If TypeOf objSiteSync Is SiteConventional Then
                        AddHubToBuffer(CType(objSiteSync, SiteConventional), SynchronizingObject)
                        If objSiteSync.SiteControllers.Count > 0 Then
                            For j = 0 To objSiteSync.SiteControllers.Count - 1
                                SubCtlr = CType(objSiteSync.SiteControllers(j), BController)
                                If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                                    SubCtlr.MarkedForTransmission = True
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds rain-off data site by site through SyncLocationRainOffDays, which reads ActiveSite,
    ''' so ActiveSite is set first for each site. That method starts communications only at location
    ''' level, so a system-level command gets a single run from the call after the loop.
    ''' </summary>
    Public Sub SyncSystemRainOffDays()
        Dim i As Integer
        Dim objSiteSync As SiteBase

        Try
            ConfigureCommandBuffer() 'Set the default command buffer size and initialize the array of integers

            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    objSiteSync = Me.System.SystemSites.Item(i)
                    If TypeOf objSiteSync Is SiteConventional Then
                        ActiveSite = objSiteSync
                        SyncLocationRainOffDays()
                    End If
                Next
            End If

            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Marks every typed controller on every conventional site; the all-stations-end command is
    ''' compiled for each controller inside the send loop.
    ''' </summary>
    Public Sub SyncSystemStopStations()
        Dim i As Integer
        Dim objSiteSync As SiteBase
        Dim j As Integer
        Dim SubCtlr As BController

        Try
            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    objSiteSync = Me.System.SystemSites.Item(i)
                    If TypeOf objSiteSync Is SiteConventional Then
                        AddHubToBuffer(CType(objSiteSync, SiteConventional), SynchronizingObject)
                        If objSiteSync.SiteControllers.Count > 0 Then
                            For j = 0 To objSiteSync.SiteControllers.Count - 1
                                SubCtlr = CType(objSiteSync.SiteControllers(j), BController)
                                If SubCtlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                                    SubCtlr.MarkedForTransmission = True
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            StartSystemCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies season adjust site by site through SyncLocationSeasonAdjust, which reads ActiveSite.
    ''' Like SynchronizeSystem, it then calls StartCommunications directly.
    ''' </summary>
    Public Sub SyncSystemSeasonAdjust()
        Dim i As Integer
        Dim objSiteSync As SiteBase

        Try
            ConfigureCommandBuffer() 'Set the default command buffer size and initialize the array of integers
            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    objSiteSync = Me.System.SystemSites.Item(i)
                    If TypeOf objSiteSync Is SiteConventional Then
                        ActiveSite = objSiteSync
                        SyncLocationSeasonAdjust()
                    End If
                Next i
            End If
            StartCommunications()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Synchronization Driver"

    ''' <summary>
    ''' Runs StartCommunications with its defaults: dialog events raised, hubs initialized, sensor
    ''' commands sent after each successful download, and alarms demanded. It then calls
    ''' ResetCommBuffer.
    ''' </summary>
    Public Sub StartSystemCommunications(Optional ByVal autoHideForm As Boolean = False)
        Try
            StartCommunications()
            ResetCommBuffer()
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Posts a site-level line to listeners. oSite is late bound, so any object with SiteID and
    ''' FullName works; with Nothing the site id is -1 and the name is empty. The controller fields
    ''' are always -1 and empty, and the line is raised as NeutralActivity.
    ''' </summary>
    Public Sub SyncHubMessage(ByVal sNewMessage As String, ByVal cmt As CommMSGType_e, ByVal oSite As Object)
        Try
            Dim iIndent As Integer
            Dim cmi As New CommListenerItem
            iIndent = 0
            cmi.Message = sNewMessage
            cmi.CommMSGType = cmt

            Dim sSiteName As String = If(oSite IsNot Nothing, CStr(oSite.FullName), "")

            If oSite IsNot Nothing Then
                cmi.SiteID = oSite.SiteID
                cmi.SiteName = oSite.FullName
            Else
                cmi.SiteID = -1
                cmi.SiteName = sSiteName
            End If

            cmi.ControllerID = -1
            cmi.ControllerName = ""
            cmi.Time = Now
            cmi.Indent = iIndent

            RaiseEvent PostCommListenerItem(Me, cmi, CommServerActivityType_e.NeutralActivity)

        Catch ex As NullReferenceException
            'suppress this one
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shared failure handling for one controller: it reports a failure against the whole System,
    ''' adds a report row, sets the caller's flag through ByRef, and writes a banner into the comm
    ''' log. OnCommErrorRaised increments FailedCount, so each call here makes ExecuteCommCommand
    ''' post the failed summary.
    ''' </summary>
    Private Sub SyncLocationCommErrorProcessing(ByRef blnComFailure As Boolean, ByVal ctlr As BController, ByVal site As SiteBase)
        Dim sStatusVal As String
        Try
            sStatusVal = I18n.GetString("SYNC_DOWNLOA_1175")

            OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, ctlr, Nothing, sStatusVal)

            WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ctlr.LocalID) & ")" & " " & ctlr.ControllerName, "Controller Interface", "Problems with program download", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
            'Set the CommFailure Flag
            blnComFailure = True

            WriteCommLog("", False, False, False)
            WriteCommLog("--------------------------------------------------", False, False, False)
            WriteCommLog("-- Failed download attempt @ " & Now.ToString & " --", False, False, False)
            WriteCommLog("---------------------------------------------------", False, False, False)
            WriteCommLog("", False, False, False)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Controller-level form of SyncHubMessage. Besides ids and names it stores the site and
    ''' controller references, which must implement ISystemDevice or the casts throw, and it can
    ''' force bold text. A site or controller given as Nothing yields id -1.
    ''' </summary>
    Public Sub SyncControllerMessage(ByVal sNewMessage As String, ByVal cmt As CommMSGType_e, ByVal oSite As Object, ByVal oCtlr As Object, Optional ByVal blnBold As Boolean = False)
        Dim sCtlrName As String = Nothing

        Try
            Dim iIndent As Integer
            Dim cmi As New CommListenerItem
            iIndent = 0
            cmi.Message = sNewMessage
            cmi.CommMSGType = cmt
            cmi.BoldOverride = blnBold

            cmi.ControllerRef = CType(oCtlr, ISystemDevice)
            cmi.SiteRef = CType(oSite, ISystemDevice)

            Dim sSiteName As String = If(oSite IsNot Nothing, CStr(oSite.FullName), "")
            If oCtlr IsNot Nothing Then
                Try
                    ' A controller whose FullName cannot be read leaves sCtlrName as Nothing
                    ' rather than ending the message here.
                    sCtlrName = oCtlr.FullName
                Catch
                End Try
            Else
                sCtlrName = ""
            End If

            If oSite IsNot Nothing Then
                cmi.SiteID = oSite.SiteID
                cmi.SiteName = oSite.FullName
            Else
                cmi.SiteID = -1
                cmi.SiteName = sSiteName
            End If

            If oCtlr IsNot Nothing Then
                cmi.ControllerID = oCtlr.ControllerID
                cmi.ControllerName = oCtlr.FullName
            Else
                cmi.ControllerID = -1
                cmi.ControllerName = sCtlrName
            End If

            cmi.Time = Now
            cmi.Indent = iIndent

            RaiseEvent PostCommListenerItem(Me, cmi, CommServerActivityType_e.NeutralActivity)
        Catch ex As NullReferenceException

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the site's port settings name a port above 0. If reading the settings
    ''' throws, the handler reports it and the function returns False, the Boolean default.
    ''' </summary>
    Public Function IsModemPresent(ByVal siteObj As SiteBase) As Boolean
        Try
            Dim ps As PortSettings = IMMSTools.GetACCSitePortSettings(siteObj)
            If ps.PortNumber > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Overwritten on every StartCommunications call by its first argument; it decides whether
    ''' CommunicationStatusChange is raised.
    ''' </summary>
    Public Property SuppressDialog() As Boolean
        Get
            Return _suppressDialog
        End Get
        Set(ByVal Value As Boolean)
            _suppressDialog = Value
        End Set
    End Property

    Public Sub WriteToSiCiTracker(ByVal msg As String)

    End Sub

    ''' <summary>
    ''' Performs the transmission for every conventional site marked for transmission. For each site
    ''' it checks the port or phone settings, initializes the hub, demands alarms, sends each marked
    ''' controller's data in the order chosen below, optionally follows with sensor commands, and
    ''' demands alarms again. Afterwards SynchronizeDatabase imports the uploaded alarms, and the
    ''' Finally block clears every site and controller mark. Cancellation is polled throughout and
    ''' jumps to CancelLoop1.
    ''' </summary>
    Public Sub StartCommunications(Optional ByVal blnsuppressdialog As Boolean = False, Optional ByVal initHub As Boolean = True, Optional ByVal blnSendHubCmds As Boolean = True, Optional ByVal blnDemandAlarms As Boolean = True)
        Dim programSync As Boolean
        Dim temp2_Renamed As BController
        Dim blnAlarmsRetrieved As Boolean
        Dim blnAlarmsFailed As Boolean
        Dim blnTemp1_Renamed As Boolean
        ' List of controllers to send to at the current site, rebuilt for each linked site.
        Dim tempIndirectCommList As New ArrayList

        SuppressDialog = blnsuppressdialog

        DisplaySyncAnimation()

        WriteCommLog("", True, False, False)
        WriteCommLog("----------------------------------------------------------------", True, False, False)
        WriteCommLog("---> PERFORMING SICI COMMUNICATIONS ", False, False, False)
        WriteCommLog("----------------------------------------------------------------", True, False, False)
        ' ActiveCommand must be set: these log lines run before the Try, so a missing command
        ' throws to the caller.
        WriteCommLog("---> COMMAND = <" & ActiveCommand.GetNameForGUI() & ">", True, False, False)
        WriteCommLog("----------------------------------------------------------------", True, False, False)
        WriteCommLog("", True, False, False)

        Dim siteID As Integer
        Dim i As Integer        'Counter
        Dim strLoc_Renamed As String
        Dim site As SiteBase
        Dim siteStatus2 As String
        Dim cmdName1 As String
        Dim ps As PortSettings
        Dim ctlr As BController
        Dim ctlr1 As BController
        Dim ctlr2 As BController
        Dim loopCounter1 As Integer
        Dim loopCounter2 As Integer
        Dim iRetries As Integer
        Try
            ' Each run starts a new report. Setting ComCancelled to False does not raise
            ' PostCommCancelled or touch the worker; only True does.
            CommReportItems.Clear()
            ComCancelled = False
            ' Collects failure across the whole run; DemandAlarms and
            ' SyncLocationCommErrorProcessing set it through ByRef.
            Dim comFailed As Boolean = False
            If Not SuppressDialog Then
                RaiseEvent CommunicationStatusChange(Me)
            End If

            cmdName1 = ActiveCommand.GetNameForGUI()

            SyncHubMessage(I18n.GetString("SYNC_PREPARI_1176"), CommMSGType_e.MSG_TYPE_NORMAL, Nothing)
            SyncHubMessage("Command = <" & cmdName1 & ">", CommMSGType_e.MSG_TYPE_Indent1, Nothing)

            ' The command-data summary is best effort: any error, such as CmdData of an unexpected
            ' type, is swallowed and the run continues.
            Try
                If ActiveCommand.CmdData IsNot Nothing Then
                    Select Case ActiveCommand.Action
                        Case CommActionType_e.SyncControllerRainOff, CommActionType_e.SyncLocationRainOffDays, CommActionType_e.SyncSystemRainOffDays
                            If TypeOf ActiveCommand.CmdData Is RainOffDays Then
                                Dim rd As RainOffDays = CType(ActiveCommand.CmdData, RainOffDays)
                                siteStatus2 = String.Format(I18n.GetString("SYNC_0DAYS_1177"), rd.SiCiRainOffDays)
                                SyncHubMessage("Command Data = <" & siteStatus2 & ">", CommMSGType_e.MSG_TYPE_Indent1, Nothing)
                            End If
                        Case CommActionType_e.SyncControllerSeasonAdjust, CommActionType_e.SyncLocationSeasonAdjust, CommActionType_e.SyncSystemSeasonAdjust
                            If TypeOf ActiveCommand.CmdData Is SeasonAdjustValues Then
                                Dim sa As SeasonAdjustValues = CType(ActiveCommand.CmdData, SeasonAdjustValues)
                                siteStatus2 = sa.SiCiSeasonAdjust & " %"
                                SyncHubMessage("Command Data = <" & siteStatus2 & ">", CommMSGType_e.MSG_TYPE_Indent1, Nothing)
                            End If
                        Case CommActionType_e.SyncControllerOnOff, CommActionType_e.SyncLocationOnOff, CommActionType_e.SyncSystemOnOff
                            If TypeOf ActiveCommand.CmdData Is OnOffCommandData Then
                                Dim ooc As OnOffCommandData = CType(ActiveCommand.CmdData, OnOffCommandData)
                                If ooc.IsOffCommand Then
                                    siteStatus2 = I18n.GetString("EMUL_OFF_148")
                                Else
                                    siteStatus2 = I18n.GetString("SYNC_ON_1178")
                                End If
                                SyncHubMessage("Command Data = <" & siteStatus2 & ">", CommMSGType_e.MSG_TYPE_Indent1, Nothing)
                            End If
                    End Select
                End If
            Catch ex As Exception

            End Try

            SyncHubMessage("", CommMSGType_e.MSG_TYPE_BLANK, Nothing)

            'do each site seperately
            For i = 0 To Me.System.SystemSites.Count - 1
                ' Sites are processed in collection order, and a cancellation stops the loop
                ' before the next site starts.
                site = Me.System.SystemSites.Item(i)

                If site IsNot Nothing Then
                    If ComCancelled Then Exit For
                    ' Only conventional sites that were marked, by AddHubToBuffer,
                    ' AddControllerToBuffer or MarkLocationForSync, are processed; every other
                    ' site goes straight to the disconnect at the bottom of the loop.
                    If TypeOf site Is SiteConventional AndAlso CType(site, SiteConventional).MarkedForTransmission Then

                        ' From here on _hubPtr is this site's hub, so serial events and hub
                        ' messages go to it. The site's HubInterface must be a clsHub.
                        _hubPtr = CType(site.HubInterface, clsHub)

                        ' A hub that has no port yet gets the shared one.
                        If _hubPtr.oCommport Is Nothing Then _hubPtr.oCommport = oCommPort

                        If site.CommEnabled Then
                            'In the demo we process only the demo site
                            If ApplicationFeaturesManager.IsDemo AndAlso site.LocalID <> 1 Then Continue For

                            siteStatus2 = "(" & IMMSTools.LocalIDFormat(site.LocalID) & ") " & site.SiteName
                            ' blnTemp1_Renamed is this site's go-ahead flag: the checks below
                            ' clear it, Initialize replaces it, and later it holds the result of
                            ' each send.
                            blnTemp1_Renamed = True
                            SyncHubMessage(String.Format(I18n.GetString("SYNC_ATTEMPT_1179"), siteStatus2), CommMSGType_e.MSG_TYPE_Bold, site)
                            SyncControllerMessage("", CommMSGType_e.MSG_TYPE_BLANK, Nothing, Nothing, False)
                            ' The hub status starts from eNothingHappened and is incremented once
                            ' the site links.
                            _hubPtr.HubStatus = mdlDeclarations.EnumHubStatus.eNothingHappened

                            'Check the COM port...make sure it's set before trying to init the hub
                            If site.CommType = IMMSEnums.CommType_e.Hardwire Then
                                ' Hardwired sites use the system-wide port, and any value below 1
                                ' fails the site. Other comm types check the site's own port
                                ' settings and phone number independently, so a modem site with
                                ' port 0 and no phone number reports two errors and adds 2 to
                                ' FailedCount.
                                If Me.System.CCCPort < 1 Then
                                    cmdName1 = String.Format(I18n.GetString("SYNC_CHECKCO_1180"), Me.System.CCCPort)
                                    OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, Nothing, Nothing, cmdName1)
                                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "A COM port has not been selected.", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                    blnTemp1_Renamed = False
                                    comFailed = True
                                End If
                            Else
                                ps = IMMSTools.GetACCSitePortSettings(site)
                                If ps.PortNumber = 0 Then
                                    blnTemp1_Renamed = False
                                    comFailed = True

                                    cmdName1 = I18n.GetString("SYNC_INVALID_1181")
                                    OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, Nothing, Nothing, cmdName1)
                                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Valid Com Port must be specified for Site.", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                    SyncHubMessage(I18n.GetString("SYNC_COULDNO_1182"), CommMSGType_e.MSG_TYPE_ERROR, site)
                                End If

                                If ps.PhoneNumber.Length = 0 Then
                                    blnTemp1_Renamed = False
                                    comFailed = True

                                    cmdName1 = I18n.GetString("SYNC_INVALID_1183")
                                    OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, Nothing, Nothing, cmdName1)
                                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Phone number not specified for Site.", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                    SyncHubMessage(I18n.GetString("SYNC_COULDNO_1184"), CommMSGType_e.MSG_TYPE_ERROR, site)
                                End If
                            End If

                            ' Reached with a True flag only when the settings checks passed.
                            If blnTemp1_Renamed Then
                                'DOWNLOAD hub information
                                If ApplicationFeaturesManager.IsDemo Then
                                    ' In demo mode a site goes ahead only when its controller 1 is
                                    ' marked and the site's LocalID is 1; outside demo mode every
                                    ' linked site goes ahead.
                                    For Each ctlr In site.SiteControllers
                                        If ctlr.MarkedForTransmission AndAlso ctlr.LocalID = 1 AndAlso site.LocalID = 1 Then
                                            programSync = True
                                            Exit For 'we found the Demo Controller we try to sync
                                        End If
                                    Next
                                Else
                                    programSync = True
                                End If

                                ' Outside demo mode programSync is already True here. In demo mode
                                ' a site without the marked demo controller gets a notice and is
                                ' skipped.
                                If Not programSync Then
                                    If Not ApplicationFeaturesManager.IsDemo Then Continue For
                                    SyncControllerMessage(I18n.GetString("SYNC_DEMOVER_1185"), CommMSGType_e.MSG_TYPE_DEMO, site, Nothing, True)
                                    Continue For
                                End If

                                ' With initHub False the go-ahead flag keeps its value from the
                                ' checks above, and the hub is used without Initialize.
                                If initHub Then
                                    blnTemp1_Renamed = _hubPtr.Initialize()
                                End If

                                If Not blnTemp1_Renamed Then
                                    ' A failed Initialize caused by cancellation is reported as
                                    ' cancelled and leaves the site loop altogether, landing on
                                    ' CancelLoop1. Any other failure is reported as a link
                                    ' failure, and the loop moves on to the next site.
                                    If _hubPtr.CancelCommunications Then
                                        WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Com cancelled", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Cancelled)
                                        cmdName1 = I18n.GetString("CTLL_COMCANC_273")
                                        OnCommErrorRaised(CommActionType_e.CommCancelled, Me.System, site, Nothing, Nothing, cmdName1)
                                        blnTemp1_Renamed = False
                                        comFailed = True
                                        SyncHubMessage(cmdName1, CommMSGType_e.MSG_TYPE_CANCELLED, site)
                                        Exit For 'stop processing
                                    End If

                                    'Modem problem. Notify user and then go to next site
                                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Could not communicate with Site Interface", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                    cmdName1 = I18n.GetString("SYNC_CONNECT_1187")
                                    OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, Nothing, Nothing, cmdName1)
                                    ' Modem sites also report the modem's last response as a
                                    ' separate row and error.
                                    If _hubPtr.ComType = IMMSEnums.CommType_e.Modem Then
                                        WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", _hubPtr.LastModemResponse, CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                        cmdName1 = _hubPtr.LastModemResponse
                                        OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, Nothing, Nothing, cmdName1)
                                    End If
                                    SyncHubMessage("Could not communicate with " & site.FullName, CommMSGType_e.MSG_TYPE_ERROR, site)
                                    blnTemp1_Renamed = False
                                    comFailed = True
                                End If
                            End If

                            If blnTemp1_Renamed Then
                                WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Linked", "Ok", CommResultType_e.Ok)
                                SyncHubMessage(String.Format(I18n.GetString("SYNC_LINKEDW_1188"), siteStatus2), CommMSGType_e.MSG_TYPE_OK, site)

                                ' Moves HubStatus on from eNothingHappened now that the site has
                                ' linked.
                                _hubPtr.HubStatus += 1
                                tempIndirectCommList.Clear()
                                ' Builds the send order. Controllers with a LocalID above 1 are
                                ' queued in site order, and controller 1 is held back and, outside
                                ' demo mode, appended last: LocalIDs 1, 3, 2 give the order 3, 2,
                                ' 1. A LocalID below 1 is never queued. In demo mode only a marked
                                ' controller 1 is queued, and the scan stops there.
                                If site.SiteControllers.Count > 0 Then
                                    For loopCounter1 = 0 To site.SiteControllers.Count - 1
                                        ctlr2 = CType(site.SiteControllers(loopCounter1), BController)

                                        If ApplicationFeaturesManager.IsDemo Then
                                            If Not ctlr2.MarkedForTransmission OrElse ctlr2.LocalID <> 1 Then Continue For 'skip
                                            temp2_Renamed = ctlr2
                                            tempIndirectCommList.Add(ctlr2)
                                            Exit For
                                        End If

                                        If ctlr2.LocalID > 1 Then
                                            'Only Store command sync code for controllers other than Controller 1 for transmission later
                                            tempIndirectCommList.Add(ctlr2)
                                        ElseIf ctlr2.LocalID = 1 Then
                                            'we store the first declared instance of ctlr1
                                            temp2_Renamed = ctlr2
                                        End If
                                    Next
                                End If

                                'dont add Program Sender to the commandSync List for demo
                                If Not ApplicationFeaturesManager.IsDemo AndAlso temp2_Renamed IsNot Nothing Then
                                    tempIndirectCommList.Add(temp2_Renamed)
                                End If

                                ' Alarms are demanded before any data is sent, and on success
                                ' there is a 2 s pause. blnTemp1_Renamed is passed ByRef and now
                                ' holds the alarm result; comFailed is set on failure.
                                If DemandAlarms(blnTemp1_Renamed, comFailed, blnDemandAlarms, siteStatus2, site, True) Then
                                    'Send the programs out once we have gotten the alarms for the site
                                    delay_ms(2000)
                                Else
                                    SyncHubMessage(String.Format(I18n.GetString("SYNC_UPLOADI_1189"), siteStatus2), CommMSGType_e.MSG_TYPE_ERROR, site)
                                End If

                                ' The flag is cleared right after this first demand, so only the
                                ' demand after the sends leaves AlarmsRetrieved set for
                                ' SynchronizeDatabase.
                                _hubPtr.AlarmsRetrieved = False
                                _hubPtr.HailHub()

                                ' A GoTo CancelLoop1 anywhere in this loop leaves both the
                                ' controller loop and the site loop.
                                For Each ctlr1 In tempIndirectCommList
                                    If ctlr1 IsNot Nothing Then
                                        If ComCancelled Then GoTo CancelLoop1
                                        ' CommAttempted is set for any marked controller, even
                                        ' when its CommEnabled is False and nothing is sent.
                                        If ctlr1.MarkedForTransmission Then
                                            CommAttempted = True
                                            If ctlr1.CommEnabled Then
                                                ' siteID holds the controller's LocalID, which is
                                                ' the device address passed to SendProgram and
                                                ' SendHubCmds.
                                                siteID = ctlr1.LocalID

                                                strLoc_Renamed = "(" & IMMSTools.LocalIDFormat(ctlr1.LocalID) & ")" & " " & ctlr1.ControllerName

                                                SyncControllerMessage(String.Format(I18n.GetString("SYNC_DOWNLOA_1190"), strLoc_Renamed), CommMSGType_e.MSG_TYPE_Indent2, ctlr1.Site, ctlr1, False)

                                                ' With one retry, each For loop below runs once, and
                                                ' the 500 ms delay after a failed attempt comes just
                                                ' before the loop ends. Each case also sets the
                                                ' hub's MaxRetries to 1.
                                                iRetries = 1
                                                ' Full-sync actions compile the whole program here.
                                                ' The date/time, on/off and stop-stations actions
                                                ' compile their own words for each controller. Every
                                                ' other action sends what its Sync method already
                                                ' queued on the hub.
                                                Select Case ActiveCommand.Action

                                                    Case CommActionType_e.SyncSystem, CommActionType_e.SyncController, CommActionType_e.SyncLocation, CommActionType_e.SynchronizeSystem
                                                        'sync all controllers at the location
                                                        _hubPtr.MaxRetries = 1
                                                        For loopCounter2 = 1 To iRetries
                                                            blnTemp1_Renamed = False
                                                            ctlr1.DownloadSucceeded = False
                                                            ' GenerateRoutineSendProgram resets _commandBuffer,
                                                            ' registers the controller, and queues its full
                                                            ' program and three sensor commands on the hub.
                                                            GenerateRoutineSendProgram(ctlr1)

                                                            blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                            If ComCancelled Then
                                                                _hubPtr.Disconnect()
                                                                GoTo CancelLoop1
                                                            End If
                                                            If blnTemp1_Renamed Then
                                                                ctlr1.DownloadSucceeded = True
                                                                Exit For
                                                            End If
                                                            delay_ms(500)
                                                        Next
                                                        ' On failure the controller is unmarked and the loop
                                                        ' moves on, skipping the success handling. HailHub
                                                        ' is called after every failed send before moving
                                                        ' on.
                                                        If Not blnTemp1_Renamed Then
                                                            ctlr1.DownloadSucceeded = False
                                                            SyncControllerMessage("  Send failed", CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                            SyncLocationCommErrorProcessing(comFailed, ctlr1, site)
                                                            _hubPtr.HailHub()
                                                            ctlr1.MarkedForTransmission = False
                                                            Continue For
                                                        End If

                                                    Case CommActionType_e.SyncControllerDateTime, CommActionType_e.SyncLocationDateTime, CommActionType_e.SyncSystemDateTime
                                                        _hubPtr.MaxRetries = 1

                                                        For loopCounter2 = 1 To iRetries
                                                            blnTemp1_Renamed = False
                                                            ' Compiled inside the attempt, so the controller
                                                            ' gets the clock as read at this moment.
                                                            CompileControllerDateTime(ctlr1)
                                                            blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                            If ComCancelled Then
                                                                _hubPtr.Disconnect()
                                                                GoTo CancelLoop1
                                                            End If
                                                            If blnTemp1_Renamed Then
                                                                Exit For
                                                            End If
                                                            delay_ms(500)
                                                        Next

                                                        If Not blnTemp1_Renamed Then
                                                            SyncLocationCommErrorProcessing(comFailed, ctlr1, site)
                                                            SyncControllerMessage(I18n.GetString("SYNC_SENDFAI_1191"), CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                            _hubPtr.HailHub()
                                                            ctlr1.MarkedForTransmission = False
                                                            Continue For
                                                        End If

                                                    Case CommActionType_e.SyncControllerOnOff, CommActionType_e.SyncLocationOnOff, CommActionType_e.SyncSystemOnOff
                                                        ' CmdData must be an OnOffCommandData; it is cast
                                                        ' without a type test.
                                                        If ActiveCommand IsNot Nothing Then
                                                            _hubPtr.MaxRetries = 1
                                                            blnTemp1_Renamed = False
                                                            Dim ooc As OnOffCommandData = CType(ActiveCommand.CmdData, OnOffCommandData)
                                                            ' Off takes two sends, each followed by an alarm
                                                            ' demand, a 2 s pause and ResetHub: first all
                                                            ' stations are ended, then the controller is
                                                            ' switched off. Only the second send's result is
                                                            ' kept; on success PowerState becomes False and
                                                            ' RainOffDays becomes 0.
                                                            If ooc.IsOffCommand Then
                                                                CompileControllerStopStations(ctlr1)

                                                                SyncControllerMessage(I18n.GetString("SYNC_SENDING_1192"), CommMSGType_e.MSG_TYPE_Indent2, site, ctlr1, False)

                                                                blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                                If ComCancelled Then
                                                                    _hubPtr.Disconnect()
                                                                    GoTo CancelLoop1
                                                                End If

                                                                ' These intermediate demands use their own flags and
                                                                ' pass False for showCurrentMessage, so they post no
                                                                ' site messages and change neither comFailed nor the
                                                                ' go-ahead flag.
                                                                DemandAlarms(blnAlarmsRetrieved, blnAlarmsFailed, blnDemandAlarms, siteStatus2, site, False)
                                                                delay_ms(2000)
                                                                _hubPtr.ResetHub()

                                                                CompileControllerOff(ctlr1)
                                                                SyncControllerMessage(I18n.GetString("SYNC_SENDING_1193"), CommMSGType_e.MSG_TYPE_Indent2, site, ctlr1, False)
                                                                blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                                If ComCancelled Then
                                                                    _hubPtr.Disconnect()
                                                                    GoTo CancelLoop1
                                                                End If

                                                                If blnTemp1_Renamed Then
                                                                    ctlr1.PowerState = False
                                                                    ctlr1.RainOffDays = CShort(0)
                                                                End If

                                                                DemandAlarms(blnAlarmsRetrieved, blnAlarmsFailed, blnDemandAlarms, siteStatus2, site, False)
                                                                delay_ms(2000)
                                                                _hubPtr.ResetHub()

                                                            Else
                                                                ' On takes a single send; PowerState becomes True
                                                                ' only if it succeeds.
                                                                CompileControllerOn(ctlr1)
                                                                SyncControllerMessage(I18n.GetString("SYNC_SENDING_1194"), CommMSGType_e.MSG_TYPE_Indent2, site, ctlr1, False)
                                                                blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                                If ComCancelled Then
                                                                    _hubPtr.Disconnect()
                                                                    GoTo CancelLoop1
                                                                End If

                                                                If blnTemp1_Renamed Then
                                                                    ctlr1.PowerState = True
                                                                End If

                                                            End If

                                                            If Not blnTemp1_Renamed Then
                                                                SyncLocationCommErrorProcessing(comFailed, ctlr1, site)
                                                                SyncControllerMessage(I18n.GetString("SYNC_SENDFAI_1191"), CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                                _hubPtr.HailHub()
                                                                ctlr1.MarkedForTransmission = False
                                                                Continue For
                                                            End If
                                                        End If

                                                    ' Stop-stations actions compile the all-stations-end
                                                    ' SRR command for each controller just before the
                                                    ' send.
                                                    Case CommActionType_e.SyncSRRStopStations, CommActionType_e.SyncLocationStopStations, CommActionType_e.SyncSystemStopStations
                                                        _hubPtr.MaxRetries = 1
                                                        For loopCounter2 = 1 To iRetries
                                                            CompileControllerStopStations(ctlr1)
                                                            blnTemp1_Renamed = _hubPtr.SendProgram(siteID)
                                                            If ComCancelled Then
                                                                _hubPtr.Disconnect()
                                                                GoTo CancelLoop1
                                                            End If

                                                            If blnTemp1_Renamed Then
                                                                Exit For
                                                            End If
                                                            delay_ms(500)
                                                        Next

                                                        If Not blnTemp1_Renamed Then
                                                            SyncLocationCommErrorProcessing(comFailed, ctlr1, site)
                                                            SyncControllerMessage(I18n.GetString("SYNC_SENDFAI_1191"), CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                            _hubPtr.HailHub()
                                                            ctlr1.MarkedForTransmission = False
                                                            Continue For
                                                        End If

                                                    ' All other actions, such as rain-off, season
                                                    ' adjust, SRR run, repair and sensor reset, send
                                                    ' whatever their Sync method queued; nothing is
                                                    ' compiled here.
                                                    Case Else
                                                        _hubPtr.MaxRetries = 1
                                                        For loopCounter2 = 1 To iRetries
                                                            blnTemp1_Renamed = False
                                                            blnTemp1_Renamed = _hubPtr.SendProgram(siteID)

                                                            If ComCancelled Then
                                                                _hubPtr.Disconnect()
                                                                GoTo CancelLoop1
                                                            End If

                                                            If blnTemp1_Renamed Then
                                                                Exit For
                                                            End If
                                                            delay_ms(500)
                                                        Next

                                                        If Not blnTemp1_Renamed Then
                                                            SyncLocationCommErrorProcessing(comFailed, ctlr1, site)
                                                            SyncControllerMessage(I18n.GetString("SYNC_SENDFAI_1191"), CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                            _hubPtr.HailHub()
                                                            ctlr1.MarkedForTransmission = False
                                                            Continue For
                                                        End If

                                                End Select

                                                ' On success the controller's and the site's
                                                ' LastCommTime get the same text (short date plus
                                                ' long time). Then, when blnSendHubCmds is True, the
                                                ' queued sensor commands are sent and the outcome is
                                                ' reported as success, failure or cancellation.
                                                If blnTemp1_Renamed Then
                                                    'program succeeded.  Now deal with sensors sending hub commands to ctlr=1
                                                    ctlr1.LastCommTime = Now.ToShortDateString & " " & Now.ToLongTimeString
                                                    ctlr1.Site.LastCommTime = ctlr1.LastCommTime
                                                    SyncControllerMessage(String.Format(I18n.GetString("SYNC_PROGRAM_1195"), strLoc_Renamed), CommMSGType_e.MSG_TYPE_OK, ctlr1.Site, ctlr1, False)
                                                    WriteCommLog(vbLf & vbCr, True, False, False)
                                                    WriteCommLog("Controller Buffer download successfully @ " & Now, True, False, False)
                                                    WriteCommLog(vbLf & vbCr, True, False, False)
                                                    If blnSendHubCmds Then
                                                        SyncControllerMessage(String.Format(I18n.GetString("SYNC_DOWNLOA_1196"), strLoc_Renamed), CommMSGType_e.MSG_TYPE_Indent2, site, ctlr1, False)

                                                        WriteCommLog("", False, False, False)
                                                        WriteCommLog("-------------------------------", True, False, False)
                                                        WriteCommLog("Ready to Send Sensor Configuration", False, False, False)
                                                        WriteCommLog("-------------------------------", True, False, False)
                                                        WriteCommLog("", False, False, False)

                                                        ' Sends the sensor commands that
                                                        ' AddCommandsToControllerBuffer queued for this
                                                        ' device address.
                                                        blnTemp1_Renamed = _hubPtr.SendHubCmds(siteID)

                                                        If blnTemp1_Renamed Then
                                                            'Sensor command download succeeded
                                                            SyncControllerMessage(String.Format(I18n.GetString("SYNC_SENSORI_1197"), strLoc_Renamed), CommMSGType_e.MSG_TYPE_OK, site, ctlr1, False)

                                                            WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ctlr1.LocalID) & ")" & " " & ctlr1.ControllerName, _
                                                                "Controller Interface", "Communications were successful", "Ok", CommResultType_e.Ok)
                                                        ElseIf Not ComCancelled Then
                                                            SyncControllerMessage(I18n.GetString("SYNC_PROBLEM_1198"), CommMSGType_e.MSG_TYPE_ERROR, site, ctlr1, False)
                                                            cmdName1 = I18n.GetString("SYNC_DOWNLOA_1199")
                                                            OnCommErrorRaised(CommActionType_e.CommFailure, site, site, ctlr1, Nothing, cmdName1)
                                                            WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ctlr1.LocalID) & ")" & " " & ctlr1.ControllerName, _
                                                                  "Controller Interface", "Problems with sensor command download", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                                                            'Set the CommFailure Flag
                                                            comFailed = True
                                                        Else
                                                            cmdName1 = I18n.GetString("CTLL_COMCANC_273")
                                                            OnCommErrorRaised(CommActionType_e.CommFailure, site, site, ctlr1, Nothing, cmdName1)
                                                            WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ctlr1.LocalID) & ")" & " " & ctlr1.ControllerName, _
                                                              "Controller Interface", "Com cancelled", CStr(GenericCommManager.mdlDeclarations.COMM_CANCELLED), CommResultType_e.Cancelled)
                                                            comFailed = True
                                                        End If
                                                    End If
                                                ElseIf Not ComCancelled Then
                                                Else
                                                    cmdName1 = I18n.GetString("CTLL_COMCANC_273")
                                                    OnCommErrorRaised(CommActionType_e.CommFailure, Me.System, site, ctlr1, Nothing, cmdName1)
                                                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ctlr1.LocalID) & ")" & " " & ctlr1.ControllerName, _
                                                        "Controller Interface", "Com cancelled", CStr(GenericCommManager.mdlDeclarations.COMM_CANCELLED), CommResultType_e.Cancelled)
                                                    comFailed = True
                                                    WriteCommLog("", False, False, False)
                                                    WriteCommLog("--------------------------------------------------", False, False, False)
                                                    WriteCommLog("-- Failed download attempt @ " & Now.ToString & " --", False, False, False)
                                                    WriteCommLog("---------------------------------------------------", False, False, False)
                                                    WriteCommLog("", False, False, False)
                                                End If    'end DOWNLOAD PROGRAM
                                            Else
                                                ' A marked controller whose CommEnabled is False
                                                ' gets a notice only.
                                                SyncControllerMessage(I18n.GetString("SYNC_CONTROL_1200"), CommMSGType_e.MSG_TYPE_Indent2, site, ctlr1, False)
                                            End If
                                        End If

                                        ' Checked after each controller. A handled controller is
                                        ' then unmarked so it is not sent again in this run.
                                        If ComCancelled Then GoTo CancelLoop1     'do this test if we want to cancel in between
                                        'This is where we set the buffer flag to false so that we avoid continually
                                        'scanning and clearing flags in the buffer all over again
                                        ctlr1.MarkedForTransmission = False
                                    End If
                                Next

                                ' A cancellation leaves the site loop before the final alarm
                                ' demand and the disconnect for this site; CancelLoop1 disconnects
                                ' the hub if its port is still open.
                                If ComCancelled Then Exit For

                                ' After all controllers the alarms are demanded again. This is the
                                ' demand whose AlarmsRetrieved flag SynchronizeDatabase reads.
                                WriteCommLog("", False, False, False)
                                WriteCommLog("------------------------------", True, False, False)
                                WriteCommLog("Ready to Retrieve Alarms", True, False, False)
                                WriteCommLog("------------------------------", True, False, False)
                                WriteCommLog("", False, False, False)

                                'Test if Demanding Alarms Failed
                                If Not DemandAlarms(blnTemp1_Renamed, comFailed, blnDemandAlarms, siteStatus2, site, True) Then
                                    SyncHubMessage(String.Format(I18n.GetString("SYNC_UPLOADI_1189"), siteStatus2), CommMSGType_e.MSG_TYPE_ERROR, site)
                                End If
                            End If

                            SyncHubMessage("", CommMSGType_e.MSG_TYPE_BLANK, Nothing)

                        Else
                            SyncHubMessage(String.Format(I18n.GetString("SYNC_SITECOM_1201"), site.FullName), CommMSGType_e.MSG_TYPE_Indent1, site)
                        End If 'end if objSite.CommEnabled

                    End If 'If objSite.MarkedForTransmission
                End If

                ' Each conventional site's hub is disconnected after its turn, whether or not it
                ' was processed. Errors are ignored, including those from a site that has no hub
                ' yet.
                If site IsNot Nothing AndAlso TypeOf site Is SiteConventional Then
                    Try
                        CType(site.HubInterface, clsHub).Disconnect()
                    Catch ex As Exception

                    End Try
                End If

            Next

' Reached at the normal end of the site loop, after an Exit For from it, or by GoTo on
' cancellation.
CancelLoop1:
            Try
                If ComCancelled AndAlso _hubPtr IsNot Nothing AndAlso _hubPtr.oCommport.IsOpen Then _hubPtr.Disconnect()
            Catch ex As Exception

            End Try

            'UPDATE DATABASE
            SynchronizeDatabase()
            ' By this point SynchronizeDatabase has imported alarms, even after a cancellation.
            ' The report button is then enabled, and the status event is raised again unless
            ' dialogs are suppressed.
            RaiseEvent EnableReportButton(Me)
            HideSyncAnimation()
            If Not SuppressDialog Then
                RaiseEvent CommunicationStatusChange(Me)
            End If
            _synchronized = False
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        Finally
            ' Runs even after an exception. It clears the mark on every conventional site and on
            ' all its controllers, so the next run starts with nothing pending. System must still
            ' be set here.
            If Me.System.SystemSites.Count > 0 Then
                For i = 0 To Me.System.SystemSites.Count - 1
                    site = Me.System.SystemSites.Item(i)
                    If TypeOf site Is SiteConventional Then
                        CType(site, SiteConventional).MarkedForTransmission = False
                        'Reset the controller flags so that a system is synced once per reconnect
                        If site.SiteControllers.Count > 0 Then
                            For Each ctlr In site.SiteControllers
                                ctlr.MarkedForTransmission = False
                            Next
                        End If
                    End If
                Next
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks the current hub for its alarms when blnDemandAlarms is True. On success it posts
    ''' messages if showCurrentMessage allows, adds an OK report row and sets AlarmsRetrieved. On
    ''' failure it reports either an upload problem or a cancellation, sets comFailed and clears
    ''' AlarmsRetrieved. blnTemp1 receives the hub's result. With blnDemandAlarms False it returns
    ''' False without contacting the hub.
    ''' </summary>
    Private Function DemandAlarms(ByRef blnTemp1 As Boolean, ByRef comFailed As Boolean, ByRef blnDemandAlarms As Boolean, ByRef siteStatus2 As String, ByRef site As SiteBase, Optional ByVal showCurrentMessage As Boolean = True) As Boolean
        Try
            If blnDemandAlarms Then
                If showCurrentMessage Then SyncHubMessage(String.Format(I18n.GetString("SYNC_UPLOADI_1202"), siteStatus2), CommMSGType_e.MSG_TYPE_Bold, site)

                blnTemp1 = _hubPtr.DemandAlarms()
                If blnTemp1 Then
                    If showCurrentMessage Then SyncHubMessage(String.Format(I18n.GetString("SYNC_UPLOADI_1203"), siteStatus2), CommMSGType_e.MSG_TYPE_OK, site)
                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Alarms upload successful", "Ok", CommResultType_e.Ok)
                    _hubPtr.AlarmsRetrieved = True
                    Return True
                Else
                    Dim attribName As String
                    If Not ComCancelled Then
                        attribName = I18n.GetString("SYNC_UPLOADA_1204")
                        OnCommErrorRaised(CommActionType_e.CommFailure, site, site, Nothing, Nothing, attribName)
                        WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Problems while uploading alarms", CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                        comFailed = True
                    Else
                        attribName = I18n.GetString("CTLL_COMCANC_273")
                        OnCommErrorRaised(CommActionType_e.CommFailure, site, site, Nothing, Nothing, attribName)
                        WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(site.LocalID) & ")" & " " & site.SiteName, "Site Interface", "Com cancelled", CStr(GenericCommManager.mdlDeclarations.COMM_CANCELLED), CommResultType_e.Cancelled)
                        comFailed = True
                    End If

                    _hubPtr.AlarmsRetrieved = False
                    Return False
                End If
            End If

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Function

    Public Sub HideSyncDialogBox(Optional ByVal blnCommProgForm As Boolean = False)
        On Error Resume Next
        On Error GoTo 0
    End Sub

#End Region

#Region "GUI Navigation and Display Interaction with Comm Server engine"

    ''' <summary>
    ''' Adds one row to CommReportItems; StartCommunications clears the collection at the start of
    ''' each run.
    ''' </summary>
    Public Sub WriteToCommReportItemsColl(ByVal sDevice As String, ByVal devType As String, _
                                          ByVal msg As String, ByVal statusVal As String, ByVal rsltType As CommResultType_e)

        Dim cri As New CommReportItem(sDevice, devType, msg, statusVal, rsltType)
        CommReportItems.Add(cri)
    End Sub

    Public Property CommReportItems() As ComReportItems
        Get
            Return _comReportItems
        End Get
        Set(ByVal Value As ComReportItems)
            _comReportItems = Value
        End Set
    End Property

    ''' <summary>
    ''' Imports uploaded alarms into the model. For each non-ACC site whose hub has AlarmsRetrieved
    ''' set, each controller's alarm entries are read from the hub; element 0 of an entry is an
    ''' alarm code and element 1 a minute offset from the controller's UpdateDate. Accepted alarms
    ''' are added to the controller's AlarmList with ids from System.NextID, and the controller's
    ''' update time is then set to Now and saved. The saver class follows the configured connection:
    ''' SQL Server or OLE DB.
    ''' </summary>
    Public Sub SynchronizeDatabase()
        Dim col1 As Collection
        Dim ctlr As ControllerBase
        Dim dteTemp4 As Date
        Dim siteHub As clsHub
        Dim iFeatNo As Integer
        Dim CtlrId As Integer
        Dim SiteCnt_Renamed As Integer
        Dim ctlrCnt_Renamed As Integer
        Dim CtrlID As Integer
        Dim db_SysID As Integer
        Dim db_StrtTmIndex As Long
        Dim p As Object
        Dim objSite As SiteBase

        Try
            If ApplicationFeaturesManager.IsSQLConnection() Then
                ' p is typed Object so that either saver class can be called late bound.
                p = New IMMSSQLDBAccess.SystemSaverSQL(Me.System, New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString))
            Else
                p = New IMMSDataAccess.SystemSaver(Me.System, New OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString))
            End If

            ctlrCnt_Renamed = 0

            If Me.System.SystemSites.Count > 0 Then
                For SiteCnt_Renamed = 0 To Me.System.SystemSites.Count - 1

                    objSite = Me.System.SystemSites.Item(SiteCnt_Renamed)
                    If TypeOf objSite Is SiteACC Then
                        'Ignore
                    Else
                        siteHub = CType(objSite.HubInterface, clsHub)

                        For Each ctlr In objSite.SiteControllers

                            If siteHub IsNot Nothing AndAlso siteHub.AlarmsRetrieved Then

                                'Transfer the new alarms into the moving Alarm Backlog Database
                                dteTemp4 = ctlr.UpdateDate

                                CtrlID = ctlr.LocalID
                                ' Entries are requested by the controller's LocalID.
                                col1 = siteHub.RetrieveAlarms(CtrlID)
                                For Each alarmEntry As Object In col1

                                    ' Late-bound element access. Here CtlrId is the alarm code,
                                    ' not a controller id.
                                    CtlrId = alarmEntry(0)
                                    db_StrtTmIndex = alarmEntry(1)

                                    ' These codes are tested before the bit tests: 34 and 35 have
                                    ' the 32 bit set and would otherwise be stored by the
                                    ' half-extended branch, and 16 would otherwise reach the last
                                    ' branch.
                                    If CtlrId = 34 Or CtlrId = 35 Then
                                        'Ignore the write NoRain(34)/Rain(35) Engine Start and Stop Command
                                    ElseIf CtlrId = 16 Then

                                    Else
                                        ' Codes with bit 64 set are split into sensor alarms, and
                                        ' bit 64 is tested before bit 32, so a code with both bits
                                        ' comes here. Each of the low four bits (1, 2, 4, 8) whose
                                        ' sensor setting does not contain None becomes an alarm
                                        ' with code 200 plus the bit index. Example: 69 = 64 + 4 +
                                        ' 1 gives codes 200 and 202, checked against SensorSetting
                                        ' 1 and 3.
                                        If (CtlrId And 64) <> 0 Then
                                            'Add each of the configured sensors
                                            For iFeatNo = 0 To 3
                                                If (CtlrId And CLng(2 ^ iFeatNo)) <> 0 AndAlso InStr(SensorSetting(iFeatNo + 1, CType(ctlr, BController)), "None") = 0 Then
                                                    db_SysID = Me.System.NextID(IMMSEnums.TableType.Alarm)
                                                    ' An alarm whose computed time (UpdateDate plus the
                                                    ' offset in minutes) lies in the future is dropped.
                                                    ' Example: UpdateDate 08:00 and offset 90 give
                                                    ' 09:30, which is kept only if it is not after Now.
                                                    ' NextID is advanced only when an alarm is added.
                                                    If DateAdd("n", db_StrtTmIndex, dteTemp4) <= Now Then
                                                        ctlr.AlarmList.Add(db_SysID, _
                                                            ctlr.AlarmList.Count + 1, _
                                                                 ctlr, _
                                                                 (200 + iFeatNo), _
                                                                 CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), _
                                                                CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), _
                                                                db_StrtTmIndex, False, True)
                                                        Me.System.NextID(IMMSEnums.TableType.Alarm) = db_SysID + 1
                                                    End If
                                                End If
                                            Next iFeatNo

                                        ElseIf (CtlrId And 32) <> 0 Then
                                            'Half extended alarm
                                            db_SysID = Me.System.NextID(IMMSEnums.TableType.Alarm)
                                            ' Stores the raw code as the alarm type.
                                            If DateAdd("n", db_StrtTmIndex, dteTemp4) <= Now Then
                                                ctlr.AlarmList.Add(db_SysID, ctlr.AlarmList.Count + 1, ctlr, CtlrId, CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), db_StrtTmIndex, False, True)
                                                Me.System.NextID(IMMSEnums.TableType.Alarm) = db_SysID + 1
                                            End If
                                        ElseIf InStr(SensorSetting(CtlrId, CType(ctlr, BController)), "None") = 0 AndAlso (CtlrId <> 193) And (CtlrId <> 194) And (CtlrId <> 195) And (CtlrId <> 0) Then
                                            'transfer valid alarms to database alarm list
                                            db_SysID = Me.System.NextID(IMMSEnums.TableType.Alarm)
                                            ' Remaining codes are stored when the sensor setting
                                            ' indexed by the code does not contain None and the
                                            ' code is not 0, 193, 194 or 195.
                                            If DateAdd("n", db_StrtTmIndex, dteTemp4) <= Now Then
                                                ctlr.AlarmList.Add(db_SysID, ctlr.AlarmList.Count + 1, ctlr, CtlrId, CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), CStr(DateAdd("n", db_StrtTmIndex, dteTemp4)), db_StrtTmIndex, False, True)
                                                Me.System.NextID(IMMSEnums.TableType.Alarm) = db_SysID + 1
                                            End If
                                        End If
                                    End If
                                Next

                                ' UpdateDate moves to Now, so the next upload's offsets count from
                                ' this moment. Only controllers of sites with retrieved alarms are
                                ' touched.
                                ctlr.UpdateDate = Now
                                ctlr.UpdateTime = ctlr.UpdateDate

                                If p IsNot Nothing Then
                                    ' Saves the new time for this controller through the
                                    ' late-bound saver.
                                    p.SilentSaveAlarmUpdateTime(ctlr.ControllerID, objSite.SiteID, Now)
                                End If
                                'END ALARM DATABASE
                            End If
                        Next

                        ctlrCnt_Renamed = ctlrCnt_Renamed + 1

                    End If
                Next
            End If

            ' This clears the site-level AlarmsRetrieved and the hub flags tested above, so each
            ' upload is read only once.
            If Me.System.SystemSites.Count > 0 Then
                For SiteCnt_Renamed = 0 To Me.System.SystemSites.Count - 1
                    objSite = Me.System.SystemSites.Item(SiteCnt_Renamed)
                    objSite.AlarmsRetrieved = False
                    If TypeOf objSite.HubInterface Is clsHub Then CType(objSite.HubInterface, clsHub).AlarmsRetrieved = False
                Next
            End If

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ResetCommBuffer()

    End Sub

    Public Sub DisplaySyncAnimation()
        Try

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    Public Sub HideSyncAnimation()
        Try

        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetSynchronizeFlag()
        _synchronized = True
    End Sub
#End Region

#Region "Sync System Configuration"

    Private Sub WriteProgramDataLog(ByVal commLogFile As StreamWriter, ByVal sText As String)
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Compiles the full program for one controller into _commandBuffer and queues it on the site
    ''' hub, in this order: station data; then, for each program, its start times, runtimes and
    ''' water-day words; then the controller clock and parameters. The config number goes in front,
    ''' the whole buffer is written, and three sensor commands follow. Start times are limited to 4
    ''' (PROC, SRC) or 8 (ICC) per program, and runtimes to the station limit. For other controller
    ''' types, or an SRC or ICC with no stations, both limits stay 0, so no start times or runtimes
    ''' are sent.
    ''' </summary>
    Private Sub GenerateRoutineSendProgram(ByVal objCtlr As BController)
        Dim fileProgData As StreamWriter = Nothing
        Dim i As Integer
        Dim iController As Integer
        Dim tempj As Integer
        Dim LastBufferSize As Integer
        Dim iStationNumbers As Integer
        Dim iStartTimeNumbers As Integer
        Dim iProgramNumber As Integer
        Dim iStnIndx As Integer
        Dim iRemDays As Integer
        Dim prog As ProgramBase
        Dim station As Station
        Dim counter2 As Integer
        Dim counter3 As Integer
        Dim runTm As RuntimeBase
        Dim barg As StartTime
        Dim currRomCommand As Integer
        Dim currRomCommDataA As Integer, currRomCommDataB As Integer, currRomCommDataC As Integer
        Try
            WriteProgramDataLog(fileProgData, "Controller Buffer Data : " & objCtlr.FullName)
            ConfigureCommandBuffer()
            With objCtlr
                ' ActiveController is set because the Convert methods read it.
                ActiveController = objCtlr
                ' Registered with its real type code before any data is queued.
                AddControllerToBuffer(objCtlr, False)

                If objCtlr.ControllerType = IMMSEnums.ControllerType_e.PROC Then
                    'The program level code already passes the stationNumber to Controller
                    iStationNumbers = CType(objCtlr.Rules, PROCRules).MaxStations
                    iStartTimeNumbers = 4
                    If objCtlr.StationList.Count > 0 Then
                        For iStnIndx = 0 To objCtlr.StationList.Count - 1
                            If iStnIndx <= CType(objCtlr.Rules, PROCRules).MaxStations - 1 Then
                                station = objCtlr.StationList.Item(iStnIndx)
                                ActiveStation = station
                                tempj = tempj + 1
                                ' Station n (1-based) sets bit n-1 when its MasterValve is False:
                                ' Not False is True, CShort(True) is -1, and the negation gives 1.
                                ' Stations 1 to 3 with MasterValve False, True, False give 1 + 0 +
                                ' 4 = 5. Stations beyond MaxStations are ignored.
                                iRemDays = CInt(iRemDays + 2 ^ (tempj - 1) * -CShort(Not station.MasterValve))
                            End If
                        Next iStnIndx
                        ' PROC sends a single station record that carries the whole bitmap.
                        ConvertStationParameters(_commandBuffer, iRemDays)
                    End If

                ElseIf objCtlr.StationList.Count > 0 Then
                    For iStnIndx = 0 To objCtlr.StationList.Count - 1
                        Select Case objCtlr.ControllerType
                            Case IMMSEnums.ControllerType_e.SRC
                                iStationNumbers = CType(objCtlr.Rules, SRCRules).MaxStations
                                iStartTimeNumbers = 4

                                If iStnIndx <= CType(objCtlr.Rules, SRCRules).MaxStations - 1 Then
                                    station = objCtlr.StationList.Item(iStnIndx)
                                    ActiveStation = station
                                    ' SRC stations produce no words, because
                                    ' ConvertStationParameters returns at once for SRC.
                                    ConvertStationParameters(_commandBuffer, 0)
                                End If

                            Case IMMSEnums.ControllerType_e.ICC
                                iStationNumbers = CType(objCtlr.Rules, ICCRules).MaxStations
                                iStartTimeNumbers = 8

                                If iStnIndx <= CType(objCtlr.Rules, ICCRules).MaxStations - 1 Then
                                    station = objCtlr.StationList.Item(iStnIndx)
                                    ActiveStation = station
                                    ConvertStationParameters(_commandBuffer, 0)
                                End If

                            ' Other types send every station, with no limit.
                            Case Else
                                station = objCtlr.StationList.Item(iStnIndx)
                                ActiveStation = station
                                ConvertStationParameters(_commandBuffer, 0)

                        End Select
                    Next iStnIndx
                End If

                WriteProgramDataLog(fileProgData, "ConvertStationParameters : iBuffer ubound = " & UBound(_commandBuffer))
                LastBufferSize = UBound(_commandBuffer)

                If objCtlr.ProgramsList.Count > 0 Then
                    For iProgramNumber = 0 To objCtlr.ProgramsList.Count - 1
                        prog = objCtlr.ProgramsList.Item(iProgramNumber)
                        ActiveProgram = CType(prog, BProgram)

                        'Grab the start times for that program
                        If prog.ProgramStartTimes.Count > 0 Then
                            For counter2 = 0 To prog.ProgramStartTimes.Count - 1
                                ' Start times beyond the per-type limit are skipped.
                                If counter2 <= iStartTimeNumbers - 1 Then
                                    barg = CType(prog.ProgramStartTimes(counter2), StartTime)
                                    ActiveStartTime = barg
                                    ConvertStartTimeParameters(_commandBuffer)
                                End If
                            Next
                        End If

                        WriteProgramDataLog(fileProgData, "(program index = " & iProgramNumber + 1 & "), ConvertStartTimeParameters : iBuffer ubound = " & UBound(_commandBuffer) & " : DELTA " & UBound(_commandBuffer) - LastBufferSize)
                        LastBufferSize = UBound(_commandBuffer)

                        ' Runtimes beyond the station limit are skipped, and none are sent when
                        ' the limit is 0.
                        If prog.Runtimes.Count > 0 AndAlso iStationNumbers >= 1 Then
                            For counter3 = 0 To prog.Runtimes.Count - 1
                                If counter3 <= iStationNumbers - 1 Then
                                    runTm = prog.Runtimes(counter3)
                                    ActiveRunTime = runTm
                                    ConvertRuntimeParameters(_commandBuffer)
                                End If
                            Next
                        End If
                        WriteProgramDataLog(fileProgData, "(program index = " & iProgramNumber + 1 & "), ConvertRuntimeParameters : iBuffer ubound = " & UBound(_commandBuffer) & " : DELTA " & UBound(_commandBuffer) - LastBufferSize)
                        LastBufferSize = UBound(_commandBuffer)
                        ' The program's water-day words follow its start times and runtimes.
                        ConvertProgramParameters(_commandBuffer)
                        WriteProgramDataLog(fileProgData, "(program index = " & iProgramNumber + 1 & "), ConvertProgramParameters : iBuffer ubound = " & UBound(_commandBuffer) & " : DELTA " & UBound(_commandBuffer) - LastBufferSize)
                        LastBufferSize = UBound(_commandBuffer)
                    Next
                End If

                ' The clock, and for PROC and ICC also the season adjust and valve delay, follow
                ' all the programs.
                ConvertControllerParameters(objCtlr, _commandBuffer)
                WriteProgramDataLog(fileProgData, "ConvertControllerParameters : iBuffer ubound = " & UBound(_commandBuffer) & " : DELTA " & UBound(_commandBuffer) - LastBufferSize)
                LastBufferSize = UBound(_commandBuffer)

                'Insert current controller type into first buffer element
                iController = RomGen.GetConfigNumber(objCtlr.ControllerType, 0)

                InsertItemInArray(_commandBuffer, 0, iController)

                AddDataToControllerBuffer(objCtlr, _commandBuffer)

                ' Sensors must hold items at index 0, 1 and 2. Each one becomes a hub sensor
                ' command, sent later by SendHubCmds.
                For i = 0 To 2  'three sensors 0,1,2
                    currRomCommand = CInt(objCtlr.Sensors.Item(i).SensorResponse)
                    currRomCommDataA = CInt(objCtlr.Sensors.Item(i).SensorType)
                    currRomCommDataB = objCtlr.Sensors.Item(i).SensorTriggerDelay
                    currRomCommDataC = objCtlr.Sensors.Item(i).SensorShutdownTime
                    AddCommandsToControllerBuffer(i, currRomCommand, currRomCommDataA, currRomCommDataB, currRomCommDataC)
                Next i
            End With

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        Finally
            Try
                fileProgData.Flush()
                fileProgData.Close()
            Catch ex As Exception

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Handles the OpenCom action by device level. The system and location levels only mark sites
    ''' and controllers and give them new hubs. The controller level creates a hub for ActiveSite
    ''' and compiles ActiveController's full program. Nothing is transmitted.
    ''' </summary>
    Private Sub OpenCom(ByVal deviceID As Integer, ByVal devType As mdlDeclarations.SyncDeviceType)
        Try
            Select Case devType
                Case mdlDeclarations.SyncDeviceType.SystemType
                    MarkSystemForSync(Me.System)

                Case mdlDeclarations.SyncDeviceType.LocationType
                    If ActiveSite IsNot Nothing Then
                        MarkLocationForSync(CType(ActiveSite, SiteConventional))
                    End If

                Case mdlDeclarations.SyncDeviceType.ControllerType
                    If ActiveSite IsNot Nothing Then
                        AddHubToBuffer(CType(ActiveSite, SiteConventional), SynchronizingObject)
                        GenerateRoutineSendProgram(ActiveController)
                    End If
            End Select
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Sync Generic Commands-Load Comm Devices"

    ''' <summary>
    ''' Queues one sensor command on ActiveController's site hub, addressed by its LocalID;
    ''' SendHubCmds transmits it later.
    ''' </summary>
    Public Sub AddCommandsToControllerBuffer(ByVal iSensorID As Integer, ByVal iCommand As Integer, ByVal iSensorType As Integer, ByVal iTrigDelay As Integer, ByVal iActiveDelay As Integer)
        Try
            Dim iCtlr As Integer = ActiveController.LocalID
            Dim tempHub As clsHub = CType(ActiveController.Site.HubInterface, clsHub)
            tempHub.SensorCmd(iCtlr, iSensorID, iCommand, CType(iSensorType, mdlDeclarations.EnumSensorType), iTrigDelay, iActiveDelay)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every element of iData, index 0 included, to the controller's slot on its site hub,
    ''' then packetizes that slot. The hub is read before the Try, so a controller without a site
    ''' throws to the caller. A Nothing hub returns quietly, and an iData of Nothing makes UBound
    ''' throw, which is reported.
    ''' </summary>
    Public Sub AddDataToControllerBuffer(ByVal ctlr As BController, ByVal iData() As Integer)

        Dim objHub As clsHub = CType(ctlr.Site.HubInterface, clsHub)
        Dim i As Integer, iDevRef As Integer
        Try
            If objHub Is Nothing Then Exit Sub

            With objHub
                iDevRef = ctlr.LocalID

                For i = 0 To UBound(iData)
                    .WriteData(iDevRef, iData(i))
                Next i
                .PacketizePG(iDevRef)
            End With

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Gives a conventional site a fresh hub for a new transmission. The site is marked, any old
    ''' hub is disconnected and replaced, and the new hub gets the shared serial port,
    ''' SynchronizingObject, this manager as parent, the comm type, the port and, for modems, the
    ''' phone number. Nothing queued on the old hub carries over, so this must run before
    ''' controllers and data are queued for the site. Returns CommPassed unless the modem settings
    ''' are incomplete or an optional Initialize fails.
    ''' </summary>
    Public Function AddHubToBuffer(ByVal osite As SiteConventional, ByVal syncObj As Object, Optional ByVal initHub As Boolean = False, Optional ByVal hangUp As Boolean = False) As ComPortResponse
        Dim retVal2 As ComPortResponse
        Dim retval As Integer
        Dim newHub As clsHub
        Dim ps As PortSettings

        Try
            ' Marks the site found in the system list as well as the instance passed in; a site
            ' not in the list is still marked.
            retval = osite.System.SystemSites.IndexOf(osite)

            If Not retval = -1 Then
                'The current comm site was found in the system
                If TypeOf osite.System.SystemSites.Item(retval) Is SiteConventional Then
                    CType(osite.System.SystemSites.Item(retval), SiteConventional).MarkedForTransmission = True
                End If
                osite.MarkedForTransmission = True
            Else
                osite.MarkedForTransmission = True
            End If

            If osite.HubInterface IsNot Nothing Then
                ' The old hub is disconnected through a late-bound call before it is replaced.
                osite.HubInterface.disconnect()
            End If

            newHub = New clsHub

            newHub.SynchronizingObject = syncObj

            newHub.oCommport = oCommPort
            newHub.ParentCommServer = Me

            newHub.LastModemResponseValue = clsHub.ModemResponses.Ok

            osite.HubInterface = newHub
            osite.HubInterface.keepconnected = False

            ' The hub is attached to the site before validation, so even after the early returns
            ' below the site keeps the new hub with its HubEnablement set.
            retVal2 = ComPortResponse.CommPassed

            With newHub
                .RFidentity = 44134
                .ComType = osite.CommType
                ps = IMMSTools.GetACCSitePortSettings(osite)
                .ComPortNumber = ps.PortNumber

                ' For modems the site's port number only has to be non-zero; the hub then uses the
                ' system's ModemPort instead. Example: site port 3 with a system ModemPort of 5
                ' gives port 5. An empty phone number fails.
                If .ComType = IMMSEnums.CommType_e.Modem Then
                    If CInt(.ComPortNumber) = 0 Then
                        .HubEnablement = mdlDeclarations.HubEnablement_e.InvalidComPort
                        retVal2 = ComPortResponse.CommPortInvalid
                        Return retVal2
                    End If
                    .ComPortNumber = Me.System.ModemPort
                    If osite.PhoneNumber.Length = 0 Then
                        .PhoneNum = ""
                        .HubEnablement = mdlDeclarations.HubEnablement_e.InvalidPhoneNumber
                        retVal2 = ComPortResponse.CommPhoneNumberNotSet
                        Return retVal2
                    End If
                    .PhoneNum = osite.PhoneNumber
                End If

                ' Every call in this class passes only two arguments, so initHub is False and
                ' initialization is left to StartCommunications. The error row is labelled with
                ' ActiveSite.
                If initHub AndAlso Not .Initialize() Then
                    .HubEnablement = mdlDeclarations.HubEnablement_e.ErrorInitializing
                    retVal2 = ComPortResponse.CommTestError
                    WriteToCommReportItemsColl("(" & IMMSTools.LocalIDFormat(ActiveSite.LocalID) & ")" & " " & ActiveSite.SiteName, "Site Interface", newHub.LastModemResponse, CStr(GenericCommManager.mdlDeclarations.COMM_FAILURE), CommResultType_e.Unknown)
                End If
            End With

        Catch ex As Exception
            ' Any exception while building the hub yields CommTestError.
            retVal2 = ComPortResponse.CommTestError
            _unexpectedException.HandleException(ex, True)
        End Try
        Return retVal2
    End Function

    ''' <summary>
    ''' Registers a controller on its site hub with an interface code and marks both the controller
    ''' and its site. In demo mode a controller whose ControllerAddress is not 1 is unmarked and
    ''' skipped. Types other than the six listed keep code 0, the same code as ACC.
    ''' </summary>
    Public Sub AddControllerToBuffer(ByVal ctlr As BController, Optional ByVal bSRRFlag As Boolean = False)
        Dim objHub As clsHub
        Dim iCtlrType As Integer
        Try
            objHub = CType(ctlr.Site.HubInterface, clsHub)

            If objHub Is Nothing Then Exit Sub

            If ApplicationFeaturesManager.IsDemo AndAlso ctlr.ControllerAddress <> 1 Then
                'If Ctlr is disabled, we bypass it
                ctlr.MarkedForTransmission = False
                Exit Sub
            End If
            ctlr.MarkedForTransmission = True
            CType(ctlr.Site, SiteConventional).MarkedForTransmission = True

            Select Case ctlr.ControllerType
                Case IMMSEnums.ControllerType_e.ACC
                    iCtlrType = 0

                Case IMMSEnums.ControllerType_e.SRC
                    iCtlrType = 1

                Case IMMSEnums.ControllerType_e.ICC
                    iCtlrType = 2

                Case IMMSEnums.ControllerType_e.PROC
                    iCtlrType = 3

                Case IMMSEnums.ControllerType_e.Other
                    iCtlrType = 4

                Case IMMSEnums.ControllerType_e.SRRCommander
                    iCtlrType = 5
            End Select

            With objHub
                ' bSRRFlag registers code 5 whatever the real type, the same code as SRRCommander.
                ' Manual run, stop stations, repair and sensor reset all pass True.
                If bSRRFlag Then
                    .AssignIF(ctlr.LocalID, 5)
                Else
                    .AssignIF(ctlr.LocalID, iCtlrType)
                End If
            End With

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Makes the site active, gives it a fresh hub, and marks it together with every typed
    ''' controller; no data is built.
    ''' </summary>
    Private Sub MarkLocationForSync(ByVal a As SiteConventional)
        Dim ctlr As ControllerBase
        Dim i As Integer
        Try
            ActiveSite = a
            AddHubToBuffer(a, SynchronizingObject)
            If a.SiteControllers.Count > 0 Then
                For i = 0 To a.SiteControllers.Count - 1
                    ctlr = a.SiteControllers.Item(i)
                    If ctlr.ControllerType <> IMMSEnums.ControllerType_e.None Then
                        CType(ctlr, BController).MarkedForTransmission = True
                    End If
                Next i
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks every conventional site of the system through MarkLocationForSync, so ActiveSite ends
    ''' on the last one.
    ''' </summary>
    Private Sub MarkSystemForSync(ByVal a As IMMSSystem)
        Dim i As Integer
        Dim s As SiteBase
        Try
            With a
                If a.SystemSites.Count > 0 Then
                    For i = 0 To a.SystemSites.Count - 1
                        s = a.SystemSites.Item(i)
                        If TypeOf s Is SiteConventional Then
                            MarkLocationForSync(CType(s, SiteConventional))
                        End If
                    Next i
                End If
            End With
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Compile Controller Commands"

    ''' <summary>
    ''' Builds the all-stations-end SRR command for one controller, prefixed by the config number
    ''' for ControllerType + 8, registers the controller with the SRR code and queues the words. It
    ''' resets the shared buffer and makes ctlr the ActiveController.
    ''' </summary>
    Public Sub CompileControllerStopStations(ByVal ctlr As BController)
        Dim nomRES As Integer
        Try
            ConfigureCommandBuffer()
            ActiveController = ctlr
            RomGen.SRRCommand(_commandBuffer, RomGen.EnumSRRInstructions.eManualAllStationsEnd, 1)
            nomRES = RomGen.GetConfigNumber(CType(ctlr.ControllerType + 8, mdlDeclarations.EnumConfigNumbers), 0)
            InsertItemInArray(_commandBuffer, 0, nomRES)
            AddControllerToBuffer(ctlr, True)
            AddDataToControllerBuffer(ctlr, _commandBuffer)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds eSystemOff for SRC, PROC or ICC, prefixed by the type's config number, and queues it
    ''' with the real type code. Unlike the stop-stations builder, it does not change
    ''' ActiveController.
    ''' </summary>
    Public Sub CompileControllerOff(ByVal ctlr As BController)
        Try
            ConfigureCommandBuffer()
            Dim command As RomGen.EnumControllerCommand = RomGen.EnumControllerCommand.eSystemOff

            Select Case ctlr.ControllerType
                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(_commandBuffer, command)
                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(_commandBuffer, command)
                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(_commandBuffer, command)
            End Select

            Dim TmpKeepOnRES As Integer = RomGen.GetConfigNumber(ctlr.ControllerType, 0)
            InsertItemInArray(_commandBuffer, 0, TmpKeepOnRES)

            AddControllerToBuffer(ctlr, False)
            AddDataToControllerBuffer(ctlr, _commandBuffer)

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors CompileControllerOff with eSystemOn; it is used by the on branch of the send loop.
    ''' </summary>
    Public Sub CompileControllerOn(ByVal ctlr As BController)
        Try
            ConfigureCommandBuffer()
            Dim command As RomGen.EnumControllerCommand = RomGen.EnumControllerCommand.eSystemOn

            Select Case ctlr.ControllerType
                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(_commandBuffer, command)
                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(_commandBuffer, command)
                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(_commandBuffer, command)
            End Select

            Dim TmpKeepOnRES As Integer = RomGen.GetConfigNumber(ctlr.ControllerType, 0)
            InsertItemInArray(_commandBuffer, 0, TmpKeepOnRES)
            AddControllerToBuffer(ctlr, False)
            AddDataToControllerBuffer(ctlr, _commandBuffer)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the current clock to one controller: reset the buffer, register the controller, append
    ''' the clock words, put the config number in front, and queue the result.
    ''' </summary>
    Public Sub CompileControllerDateTime(ByVal ctlr As BController)
        Try
            ConfigureCommandBuffer()
            ActiveController = ctlr
            'Prepare The Next Incremental Write
            AddControllerToBuffer(ctlr, False)
            ConvertTimeParameters(ctlr, _commandBuffer, True)

            Dim configNumber As Integer = RomGen.GetConfigNumber(ctlr.ControllerType, 0)
            InsertItemInArray(_commandBuffer, 0, configNumber)
            AddDataToControllerBuffer(ctlr, _commandBuffer)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Appends the controller's set-date-time words for Now, formatted by IMMSTools.GetTimeFormat,
    ''' at the end of iBuffer. None appends nothing.
    ''' </summary>
    Private Sub ConvertTimeParameters(ByVal objCtlr As BController, _
                                 ByRef iBuffer() As Integer, ByVal bSendDateTime As Boolean)
        Dim tempi As Integer
        Dim tempArray() As Integer
        Dim dateTimeData As DateTime
        Try
            dateTimeData = Now
            Select Case objCtlr.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(tempArray, RomGen.EnumControllerCommand.eSetDateTime, dateTimeData, IMMSTools.GetTimeFormat())

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(tempArray, RomGen.EnumControllerCommand.eSetDateTime, dateTimeData, IMMSTools.GetTimeFormat())

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(tempArray, RomGen.EnumControllerCommand.eSetDateTime, dateTimeData, IMMSTools.GetTimeFormat())

            End Select

            '(array to be used as source, iBuffer, array i to used as target)
            For tempi = 0 To UBound(tempArray)
                InsertItemInArray(iBuffer, UBound(iBuffer), tempArray(tempi))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the set-date-time words and then, for PROC and ICC, the controller parameters
    ''' (season adjust and valve delay); SRC gets only the clock. It makes ctlr the
    ''' ActiveController.
    ''' </summary>
    Private Sub ConvertControllerParameters(ByVal ctlr As BController, ByRef iBuffer() As Integer)
        Dim tempi As Integer
        Dim cmdController() As Integer
        Dim dt As Date

        Try
            ActiveController = ctlr
            dt = Now
            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetDateTime, dt, IMMSTools.GetTimeFormat())

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetDateTime, dt, IMMSTools.GetTimeFormat())

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetDateTime, dt, IMMSTools.GetTimeFormat())

            End Select

            For tempi = 0 To UBound(cmdController)
                InsertItemInArray(iBuffer, UBound(iBuffer), cmdController(tempi))
            Next

            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    Exit Sub

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetControllerParameters, ActiveController.SeasonAdjust, ActiveController.ValveDelay)

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(cmdController, RomGen.EnumControllerCommand.eSetControllerParameters, ActiveController.SeasonAdjust, ActiveController.ValveDelay)

            End Select

            For tempi = 0 To UBound(cmdController)
                InsertItemInArray(iBuffer, UBound(iBuffer), cmdController(tempi))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the water-day words for ActiveProgram on ActiveController and appends them. For ICC
    ''' and SRC controllers, and in day-of-week mode, the day mask sets bit n for each WaterDay n
    ''' (0..9); otherwise it is built from the interval on/off pattern. The program index is sent
    ''' 0-based.
    ''' </summary>
    Private Sub ConvertProgramParameters(ByRef iBuffer() As Integer)
        Dim programData() As Integer
        Dim intervalLength As Integer
        Dim remainingDay As Integer
        Dim dayIndex As Short
        Dim iWaterDays As Short
        Dim onOffPattern As BitArray
        Dim bitValue As Integer
        Try
            iWaterDays = 0
            If ActiveController.ControllerType = IMMSEnums.ControllerType_e.ICC Then
                ' -CShort(True) is 1, so days 0, 2 and 4 give 1 + 4 + 16 = 21. Ten days give at
                ' most 1023, which fits in a Short.
                For dayIndex = 0 To 9
                    iWaterDays = CShort(iWaterDays + 2 ^ dayIndex * -CShort(ActiveProgram.ProgramSchedule.WaterDay(CType(dayIndex, IMMSEnums.EnumDayNames))))
                Next
            ElseIf ActiveController.ControllerType = IMMSEnums.ControllerType_e.SRC Then
                For dayIndex = 0 To 9
                    iWaterDays = CShort(iWaterDays + 2 ^ dayIndex * -CShort(ActiveProgram.ProgramSchedule.WaterDay(CType(dayIndex, IMMSEnums.EnumDayNames))))
                Next
            ElseIf ActiveProgram.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.DayOfWeek Then
                For dayIndex = 0 To 9
                    iWaterDays = CShort(iWaterDays + 2 ^ dayIndex * -CShort(ActiveProgram.ProgramSchedule.WaterDay(CType(dayIndex, IMMSEnums.EnumDayNames))))
                Next
            Else
                ' On the interval path, pattern bit n adds 2^n, bit 128 is then forced on, and the
                ' odd/even exclusion adds 512, 256 or both. The pattern on, off, on gives 5, then
                ' 133, then 901 with no exclusion.
                onOffPattern = Schedule.GetOnOffPatternAsBitArray(ActiveProgram.ProgramSchedule.IntervalOnOffPattern)
                For dayIndex = 0 To CShort(onOffPattern.Length - 1)
                    bitValue = CInt(IIf(onOffPattern(dayIndex), 1, 0))
                    iWaterDays = CShort(iWaterDays + 2 ^ dayIndex * bitValue)
                Next
                iWaterDays = CShort(iWaterDays Or 128)
                Select Case ActiveProgram.ProgramSchedule.IntervalOddEvenExclusion
                    Case IMMSEnums.OddEvenDayExclusion.None
                        iWaterDays = CShort(iWaterDays + 256)
                        iWaterDays = CShort(iWaterDays + 512)
                    Case IMMSEnums.OddEvenDayExclusion.ExcludeEven
                        iWaterDays = CShort(iWaterDays + 512)
                    Case IMMSEnums.OddEvenDayExclusion.ExcludeOdd
                        iWaterDays = CShort(iWaterDays + 256)
                End Select
            End If

            Select Case ActiveController.ControllerType
                ' None appends nothing.
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(programData, RomGen.EnumControllerCommand.eProgramWaterday, ActiveProgram.ProgramIndex - 1, iWaterDays)

                ' PROC passes the interval length and remaining day in interval mode, and replaces
                ' the mask with fixed values for odd or even days, with interval 1. In other modes
                ' both extra values stay 0.
                Case IMMSEnums.ControllerType_e.PROC
                    Select Case ActiveProgram.ProgramSchedule.SchedMode
                        Case IMMSEnums.ScheduleMode.Interval
                            intervalLength = ActiveProgram.ProgramSchedule.IntervalLength
                            remainingDay = ActiveProgram.ProgramSchedule.RemainingDay
                        Case IMMSEnums.ScheduleMode.OddDays
                            intervalLength = 1
                            iWaterDays = 767
                        Case IMMSEnums.ScheduleMode.EvenDays
                            intervalLength = 1
                            iWaterDays = 511
                    End Select
                    RomGen.PROC_ROMMap(programData, RomGen.EnumControllerCommand.eProgramWaterday, ActiveProgram.ProgramIndex - 1, iWaterDays, intervalLength, remainingDay)

                Case IMMSEnums.ControllerType_e.ICC
                    ' ICC replaces the mask with 512 in interval mode and passes a last argument
                    ' that is 1 in interval mode and 0 otherwise.
                    Select Case ActiveProgram.ProgramSchedule.SchedMode
                        Case IMMSEnums.ScheduleMode.Interval
                            iWaterDays = 512
                    End Select
                    RomGen.ICC_ROMMap(programData, RomGen.EnumControllerCommand.eProgramWaterday, ActiveProgram.ProgramIndex - 1, iWaterDays, _
                        ActiveProgram.ProgramSchedule.IntervalLength, ActiveProgram.ProgramSchedule.RemainingDay, _
                        -CShort(ActiveProgram.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.Interval))
            End Select

            For dayIndex = 0 To CShort(UBound(programData))
                InsertItemInArray(iBuffer, UBound(iBuffer), programData(dayIndex))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the runtime words for ActiveRunTime in ActiveProgram: the 0-based program index, the
    ''' station LocalID and the duration, plus the controller's season adjust for PROC and ICC.
    ''' </summary>
    Private Sub ConvertRuntimeParameters(ByRef iBuffer() As Integer)
        Dim i As Integer
        Dim runtimeData() As Integer
        Try
            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(runtimeData, RomGen.EnumControllerCommand.eProgramRuntime, ActiveProgram.ProgramIndex - 1, _
                        ActiveRunTime.StationDevice.LocalID, ActiveRunTime.Duration)

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(runtimeData, RomGen.EnumControllerCommand.eProgramRuntime, ActiveProgram.ProgramIndex - 1, _
                        ActiveRunTime.StationDevice.LocalID, ActiveRunTime.Duration, ActiveController.SeasonAdjust)

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(runtimeData, RomGen.EnumControllerCommand.eProgramRuntime, ActiveProgram.ProgramIndex - 1, _
                        ActiveRunTime.StationDevice.LocalID, ActiveRunTime.Duration, ActiveController.SeasonAdjust)
            End Select

            For i = 0 To UBound(runtimeData)
                InsertItemInArray(iBuffer, UBound(iBuffer), runtimeData(i))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the start-time words for ActiveStartTime in ActiveProgram, using its LocalID and
    ''' StartTime and the 0-based program index.
    ''' </summary>
    Private Sub ConvertStartTimeParameters(ByRef iBuffer() As Integer)
        Dim i As Integer
        Dim startTimeData() As Integer
        Try
            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    RomGen.SRC_ROMMap(startTimeData, RomGen.EnumControllerCommand.eProgramStartTime, ActiveProgram.ProgramIndex - 1, _
                        ActiveStartTime.LocalID, ActiveStartTime.StartTime)

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(startTimeData, RomGen.EnumControllerCommand.eProgramStartTime, ActiveProgram.ProgramIndex - 1, _
                        ActiveStartTime.LocalID, ActiveStartTime.StartTime)

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(startTimeData, RomGen.EnumControllerCommand.eProgramStartTime, ActiveProgram.ProgramIndex - 1, _
                        ActiveStartTime.LocalID, ActiveStartTime.StartTime)
            End Select

            For i = 0 To UBound(startTimeData)
                InsertItemInArray(iBuffer, UBound(iBuffer), startTimeData(i))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' PROC takes only the bitmap passed in. ICC sends one record per ActiveStation, with its cycle
    ''' and soak times and the controller's valve delay. SRC and None append nothing.
    ''' </summary>
    Private Sub ConvertStationParameters(ByRef iBuffer() As Integer, Optional ByVal masterValveMap As Integer = 0)
        Dim i As Integer
        Dim stationData() As Integer
        Try
            Select Case ActiveController.ControllerType
                Case IMMSEnums.ControllerType_e.None
                    Exit Sub

                Case IMMSEnums.ControllerType_e.SRC
                    Exit Sub

                Case IMMSEnums.ControllerType_e.PROC
                    RomGen.PROC_ROMMap(stationData, RomGen.EnumControllerCommand.eSetStationParameters, masterValveMap)

                Case IMMSEnums.ControllerType_e.ICC
                    RomGen.ICC_ROMMap(stationData, RomGen.EnumControllerCommand.eSetStationParameters, ActiveStation.LocalID, _
                        ActiveStation.MasterValve, ActiveStation.CycleTime, ActiveController.ValveDelay, ActiveStation.SoakTime)
            End Select

            ' For PROC, GenerateRoutineSendProgram supplies the master-valve bitmap, while the
            ' SendStationsDelays action passes 0.
            For i = 0 To UBound(stationData)
                InsertItemInArray(iBuffer, UBound(iBuffer), stationData(i))
            Next

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Configures the shared serial port: 1200 baud, 8 data bits, no parity, one stop bit, no
    ''' handshaking, with RTS and DTR raised. A ReceivedBytesThreshold of 1 makes DataReceived fire
    ''' as soon as any byte arrives. The port is not opened here. ControllerData.log in the common
    ''' application data folder is then deleted, and failures to delete it are ignored.
    ''' </summary>
    Public Sub New()
        Try
            Try
                oCommPort = New SerialPort()
                Try
                    With oCommPort
                        .DataBits = 8
                        .BaudRate = 1200
                        .Parity = Parity.None
                        .StopBits = StopBits.One
                        .Handshake = Handshake.None
                        .WriteBufferSize = 1024
                        .ReadBufferSize = 100
                        .RtsEnable = True
                        .DtrEnable = True
                        .ReceivedBytesThreshold = 1
                    End With
                Catch ex As Exception
                    _unexpectedException.HandleException(ex, True)
                End Try

                If _debugLog Then
                    Try
                        If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ControllerData.log") Then
                            File.Delete(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ControllerData.log")
                        End If
                    Catch ex As Exception

                    End Try
                    _debugLog = False
                End If
            Catch ex As Exception
                _unexpectedException.HandleException(ex, True)
            End Try
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

#Region "Serial port events passed to the hub"

    ''' <summary>
    ''' Serial data goes to the hub of the site being processed; before any site has a hub it is
    ''' dropped. SerialPort raises this event on a secondary thread, so the hub's handler runs
    ''' there.
    ''' </summary>
    Private Sub oCommPort_DataReceived() Handles oCommPort.DataReceived
        Try
            If _hubPtr IsNot Nothing Then
                _hubPtr.DataReceived()
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Serial errors go to the current hub in the same way and are dropped while there is none.
    ''' </summary>
    Private Sub oCommPort_ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs) Handles oCommPort.ErrorReceived
        Try
            If _hubPtr IsNot Nothing Then
                _hubPtr.OnSerialError(e)
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub oCommPort_PinChanged(ByVal sender As Object, ByVal e As SerialPinChangedEventArgs) Handles oCommPort.PinChanged
        Try
            If _hubPtr IsNot Nothing Then
                _hubPtr.OnPinChanged(e)
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sets whichever Active object matches the runtime type. The tests run in order and the first
    ''' match wins; objects of other types, StartTime included, are ignored.
    ''' </summary>
    Public Sub SetSelectedObject(ByVal sysDevice As Object) Implements ICommServer.SetSelectedObject
        Try
            If TypeOf sysDevice Is BController Then
                ActiveController = CType(sysDevice, BController)
            ElseIf TypeOf sysDevice Is SiteBase Then
                ActiveSite = CType(sysDevice, SiteBase)
            ElseIf TypeOf sysDevice Is IMMSSystem Then
                Me.System = CType(sysDevice, IMMSSystem)
            ElseIf TypeOf sysDevice Is BProgram Then
                ActiveProgram = CType(sysDevice, BProgram)
            ElseIf TypeOf sysDevice Is RuntimeBase Then
                ActiveRunTime = CType(sysDevice, RuntimeBase)
            ElseIf TypeOf sysDevice Is Station Then
                ActiveStation = CType(sysDevice, Station)
            End If
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the command also sets RootCommand, which OnCommErrorRaised copies into each recorded
    ''' error.
    ''' </summary>
    Public Property ActiveCommand() As CommAction Implements IConventionalCommServer.ActiveCommand
        Get
            Return _commAction
        End Get
        Set(ByVal Value As CommAction)
            _commAction = Value
            RootCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True cancels the parent's background worker when a hub is active, which requires
    ''' Parent to be a BasicCommManager, and then raises PostCommCancelled. Setting False only
    ''' clears the flag.
    ''' </summary>
    Public Property ComCancelled() As Boolean Implements IConventionalCommServer.ComCancelled
        Get
            Return _comCancelled
        End Get
        Set(ByVal Value As Boolean)
            _comCancelled = Value
            If Value Then
                If _hubPtr IsNot Nothing Then
                    CType(Parent, BasicCommManager).WorkerEventArgs.Cancel = True
                End If
                RaiseEvent PostCommCancelled(Me)
            End If
        End Set
    End Property

    Public Property IsAutoSynch() As Boolean Implements IConventionalCommServer.IsAutoSynch
        Get
            Return _autoSync
        End Get
        Set(ByVal Value As Boolean)
            _autoSync = Value
        End Set
    End Property

    Public Property RootCommand() As CommAction
        Get
            Return _oRootCommand
        End Get
        Set(ByVal Value As CommAction)
            _oRootCommand = Value
        End Set
    End Property

    Public Property ActiveCommErrors() As GenericCommErrors
        Get
            Return _errors
        End Get
        Set(ByVal Value As GenericCommErrors)
            _errors = Value
        End Set
    End Property

#Region " Comm Error Processing"

    ''' <summary>
    ''' Records one failure. FailedCount is incremented first; then a CommAction describing the
    ''' failure and a GenericCommError stamped with Now, RootCommand, controller, site and optional
    ''' program are built. The derived failure item is raised to listeners and added to
    ''' Parent.LastCommReport, and the full error goes into ActiveCommErrors. Parent must be set.
    ''' </summary>
    Private Sub OnCommErrorRaised(ByVal rootCommand As CommActionType_e, ByVal devItem As Object, _
        ByVal site As SiteBase, ByVal ctlr As ControllerBase, Optional ByVal pgmObj As Object = Nothing, _
        Optional ByVal overRideFailureMessage As String = Nothing)

        'Declare local copies of error objects
        Dim cerrElement As New GenericCommError
        Dim oCommAction As New CommAction
        Dim cfi As CommFailureItem

        Try
            IncrementFailureCount()
            oCommAction.Action = rootCommand
            oCommAction.DevRef = devItem
            oCommAction.OverrideMessage = overRideFailureMessage

            cerrElement.TransmittedCommand = oCommAction
            cerrElement.ErrorTime = Now
            cerrElement.RootCommand = Me.RootCommand
            cerrElement.ControllerRef = ctlr
            cerrElement.SiteRef = site
            If pgmObj IsNot Nothing Then cerrElement.ProgramRef = pgmObj

            cfi = cerrElement.AsCommFailureItem()
            RaiseEvent PostCommFailureItem(Me, cfi)
            ActiveCommErrors.Add(cerrElement)
            Parent.LastCommReport.CommFailures.Add(cfi)

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' CShort throws an OverflowException past 32767, which the caller's handler reports.
    ''' </summary>
    Private Sub IncrementFailureCount()
        _failedCount = CShort(_failedCount + 1)
    End Sub

    Public Property CommAttemptCount() As Short
        Get
            Return _commAttemptCount
        End Get
        Set(ByVal Value As Short)
            _commAttemptCount = Value
        End Set
    End Property

    Public Property FailedCount() As Short Implements IConventionalCommServer.FailedCount
        Get
            Return _failedCount
        End Get
        Set(ByVal Value As Short)
            _failedCount = Value
        End Set
    End Property

#End Region

    Public Sub ComFinished() Implements IConventionalCommServer.ComFinished
        Try

        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Public Property AccumalateMessages() As Boolean Implements IConventionalCommServer.AccumalateMessages
        Get
            Return _syncAccumalateMessages
        End Get
        Set(ByVal Value As Boolean)
            _syncAccumalateMessages = Value
        End Set
    End Property

    Public Property Parent() As CommunicationManager Implements IConventionalCommServer.Parent
        Get
            Return _parent
        End Get
        Set(ByVal Value As CommunicationManager)
            _parent = Value
        End Set
    End Property

    Public Property LastCommReport() As CommTransmissionReport Implements IConventionalCommServer.LastCommReport
        Get
            Return _lastCommReport
        End Get
        Set(ByVal Value As CommTransmissionReport)
            _lastCommReport = Value
        End Set
    End Property

    Public Property CommAttempted() As Boolean Implements IConventionalCommServer.CommAttempted
        Get
            Return _commAttempted
        End Get
        Set(ByVal value As Boolean)
            _commAttempted = value
        End Set
    End Property

#Region "Hub events"

    ''' <summary>
    ''' Maps the active hub's receive and transmit flags to a single LEDCommStatus_e for listeners.
    ''' </summary>
    Private Sub SignalStatus(ByVal receiveStatus As Boolean, ByVal xmitStatus As Boolean) Handles _hubPtr.ACCLEDchange
        Dim ledStat As LEDCommStatus_e
        Try
            ' Receive takes precedence: both True shows Receiving, both False shows Idle.
            If receiveStatus = False And xmitStatus = False Then
                ledStat = Idle
            Else
                ledStat = CType(IIf(receiveStatus, Receiving, Transmitting), LEDCommStatus_e)
            End If
            RaiseEvent LEDStatusCh(Me, ledStat)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hub posts, received traffic and sent traffic all go into the comm log collection; logging
    ''' errors from this handler and the received handler are ignored.
    ''' </summary>
    Private Sub hubPtr_MessagePost(ByVal sender As Object, ByVal evnt As String) Handles _hubPtr.MessagePost
        Try
            WriteCommLog(evnt, True, False, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub hubPtr_MessageReceived(ByVal sender As Object, ByVal evnt As String) Handles _hubPtr.MessageReceived
        Try
            WriteCommLog(evnt, True, False, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub hubPtr_MessageSent(ByVal sender As Object, ByVal evnt As String) Handles _hubPtr.MessageSent
        Try
            WriteCommLog(evnt, True, False, False)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Connect messages from the hub are shown in bold at indent 1, with no site or controller
    ''' attached.
    ''' </summary>
    Private Sub hubPtr_PostConnectMessage(ByVal sender As Object, ByVal sMSG As String) Handles _hubPtr.PostConnectMessage
        Try
            SyncControllerMessage(sMSG, CommMSGType_e.MSG_TYPE_Indent1, Nothing, Nothing, True)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Progress detail from the hub is passed on unchanged, with this manager as sender.
    ''' </summary>
    Private Sub hubPtr_PostDetailedProgressInfo(ByVal sender As Object, ByVal sMSG As String) Handles _hubPtr.PostDetailedProgressInfo
        Try
            RaiseEvent PostDetailedProgressInfo(Me, sMSG)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Port-open errors from the hub are shown as error lines, with no site or controller attached.
    ''' </summary>
    Private Sub hubPtr_PostPortOpenError(ByVal sender As Object, ByVal sMSG As String) Handles _hubPtr.PostPortOpenError
        'Comm Transmission Error
        Try
            SyncControllerMessage(sMSG, CommMSGType_e.MSG_TYPE_ERROR, Nothing, Nothing, False)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The reference must be an IMMSSystem; any other ISystem makes the cast throw, which is
    ''' reported and leaves System unchanged.
    ''' </summary>
    Public Sub SetSystemRef(ByVal obj As ControllerEmulation.ISystem) Implements IConventionalCommServer.SetSystemRef
        Try
            Me.System = CType(obj, IMMSSystem)
        Catch ex As Exception
            _unexpectedException.HandleException(ex, True)
        End Try
    End Sub

End Class
