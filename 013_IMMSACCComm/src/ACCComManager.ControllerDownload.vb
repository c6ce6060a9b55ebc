' Downloads settings and programs to ACC controllers and runs the action handlers that connect,
' check the controller address, sync and disconnect. m_dlInitACCCommServer sends one controller a
' fixed series of items: contact info, stations, SSG parameters, station programs, global pump
' program, pump master valve settings, flow sensor, freeze sensors and freeze outputs. Between
' items it checks for cancellation and comm errors, and it returns whether every attempted item
' succeeded. The action handlers open the port from the action's PortSettings, do their work and
' disconnect in Finally, even after an early Nak. The two facepack handlers also read the
' controller version into the shared m_cs field. _commNumber is shared state that the download
' raises and lowers in steps of two and forces back to zero when it ends.
Imports L337Toolkit.IOPort
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation
Imports L337Toolkit
Imports AccServerCore
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCComManager
  Implements IACCComServer

#Region " Private Member Variables "

  'the number of the communcation currently being sent to the controller
  Private _commNumber As Integer

  'version information of the controller
  Private m_cs As structVersion


#End Region

#Region " Framework Method Overrides "

  '<summary>
  'This method will initiate the underlying comm server
  '</summary>
  Private Function m_dlInitACCCommServer(ByVal controller As ACCController, Optional ByVal firstConnectToccess As Boolean = True) As Boolean
    ' Passed to GetModeAlarms, which can report a comm error through it; the result is not read
    ' afterwards in this method.
    Dim commError As AccCore.CommErrors
    ' Running success flag for the whole download. A failed step sets it to False, but the later
    ' steps are still attempted, so one failure does not stop the rest of the sync.
    Dim firstConnect As Boolean = True
    ' Status object filled by ManageCurStatus from the mode alarms read below.
    Dim status As New SyncStatus

    Try
      'this can actually take quite some time so we must let the GUI know someghing is happening
      Me._commNumber += 2

      Me.ProcessWindowsEvents()
      Me.SetSelectedObject(controller)
      Me.ClearCommandFailureTime(controller)

      Dim modealarms As New structModeAlarms
      ' If the mode alarm read fails, the status is not updated and the download continues anyway.
      If Me.AccCommServer.GetModeAlarms(controller.ControllerAddress, modealarms, commError) Then
        Me.ManageCurStatus(status, modealarms, controller)
      End If

      'then send the contact information at the top of the controller
      If controller.SendContactInfo Then
        Me.UpdateGUI(I18n.GetString("SYNC_SENDING_657"), CommMSGType_e.Normal, controller.Site, controller, False)
        ' A failure marks the controller as timed out and clears firstConnect. A success resets
        ' the timeout counter and removes the recorded SITEDescription command failure.
        If Not Me.SendContactsState(controller) Then
          firstConnect = False
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0CONTAC_658"), IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
          Me.SetTimeoutToFailure(controller)
        Else
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0CONTAC_659"), IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Happy, Nothing, Nothing, False)
          Me.ResetTimeoutCounter(controller)
          Me.ClearCommandFailure(controller, enumCommandName.SITEDescription)
        End If
      End If

      If Me.ComCancelled Then Return False
      If Me.CommErrorOccurred() Then Return False

      ' Stations are skipped only when retrieved globals exist and report zero stations. When no
      ' globals were retrieved yet (Nothing), the stations are sent anyway.
      If Me.ControllerWithStationsToSend(controller) Then

        'we need to make sure this controller has retrieved globals or none exist
        If Not controller.LastRetrievedGlobals Is Nothing Then
          If controller.LastRetrievedGlobals.ControllerGlobals.NumberOfStations = 0 Then
            'Do not send stations - there are none
          Else
            'send the stations
            Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_660"), IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
            Me.ProcessWindowsEvents()
            ' The second argument is True on both branches. The success and failure handling
            ' mirrors the else branch below exactly, so any change must be made in both places.
            If Not Me.SetStationParametersCommand(controller, True) Then
              firstConnect = False
              Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0STATIO_661") _
               , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
              Me.SetTimeoutToFailure(controller)
            Else
              Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0STATIO_662") _
               , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Happy, Nothing, Nothing, False)
              Me.ClearCommandFailure(controller, enumCommandName.Station)
              Me.ResetTimeoutCounter(controller)
            End If
          End If
        Else
          'send the stations
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_660") _
           , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
          Me.ProcessWindowsEvents()
          If Not Me.SetStationParametersCommand(controller, True) Then
            firstConnect = False
            Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0STATIO_661"), IMMSTools.GetFormattedControllerName(controller, False)) _
             , CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
            Me.SetTimeoutToFailure(controller)
          Else
            Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0STATIO_662"), IMMSTools.GetFormattedControllerName(controller, False)) _
             , CommMSGType_e.Happy, Nothing, Nothing, False)
            Me.ClearCommandFailure(controller, enumCommandName.Station)
            Me.ResetTimeoutCounter(controller)
          End If
        End If
      End If

      ' firstConnectToccess only controls these extra ProcessWindowsEvents calls.
      ' Application.DoEvents below still runs either way, so queued Windows messages are pumped
      ' even when the flag is False.
      If firstConnectToccess Then
        Me.ProcessWindowsEvents()
      End If

      System.Windows.Forms.Application.DoEvents()
      ' Each gate like this returns False at once. The Finally block still runs, reports any comm
      ' error and zeroes _commNumber.
      If Me.ComCancelled Then Return False
      If Me.CommErrorOccurred() Then Return False

      ' SSG parameters are only sent in SSG_SMARTSTAGE mode. In any other mode the
      ' SSGSplitPrograms failure record is simply cleared (else branch), so a stale SSG failure
      ' does not linger after a mode change.
      If controller.ControllerMode = ControllerMode_e.SSG_SMARTSTAGE Then
        'send ssg parameters if any exist
        If Me.ControllerWithSSGSToSend(controller) Then
          ' Unlike the station step, this reads LastRetrievedGlobals directly, so it needs globals
          ' to have been retrieved before it runs. A station count of zero skips the SSG download.
          If controller.LastRetrievedGlobals.ControllerGlobals.NumberOfStations <> 0 Then
            Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_663") _
             , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
            Me.ProcessWindowsEvents()
            'first clear all current SSG programs from the controller
            If Me.CommServer.ResetProgramDefaults(controller.ControllerAddress, 103) Then
              'now send the SSG parameters to the controller
              If Not Me.GetSSG(controller, True) Then
                firstConnect = False
                Me.UpdateGUI(" SSG parameters download failure", CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
                Me.SetTimeoutToFailure(controller)
              Else
                Me.UpdateGUI(String.Format(I18n.GetString("SYNC_0SSGPAR_664") _
                 , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Happy, Nothing, Nothing, False)
                Me.ClearCommandFailure(controller, enumCommandName.SSGSplitPrograms)
                Me.ResetTimeoutCounter(controller)
              End If
            Else
              ' Reached when the controller's existing SSG programs could not be reset. The new
              ' parameters are never sent in that case, and the timeout counter is not marked as
              ' failed.
              firstConnect = False
              Me.UpdateGUI(I18n.GetString("SYNC_CLEARSS_665"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
            End If
          End If
        End If
      Else
        Me.ClearCommandFailure(controller, enumCommandName.SSGSplitPrograms)
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()

      If CommErrorOccurred() Then Return False

      'we now need to increment the communication counter by 1 - this is the double
      'step on COM errors. The next block of code will add the rest of the increment
      'when and iif successful communication is achieved. At the end of the smart 
      'contorller downlaod, the counter is reset if the final increment could not be
      'completed.
      Me._commNumber += 2

      'now send the stations programs for the synchronization
      If ControllerHasProgramsToSend(controller) Then

        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_666") _
         , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)

        ' If sending program names fails, cancellation ends the download immediately. Otherwise
        ' control jumps to NoWay and the remaining steps still run, with firstConnect already
        ' False and the timeout counter left untouched.
        If Not SetProgramNamesCommand(controller) Then
          firstConnect = False
          If ComCancelled Then
            Return False
          Else
            GoTo NoWay
          End If
        Else
          Me.ResetTimeoutCounter(controller)

        End If


      End If
' Both the success path and the non-cancelled failure path of the program step arrive here. The
' counter decrement below therefore runs in either case.
NoWay:

      If firstConnectToccess Then Me.ProcessWindowsEvents()

      'we can now consider the interrupted communication completed.
      Me._commNumber -= 2

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False
      If CommErrorOccurred() Then Return False

      ' The global pump program is sent only when one exists. Its failure and success handling
      ' follows the same pattern as the other steps.
      If m_dlHasGlobalPumpProgram(controller) Then
        'now send the global pump program
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_667") _
         , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
        Me.ProcessWindowsEvents()
        If Not Me.m_dlSendGlobalPumpProgram(controller) Then
          firstConnect = False
          Me.UpdateGUI(I18n.GetString("SYNC_PROGRAM_668"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
          Me.SetTimeoutToFailure(controller)
        Else
          Me.UpdateGUI(I18n.GetString("SYNC_PROGRAM_669"), CommMSGType_e.Happy, controller.Site, controller, False)
          Me.ResetTimeoutCounter(controller)
          Me.ClearCommandFailure(controller, enumCommandName.GlobalPumpProgram)
        End If
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False
      If CommErrorOccurred() Then Return False

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False

      'Send the PMV settings to the CONTROLLER
      If controller.SendPMVSettings Then
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_670") _
         , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
        Me.ProcessWindowsEvents()

        ' Pump master valve settings are sent only when the controller is flagged for them.
        ' Success clears the PumpControllerCodes command failure.
        If Not Me.SetPumpMasterValveCommand(controller) Then
          firstConnect = False
          Me.UpdateGUI(I18n.GetString("SYNC_PUMPMAS_671"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
          Me.SetTimeoutToFailure(controller)
        Else
          Me.UpdateGUI(I18n.GetString("SYNC_PUMPMAS_672"), CommMSGType_e.Happy, controller.Site, controller, False)
          Me.ResetTimeoutCounter(controller)
          Me.ClearCommandFailure(controller, enumCommandName.PumpControllerCodes)
        End If
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False
      If CommErrorOccurred() Then Return False

      Dim controllermode As String
      ' Picks a localized label for the three known controller modes. Any other mode leaves the
      ' variable Nothing.
      Select Case controller.ControllerMode
        Case ControllerMode_e.StackOverflow
          controllermode = I18n.GetString("SYNC_STACKOV_673")
        Case ControllerMode_e.SmartStage
          controllermode = I18n.GetString("SYNC_SMARTST_674")
        Case ControllerMode_e.SSG_SMARTSTAGE
          controllermode = I18n.GetString("SYNC_SSGSMAR_675")
      End Select

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False

      If firstConnectToccess Then Me.ProcessWindowsEvents()

      ' send the flow sensor commands
      If controller.FlowMeter.SendFlowSensor Then
        Me.UpdateGUI(I18n.GetString("SYNC_SENDING_618"), CommMSGType_e.Normal, Nothing, Nothing, False)
        ' Unlike the other steps, this outcome is only shown in the GUI. It does not change
        ' firstConnect and does not touch the timeout counter.
        If Not Me.SetControllerFlowSensor(controller) Then
          Me.UpdateGUI(I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
        Else
          Me.UpdateGUI(I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Happy, Nothing, Nothing, False)
        End If
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False
      If CommErrorOccurred() Then Return False

      'send the FREEZE sensors if any exist
      If Me.IsSensorSet(controller) Then
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_676") _
       , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
        Me.ProcessWindowsEvents()

        If Not Me.SyncSensorConfiguration(controller) Then
          firstConnect = False
          Me.UpdateGUI(I18n.GetString("SYNC_SENSORC_677"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
          Me.SetTimeoutToFailure(controller)
        Else
          Me.UpdateGUI(I18n.GetString("SYNC_SENSORC_678"), CommMSGType_e.Happy, controller.Site, controller, False)
          Me.ResetTimeoutCounter(controller)
          Me.ClearCommandFailure(controller, enumCommandName.FreezeCircuit)
        End If
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()

      System.Windows.Forms.Application.DoEvents()
      If Me.ComCancelled Then Return False
      If CommErrorOccurred() Then Return False

      'send the freeze output if any exist
      If Me.IsSensorResponsesSet(controller) Then
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_679") _
       , IMMSTools.GetFormattedControllerName(controller, False)), CommMSGType_e.Normal, controller.Site, controller, False)
        Me.ProcessWindowsEvents()

        If Not Me.SyncSensorDefinitions(controller) Then
          firstConnect = False
          Me.UpdateGUI(I18n.GetString("SYNC_SENSORO_680"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
          Me.SetTimeoutToFailure(controller)
        Else
          Me.UpdateGUI(I18n.GetString("SYNC_SENSORO_681"), CommMSGType_e.Happy, controller.Site, controller, False)
          Me.ResetTimeoutCounter(controller)
          Me.ClearCommandFailure(controller, enumCommandName.FreezeOutput)
        End If
      End If
      If firstConnectToccess Then Me.ProcessWindowsEvents()
      System.Windows.Forms.Application.DoEvents()

      Me._commNumber -= 2

      ' DownloadSucceeded mirrors the accumulated flag. If any attempted step failed, the
      ' controller is marked unsuccessful even though the later steps may have gone through.
      If firstConnect Then
        controller.DownloadSucceeded = True
        ResetTimeoutCounter(controller)
      Else
        controller.DownloadSucceeded = False
      End If

      Return firstConnect

    Catch ex As Exception
      ' On an exception, DownloadSucceeded keeps whatever value it had before. m_dlAutoSync sets
      ' it to False before each attempt, so there it reads as a failure.
      mUnknownExceptionHandler.HandleException(ex, True)
      Return False
    Finally
      ' Runs on every exit, including early returns and exceptions. It reports a pending comm
      ' error once and sets _commNumber to 0, so no partial count carries into the next
      ' controller.
      If Me.CommErrorOccurred() Then
        Me.UpdateGUI(I18n.GetString("SYNC_CONTROL_682"), CommMSGType_e.ErrorMsg, controller.Site, controller, False)
      End If
      Me._commNumber = 0
    End Try

  End Function

#End Region

#Region " Base Action Handlers "

  '<summary>
  'This action will be sent for each controller synchronizing. The controller will be included
  'in the action object
  '</summary>
  Private Function m_dlFacepackDownload(ByVal o As CommAction) As CommActionResult_e

    ' Receives each item of the controller's CustomManualList in turn in the loop below.
    Dim manualItem As CustomManual

    Dim ThePortSettings As PortSettings = o.PortSettings
    Try
      Dim success As Boolean = True

      ' An action without a device reference fails at once. The Finally block still calls
      ' Disconnect even though no connection was made.
      If o.DevRef Is Nothing Then Return CommActionResult_e.Nak

      Dim controller As ACCController = DirectCast(o.DevRef, ACCController)

      'first issue the action
      Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_683"), controller.FullName) _
       , CommMSGType_e.Normal, controller.Site, controller, False)
      If Not Me._connect(ThePortSettings, False) Then Return CommActionResult_e.Nak

      ' CheckControllerAddress returning True means the address check failed, so the action is
      ' answered with Nak.
      If Me.CheckControllerAddress(o.Action, o, controller) Then
        Me.ProcessWindowsEvents()
        Return CommActionResult_e.Nak
      End If

      Me.ProcessWindowsEvents()

      'now retrieve the facepack version
      If Not Me.GetControllerVersion(controller, Me.m_cs, True, True) Then Return CommActionResult_e.Nak

      'there are 2 custom manuals per controller - so let's send them now
      For Each manualItem In controller.CustomManualList
        ' A failed manual does not stop the loop. Its error is reported, success is cleared, and
        ' the remaining manuals are still sent.
        If Me.SyncCustomManualProgramData(manualItem) Then
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_CUSTOMM_684"), manualItem.LocalID), CommMSGType_e.Happy, Nothing, Nothing, False)
        Else
          Me.UpdateGUI(CommActionType_e.CustomManualNotes, manualItem.Controller, manualItem.Controller.Site, manualItem.Controller, Nothing, "")
          ' The comm server's last error is captured right after the failed sync so it can be
          ' shown in the error line below.
          Dim lastError As String = CStr(Me.CommServer.LastCommError)
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_CUSTOMM_685"), manualItem.LocalID), CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
          Me.UpdateGUI(String.Format(I18n.GetString("SYNC_COMMERR_689"), lastError) _
           , CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
          success = False
        End If
      Next

      ' The mode alarm exchange always runs after the manuals, and its result does not affect the
      ' returned Ack or Nak.
      Me.PerformModeAlarmCom(controller, Nothing)

      If success Then
        Return CommActionResult_e.Ack
      Else
        Return CommActionResult_e.Nak
      End If

    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
      Return CommActionResult_e.Nak
    Finally
      Me.Disconnect(ThePortSettings)
    End Try

  End Function

  '<summary>
  'This action sends a single custom manual to its controller.
  '</summary>
  Private Function m_dlUploadComplete(ByVal o As CommAction) As CommActionResult_e

    ' Held outside the Try so that Finally can disconnect the same port settings whatever happens
    ' inside.
    Dim thePortSettings As PortSettings = o.PortSettings

    Try
      'first issue the action
      Dim manual As CustomManual = DirectCast(o.DevRef, CustomManual)
      Me.UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_686"), IMMSTools.GetFormattedControllerName(manual.Controller, False), manual.LocalID) _
       , CommMSGType_e.Normal, manual.Controller.Site, manual.Controller, False)
      If Not Me._connect(thePortSettings, False) Then Return CommActionResult_e.Nak
      Dim controller As ControllerBase = manual.Controller
      ' Same address check as the facepack download: True means the address check failed and the
      ' action is refused.
      If Me.CheckControllerAddress(o.Action, o, controller) Then
        Me.ProcessWindowsEvents()
        Return CommActionResult_e.Nak
      End If

      Me.ProcessWindowsEvents()

      'now retrieve the facepack version
      If Not Me.GetControllerVersion(CType(controller, ACCController), Me.m_cs, True, True) Then Return CommActionResult_e.Nak

      ' Ack requires both the manual sync and the following mode alarm exchange to succeed. A
      ' failure in either one yields Nak.
      If Me.SyncCustomManualProgramData(CType(o.DevRef, CustomManual)) Then
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_CUSTOMM_687"), manual.LocalID), CommMSGType_e.Happy, Nothing, Nothing, False)
        If PerformModeAlarmCom(CType(controller, ACCController), Nothing) Then
          Return CommActionResult_e.Ack
        Else
          Return CommActionResult_e.Nak
        End If
      Else
        ' On failure, a CustomManualNotes update is issued for the manual's controller before the
        ' error text and the comm server's last error are shown.
        Me.UpdateGUI(CommActionType_e.CustomManualNotes, manual.Controller, manual.Controller.Site, manual.Controller, Nothing, "")
        Dim lastError As String = CStr(Me.CommServer.LastCommError)
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_CUSTOMM_688"), manual.LocalID), CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
        Me.UpdateGUI(String.Format(I18n.GetString("SYNC_COMMERR_689"), lastError) _
         , CommMSGType_e.ErrorMsg, Nothing, Nothing, False)
        Return CommActionResult_e.Nak
      End If

    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
      Return CommActionResult_e.Nak
    Finally
      Me.Disconnect(thePortSettings)
    End Try

  End Function

  '<summary>
  'Thsi function will sync only those controllers that actually have stuff to sync
  '</summary>
  Private Function m_dlAutoSync(ByVal act As CommAction) As CommActionResult_e
    Dim thePortSettings As PortSettings = act.PortSettings

    Try
      ' DevRef must be a SiteACC. The action is also stored as RootCommand for the duration of the
      ' site sync.
      Dim site As SiteACC = DirectCast(act.DevRef, SiteACC)
      Me.RootCommand = act
      Dim overallresult As CommActionResult_e = CommActionResult_e.Ack
      Dim generalSuccess As Boolean = True

      Me.UpdateGUI(String.Format(I18n.GetString("SYNC_PERFORM_650"), site.SiteName), CommMSGType_e.Header, site, Nothing, False)
      ' One connection is shared by all controllers of the site. If it fails, no controller is
      ' synced, but pressure data retrieval below still runs.
      If Not Me._connect(thePortSettings, False) Then
        generalSuccess = False
      Else 'we have connected OK, so let's send to all of the controllers
        If site.SiteControllers.Count > 0 Then
          For i As Integer = 0 To site.SiteControllers.Count - 1
            Dim controller As ACCController = DirectCast(site.SiteControllers(i), ACCController)
            ' A cancellation seen before a controller returns Interrupt at once. The remaining
            ' controllers and the pressure data retrieval are skipped, and Finally still
            ' disconnects.
            If Not Me.ComCancelled Then
              ' Controllers that IsValidSiteForUpload rejects are passed over silently and do not
              ' affect generalSuccess.
              If Me.IsValidSiteForUpload(controller) Then
                ' The communication counter is zeroed for each controller before its address is
                ' checked.
                Me._commNumber = 0
                If Not Me.CheckControllerAddress(CommActionType_e.SyncStart, act, controller) Then

                  'first set the downloadsucceded to false - this flags the UI that there has been no comm attempt yet
                  controller.DownloadSucceeded = False
                  Me.ActiveController = controller
                  'this will invoke the framework to send things down one by one until done
                  If Not Me.ConnectAndSynchronize(act, False, False) Then
                    generalSuccess = False
                  Else
                    'retrieve the pressure data
                    If Not Me.PerformModeAlarmCom(controller, Nothing) Then
                      generalSuccess = False
                    End If
                  End If

                  ' Sent with an empty message after each attempted controller, whether it
                  ' succeeded or not, so the GUI can refresh the communication status.
                  Me.UpdateGUI("", CommMSGType_e.UpdateCommStatus, Nothing, Nothing, False)
                Else
                  Me.ProcessWindowsEvents()
                  generalSuccess = False
                End If
              End If
            Else
              'canceller - set the result to cancel so the listbox can change the child control to interrupted 
              Return CommActionResult_e.Interrupt
            End If
            Me.ProcessWindowsEvents()
          Next
        End If
      End If

      ' A single failed controller or a failed connection turns the whole site result into Nak.
      ' With no controllers at all, the result is Ack.
      If generalSuccess Then
        overallresult = CommActionResult_e.Ack
      Else
        overallresult = CommActionResult_e.Nak
      End If


      'Retrieve pressure data if flowmeter is being communicated with
      For Each controller As ACCController In site.SiteControllers
        Me.m_dlRetrievePressureData(controller)
      Next

      Return overallresult
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
      Return CommActionResult_e.Nak
    Finally
      Me.Disconnect(thePortSettings)
    End Try
  End Function

#End Region


  '<summary>
  'This function will test the communication with the facepack
  '</summary>
  Private Function m_dlSoundFacepack(ByVal o As CommAction, ByVal commNumber As Integer, ByRef cs As structVersion) As Boolean

    Try
      ' CShort throws OverflowException when commNumber is outside the Int16 range, for example
      ' 40000. The exception is handled and the function then ends without a Return, yielding the
      ' default False.
      Return Me.CommServer.FacepackCommTest(CShort(commNumber), cs)
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try

  End Function

End Class
