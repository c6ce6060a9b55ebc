' Runs system-level and single-controller commands against ACC sites. Most system commands share
' one pattern: walk the system's sites, open each ACC site's port with _connect, handle its
' controllers one by one, usually follow each with a mode/alarm poll in PerformModeAlarmCom, then
' Disconnect that site. Every polled controller reuses the retr* fields, and the running command's
' ActiveCommand.Action decides whether a poll also sends an alarm acknowledgement. Any per-site or
' per-controller failure turns the whole action into ActionFailed, and exceptions go to
' mUnknownExceptionHandler. The modem commands toggle ModemLockEnabled and open or close the modem
' link.
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager
Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit

Partial Public Class ACCComManager 
    Implements IACCComServer

    ''' <summary>
    ''' In this file it is only written, by EnableModem, which sets it to 0 once the modem
    ''' connection succeeds.
    ''' </summary>
    Private _modemIdleCount As Integer

    ''' <summary>
    ''' These buffers are passed to ReadModeAlarmsViaSerialOrTCP on every poll, and
    ''' PerformModeAlarmCom converts retrModeAlarms right after the read, so each poll reuses the
    ''' same fields.
    ''' </summary>
    Private retrModeAlarms As structModeAlarms
    Private retrAlarmLogs() As structAlarmEventLog
    Private retrStationLogs() As structStationEventLog
    Private retrSystemLogs() As structSystemEventLog
    ''' <summary>
    ''' Both RetrieveVersion and PerformControllerCommand pass this one field to
    ''' GetControllerVersion.
    ''' </summary>
    Private retrVersion As structVersion

#Region "Com commands to handle"

    ''' <summary>
    ''' Disables communication on every controller of every ACC site, one site connection at a time,
    ''' and returns ActionSuccess only if every connect and every DisableComToSite call succeeded.
    ''' </summary>
    Private Function DisableComToSystem(ByVal acomAction As CommAction) As CommActionResult_e
        Try
            ' DevRef must hold the IMMSSystem; without it nothing is attempted.
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim imsSystem As IMMSSystem = CType(acomAction.DevRef, IMMSSystem)
            Dim comSuccessful As Boolean = True


            If imsSystem.SystemSites.Count > 0 Then
                For i As Integer = 0 To imsSystem.SystemSites.Count - 1
                    'get the subnets that are set up for ACC com, and disable them 1 by 1
                    Dim imsSite As SiteBase = imsSystem.SystemSites(i)

                    ' Unlike RetrieveVersion, this does not check CommEnabled, so comm-disabled
                    ' ACC sites are still contacted.
                    If TypeOf imsSite Is SiteACC Then
                        Dim siteComSettings As PortSettings = IMMSTools.GetACCSitePortSettings(imsSite)

                        ' A site that cannot be connected is skipped and marks the action failed.
                        If _connect(siteComSettings, False) Then
                            'if success, disable it
                            For y As Integer = 0 To imsSite.SiteControllers.Count - 1
                                Dim acc As ACCController = imsSite.SiteControllers(y)
                                ' Every controller gets the call, with no IsValidSiteForUpload or
                                ' address filter.
                                If Not (DisableComToSite(acc)) Then
                                    comSuccessful = False
                                End If
                                ' The 3000 ms pause follows each controller, including the last,
                                ' so a site with 4 controllers holds the port for at least 12 s.
                                delay_ms(3000)
                            Next
                            Me.Disconnect(siteComSettings)
                        Else
                            comSuccessful = False
                        End If
                    End If
                Next
            End If
            ' With no sites or no ACC sites, comSuccessful keeps its initial True and the action
            ' succeeds.
            If comSuccessful Then Return CommActionResult_e.ActionSuccess
            Return CommActionResult_e.ActionFailed
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends the rain off days to each ACC site by handing the action, the site and the ACC part of
    ''' the RainOffDays in CmdData to CancelProgrammableDaysOff.
    ''' </summary>
    Private Function SendRainOffDays(ByVal acomAction As CommAction) As CommActionResult_e
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim imsSystem As IMMSSystem = CType(acomAction.DevRef, IMMSSystem)
            Dim myRainOffDays As RainOffDays = CType(acomAction.CmdData, RainOffDays)
            Dim result As CommActionResult_e = CommActionResult_e.ActionSuccess

            If imsSystem.SystemSites.Count > 0 Then
                For i As Integer = 0 To imsSystem.SystemSites.Count - 1
                    'send the rain off days to each ACC site
                    Dim imsSite As SiteBase = imsSystem.SystemSites(i)
                    If TypeOf imsSite Is SiteACC Then
                        ' Only the ACC part of the off days is sent. A failed ACC site fails the
                        ' action whatever the later sites give; with no ACC site the initial
                        ' ActionSuccess is returned.
                        If CancelProgrammableDaysOff(acomAction, CType(imsSite, SiteACC), myRainOffDays.ACCProgrammableOffDays) <> CommActionResult_e.ActionSuccess Then result = CommActionResult_e.ActionFailed
                    End If
                Next
            End If
            Return result
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sends global data to each valid controller of each ACC site through GlobalSYNCStateMachine,
    ''' polls mode/alarms after each good send, and fails the action if any site fails to connect or
    ''' any send fails.
    ''' </summary>
    Private Function SendGlobalData(ByVal acomAction As CommAction) As CommActionResult_e
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim imsSystem As IMMSSystem = CType(acomAction.DevRef, IMMSSystem)



            ' An empty system counts as success, so no status message or connection attempt
            ' occurs.
            If imsSystem.SystemSites.Count = 0 Then Return CommActionResult_e.ActionSuccess

            Dim mySuccess As Boolean = True
            For i As Integer = 0 To imsSystem.SystemSites.Count - 1
                'get the subnets that are set up for ACC com, and send the global data to each one
                Dim imsSite As SiteBase = imsSystem.SystemSites(i)

                If TypeOf imsSite Is SiteACC Then
                    ' The site-level message reports progress before connecting, so it appears
                    ' even when the connect fails.
                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_473"), imsSite.FullName), CommMSGType_e.Information_Message, imsSite, Nothing, False)
                    Dim siteComSettings As PortSettings = IMMSTools.GetACCSitePortSettings(imsSite)
                    ' The action carries the current site's port settings, so after the loop it
                    ' holds those of the last ACC site.
                    acomAction.PortSettings = siteComSettings
                    'if success, Then...

                    If _connect(siteComSettings, False) Then
                        If imsSite.SiteControllers.Count > 0 Then
                            For y As Integer = 0 To imsSite.SiteControllers.Count - 1
                                'this is the acc controller
                                Dim aACCController As ACCController = imsSite.SiteControllers(y)
                                ' IsValidSiteForUpload runs first; a controller with address 0 or
                                ' less is connected but gets no data and is not counted as a
                                ' failure.
                                If IsValidSiteForUpload(aACCController) AndAlso aACCController.ControllerAddress > 0 Then
                                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_550"), aACCController.FullName), CommMSGType_e.Device_Related_Message, imsSite, aACCController, True)
                                    ' Only OK lets the controller pass; InvalidTimeForFPVer and
                                    ' any other result both clear mySuccess and post the same
                                    ' SYNC_GLOBALS_475 note.
                                    Dim tempRes As SendGlobalsResult = GlobalSYNCStateMachine(aACCController)

                                    If tempRes = SendGlobalsResult.OK Then
                                        ' A failed poll here still falls through to GoNextDevice
                                        ' without clearing mySuccess, so with globals sent OK only
                                        ' the send result counts, unlike SendSeasonAdjust.
                                        If PerformModeAlarmCom(aACCController, Nothing) Then
                                            GoTo GoNextDevice
                                        End If
                                    ElseIf tempRes = SendGlobalsResult.InvalidTimeForFPVer Then
                                        mySuccess = False
                                        UpdateGUI(CommActionType_e.COM_Process_Notes_Command, aACCController, aACCController.Site, aACCController, Nothing, I18n.GetString("SYNC_GLOBALS_475"))
                                    Else
                                        mySuccess = False
                                        UpdateGUI(CommActionType_e.COM_Process_Notes_Command, aACCController, aACCController.Site, aACCController, Nothing, I18n.GetString("SYNC_GLOBALS_475"))
                                    End If
                                End If
GoNextDevice:
                                ' Checked after every controller, including ones skipped by the
                                ' validity test; a cancel returns at once with ActionCancelled
                                ' instead of a success or failure.
                                If ComCancelled Then
                                    Return CommActionResult_e.ActionCancelled
                                End If
                            Next
                        End If
                    Else
                        mySuccess = False
                    End If
                    ' Runs whether or not _connect succeeded.
                    Disconnect(siteComSettings)
                    ' The 1500 ms pause separates one ACC site's disconnect from the next site's
                    ' connect.
                    delay_ms(1500)

                End If
                ' The status line is cleared once per site in the list, non-ACC sites included.
                UpdateGUI("", CommMSGType_e.Clear_Message, Nothing, Nothing, False)
            Next
            ' Example: with two ACC sites where the first cannot connect and the second sends
            ' fine, mySuccess ends False and the result is ActionFailed.
            Return If(mySuccess, CommActionResult_e.ActionSuccess, CommActionResult_e.ActionFailed)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Writes one season-adjust value to each valid controller of each ACC site, then polls
    ''' mode/alarms; a failed send or a failed poll fails the action.
    ''' </summary>
    Private Function SendSeasonAdjust(ByVal acomAction As CommAction) As CommActionResult_e
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim imsSystem As IMMSSystem = CType(acomAction.DevRef, IMMSSystem)
            Dim mySeasonAdjustments As SeasonAdjustValues = CType(acomAction.CmdData, SeasonAdjustValues)
            ' The same AccSeasonAdjust value goes to every controller in the system.
            Dim ACCTempSeasonAdjust As Integer = mySeasonAdjustments.AccSeasonAdjust

            'ensure we have connected to this site/system at some point - it we should be - at this point we are, so we will assume everything is OK
            If imsSystem.SystemSites.Count = 0 Then Return CommActionResult_e.ActionSuccess

            Dim mySuccess As Boolean = True
            For i As Integer = 0 To imsSystem.SystemSites.Count - 1
                'get the subnets that are set up for ACC com, and proceed
                Dim imsSite As SiteBase = imsSystem.SystemSites(i)

                If TypeOf imsSite Is SiteACC Then
                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_551"), imsSite.LocalID), CommMSGType_e.Information_Message, imsSite, Nothing, False)
                    Dim siteComSettings As PortSettings = IMMSTools.GetACCSitePortSettings(imsSite)
                    acomAction.PortSettings = siteComSettings
                    'if success, Then...
                    If _connect(siteComSettings, False) Then
                        If imsSite.SiteControllers.Count > 0 Then
                            For y As Integer = 0 To imsSite.SiteControllers.Count - 1
                                'this is the acc controller
                                Dim aACCController As ACCController = imsSite.SiteControllers(y)
                                If IsValidSiteForUpload(aACCController) AndAlso aACCController.ControllerAddress > 0 Then
                                    ' The new value is written to the controller object before
                                    ' SetGlobalSeasonalAdjust runs, so the object keeps it even when
                                    ' the send fails.
                                    aACCController.SeasonAdjust = ACCTempSeasonAdjust
                                    ' The message shows the value just stored on the controller
                                    ' object, i.e. the one about to be sent.
                                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_552"), IMMSTools.GetFormattedControllerName(aACCController, False), aACCController.SeasonAdjust), CommMSGType_e.Device_Related_Message, imsSite, aACCController, True)
                                    ' The mode/alarm poll runs only after SetGlobalSeasonalAdjust
                                    ' returns True.
                                    If SetGlobalSeasonalAdjust(aACCController) Then
                                        ' Continue For skips the mySuccess = False below, so a
                                        ' controller counts as a failure only when the send or the
                                        ' poll returns False.
                                        If PerformModeAlarmCom(aACCController, Nothing) Then
                                            Continue For
                                        End If
                                        mySuccess = False
                                    Else
                                        mySuccess = False
                                    End If
                                End If
                            Next
                        End If
                    Else
                        mySuccess = False
                    End If
                    ' Runs whether or not _connect succeeded.
                    Disconnect(siteComSettings)
                End If
                UpdateGUI("", CommMSGType_e.Clear_Message, Nothing, Nothing, False)
            Next
            ' As in SendGlobalData, no ACC site or no valid controller leaves mySuccess True.
            Return If(mySuccess, CommActionResult_e.ActionSuccess, CommActionResult_e.ActionFailed)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads the firmware version of each valid controller on communication-enabled ACC sites,
    ''' polling mode/alarms after each successful read.
    ''' </summary>
    Private Function RetrieveVersion(ByVal acomAction As CommAction) As CommActionResult_e
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim imsSystem As IMMSSystem = CType(acomAction.DevRef, IMMSSystem)
            Dim comSuccessful As Boolean = True

            If imsSystem.SystemSites.Count = 0 Then Return CommActionResult_e.ActionSuccess

            If imsSystem.SystemSites.Count > 0 Then
                For i As Integer = 0 To imsSystem.SystemSites.Count - 1
                    'get the subnets that are set up for ACC com
                    Dim imsSite As SiteBase = imsSystem.SystemSites(i)

                    ' Sites with CommEnabled False are skipped entirely and do not affect the
                    ' result.
                    If TypeOf imsSite Is SiteACC AndAlso imsSite.CommEnabled Then
                        UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_553"), imsSite.FullName), CommMSGType_e.Information_Message, imsSite, Nothing, False)
                        Dim siteComSettings As PortSettings = IMMSTools.GetACCSitePortSettings(imsSite)
                        acomAction.PortSettings = siteComSettings
                        'if success, Then...

                        If _connect(siteComSettings, False) Then
                            If imsSite.SiteControllers.Count > 0 Then
                                For y As Integer = 0 To imsSite.SiteControllers.Count - 1
                                    'this is the acc or bl controller
                                    Dim acc As ACCController = imsSite.SiteControllers(y)
                                    If IsValidSiteForUpload(acc) AndAlso acc.ControllerAddress > 0 Then
                                        ' A version read that succeeds still needs a successful
                                        ' poll; a failure in either step marks the action failed
                                        ' but the loop carries on with the next controller.
                                        If GetControllerVersion(acc, retrVersion, True, True) Then
                                            If PerformModeAlarmCom(acc, Nothing) Then
                                                Continue For
                                            End If
                                            comSuccessful = False
                                        Else
                                            comSuccessful = False
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            comSuccessful = False
                        End If
                        Disconnect(siteComSettings)
                    End If
                    UpdateGUI("", CommMSGType_e.Clear_Message, Nothing, Nothing, False)
                Next
            End If
            ' Example: three controllers where the second's poll fails still gives ActionFailed,
            ' though all three were visited.
            If comSuccessful Then Return CommActionResult_e.ActionSuccess

            'if any controller failed, report the whole action as failed
            Return CommActionResult_e.ActionFailed
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Reads the controller's mode, alarms and event logs over the open connection, optionally with
    ''' flow totals, stores the converted result on the controller and raises
    ''' ControllerModeAlarmsRetrieved; it returns False and clears ModeAlarms when the read fails.
    ''' </summary>
    Private Function PerformModeAlarmCom(ByVal cntrlr As ACCController, Optional ByVal flowTotals As FlowTotalsParameters = Nothing) As Boolean
        Try
            UpdateGUI(I18n.GetString("SYNC_RETRIEV_554"), CommMSGType_e.Information_Message, cntrlr.Site, cntrlr, False)
            ' The read uses the shared retr* fields, so polls must not overlap on one
            ' ACCComManager.
            Dim comSuccess As Boolean = ReadModeAlarmsViaSerialOrTCP(cntrlr, retrModeAlarms, retrAlarmLogs, retrStationLogs, retrSystemLogs, False, False, flowTotals, False)

            If comSuccess Then
                ' The running command, not the caller, decides whether an acknowledgement is sent;
                ' the Boolean CommandAcknowledgeAlarm returns is ignored here and does not change
                ' comSuccess.
                Select Case Me.ActiveCommand.Action
                    Case CommActionType_e.COM_Acknowledge_AlarmsSTOP_Command, _
                         CommActionType_e.COM_Acknowledge_AlarmsClear_Command, _
                         CommActionType_e.COM_Acknowledge_AlarmsResume_Command, _
                         CommActionType_e.COM_Acknowledge_Resend_Alarm_Command, _
                         CommActionType_e.COM_Acknowledge_All_AlarmsClear_Command, _
                         CommActionType_e.COM_Acknowledge_All_AlarmsSTOP_Command, _
                         CommActionType_e.COM_Acknowledge_All_AlarmsResume_Command, _
                         CommActionType_e.COM_Acknowledge_All_Resend_Alarm_Command
                        'only do on STOP, CLEAR, RESUME, RESEND, clear all Alarm Acknowledge, and Resend all alarms.
                        CommandAcknowledgeAlarm(cntrlr, False)
                End Select
                Dim modeAlarms As New ACCModeAlarms()
                ' retrModeAlarms is converted only after the read and any acknowledgement, and the
                ' new object is linked back to its controller before it is assigned.
                modeAlarms = ConvertModeAlarms(retrModeAlarms)
                modeAlarms.Controller = cntrlr
                cntrlr.ModeAlarms = modeAlarms

                RaiseEvent ControllerModeAlarmsRetrieved(Me, cntrlr)
            Else
                ' Clearing ModeAlarms keeps a failed poll from leaving the previous values on the
                ' controller.
                cntrlr.ModeAlarms = Nothing
                comSuccess = False
            End If
            Return comSuccess
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Runs one alarm-acknowledge command on the single controller in DevRef over the action's own
    ''' port settings: connect, check the address, read the version, then acknowledge.
    ''' </summary>
    Private Function PerformControllerCommand(ByVal acomAction As CommAction) As CommActionResult_e
        Dim comSettings As PortSettings = acomAction.PortSettings
        Try
            Dim aCntrlr As ACCController = CType(acomAction.DevRef, ACCController)
            If _connect(comSettings, False) Then
                UpdateGUI(I18n.GetString("SYNC_PERFORM_555"), CommMSGType_e.Information_Message, aCntrlr.Site, aCntrlr, False)
                ' A True result from CheckControllerAddress ends the command as failed before any
                ' controller traffic.
                If CheckControllerAddress(acomAction.Action, acomAction, aCntrlr) Then
                    ProcessWindowsEvents()
                    Return CommActionResult_e.ActionFailed
                End If
                ' The version must read successfully before the acknowledgement is tried; on
                ' failure a COM_Failed_Command update is posted.
                If Not GetControllerVersion(aCntrlr, retrVersion, True, False) Then
                    UpdateGUI(CommActionType_e.COM_Failed_Command, aCntrlr, aCntrlr.Site, aCntrlr, Nothing, "")
                    Return CommActionResult_e.ActionFailed
                End If
                ' Only a successful acknowledgement makes the action succeed.
                If CommandAcknowledgeAlarm(aCntrlr, True) Then
                    Return CommActionResult_e.ActionSuccess
                End If
                UpdateGUI(CommActionType_e.COM_Failed_Command, aCntrlr, aCntrlr.Site, aCntrlr, Nothing, "")
                Return CommActionResult_e.ActionFailed
            End If
            Return CommActionResult_e.ActionFailed
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every path, including the early returns and a failed _connect, so the
            ' port is always released.
            Disconnect(comSettings)
        End Try
    End Function
#End Region


#Region "EnableModem Commands to Modems"

    ''' <summary>
    ''' Hangs up the modem link for the ACC site in DevRef by clearing the modem lock and
    ''' disconnecting the comm server; the device itself is not contacted.
    ''' </summary>
    Private Function DisableModem(ByVal acomAction As CommAction) As CommActionResult_e
        Dim comSettings As PortSettings = acomAction.PortSettings
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim aSite As SiteACC = CType(acomAction.DevRef, SiteACC)
            Dim mySuccess As Boolean = True
            'close the connection
            'we should ONLY close the modem connection here ... not the device.
            If Not comSettings.IsModem Then Return False 'should never happen, but just in case -
            ' The lock is cleared before the disconnect.
            ModemLockEnabled = False
            ' No reply is awaited, so mySuccess stays True and the success message is posted.
            Me.AccCommServer.Disconnect(True)
            'no ack

            ' NOTE: We trust that the modem connection is disconnected.  We do not ACTUALLY change the status 
            ' of the modem from the timer, we do that via the dialer thread itself (you can change the status
            ' settings in the dialer thread only)
            If mySuccess Then
                UpdateGUI(I18n.GetString("FORM_HANGUP_39") & ": " & I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Message_Successful, CType(acomAction.DevRef, SiteBase), Nothing, False)
                Return CommActionResult_e.ActionSuccess
            Else
                UpdateGUI(I18n.GetString("FORM_HANGUP_39") & ": " & I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.Message_Unsuccessful, CType(acomAction.DevRef, SiteBase), Nothing, False)
                Return CommActionResult_e.ActionFailed
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Dials the ACC site's modem by setting the modem lock and connecting with the action's port
    ''' settings; the result follows the _connect outcome.
    ''' </summary>
    Private Function EnableModem(ByVal acomAction As CommAction) As CommActionResult_e
        Dim comSettings As PortSettings = acomAction.PortSettings
        Try
            If acomAction.DevRef Is Nothing Then Return CommActionResult_e.ActionFailed
            Dim aSite As SiteACC = CType(acomAction.DevRef, SiteACC)
            Dim mySuccess As Boolean = True
            If Not comSettings.IsModem Then Return Nothing
            ' The lock is set before the connect is attempted and stays set even if _connect
            ' fails.
            ModemLockEnabled = True
            'or maybe we just set the property and let the timer handle it???  I think this is cleaner...
            If _connect(comSettings, False) Then
                ' A new connection starts with the idle count at 0.
                _modemIdleCount = 0
            Else
                mySuccess = False
            End If

            If mySuccess Then
                UpdateGUI(I18n.GetString("FORM_MODEMCO_40") & ": " & I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Message_Successful, CType(acomAction.DevRef, SiteBase), Nothing, False)
                Return CommActionResult_e.ActionSuccess
            Else
                UpdateGUI(I18n.GetString("FORM_MODEMCO_40") & ": " & I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.Message_Unsuccessful, CType(acomAction.DevRef, SiteBase), Nothing, False)
                Return CommActionResult_e.ActionFailed
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
        End Try
    End Function
#End Region

End Class
