' Runs the command held in ActiveCommand against its target and returns a CommActionResult_e.
' ExecuteCommCommand resets the per-command state, reads the flow-detail day count from the
' settings and raises ConfigureCommServer. It then dispatches on the command's Action. Some
' branches connect to the site port themselves and run a per-controller routine; others hand the
' command to a dedicated Send/Retrieve method. Most branches end by posting a localized "finished"
' message through UpdateGUI. The Finally block writes the stats, disconnects and calls
' ComFinished, even after an early exit or an exception.
Imports System.Text
Imports System.Threading
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports IMSCore
Imports L337Toolkit

Imports DraraRen.GlobalUtility
Imports GenericCommManager
Imports L337Toolkit.Functions
Imports DraraRen.DBAccess.DBManager

Imports IMSCore.IMMSTools
Imports System.Math

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region "*****SPECIFIC COMM FUNCTIONS*****"

#Region "Execute Command"

    ''' <summary>
    ''' Dispatcher for the IACCComServer interface. currentResult holds the outcome and is returned
    ''' after Finally runs. Some branches never assign it, for example when a connect fails in
    ''' UpdateController or SendETBathThreshold. In those cases the function returns the value the
    ''' enum variable starts with. Exceptions from the helpers go to the Catch blocks, and the
    ''' method does not rethrow them.
    ''' </summary>
    Public Overloads Function ExecuteCommCommand() As GenericCommManager.mdlDeclarations.CommActionResult_e Implements GenericCommManager.mdlDeclarations.IACCComServer.ExecuteCommCommand
        ' Default text for the stats log line, kept when there is no active command. When a
        ' command exists it is replaced with the command's GUI name, so WriteStatsToLog in Finally
        ' always has a value.
        Dim strStats As String = "cmd = N/A"
        Dim currentResult As GenericCommManager.mdlDeclarations.CommActionResult_e
        Try
            If ActiveCommand IsNot Nothing Then
                strStats = ActiveCommand.GetNameForGUI
            Else
                ' With no command there is nothing to dispatch. Exit Try still runs Finally
                ' (stats, Disconnect, ComFinished), and the method then returns FailedNoAction.
                currentResult = CommActionResult_e.FailedNoAction
                Exit Try
            End If

            ' The finish text is built once here, from the localized format and the command's GUI
            ' name. Every branch below posts this same string through UpdateGUI when it completes.
            Dim strSyncCmdFinished As String = String.Format(I18n.GetString("SYNC_FINISHE_472"), ActiveCommand.GetNameForGUI)
            ' Called once per command, after the ActiveCommand check and before any connection or
            ' device exchange.
            _initializeComVars()

            ' Adds the application version to the comm log at the start of each command run.
            AccCommServer.WriteToLog("IMMS-ET Version: " & GetApplicationVersion, False)

            Dim tmpCommand As GenericCommManager.mdlDeclarations.CommAction
            tmpCommand = ActiveCommand

            ' This only records FailedNoAction and does not leave the Try. If DevRef is Nothing,
            ' ActiveDeviceRef becomes Nothing and the guard before the Select skips all dispatch.
            ' The method then returns FailedNoAction.
            If tmpCommand Is Nothing OrElse tmpCommand.DevRef Is Nothing Then
                currentResult = CommActionResult_e.FailedNoAction
            End If

            ' Publishes the command's target device to the shared ActiveDeviceRef member before
            ' any helper runs.
            ActiveDeviceRef = tmpCommand.DevRef

            ' The settings object supplies ACCFlowDetailDays. When no settings are available, 7
            ' days is used instead, so the feature manager always gets a value.
            Dim tmpMainConfig As DraraRen.GlobalUtility.ImmsSettings = GetImmsSettingsInfo()
            If tmpMainConfig Is Nothing = False Then
                mdlApplicationFeatures.ApplicationFeaturesManager.ACCFlowDetailDays = tmpMainConfig.ACCFlowDetailDays
            Else
                mdlApplicationFeatures.ApplicationFeaturesManager.ACCFlowDetailDays = 7
            End If


            'Configure the CommServer before doing anything
            RaiseEvent ConfigureCommServer(Me, GenericCommManager.mdlDeclarations.CommServerActivityType_e.GetDataFromController)

            ' Dispatch happens only for a command with a target device. In the branches below,
            ' DevRef is cast to ACCController, SiteACC, CustomManual or IMMSSystem depending on
            ' the action.
            If tmpCommand IsNot Nothing AndAlso tmpCommand.DevRef IsNot Nothing Then

                ' Each Case picks the work for one action type. Branches that open the site port
                ' pair _connect with Disconnect(port) inside the branch. The parameterless
                ' Disconnect in Finally runs after all of them.
                Select Case tmpCommand.Action
                    Case CommActionType_e.SetupTBBSoftwareActivation
                        ' This call takes care of its own connection; the branch only maps the
                        ' Boolean to Success or Failed.
                        If ExecuteSetupTBBSoftwareActivation(tmpCommand) Then
                            currentResult = CommActionResult_e.Success
                        Else
                            currentResult = CommActionResult_e.Failed
                        End If
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SetupETUsage

                        ' Works only on a controller target. Any other DevRef type leaves
                        ' currentResult unassigned and posts no finish message.
                        If tmpCommand.DevRef Is Nothing Then Exit Select
                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim isSuccess As Boolean = True

                            ' The controller's site port settings; the call passes the controller
                            ' itself. A Nothing result or a failed connect gives Failed without
                            ' trying SendETUsage.
                            Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(tmpCommand.DevRef)
                            If tmpPortSetting IsNot Nothing Then
                                If _connect(tmpPortSetting, False) Then
                                    Dim S As ACCController = tmpCommand.DevRef

                                    ' SendETUsage runs over the connection just opened. On
                                    ' failure, the UpdateGUI overload that takes the action and
                                    ' controller reports the problem against that controller and
                                    ' its site.
                                    If SendETUsage(tmpCommand) Then
                                    Else
                                        UpdateGUI(tmpCommand.Action, S, S.Site, S, Nothing, "")
                                        isSuccess = False
                                    End If

                                    If isSuccess Then
                                        currentResult = CommActionResult_e.Success
                                    Else
                                        currentResult = CommActionResult_e.Failed
                                    End If
                                Else
                                    currentResult = CommActionResult_e.Failed
                                End If
                            Else
                                currentResult = CommActionResult_e.Failed
                            End If
                            ' Runs on every path of this branch once the port lookup has been
                            ' made, including when the connect failed.
                            Disconnect(tmpPortSetting)

                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.SendETSensorConfiguration
                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        ' Same connect, send and disconnect sequence as SetupETUsage, but with
                        ' SendETSensorConfiguration as the operation.
                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim isSuccess As Boolean = True
                            Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(tmpCommand.DevRef)

                            If tmpPortSetting IsNot Nothing Then

                                If _connect(tmpPortSetting, False) Then
                                    Dim S As ACCController = tmpCommand.DevRef

                                    ' On failure the controller-level GUI report is posted before
                                    ' the overall Failed result is set.
                                    If SendETSensorConfiguration(tmpCommand) Then
                                    Else
                                        UpdateGUI(tmpCommand.Action, S, S.Site, S, Nothing, "")
                                        isSuccess = False
                                    End If

                                    If isSuccess Then
                                        currentResult = CommActionResult_e.Success
                                    Else
                                        currentResult = CommActionResult_e.Failed
                                    End If
                                Else
                                    currentResult = CommActionResult_e.Failed
                                End If
                            Else
                                currentResult = CommActionResult_e.Failed
                            End If

                            Disconnect(tmpPortSetting)

                            UpdateGUI(strSyncCmdFinished, currentResult)

                        End If

                    Case CommActionType_e.SendETSoftwareConfiguration
                        If tmpCommand.DevRef Is Nothing Then Exit Select
                        ' Here the target is a CustomManual and not a controller. The send goes to
                        ' the controller it belongs to, and only an exact Success result counts.
                        If TypeOf tmpCommand.DevRef Is CustomManual Then

                            Dim tmpCM As CustomManual = tmpCommand.DevRef
                            If SendETSoftwareConfiguration(tmpCommand, tmpCM.Controller, True) = CommActionResult_e.Success Then
                                currentResult = CommActionResult_e.Success
                            Else
                                currentResult = CommActionResult_e.Failed
                            End If
                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.UpdateController

                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        ' The UpdateController result is set only when the port exists and the
                        ' connect succeeds. If either step fails, currentResult stays unassigned,
                        ' though the finish message is still posted.
                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim tmpACC As ACCController = tmpCommand.DevRef

                            Dim tmpPort As PortSettings = GetACCSitePortSettings(tmpACC)
                            If tmpPort IsNot Nothing Then
                                If _connect(tmpPort, False) Then
                                    If UpdateController(tmpCommand, tmpACC) Then
                                        currentResult = CommActionResult_e.Success
                                    Else
                                        currentResult = CommActionResult_e.Failed
                                    End If
                                End If
                                ' Only reached when port settings were found. The connect attempt
                                ' is closed whether or not it succeeded.
                                Disconnect(tmpPort)
                            End If
                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If


                    Case CommActionType_e.RetrieveController

                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim tmpACC As ACCController = tmpCommand.DevRef

                            ' No _connect comes before this call. The site-wide retrieves
                            ' below connect first and pass False as the third argument
                            ' instead.
                            If RetrieveAll(tmpCommand, tmpACC, True) Then
                                currentResult = CommActionResult_e.Success
                                ' RetrieveSucceed marks the controller's retrieve outcome for
                                ' later readers. On failure RetrievedController is also set to
                                ' Nothing, so no retrieved copy is left for a retrieve that
                                ' failed.
                                tmpACC.RetrieveSucceed = True
                            Else
                                currentResult = CommActionResult_e.Failed
                                tmpACC.RetrieveSucceed = False
                                tmpACC.RetrievedController = Nothing
                            End If

                            ' This branch opens no port itself, so the parameterless Disconnect is
                            ' used here, in addition to the one in Finally.
                            Disconnect()
                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.SendController
                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim tmpACC As ACCController = tmpCommand.DevRef

                            ' The batch fields _ModeAlarms, _AlarmEventLogs, _StationEventLogs and
                            ' _SystemEventLogs are shared members passed in by reference.
                            ' RetrieveModeAlarms makes the same call with the last argument
                            ' False and then reads _ModeAlarms.
                            If ReadModeAlarmsViaSerialOrTCP(tmpACC, _ModeAlarms, _AlarmEventLogs, _StationEventLogs, _SystemEventLogs, True, False, Nothing, True) Then
                                ' The exchange returns only a Boolean here; the batch fields are
                                ' not read afterwards in this branch.
                                currentResult = CommActionResult_e.Success
                            Else
                                currentResult = CommActionResult_e.Failed
                            End If

                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.SendETGroundHardwired
                        ' Each of the following actions delegates the whole exchange, including
                        ' any connection, to its own method, which returns the result directly.
                        ' The branch then posts the finish message.
                        currentResult = SendETGroundHardwired(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendETGroundPrimaryOnline
                        currentResult = SendETGroundPrimaryOnline(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendETMeasureHardwired
                        currentResult = SendETMeasureHardwired(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendModeAlarms
                        currentResult = SendModeAlarms(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveTimeInterval
                        ' The RetrieveTimeInterval action is served by RetrieveCurrentMode.
                        currentResult = RetrieveCurrentMode(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveFlowDetail
                        Dim isConnected As Boolean

                        ' CType throws if DevRef is not an ACCController. The exception goes to
                        ' the outer Catch and reaches mUnknownExceptionHandler. ActiveController
                        ' has to be set before ConnectAndSynchronize and RetrieveFlowDetail run.
                        ActiveController = CType(tmpCommand.DevRef, ACCController)

                        ' Flow detail is read only after a successful connect and synchronize. If
                        ' it fails, the result is Failed without any read attempt.
                        isConnected = ConnectAndSynchronize(tmpCommand, True, True)

                        If isConnected Then
                            If RetrieveFlowDetail(tmpCommand, ActiveController) Then
                                currentResult = CommActionResult_e.Success
                            Else
                                currentResult = CommActionResult_e.Failed
                            End If
                        Else
                            currentResult = CommActionResult_e.Failed
                        End If

                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendAllowAccess
                        currentResult = SendAllowAccess(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveTBBSoftwareActivation
                        currentResult = RetrieveTBBSoftwareActivation(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendTBBSoftwareActivation
                        ' The True flag is passed through to SendTBBSoftwareActivation unchanged.
                        currentResult = SendTBBSoftwareActivation(tmpCommand, True)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendSSPReadyActivate
                        currentResult = SendSSPReadyActivate(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendParameters
                        currentResult = SendParameters(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendRoundRobin
                        currentResult = SendRoundRobin(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendSchedule
                        currentResult = SendSchedule(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendProgramming
                        currentResult = SendProgramming(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendManualMode
                        currentResult = SendManualMode(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendETBathThreshold
                        ' The command and DevRef were already checked before the Select; this
                        ' check repeats that guard for this branch.
                        If tmpCommand Is Nothing OrElse tmpCommand.DevRef Is Nothing Then
                            Exit Select
                        End If

                        If TypeOf tmpCommand.DevRef Is ACCController Then
                            Dim tmpACC As ACCController = tmpCommand.DevRef

                            Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(tmpACC)

                            ' Unlike the branches above, the port settings are not checked for
                            ' Nothing before _connect. When the connect fails, currentResult stays
                            ' unassigned.
                            If _connect(tmpPortSetting, False) Then
                                ' The same method is used for the whole-site SendTimeSignalOnOff
                                ' action below, called once per controller.
                                currentResult = SendRetrieveETBathThreshold(tmpCommand, tmpACC)
                            End If

                            ' Runs whether or not the connect succeeded, before the finish message
                            ' is posted.
                            Disconnect(tmpPortSetting)
                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.SendETRemoteSensorInputs
                        currentResult = SendETRemoteSensorInputs(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SendLanguage
                        currentResult = SendLanguage(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SetupETCustomComponent
                        currentResult = SetupETCustomComponent(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.ControllerSynch
                        ' Same setup as RetrieveFlowDetail: ActiveController is set from DevRef,
                        ' and a successful ConnectAndSynchronize is the whole result.
                        ActiveController = CType(tmpCommand.DevRef, ACCController)
                        If ConnectAndSynchronize(tmpCommand, True, True) Then
                            currentResult = CommActionResult_e.Success
                        Else
                            currentResult = CommActionResult_e.Failed
                        End If
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.SiteSynch
                        ' Site synchronization is delegated entirely to m_dlAutoSync. This finish
                        ' message passes DevRef so the GUI can attach it to the site.
                        currentResult = m_dlAutoSync(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.RetrieveModeAlarms
                        ' The same batch exchange as SendController, but with the final flag
                        ' False. On success _ModeAlarms holds the data parsed below.
                        Dim isRetrieved As Boolean = ReadModeAlarmsViaSerialOrTCP(CType(tmpCommand.DevRef, ACCController), _ModeAlarms, _AlarmEventLogs, _StationEventLogs, _SystemEventLogs, True, False, Nothing, False)
                        If isRetrieved Then
                            ' On success the raw _ModeAlarms batch is turned into an ACCModeAlarms
                            ' object. The object is linked back to its controller and stored on
                            ' it. Listeners are then told through ControllerModeAlarmsRetrieved.
                            Dim tmpModeAlarms As ACCModeAlarms = New ACCModeAlarms()
                            ' The object built on the previous line is replaced by the one
                            ' parsed from _ModeAlarms.
                            tmpModeAlarms = ConvertModeAlarms(_ModeAlarms)
                            tmpModeAlarms.Controller = CType(tmpCommand.DevRef, ACCController)
                            CType(tmpCommand.DevRef, ACCController).ModeAlarms = tmpModeAlarms
                            RaiseEvent ControllerModeAlarmsRetrieved(Me, CType(tmpCommand.DevRef, ACCController))
                            currentResult = CommActionResult_e.Success
                        Else
                            ' On failure any earlier mode-alarm data on the controller is cleared,
                            ' so old data is not shown as current.
                            CType(tmpCommand.DevRef, ACCController).ModeAlarms = Nothing
                            currentResult = CommActionResult_e.Failed
                        End If
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    ' This action has an empty branch. No work is done, currentResult is not
                    ' assigned and no finish message is posted.
                    Case CommActionType_e.RetrieveSignalTimeSentSignal

                    ' Both date-time actions accept either a whole ACC site or a single
                    ' controller. A DevRef of any other type leaves currentResult unassigned. A
                    ' Nothing DevRef gives Failed.
                    Case CommActionType_e.SendDateTime, CommActionType_e.SiteDatetime
                        If tmpCommand.DevRef IsNot Nothing Then

                            If TypeOf tmpCommand.DevRef Is SiteACC Then
                                Dim currSite As SiteBase = tmpCommand.DevRef
                                ' The flag starts True and is only ever cleared. A site with no
                                ' controllers therefore gives Success, provided the connect
                                ' worked.
                                Dim globalsplusFPVerSentSuccessfully As Boolean = True

                                Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(currSite)
                                ' This diagnostic message is posted before the connect attempt, so
                                ' it appears even if the site cannot be reached.
                                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_473"), currSite.SiteName), CommMSGType_e.DiagMsg, currSite, Nothing, False)
                                If _connect(tmpPortSetting, False) Then
                                    If currSite.SiteControllers.Count > 0 Then
                                        For iIndex = 0 To currSite.SiteControllers.Count - 1
                                            Dim currACC As ACCController = currSite.SiteControllers(iIndex)

                                            ' A controller whose version cannot be read is
                                            ' skipped. No date-time is sent to it, and the site
                                            ' flag is not cleared for it.
                                            If GetControllerVersion(currACC, _SystemVersion, False, True) Then

                                                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_473"), currACC.FullName), CommMSGType_e.Information, currSite, currACC, False)
                                                Dim reSendResult As SendGlobalsResult = SendDateTimeToController(currACC)

                                                If reSendResult = SendGlobalsResult.OK Then

                                                    ' After a successful send, the flow detail for that
                                                    ' controller is saved. The save result does not
                                                    ' change the command result.
                                                    If SaveACCFlowDetail(currACC, Nothing) Then
                                                    End If

                                                ElseIf reSendResult = SendGlobalsResult.InvalidTimeForFPVer Then
                                                    ' InvalidTimeForFPVer and every other non-OK result
                                                    ' are handled the same way. The site flag is cleared
                                                    ' and a FailGlobals message is posted for that
                                                    ' controller. The loop then moves to the next
                                                    ' controller.
                                                    globalsplusFPVerSentSuccessfully = False

                                                    UpdateGUI(CommActionType_e.FailGlobals,
                                                              currACC,
                                                              currACC.Site,
                                                              currACC,
                                                              Nothing,
                                                              I18n.GetString("SYNC_GLOBALS_475"))
                                                Else
                                                    globalsplusFPVerSentSuccessfully = False
                                                    UpdateGUI(CommActionType_e.FailGlobals,
                                                              currACC,
                                                              currACC.Site,
                                                              currACC,
                                                              Nothing,
                                                              I18n.GetString("SYNC_GLOBALS_475"))
                                                End If

                                            End If
                                        Next


                                    End If

                                    Disconnect(tmpPortSetting)
                                Else
                                    ' If the site port cannot be opened, no controller is tried
                                    ' and the command fails.
                                    globalsplusFPVerSentSuccessfully = False
                                End If

                                ' If the site connection fails the flag is cleared, so this
                                ' gives Failed.
                                If Not globalsplusFPVerSentSuccessfully Then
                                    currentResult = CommActionResult_e.Failed
                                Else
                                    currentResult = CommActionResult_e.Success
                                End If

                                UpdateGUI(strSyncCmdFinished, currentResult, currSite)

                            ElseIf TypeOf tmpCommand.DevRef Is ACCController Then
                                ' One controller's date and time, sent over its site's port as to
                                ' each controller of a site.
                                Dim currACC As ACCController = tmpCommand.DevRef
                                ' AndAlso short-circuits the sequence, so each step runs only if
                                ' the one before it succeeded: connect, then version read, then
                                ' date-time send. For example, a failed version read means
                                ' SendDateTimeToController is never called, and the result is
                                ' Failed. The parameterless Disconnect in Finally closes the port.
                                currentResult = If(_connect(GetACCSitePortSettings(currACC), False) AndAlso GetControllerVersion(currACC, _SystemVersion, False, True) AndAlso SendDateTimeToController(currACC) = SendGlobalsResult.OK, CommActionResult_e.Success, CommActionResult_e.Failed)
                                UpdateGUI(strSyncCmdFinished, currentResult)
                            End If

                        Else
                            currentResult = CommActionResult_e.Failed
                        End If

                    Case CommActionType_e.SendTimeSignalOnOff
                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        ' Only a site target is handled. This branch posts no finish message when
                        ' the connect fails, and no Disconnect(port) is made within it.
                        If TypeOf tmpCommand.DevRef Is SiteACC Then
                            Dim currSite As SiteACC = tmpCommand.DevRef
                            Dim sendwholeSiteSuccessfully As Boolean = True

                            Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(currSite)

                            If _connect(tmpPortSetting, False) Then
                                If currSite.SiteControllers.Count > 0 Then
                                    For iIndex = 0 To currSite.SiteControllers.Count - 1

                                        Dim currACC As ACCController = currSite.SiteControllers(iIndex)

                                        ' Only an explicit Failed clears the site flag. Any other
                                        ' result, such as FailedNoAction, still leaves the site
                                        ' reported as Success.
                                        If SendRetrieveETBathThreshold(tmpCommand, currACC) = CommActionResult_e.Failed Then
                                            sendwholeSiteSuccessfully = False
                                        End If

                                    Next


                                End If

                                If Not sendwholeSiteSuccessfully Then
                                    currentResult = CommActionResult_e.Failed
                                Else
                                    currentResult = CommActionResult_e.Success
                                End If

                                UpdateGUI(strSyncCmdFinished, currentResult, currSite)

                            Else
                                currentResult = CommActionResult_e.Failed
                            End If

                        End If

                    ' The site is retrieved in two passes over its controllers, both over one site
                    ' connection. A failure in either pass makes the site result Failed.
                    Case CommActionType_e.RetrieveWholeSite
                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        If TypeOf tmpCommand.DevRef Is SiteACC Then
                            Dim currSite As SiteACC = tmpCommand.DevRef
                            Dim retrieveWholeSiteSuccesfully As Boolean = True

                            Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(currSite)

                            If _connect(tmpPortSetting, False) Then
                                If currSite.SiteControllers.Count > 0 Then
                                    For iIndex = 0 To currSite.SiteControllers.Count - 1
                                        Dim currACC As ACCController = currSite.SiteControllers(iIndex)
                                        ' False is passed because the site connection is already
                                        ' open; RetrieveController, which has not connected first,
                                        ' passes True.
                                        If RetrieveAll(tmpCommand, currACC, False) Then
                                            currACC.RetrieveSucceed = True
                                        Else
                                            currACC.RetrieveSucceed = False
                                            currACC.RetrievedController = Nothing
                                            retrieveWholeSiteSuccesfully = False
                                        End If
                                    Next

                                    '' New code for retrieve event counting
                                    For Each curACC As ACCController In currSite.SiteControllers
                                        If curACC.CommEnabled Then
                                            ' Event counts are retrieved only for controllers with
                                            ' communication enabled. Any recorded CommandFailures
                                            ' then mark the site as failed and clear the retrieved
                                            ' copy.
                                            RetrieveEventCount(curACC)

                                            If curACC.CommandFailures.Count > 0 Then
                                                retrieveWholeSiteSuccesfully = False
                                                curACC.RetrievedController = Nothing
                                            Else
                                                ' This can set RetrieveSucceed back to True for a
                                                ' controller whose RetrieveAll failed in the first
                                                ' pass. The site flag, however, stays False once
                                                ' cleared.
                                                curACC.RetrieveSucceed = True
                                            End If
                                        End If
                                    Next

                                End If

                                If Not retrieveWholeSiteSuccesfully Then
                                    currentResult = CommActionResult_e.Failed
                                Else
                                    currentResult = CommActionResult_e.Success
                                End If

                                ' Reached only after a successful connect. When the connect fails,
                                ' the branch gives Failed with no finish message.
                                Disconnect(tmpPortSetting)
                                UpdateGUI(strSyncCmdFinished, currentResult, currSite)

                            Else
                                currentResult = CommActionResult_e.Failed
                            End If

                        End If

                    Case CommActionType_e.SendTimeSignalPreset
                        ' For this action the site's port settings are stored on the command
                        ' before SendSiteTimeSignal is called. The plain SendTimeSignal action
                        ' below calls the same method without setting them here.
                        tmpCommand.PortSettings = GetACCSitePortSettings(tmpCommand.DevRef)
                        currentResult = SendSiteTimeSignal(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.SendETSiteSettings
                        ' DevRef must be a SiteACC, otherwise CType throws into the outer Catch.
                        ' With no valid controllers nothing is sent, but the finish message is
                        ' still posted with an unassigned result.
                        Dim validControllerCount As Integer = CInt(CType(tmpCommand.DevRef, SiteACC).GetValidControllerCount(False))
                        If validControllerCount > 0 Then
                            currentResult = SendETSiteSettings(tmpCommand)
                        End If
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.RetrieveTimeSignal
                        currentResult = RetrieveSiteTimeSignal(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.SendTimeSignal
                        currentResult = SendSiteTimeSignal(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.RetrieveSiteStatus
                        currentResult = RetrieveModeAlarmsAllControllers(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.SendCustomManual
                        currentResult = m_dlUploadComplete(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.RetrieveAccessSecurityCode
                        currentResult = RetrieveAccessSecurityCode(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult, tmpCommand.DevRef)

                    Case CommActionType_e.RetrievePasscode
                        ' RetrievePasscode and SendPasscode post no finish message; only their
                        ' result is returned.
                        currentResult = RetrievePasscode(tmpCommand)

                    Case CommActionType_e.SendPasscode
                        currentResult = SendPasscode(tmpCommand)

                    Case CommActionType_e.TestPort
                        Dim isPortOk As Boolean = True
                        ' Port flags are reset before the test, so the result of TestPort reflects
                        ' only this run.
                        ResetPortFlags()
                        isPortOk = TestPort(tmpCommand)
                        If isPortOk Then
                            currentResult = CommActionResult_e.Success
                        Else
                            currentResult = CommActionResult_e.Failed
                        End If
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveWholeIMMSSystem
                        If tmpCommand.DevRef Is Nothing Then Exit Select

                        ' Walks every site of the IMMS system and retrieves only the ACC sites,
                        ' each over its own connection. Sites of other types are skipped without
                        ' affecting the result.
                        If TypeOf tmpCommand.DevRef Is IMMSSystem Then
                            '' IMMS System
                            Dim currIMMSSys As IMSCore.CoreFramework.IMMSSystem = tmpCommand.DevRef
                            Dim retrieveWholeSystemSuccesfully As Boolean = True

                            If currIMMSSys.SystemSites.Count > 0 Then
                                For iCounter = 0 To currIMMSSys.SystemSites.Count - 1
                                    Dim currSite As SiteBase = currIMMSSys.SystemSites.Item(iCounter)
                                    If TypeOf currSite Is SiteACC Then
                                        '' ACC Site. Do the same thing as RetrieveWholeSite
                                        Dim tmpPortSetting As PortSettings = GetACCSitePortSettings(currSite)

                                        If _connect(tmpPortSetting, False) Then

                                            ' Unlike RetrieveWholeSite, a failed RetrieveAll here
                                            ' does not clear RetrievedController. Only the
                                            ' event-count pass below clears it.
                                            For iIndex = 0 To currSite.SiteControllers.Count - 1
                                                Dim currACC As ACCController = currSite.SiteControllers(iIndex)
                                                If RetrieveAll(tmpCommand, currACC, False) Then
                                                    currACC.RetrieveSucceed = True
                                                Else
                                                    currACC.RetrieveSucceed = False
                                                    retrieveWholeSystemSuccesfully = False
                                                End If
                                            Next

                                            '' New code for retrieve event counting
                                            For Each curACC As ACCController In currSite.SiteControllers
                                                If curACC.CommEnabled Then
                                                    RetrieveEventCount(curACC)

                                                    If curACC.CommandFailures.Count > 0 Then
                                                        retrieveWholeSystemSuccesfully = False
                                                        curACC.RetrievedController = Nothing
                                                    Else
                                                        curACC.RetrieveSucceed = True
                                                    End If
                                                End If
                                            Next

                                            Disconnect(tmpPortSetting)
                                        Else
                                            ' A site that cannot be connected marks the whole
                                            ' system as failed, but the loop continues with the
                                            ' remaining sites.
                                            retrieveWholeSystemSuccesfully = False
                                        End If
                                    End If
                                Next

                            End If

                            ' A system with no sites keeps the flag True and reports Success.
                            If Not retrieveWholeSystemSuccesfully Then
                                currentResult = CommActionResult_e.Failed
                            Else
                                currentResult = CommActionResult_e.Success
                            End If

                            UpdateGUI(strSyncCmdFinished, currentResult)
                        End If

                    Case CommActionType_e.InitiateHardwire
                        currentResult = InitiateHardwire(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.ConnectToSite, CommActionType_e.ReconnectToSite
                        ' Connecting and reconnecting to a site both go through EnableModem.
                        currentResult = EnableModem(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.ConnectHyperTerminal
                        currentResult = ConnectHyperTerminal(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.InitiateHardwireAt9600, CommActionType_e.RetryHardwire
                        ' These two hardwire actions share the InitiateHardwire path with
                        ' InitiateHardwire itself.
                        currentResult = InitiateHardwire(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.UpdateFirmware
                        currentResult = UpdateFirmware(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveZigBeeNetworkAddress
                        currentResult = RetrieveZigBeeNetworkAddress(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.TurnEnableOnOfFCustomManualOverride, CommActionType_e.SystemOnOff
                        If tmpCommand Is Nothing Then Exit Select

                        ' With no CmdData nothing is sent, no finish message is posted and
                        ' currentResult stays unassigned.
                        If tmpCommand.CmdData IsNot Nothing Then
                            ' The inner Try catches a failed cast of CmdData and any error
                            ' from the sends below. Such an error ends this branch with a
                            ' Failed result and the finish message, and skips the outer handler.
                            Try
                                Dim turnOnOffOverrideIsSuccess As Boolean = True

                                ''Just make sure OffData is valid
                                Dim onOffData As OnOffCommandData = DirectCast(tmpCommand.CmdData, OnOffCommandData)


                                ' IsOffCommand chooses between the two system-wide operations. On
                                ' sends globals to each ACC site; Off cancels the programmable
                                ' days off given in ACCProgOffDays for each ACC site.
                                If onOffData.IsOffCommand = False Then
                                    'On Command
                                    Dim tmpIMMSSys As IMSCore.CoreFramework.IMMSSystem = tmpCommand.DevRef

                                    '' We run through ALL ACC sites. 
                                    If tmpIMMSSys.SystemSites.Count > 0 Then
                                        For jjIndex = 0 To tmpIMMSSys.SystemSites.Count - 1

                                            Dim currSite As SiteBase = tmpIMMSSys.SystemSites.Item(jjIndex)
                                            If TypeOf currSite Is SiteACC Then

                                                Dim currACCSite As SiteACC = currSite
                                                Dim resultOnOfAutoMode As CommActionResult_e

                                                ' Each ACC site is sent to in turn. One failing site
                                                ' clears the flag, but the remaining sites are still
                                                ' sent to.
                                                resultOnOfAutoMode = SendGlobals(tmpCommand, currACCSite)

                                                If resultOnOfAutoMode <> CommActionResult_e.Success Then
                                                    turnOnOffOverrideIsSuccess = False
                                                End If

                                            End If
                                        Next
                                    End If


                                ElseIf onOffData.IsOffCommand = True Then
                                    'Off
                                    Dim tmpIMMSSys As IMSCore.CoreFramework.IMMSSystem = tmpCommand.DevRef

                                    If tmpIMMSSys.SystemSites.Count > 0 Then
                                        For jjIndex = 0 To tmpIMMSSys.SystemSites.Count - 1

                                            Dim currSite As SiteBase = tmpIMMSSys.SystemSites.Item(jjIndex)
                                            If TypeOf currSite Is SiteACC Then
                                                Dim resultOnOfAutoMode As CommActionResult_e

                                                ' The off days come from the command data, so every
                                                ' ACC site gets the same ACCProgOffDays set.
                                                resultOnOfAutoMode = CancelProgrammableDaysOff(tmpCommand, currSite, onOffData.ACCProgOffDays)

                                                If resultOnOfAutoMode <> CommActionResult_e.Success Then
                                                    turnOnOffOverrideIsSuccess = False
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                                ' One flag covers all sites. For example, with three ACC sites
                                ' where the second fails, the result is Failed even though the
                                ' other two succeeded.
                                If Not turnOnOffOverrideIsSuccess Then
                                    currentResult = CommActionResult_e.Failed
                                Else
                                    currentResult = CommActionResult_e.Success
                                End If

                                UpdateGUI(strSyncCmdFinished, currentResult)
                            Catch ex As Exception
                                currentResult = CommActionResult_e.Failed
                                UpdateGUI(strSyncCmdFinished, currentResult)
                            End Try

                        End If

                    Case CommActionType_e.SendZigBeeNetworkAddress
                        currentResult = SendZigBeeNetworkAddress(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.RetrieveFirmwareVersion
                        currentResult = RetrieveVersion(tmpCommand)
                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case CommActionType_e.AlreadyAt9600
                        ' This action works from the command's PortSettings and not from DevRef;
                        ' SiteRef from those settings labels the messages.
                        Dim currentPortSetting As GenericCommManager.mdlDeclarations.PortSettings = tmpCommand.PortSettings

                        ResetPortFlags()

                        UpdateGUI(I18n.GetString("SYNC_PERFORM_476"), CommMSGType_e.DiagMsg, currentPortSetting.SiteRef, Nothing, False)

                        '' perform Loop back check here
                        Dim loopbackResult As CommActionResult_e = PerformLoopbackCheck(tmpCommand)

                        If loopbackResult = CommActionResult_e.Success Then
                            currentResult = CommActionResult_e.Success

                        ElseIf AccCommServer.LoopBackDeviceDetected Then
                            currentResult = CommActionResult_e.Success
                            UpdateGUI(I18n.GetString("SYNC_LOOPBAC_477"), CommMSGType_e.Success, currentPortSetting.SiteRef, Nothing, False)

                        Else
                            currentResult = CommActionResult_e.Failed

                            ' When both tests fail, a general hardwire error is posted. The
                            ' AlreadyAt9600 action is then reported against the port's site.
                            UpdateGUI(I18n.GetString("SYNC_HARDWIR_478"), CommMSGType_e.ErrMsg, Nothing, Nothing, False)

                            UpdateGUI(CommActionType_e.AlreadyAt9600, currentPortSetting.SiteRef, currentPortSetting.SiteRef, Nothing, Nothing, "")

                        End If

                        UpdateGUI(strSyncCmdFinished, currentResult)

                    Case Else
                        ' Any action not listed above goes to ExecuteCommJob. The finish message
                        ' is posted only when that call returns True.
                        If ExecuteCommJob(tmpCommand, currentResult) Then UpdateGUI(strSyncCmdFinished, currentResult)

                End Select

            End If
            ' This is the last statement in the Try, so with or without cancellation control goes
            ' to Finally next.
            If CommServer.CommCancelled Then
                Exit Try
            End If
        Catch ex As ThreadInterruptedException

        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' All other exceptions go to the shared handler. The command's result is whatever had
            ' been assigned before the exception was thrown.
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' The stats write has its own Try, so a logging error cannot prevent the disconnect
            ' and ComFinished calls that follow.
            Try
                AccCommServer.WriteStatsToLog(strStats)
            Catch ex2 As Exception
                'do nothing
            End Try
            ' Runs after every branch, including those that already disconnected. This closes
            ' connections left open by branches that make no Disconnect call of their own, before
            ' ComFinished is called.
            Me.Disconnect()
            Me.ComFinished()
        End Try

        ' Returned after Finally has run, so callers see the result only once the connection is
        ' closed and ComFinished has been called.
        Return currentResult

    End Function

#End Region
#End Region
End Class
