' Sends days-off and globals commands to ACC controllers one site at a time and reports each step
' through UpdateGUI. Every action follows the same path: open the site port with _connect, then
' walk the site's controllers. It keeps those that IsValidSiteForUpload accepts and for which
' CheckControllerAddress returns False. For each, it reads the controller version with
' GetControllerVersion, sends a CommServer command, and then refreshes alarms and the
' last-communication time. The class fields below are shared buffers and a counter that each
' method overwrites per controller. Results are 1 when nothing failed and 0 otherwise, with
' CMD_NONE and CMD_CANCELLED for the empty and cancelled cases.
#Region "Imports"

Option Explicit On 

Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations

Imports IMSCore
Imports IMSCore.CoreFramework

#End Region

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region "Variables"

    ''' <summary>
    ''' Counter these methods set around port work: 2 while a controller or site is being handled, 4
    ''' while a site port is open in the system-wide methods, and 0 again when a method finishes its
    ''' loop or is cancelled.
    ''' </summary>
    Private iWithdrawCalls As Integer
    ''' <summary>
    ''' Mode-alarm buffer replaced with a fresh structure before each ReadModeAlarmsViaSerialOrTCP
    ''' call, so one controller's result does not carry into the next.
    ''' </summary>
    Private tModeAlarms As AccServerCore.AccCoreFramework.structModeAlarms
    ''' <summary>
    ''' Controller-alarm buffer set to Nothing before each alarm read.
    ''' </summary>
    Private tControllerAlarms() As AccServerCore.AccCoreFramework.structAlarmEventLog
    ''' <summary>
    ''' Station-alarm buffer passed to every alarm read as it stands; none of these methods clears
    ''' it first.
    ''' </summary>
    Private tStationAlarms() As AccServerCore.AccCoreFramework.structStationEventLog
    ''' <summary>
    ''' Event buffer set to Nothing before each alarm read, like the controller alarms.
    ''' </summary>
    Private tEvents() As AccServerCore.AccCoreFramework.structSystemEventLog
    ''' <summary>
    ''' Version record handed to GetControllerVersion; the same field is passed for every controller
    ''' in every method here.
    ''' </summary>
    Private tVersionInfo As AccServerCore.AccCoreFramework.structVersion
    ''' <summary>
    ''' Protocol level compared by IsExtendedProtocol; no method here assigns it.
    ''' </summary>
    Private nProtocolByte As Short


#End Region

    ''' <summary>
    ''' Sends a days-off setting to each eligible controller of site t over one port connection. The
    ''' value u selects the command: 0 sends CancelProgrammableDaysOff, and any other value is
    ''' passed to ProgrammableDaysOff. After each accepted command it waits 2.5 seconds, clears the
    ''' alarm buffers and reads mode alarms, stamping the last-communication time only if that read
    ''' succeeds. Returns 1 when no controller failed, 0 otherwise.
    ''' </summary>
    Private Function CancelProgrammableDaysOff(ByVal o As CommAction, ByVal t As SiteACC, ByVal u As Integer) As CommActionResult_e

        Dim bAllOK As Boolean
        ' Resolved before the Try so the Finally block can pass the same settings to Disconnect.
        Dim sPortSettings As PortSettings = IMMSTools.GetACCSitePortSettings(t)

        Try
            If o Is Nothing Then Return 0

            bAllOK = True


            ' A port that will not open returns 0 at once, and no controller is contacted.
            If _connect(sPortSettings, False) = True Then

                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_637"), t.SiteName), CommMSGType_e.Information, t, Nothing, False)

                ' An empty controller list skips the loop and leaves bAllOK True, so an opened
                ' site with no controllers returns 1.
                If t.SiteControllers.Count > 0 Then

                    For i As Integer = 0 To t.SiteControllers.Count - 1

                        Dim uAccDev As ACCController = t.SiteControllers.Item(i)

                        If IsValidSiteForUpload(uAccDev) = True Then

                            ' Set to 2 for each eligible controller and left there until the loop
                            ' ends, where it is reset to 0.
                            iWithdrawCalls = 2

                            ' Only a False result from CheckControllerAddress lets this controller go on
                            ' to globals and the days-off command. A True result marks the run
                            ' as failed and skips the controller after waiting for pending
                            ' data.
                            If CheckControllerAddress(CommActionType_e.CMD_CANCEL_PROGRAM_DAYS_OFF, o, uAccDev) = False Then


                                UpdateGUI(String.Format( _
                                I18n.GetString("SYNC_SENDING_638"), _
                                IMMSTools.GetFormattedControllerName(uAccDev, False)), _
                                CommMSGType_e.Information, uAccDev.Site, uAccDev, False)

                                ProcessWindowsEvents()

                                ' A failed version read marks the run failed and moves straight to
                                ' the next controller without sending any days-off command to this
                                ' one.
                                If GetControllerVersion(uAccDev, tVersionInfo, True, True) = False Then
                                    bAllOK = False
                                    Continue For
                                End If

                                ' Example: u = 0 sends the cancel command; u = 3 sends
                                ' ProgrammableDaysOff with 3 to the controller's address.
                                If u = 0 Then 'cancel programmable days off set it to 0

                                    If CommServer.CancelProgrammableDaysOff(uAccDev.ControllerAddress, Nothing) = True Then
                                        ' The 2500 ms pause runs only after an accepted command,
                                        ' ahead of the alarm read.
                                        delay_ms(2500)

                                        UpdateGUI( _
                                        I18n.GetString("SYNC_CANCELP_639"), _
                                        CommMSGType_e.Successful, uAccDev.Site, uAccDev, False)

                                        ' The alarm and event buffers are class fields shared
                                        ' by every method. Mode alarms, controller alarms and
                                        ' events are reset here before ReadModeAlarmsViaSerialOrTCP fills
                                        ' them for this controller.
                                        tModeAlarms = New AccServerCore.AccCoreFramework.structModeAlarms
                                        tControllerAlarms = Nothing
                                        tEvents = Nothing

                                        ' A failed read does not change bAllOK; it only means
                                        ' UpdateLastCommTimeDB is skipped for this controller.
                                        If ReadModeAlarmsViaSerialOrTCP(uAccDev, tModeAlarms, tControllerAlarms, tStationAlarms, tEvents, False, False, Nothing, False) = True Then
                                            UpdateLastCommTimeDB(uAccDev, False)
                                        End If

                                    Else

                                        ' On a rejected command, the six-argument UpdateGUI
                                        ' is called with the controller, and then the failure
                                        ' is logged and the run marked failed.
                                        UpdateGUI(CommActionType_e.CMD_CANCEL_PROGRAM_DAYS_OFF, uAccDev, uAccDev.Site, uAccDev, Nothing, "")

                                        UpdateGUI( _
                                        I18n.GetString("SYNC_CANCELP_640"), _
                                        CommMSGType_e.failed, uAccDev.Site, uAccDev, False)

                                        bAllOK = False
                                    End If
                                Else

                                    ' A non-zero u reaches the controller as given, and the same
                                    ' alarm refresh as in the cancel branch follows.
                                    If CommServer.ProgrammableDaysOff(uAccDev.ControllerAddress, u, Nothing) = True Then

                                        delay_ms(2500)

                                        UpdateGUI(I18n.GetString("SYNC_OFFDAYS_641"), _
                                        CommMSGType_e.Successful, uAccDev.Site, uAccDev, False)

                                        tModeAlarms = New AccServerCore.AccCoreFramework.structModeAlarms
                                        tControllerAlarms = Nothing
                                        tEvents = Nothing

                                        If ReadModeAlarmsViaSerialOrTCP(uAccDev, tModeAlarms, tControllerAlarms, tStationAlarms, tEvents, False, False, Nothing, False) = True Then
                                            UpdateLastCommTimeDB(uAccDev, False)
                                        End If

                                    Else

                                        UpdateGUI(CommActionType_e.CMD_CANCEL_PROGRAM_DAYS_OFF, uAccDev, uAccDev.Site, uAccDev, Nothing, "")

                                        UpdateGUI( _
                                        I18n.GetString("SYNC_OFFDAYS_642"), _
                                        CommMSGType_e.failed, uAccDev.Site, uAccDev, False)

                                        bAllOK = False
                                    End If

                                End If
                            Else 'send globals failed
                                bAllOK = False
                                ProcessWindowsEvents()
                            End If
                        End If
                    Next
                End If

                ' Reset once every controller has been visited, before the result is chosen.
                iWithdrawCalls = 0

                ' For example, three eligible controllers where one command is rejected leave
                ' bAllOK False, giving a result of 0.
                If bAllOK = True Then
                    Return 1
                Else
                    Return 0
                End If

            Else
                Return 0
            End If

        Catch ex As Exception
            ' After the handler no Return runs, so the function yields the zero value of
            ' CommActionResult_e; Disconnect still runs in Finally.
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' The Finally disconnects on every exit: the early Return when o is Nothing, a
            ' failed _connect, and an exception.
            Disconnect(sPortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Queue-driven form of the days-off command. The site comes from o.DevRef, the port settings
    ''' from o.PortSettings and the days-off value from o.CmdData. Unlike the three-argument
    ''' overload, every value, zero included, goes to ProgrammableDaysOff, and no 2.5-second pause
    ''' follows an accepted command. The per-controller filtering, version check, alarm refresh and
    ''' 1/0 result are the same.
    ''' </summary>
    Private Function CancelProgrammableDaysOff(ByVal o As CommAction) As CommActionResult_e

        'added for cases 
        'when user places an independent cancel programmable days off action in the queue

        Dim bAllOK As Boolean
        ' Taken from the action itself rather than derived from the site, and used for both
        ' _connect and Disconnect.
        Dim sSitePortSettings As PortSettings = o.PortSettings
        Dim uSiteAccDev As SiteACC
        Dim bDaysOff As Byte

        Try
            If o Is Nothing Then Return 0

            ' o.DevRef must hold a SiteACC; any other type raises InvalidCastException, which the
            ' Catch handles.
            uSiteAccDev = CType(o.DevRef, SiteACC)

            bAllOK = True

            ' CByte rounds and range-checks: a CmdData of 3 gives 3, 2.5 gives 2 under banker's
            ' rounding, and 300 raises OverflowException, which ends the action through the Catch
            ' before any port is opened.
            bDaysOff = CByte(o.CmdData)


            If _connect(sSitePortSettings, False) = True Then

                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_637"), uSiteAccDev.SiteName), CommMSGType_e.Information, uSiteAccDev, Nothing, False)

                If uSiteAccDev.SiteControllers.Count > 0 Then

                    For i As Integer = 0 To uSiteAccDev.SiteControllers.Count - 1

                        Dim uAccDev As ACCController = uSiteAccDev.SiteControllers.Item(i)

                        If IsValidSiteForUpload(uAccDev) = True Then

                            iWithdrawCalls = 2

                            ' As in the other overload, only a False result from CheckControllerAddress
                            ' lets the controller be processed.
                            If CheckControllerAddress(CommActionType_e.CMD_CANCEL_PROGRAM_DAYS_OFF, o, uAccDev) = False Then

                                UpdateGUI(String.Format( _
                                I18n.GetString("SYNC_SENDING_638"), _
                                IMMSTools.GetFormattedControllerName(uAccDev, False)), _
                                CommMSGType_e.Information, uAccDev.Site, uAccDev, False)

                                ProcessWindowsEvents()

                                If GetControllerVersion(uAccDev, tVersionInfo, True, True) = False Then
                                    bAllOK = False
                                    Continue For
                                End If

                                ' The value from CmdData is sent unchanged to each controller, and
                                ' the alarm read follows without a pause.
                                If CommServer.ProgrammableDaysOff(uAccDev.ControllerAddress, bDaysOff, Nothing) = True Then

                                    UpdateGUI(I18n.GetString("SYNC_OFFDAYS_641"), _
                                    CommMSGType_e.Successful, uAccDev.Site, uAccDev, False)

                                    tModeAlarms = New AccServerCore.AccCoreFramework.structModeAlarms
                                    tControllerAlarms = Nothing
                                    tEvents = Nothing

                                    ' As in the other overload, a failed alarm read does not
                                    ' affect the result.
                                    If ReadModeAlarmsViaSerialOrTCP(uAccDev, tModeAlarms, tControllerAlarms, tStationAlarms, tEvents, False, False, Nothing, False) = True Then
                                        UpdateLastCommTimeDB(uAccDev, False)
                                    End If

                                Else

                                    UpdateGUI(CommActionType_e.CMD_CANCEL_PROGRAM_DAYS_OFF, uAccDev, uAccDev.Site, uAccDev, Nothing, "")

                                    UpdateGUI(I18n.GetString("SYNC_OFFDAYS_642"), _
                                    CommMSGType_e.failed, uAccDev.Site, uAccDev, False)

                                    bAllOK = False
                                End If

                            Else
                                bAllOK = False
                                ProcessWindowsEvents()
                            End If
                        End If
                    Next
                End If

                iWithdrawCalls = 0

                ' For example, a site whose only eligible controller fails its version read
                ' returns 0.
                If bAllOK = True Then
                    Return 1
                Else
                    Return 0
                End If

            Else
                Return 0
            End If

        Catch ex As Exception
            ' As in the other overload, the handled exception leaves the zero enum value as the
            ' result, and Finally disconnects.
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            Disconnect(sSitePortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Runs the immediate action across every ACC site of the system in o.DevRef, one site port at
    ''' a time. For each site it points o.PortSettings at that site, connects, and clears
    ''' DownloadSucceeded on its controllers. It then calls ConnectAndSynchronize and
    ''' DownloadImmediateSafes for the eligible ones, resets every controller's timeout counter and
    ''' disconnects. The whole walk holds the SyncRoot lock of SystemSites. A cancellation seen
    ''' before a site is opened returns CMD_CANCELLED; otherwise the result is 1 when nothing failed
    ''' and 0 otherwise.
    ''' </summary>
    Private Function PerformImmediateAction(ByVal o As CommAction) As CommActionResult_e

        Dim bAllOK As Boolean

        Dim iSiteIndex As Integer
        Dim sSitePortSettings As PortSettings
        Dim uSite As SiteBase

        Dim uSystem As IMMSSystem

        Try
            ' With no system attached the action does nothing and reports CMD_NONE rather than a
            ' failure.
            If o.DevRef Is Nothing Then
                Return CommActionResult_e.CMD_NONE
            Else

                uSystem = CType(o.DevRef, IMMSSystem)
                bAllOK = True

                UpdateGUI(I18n.GetString("SYNC_PERFORM_649"), CommMSGType_e.Information, Nothing, Nothing, False)

                ' Other code that locks the same SyncRoot waits until every site has been handled;
                ' returning from inside the block releases the lock.
                SyncLock CType(uSystem.SystemSites, ICollection).SyncRoot
                    If uSystem.SystemSites.Count > 0 Then
                        For iSiteIndex = 0 To uSystem.SystemSites.Count - 1
                            uSite = uSystem.SystemSites.Item(iSiteIndex)

                            ' Sites of other types are skipped without touching the counter or any
                            ' port.
                            If TypeOf uSite Is SiteACC Then
                                ' For a site whose port opens, iWithdrawCalls goes 0, 2, 4, 2,
                                ' 0. If _connect fails it goes 0, 2, 0. Cancellation sets it
                                ' straight to 0.
                                iWithdrawCalls += 2

                                sSitePortSettings = IMMSTools.GetACCSitePortSettings(uSite)
                                ' Overwritten per site so the action passed to
                                ' ConnectAndSynchronize carries the current site's port settings.
                                o.PortSettings = sSitePortSettings

                                UpdateGUI(String.Format(I18n.GetString("SYNC_PERFORM_650"), uSite.ToString), CommMSGType_e.Information, uSite, Nothing, False)

                                ' Cancellation is checked once per site, before _connect, so a
                                ' cancelled run returns without opening this site's port; earlier
                                ' sites were disconnected at the end of their own pass.
                                If ComCancelled = False Then

                                    If _connect(sSitePortSettings, False) = True Then

                                        iWithdrawCalls += 2

                                        For Each uController As ACCController In uSite.SiteControllers
                                            ' DownloadSucceeded is cleared for every controller
                                            ' at the site, including those
                                            ' IsValidSiteForUpload rejects, so none keeps a
                                            ' flag from an earlier run.
                                            uController.DownloadSucceeded = False
                                            If IsValidSiteForUpload(uController) = True Then

                                                ' ActiveController is set before ConnectAndSynchronize,
                                                ' which is given only the action and not the
                                                ' controller.
                                                ActiveController = uController

                                                ' A failed synchronization counts as a failure and
                                                ' skips DownloadImmediateSafes for that controller;
                                                ' Nothing is passed there as the device list, unlike
                                                ' the system-wide SendGlobals.
                                                If ConnectAndSynchronize(o, False, False) = False Then
                                                    bAllOK = False
                                                Else

                                                    If DownloadImmediateSafes(uController, Nothing) = False Then
                                                        bAllOK = False
                                                    End If
                                                End If
                                            End If
                                        Next

                                        ' Every controller of the site has its timeout counter
                                        ' reset, whether or not it was eligible or succeeded.
                                        For Each uController As ACCController In uSite.SiteControllers
                                            ResetTimeoutCounter(uController)
                                        Next

                                        iWithdrawCalls -= 2

                                    Else
                                        ' A port that does not open marks the run failed, but the
                                        ' loop goes on to the next site.
                                        bAllOK = False
                                    End If

                                    iWithdrawCalls -= 2
                                    ' Called whether or not _connect succeeded.
                                    Disconnect(sSitePortSettings)
                                Else
                                    iWithdrawCalls = 0
                                    Return CommActionResult_e.CMD_CANCELLED
                                End If

                            End If

                        Next
                    End If
                End SyncLock

                ' Example: with two ACC sites where the second port will not open, the result is
                ' 0; if both open and every eligible controller synchronizes and downloads, it is
                ' 1.
                If bAllOK = False Then
                    Return 0
                Else
                    Return 1
                End If

            End If

        Catch ex As Exception
            ' After the handler the function returns the zero value of CommActionResult_e.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' For one site, sends CancelProgrammableDaysOff to each eligible controller after a version
    ''' read, then waits 2.5 seconds and reads mode alarms. Unlike the days-off methods, a failed
    ''' alarm read here marks the run failed, and UpdateLastCommTimeDB gets True as its second
    ''' argument. Controllers are checked with CheckControllerAddress under
    ''' CMD_PERFORM_IMMEDIATE_ACTION. Returns 1 when no controller failed, 0 otherwise, and CMD_NONE
    ''' when o is Nothing.
    ''' </summary>
    Private Function SendGlobals(ByVal o As CommAction, ByVal t As SiteACC) As CommActionResult_e

        Dim uAccDev As ACCController
        Dim bAllOK As Boolean
        Dim sPortSettings As PortSettings = IMMSTools.GetACCSitePortSettings(t)

        Try
            ' Returned before _connect, yet the Finally below still calls Disconnect with these
            ' settings.
            If o Is Nothing Then Return CommActionResult_e.CMD_NONE

            bAllOK = True

            If _connect(sPortSettings, False) = True Then

                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_643"), t.SiteName), CommMSGType_e.Information, t, Nothing, False)

                ' Set once for the whole site rather than per controller, and reset to 0 after the
                ' loop.
                iWithdrawCalls = 2

                If t.SiteControllers.Count > 0 Then
                    For i As Integer = 0 To t.SiteControllers.Count - 1

                        uAccDev = t.SiteControllers.Item(i)

                        If IsValidSiteForUpload(uAccDev) = True Then

                            ' Shown for each eligible controller before CheckControllerAddress, so
                            ' it also appears for controllers that are then skipped.
                            UpdateGUI(String.Format( _
                            I18n.GetString("SYNC_SENDING_644"), _
                            IMMSTools.GetFormattedControllerName(uAccDev, False)), _
                            CommMSGType_e.Information, uAccDev.Site, uAccDev, False)

                            If CheckControllerAddress(CommActionType_e.CMD_PERFORM_IMMEDIATE_ACTION, o, uAccDev) = False Then

                                ProcessWindowsEvents()

                                If GetControllerVersion(uAccDev, tVersionInfo, True, True) = True Then

                                    ' Sent only when the version read succeeded; a version failure
                                    ' marks the run failed below without sending anything.
                                    If CommServer.CancelProgrammableDaysOff(uAccDev.ControllerAddress, Nothing) = True Then

                                        ' Site and controller are passed as Nothing here, so the
                                        ' controller is named only inside the formatted text.
                                        UpdateGUI( _
                                        String.Format(I18n.GetString("SYNC_0OFFDAY_645"), _
                                        IMMSTools.GetFormattedControllerName(uAccDev, False)), _
                                        CommMSGType_e.Successful, Nothing, Nothing, False)

                                        ' Here the pause comes after the success message rather
                                        ' than right after the command.
                                        delay_ms(2500)

                                        tModeAlarms = New AccServerCore.AccCoreFramework.structModeAlarms
                                        tControllerAlarms = Nothing
                                        tEvents = Nothing

                                        ' Whichever way the read goes, the next controller is
                                        ' still processed.
                                        If ReadModeAlarmsViaSerialOrTCP(uAccDev, tModeAlarms, tControllerAlarms, tStationAlarms, tEvents, False, False, Nothing, False) = True Then
                                            UpdateLastCommTimeDB(uAccDev, True)
                                        Else
                                            bAllOK = False
                                        End If

                                    Else

                                        UpdateGUI(CommActionType_e.CMD_PERFORM_IMMEDIATE_ACTION, uAccDev, uAccDev.Site, uAccDev, Nothing, "")

                                        UpdateGUI( _
                                        String.Format(I18n.GetString("SYNC_0CANCEL_646"), _
                                        IMMSTools.GetFormattedControllerName(uAccDev, False)), _
                                        CommMSGType_e.failed, Nothing, Nothing, False)

                                        bAllOK = False
                                    End If

                                Else
                                    bAllOK = False
                                End If

                            Else
                                ProcessWindowsEvents()
                                bAllOK = False
                            End If

                        End If
                    Next
                End If

                iWithdrawCalls = 0

                If bAllOK = True Then
                    Return 1
                Else
                    Return 0
                End If

            Else
                ' When the port will not open, UpdateGUI is called with CMD_SEND_GLOBALS and
                ' the site in place of a controller, and nothing is sent to its controllers.
                UpdateGUI(CommActionType_e.CMD_SEND_GLOBALS, t, t, Nothing, Nothing, "")
                Return 0
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            Disconnect(sPortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Sends globals to the controllers listed in o.CmdData, across the system in o.DevRef. It
    ''' first folds the list into two hashtables, one keyed by ControllerID and one by SiteID. It
    ''' then walks the system's ACC sites, opening only sites in the site table and handling only
    ''' controllers in the device table. For each eligible controller it reads the version and calls
    ''' DownloadImmediateSafes with the whole list. Cancellation, counter moves and the 1/0 result
    ''' follow PerformImmediateAction.
    ''' </summary>
    Private Function SendGlobals(ByVal o As CommAction) As CommActionResult_e

        Dim bAllOK As Boolean

        Dim iSitesConnectedTo As Hashtable
        Dim iDevicesConnectedTo As Hashtable
        Dim iSiteIndex As Integer
        Dim sSitePortSettings As PortSettings
        Dim uSite As SiteBase

        Dim uSystem As IMMSSystem

        Try
            If o.DevRef Is Nothing Then
                Return CommActionResult_e.CMD_NONE
            Else

                uSystem = CType(o.DevRef, IMMSSystem)
                bAllOK = True
                iSitesConnectedTo = New Hashtable
                iDevicesConnectedTo = New Hashtable

                Dim i As Integer
                Dim oListOfDevicesToPerformActionOn As IList

                ' A missing device list returns 0, a failure, whereas a missing system returns
                ' CMD_NONE.
                If o.CmdData Is Nothing Then Return 0

                ' Every list item must be an ACCController; another type makes CType throw, and
                ' the Catch ends the action.
                oListOfDevicesToPerformActionOn = CType(o.CmdData, IList)

                ' Duplicates collapse: a list holding A twice, B at site 1 and C at site 2 yields
                ' devices {A, B, C} and sites {1, 2}, and a third site in the system is never
                ' opened.
                For i = 0 To oListOfDevicesToPerformActionOn.Count - 1

                    Dim uAccDev As ACCController = CType(oListOfDevicesToPerformActionOn.Item(i), ACCController)

                    If iDevicesConnectedTo.ContainsKey(uAccDev.ControllerID) = False Then
                        iDevicesConnectedTo.Add(uAccDev.ControllerID, uAccDev)
                    End If

                    If iSitesConnectedTo.ContainsKey(uAccDev.Site.SiteID) = False Then
                        iSitesConnectedTo.Add(uAccDev.Site.SiteID, uAccDev.Site)
                    End If

                Next

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_647"), CommMSGType_e.Information, Nothing, Nothing, False)

                If uSystem.SystemSites.Count > 0 Then
                    For iSiteIndex = 0 To uSystem.SystemSites.Count - 1

                        uSite = uSystem.SystemSites.Item(iSiteIndex)

                        If TypeOf uSite Is SiteACC Then

                            ' Only sites named by a listed controller get a connection, so counter
                            ' moves and _connect calls happen just for those.
                            If iSitesConnectedTo.ContainsKey(uSite.SiteID) = True Then

                                iWithdrawCalls += 2

                                sSitePortSettings = IMMSTools.GetACCSitePortSettings(uSite)
                                o.PortSettings = sSitePortSettings

                                UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_648"), uSite.ToString), CommMSGType_e.Information, uSite, Nothing, False)

                                If ComCancelled = False Then

                                    If _connect(sSitePortSettings, False) = True Then

                                        iWithdrawCalls += 2

                                        For Each uController As ACCController In uSite.SiteControllers

                                            ' Controllers of an opened site that were not listed
                                            ' are passed over, even though they share the open
                                            ' port.
                                            If iDevicesConnectedTo.ContainsKey(uController.ControllerID) = True Then

                                                If IsValidSiteForUpload(uController) = True Then

                                                    ActiveController = uController

                                                    'globals are in o.data

                                                    If GetControllerVersion(uController, tVersionInfo, True, True) = True Then
                                                        ' The full requested list is passed on each call,
                                                        ' not only this controller.
                                                        If DownloadImmediateSafes(uController, oListOfDevicesToPerformActionOn) = False Then
                                                            bAllOK = False
                                                        End If
                                                    Else
                                                        bAllOK = False
                                                    End If
                                                End If
                                            End If
                                        Next

                                        iWithdrawCalls -= 2

                                    Else
                                        ' A port that will not open counts as a failure, but the
                                        ' remaining sites are still tried.
                                        bAllOK = False
                                    End If

                                    iWithdrawCalls -= 2
                                    Disconnect(sSitePortSettings)
                                Else
                                    iWithdrawCalls = 0
                                    Return CommActionResult_e.CMD_CANCELLED
                                End If
                            End If
                        End If
                    Next
                End If

                If bAllOK = False Then
                    Return 0
                Else
                    Return 1
                End If
            End If

        Catch ex As Exception
            ' After the handler no Return runs, so the zero enum value is returned.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Runs GlobalSYNCStateMachine for one controller and turns its SendGlobalsResult into a
    ''' Boolean, logging a warning before and a success or failure message after. Only OK gives
    ''' True. Failed and InvalidTimeForFPVer log their own text and give False. Any other value, or
    ''' an exception, reaches the end without a Return, which yields False.
    ''' </summary>
    Private Function SendGlobals(ByVal uDev As ACCController) As Boolean

        Dim eSendGlobalsResponse As SendGlobalsResult

        Try

            UpdateGUI( _
            I18n.GetString("SYNC_SENDING_651"), _
            CommMSGType_e.warning, uDev.Site, uDev, False)

            ProcessWindowsEvents()

            eSendGlobalsResponse = GlobalSYNCStateMachine(uDev)

            If eSendGlobalsResponse = SendGlobalsResult.OK Then

                UpdateGUI( _
                    I18n.GetString("SYNC_GLOBALS_652"), _
                    CommMSGType_e.Successful, uDev.Site, uDev, False)

                Return True

            ElseIf eSendGlobalsResponse = SendGlobalsResult.Failed Then

                UpdateGUI( _
               I18n.GetString("SYNC_GLOBALS_475"), _
               CommMSGType_e.failed, uDev.Site, uDev, False)

                UpdateGUI(CommActionType_e.CMD_SEND_GLOBALS_ACC, uDev, uDev.Site, uDev, Nothing, I18n.GetString("SYNC_GLOBALS_475"))

                Return False

            ElseIf eSendGlobalsResponse = SendGlobalsResult.InvalidTimeForFPVer Then


                ' This branch alone passes True as UpdateGUI's last argument.
                UpdateGUI( _
                    I18n.GetString("SYNC_CONTROL_635"), _
                    CommMSGType_e.failed, uDev.Site, uDev, True)



                ' Both failure branches pass the same SYNC_GLOBALS_475 text to UpdateGUI;
                ' only the logged message differs.
                UpdateGUI(CommActionType_e.CMD_SEND_GLOBALS_ACC, uDev, uDev.Site, uDev, Nothing, I18n.GetString("SYNC_GLOBALS_475"))

                Return False

            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' True when nProtocolByte is 2 or more: for example, 1 or any negative value gives False,
    ''' while 2 or 5 gives True.
    ''' </summary>
    Private Function IsExtendedProtocol() As Boolean

        Try
            If nProtocolByte >= 2 Then Return True
            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function


End Class
