' Runs single controller commands that arrive as CommAction objects: a custom manual start, pause
' and cancel-pause of irrigation, setting or cancelling programmable days off, and a sync step for
' a controller that is not a listener. The listeners share one shape: a null action returns
' COMPLETE, and CheckControllerAddress can end the call early. Otherwise the listener connects
' through _connect, usually reads the version into m_cVersion, sends one CommServer command,
' reports the outcome through UpdateGUI, and returns COMPLETE_CHECKED only if the state readback
' that follows succeeds. The listeners disconnect in Finally, but the sync worker never does. The
' class fields hold the last version and mode/alarm readback for whichever controller was handled
' last, and comm-server LED and message events are passed on as this class's own events.
Imports L337Toolkit


Imports IMSCore
Imports IMSCore.IMMSTools
Imports IMSCore.CoreFramework.DevRef
Imports IMSCore.Fenlazo_ACC_Messages.Messages
Imports DraraRen.GlobalConstants
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework

Imports AccServerCore
Imports AccServerCore.AccCoreFramework.AccCore
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlShared

Partial Public Class ACCComManager
	Implements GenericCommManager.mdlDeclarations.IACCComServer
#Region " Declarations, Events, delegates, and Public Properties "

	''' <summary>
	''' Mode and alarm snapshot filled by ReadModeAlarmsViaSerialOrTCP; the days-off listeners reset
	''' it to a new structure before each read so older results are not mixed in.
	''' </summary>
	Private m_ModeAlarms As AccCoreFramework.structModeAlarms
	''' <summary>
	''' Passed to ReadModeAlarmsViaSerialOrTCP together with m_ModeAlarms; the days-off listeners
	''' set it to Nothing before each read.
	''' </summary>
	Private m_AlarmEventLog() As AccCoreFramework.structAlarmEventLog
	''' <summary>
	''' Passed to the same readback, but unlike the alarm and system logs it is never cleared here,
	''' so it enters each read with its earlier contents.
	''' </summary>
	Private m_StationEventLog() As AccCoreFramework.structStationEventLog
	Private m_SystemEventLog() As AccCoreFramework.structSystemEventLog
	''' <summary>
	''' Version target for GetControllerVersion, shared by every listener, so it holds the version
	''' of the last controller that was queried.
	''' </summary>
	Private m_cVersion As AccCoreFramework.structVersion

#End Region
#Region " Methods "

	''' <summary>
	''' Starts a custom manual run; DevRef must be a CustomManual, which supplies both the owning
	''' controller and the LocalID sent with the command.
	''' </summary>
	Private Function AccManualStartCommListener(ByVal action As CommAction) As CommActionResult_e
		If action Is Nothing Then Return CommActionResult_e.COMPLETE

		Dim settings = action.PortSettings

		Try
			Dim ar As BasicAction = action
			' A DevRef that is not a CustomManual fails this cast inside the Try, so the handler
			' runs and Finally still disconnects.
			Dim ac As ACCController = CType(ar.DevRef, CustomManual).Controller
			Dim cManual As CustomManual = ar.DevRef

			' Unlike the other listeners, this one connects before CheckControllerAddress, so even
			' the early-COMPLETE path opens the port and then closes it in Finally.
			If _connect(settings, False) Then

				' When CheckControllerAddress reports True, no command is sent from here. Pending commands are
				' dropped and the action is reported complete.
				If CheckControllerAddress(action.Action, action, ac) Then
					'cancel any pending ...
					ProcessWindowsEvents()
					Return CommActionResult_e.COMPLETE
				Else
					ProcessWindowsEvents()
					' A failed version read ends the call as COMPLETE before any start command is
					' sent.
					If Not GetControllerVersion(ac, m_cVersion, True, True) Then Return CommActionResult_e.COMPLETE
					UpdateGUI(I18n.GetString("SYNC_SENDING_790"), CommMSGType_e.INFO, ac.Site, ac, False)
					ProcessWindowsEvents()
					If ( _
						CommServer.CustomManualStart(ac.ControllerAddress,
																		 cManual.LocalID, 1, Nothing)) Then
						UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_803"), GetFormattedControllerName(cManual.Controller, False), cManual.LocalID), CommMSGType_e.EXCEPTION, Nothing, Nothing, False)

						' Waits 2500 ms between the accepted start and the mode/alarm readback.
						delay_ms(2500)
                        ' The result depends only on the readback: an accepted start whose
                        ' readback fails is still reported as plain COMPLETE.
                        If PerformModeAlarmCom(ac, Nothing) Then
                            Return CommActionResult_e.COMPLETE_CHECKED 'report BACK an update to the calling function
                        Else
                            Return CommActionResult_e.COMPLETE
                        End If
					Else
					  ' On refusal, two reports go out: the first is keyed by the action type and
					  ' controller, and the second is the localized error line naming the manual
					  ' and its LocalID.
					  UpdateGUI(CommActionType_e.CustomManualStart, ac, ac.Site, ac, Nothing, "")
					  UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_804"), GetFormattedControllerName(cManual.Controller, False), cManual.LocalID), CommMSGType_e.ERR, Nothing, Nothing, False)
					  Return CommActionResult_e.COMPLETE
					End If
				End If
			Else
				Return CommActionResult_e.COMPLETE
			End If

		Catch ex As Exception
			' Nothing is returned after the handler runs, so the caller receives the default
			' CommActionResult_e value; Finally still disconnects.
			mUnknownExceptionHandler.HandleException(ex, True)
		Finally
			Me.Disconnect(settings)
		End Try
	End Function


    ''' <summary>
    ''' Takes the controller as a separate argument and calls neither _connect nor Disconnect,
    ''' unlike the listeners around it.
    ''' </summary>
    Private Function SyncAccControllerWorker(ByVal action As CommAction, ByVal controller As ACCController) As CommActionResult_e
        Try
            If action Is Nothing Then Return CommActionResult_e.COMPLETE
            UpdateGUI(I18n.GetString("SYNC_SENDING_805"), CommMSGType_e.COMMAND, controller.Site, controller, False)

            'this communication DOES concern a non-listener ACC....
            If CheckControllerAddress(action.Action, action, controller) Then
                'cancel any pending ...
                ProcessWindowsEvents()
                Return CommActionResult_e.COMPLETE
            Else
                ' The fourth argument is False here, while the listeners pass True.
                If Not GetControllerVersion(controller, m_cVersion, True, False) Then
                    Return CommActionResult_e.COMPLETE
                Else
                    ProcessWindowsEvents()
                    ' ConfigureFenlazoCurrent alone decides between COMPLETE_CHECKED and COMPLETE.
                    Return IIf(ConfigureFenlazoCurrent(controller), CommActionResult_e.COMPLETE_CHECKED, CommActionResult_e.COMPLETE)
                End If
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally   'DON'T disconnect as the non-listener ACC needs to STAY ON THE AIR!!!
        End Try
    End Function

	''' <summary>
	''' Cancels a pause on the main controller; no version read happens before the command is sent.
	''' </summary>
	Private Function AccMainCancelPICommListener(ByVal action As CommAction) As CommActionResult_e
		If action Is Nothing Then Return CommActionResult_e.COMPLETE
		Dim settings = action.PortSettings
		' This cast is outside the Try, so a DevRef that is not an ACCController throws straight
		' to the caller. It is not passed to mUnknownExceptionHandler, and Disconnect is not called.
		Dim cMainACC As ACCController = CType(action, BasicAction).DevRef
		Try
			UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_806"), GetFormattedControllerName(cMainACC, False)), CommMSGType_e.COMMAND, cMainACC.Site, cMainACC, False)

			If CheckControllerAddress(action.Action, action, cMainACC) Then
				ProcessWindowsEvents()
				Return CommActionResult_e.COMPLETE
			Else
				' Connection is opened only after the address check passes, so the early-COMPLETE
				' path leaves the port untouched apart from the Disconnect in Finally.
				If _connect(settings, False) Then
					ProcessWindowsEvents()

					If CommServer.CancelPauseIrrigation(cMainACC.ControllerAddress, Nothing) Then
						UpdateGUI(I18n.GetString("SYNC_CANCELP_807"), CommMSGType_e.EXCEPTION, cMainACC.Site, cMainACC, False)

						If PerformModeAlarmCom(cMainACC, Nothing) Then
							Return CommActionResult_e.COMPLETE_CHECKED 'report BACK an update to the calling function
						Else
							Return CommActionResult_e.COMPLETE
						End If
					Else
						UpdateGUI(CommActionType_e.CancelPauseIrrigation, cMainACC, cMainACC.Site, cMainACC, Nothing, "")
						UpdateGUI(I18n.GetString("SYNC_CANCELP_808"), CommMSGType_e.ERR, cMainACC.Site, cMainACC, False)
						Return CommActionResult_e.COMPLETE
					End If
				Else
					Return CommActionResult_e.COMPLETE
				End If
			End If
		Catch ex As Exception
			mUnknownExceptionHandler.HandleException(ex, True)
		Finally
			Me.Disconnect(settings)
		End Try
	End Function


	Private Function AccPauseIrrigationCommListener(ByVal action As CommAction) As CommActionResult_e
		If action Is Nothing Then Return CommActionResult_e.COMPLETE
		Dim settings = action.PortSettings
		Try
			' DirectCast requires DevRef to be an ACCController or a subclass; anything else
			' throws inside the Try and goes to the handler.
			Dim controller = DirectCast(DirectCast(action, BasicAction).DevRef, ACCController)
			UpdateGUI(I18n.GetString("SYNC_SENDING_809"), CommMSGType_e.COMMAND, controller.Site, controller, False)

			If CheckControllerAddress(action.Action, action, controller) Then
				ProcessWindowsEvents()
				Return CommActionResult_e.COMPLETE
			Else
				If _connect(settings, False) Then
					ProcessWindowsEvents()
					' Returning here still runs Finally, so the port opened just above is closed.
					If Not GetControllerVersion(controller, m_cVersion, True, True) Then
						Return CommActionResult_e.COMPLETE
					End If

					If CommServer.SetPause(controller.ControllerAddress, Nothing) Then
						UpdateGUI(I18n.GetString("SYNC_PAUSEIR_810"), CommMSGType_e.EXCEPTION, controller.Site, controller, False)
						If PerformModeAlarmCom(controller, Nothing) Then
							Return CommActionResult_e.COMPLETE_CHECKED
						Else
							Return CommActionResult_e.COMPLETE
						End If
					Else
						UpdateGUI(CommActionType_e.SetPause, controller, controller.Site, controller, Nothing, "")
						UpdateGUI(I18n.GetString("SYNC_PAUSEIR_811"), CommMSGType_e.ERR, controller.Site, controller, False)
						Return CommActionResult_e.COMPLETE
					End If
				Else
					Return CommActionResult_e.COMPLETE
				End If
			End If
		Catch ex As Exception
			mUnknownExceptionHandler.HandleException(ex, True)
		Finally
			Disconnect(settings)
		End Try
	End Function

	''' <summary>
	''' After a successful cancel, this listener reads mode and alarms directly through
	''' ReadModeAlarmsViaSerialOrTCP rather than PerformModeAlarmCom, and then calls
	''' SyncSiteClientInfo with True.
	''' </summary>
	Private Function AccCancelProgrammableDaysOffCommListener(ByVal action As CommAction) As CommActionResult_e
		If action Is Nothing Then Return CommActionResult_e.COMPLETE
		Dim settings = action.PortSettings
		Dim controller As ACCController

		Try
			controller = DirectCast(DirectCast(action, BasicAction).DevRef, ACCController)

			UpdateGUI(I18n.GetString("SYNC_SENDING_812"), CommMSGType_e.COMMAND, controller.Site, controller, False)

			If CheckControllerAddress(action.Action, action, controller) Then
				ProcessWindowsEvents()
				Return CommActionResult_e.COMPLETE
			Else
				If _connect(settings, False) Then
					ProcessWindowsEvents()
					' Here a refusal produces only the localized error line, without the
					' action-type report the other listeners send first.
					If CommServer.CancelProgrammableDaysOff(controller.ControllerAddress, Nothing) Then
						UpdateGUI(I18n.GetString("SYNC_OFFDAYS_813"), CommMSGType_e.EXCEPTION, controller.Site, controller, False)

                        'clear the out of date possibly retrieved alarms when retrieving the controllers info
                        m_ModeAlarms = New AccCoreFramework.structModeAlarms()
                        m_AlarmEventLog = Nothing
                        m_SystemEventLog = Nothing
                        'SET FINAL VALUE TO TRUE TO EXCLUDE FROM UPDATE
                        If ReadModeAlarmsViaSerialOrTCP(controller, m_ModeAlarms, m_AlarmEventLog, m_StationEventLog, m_SystemEventLog, False, False, Nothing, False) Then
                            SyncSiteClientInfo(controller, True)
                            Return CommActionResult_e.COMPLETE_CHECKED
                        Else
                            ' A failed readback returns Nothing, which is the enum's default
                            ' value, even though the cancel command was accepted.
                            Return Nothing
                        End If
					Else
						UpdateGUI(I18n.GetString("SYNC_CANCELO_814"), CommMSGType_e.ERR, controller.Site, controller, False)
						Return CommActionResult_e.COMPLETE
					End If
				Else
					Return CommActionResult_e.COMPLETE
				End If
			End If
		Catch ex As Exception
			mUnknownExceptionHandler.HandleException(ex, True)
		Finally
			Disconnect(settings)
		End Try
	End Function

	''' <summary>
	''' The command data selects the operation: 0 cancels programmable days off, and any other value
	''' is sent as the day count. For example, CmdData 3 becomes ProgrammableDaysOff(address, 3),
	''' while CmdData 0 becomes CancelProgrammableDaysOff.
	''' </summary>
	Private Function ACC_enableProgrammableOffDaysCommListener(ByVal action As CommAction) As CommActionResult_e
		If action Is Nothing Then Return CommActionResult_e.COMPLETE
		Dim commandAccepted As Boolean = False
		Dim settings = action.PortSettings

		Try
			Dim controller = CType(CType(action, BasicAction).DevRef, ACCController)
			' CInt throws on data that cannot be converted to an integer; this happens inside the
			' Try, so the handler runs and the port is disconnected.
			Dim igNumDays As Integer = CInt(CType(action, BasicAction).CmdData)

			UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_815"), GetFormattedControllerName(controller, False), CType(action, BasicAction).CmdData), CommMSGType_e.COMMAND, controller.Site, controller, False)

			If CheckControllerAddress(action.Action, action, controller) Then
				ProcessWindowsEvents()
				Return CommActionResult_e.COMPLETE
			Else
				If _connect(settings, False) Then
					ProcessWindowsEvents()
					If Not GetControllerVersion(controller, m_cVersion, True, True) Then
						Return CommActionResult_e.COMPLETE
					End If
					' Both branches below either set commandAccepted or return COMPLETE, so the
					' check on commandAccepted further down is reached only after an accepted
					' command.
					If igNumDays = 0 Then 'cancel a programmable days off
						If CommServer.CancelProgrammableDaysOff(controller.ControllerAddress, Nothing) Then
							UpdateGUI(I18n.GetString("SYNC_CANCELP_639"), CommMSGType_e.EXCEPTION, controller.Site, controller, False)
							commandAccepted = True
						Else
							UpdateGUI(CommActionType_e.ProgrammableDaysOff, controller, controller.Site, controller, Nothing, "")
							UpdateGUI(I18n.GetString("SYNC_CANCELP_640"), CommMSGType_e.ERR, controller.Site, controller, False)
							Return CommActionResult_e.COMPLETE
						End If
					Else
						If CommServer.ProgrammableDaysOff(controller.ControllerAddress, igNumDays, Nothing) Then
							UpdateGUI(String.Format(I18n.GetString("SYNC_0OFFDAY_816"), GetFormattedControllerName(controller, False)), CommMSGType_e.EXCEPTION, Nothing, Nothing, False)
							commandAccepted = True
						Else
							UpdateGUI(CommActionType_e.ProgrammableDaysOff, controller, controller.Site, controller, Nothing, "")
							UpdateGUI(String.Format(I18n.GetString("SYNC_0OFFDAY_817"), GetFormattedControllerName(controller, False)), CommMSGType_e.ERR, Nothing, Nothing, False)
							Return CommActionResult_e.COMPLETE
						End If
					End If
					If commandAccepted = True Then
						' The same 2500 ms pause as the manual start separates the accepted
						' command from the readback.
						delay_ms(2500)

                        'clear the out of date possibly retrieved alarms when retrieving the controllers info
                        m_ModeAlarms = New AccCoreFramework.structModeAlarms()
                        m_AlarmEventLog = Nothing
                        m_SystemEventLog = Nothing
                        'SET FINAL VALUE TO TRUE TO EXCLUDE FROM UPDATE
                        If ReadModeAlarmsViaSerialOrTCP(controller, m_ModeAlarms, m_AlarmEventLog, m_StationEventLog, m_SystemEventLog, False, False, Nothing, False) Then
                            ' The second argument is False here, while the cancel listener above
                            ' passes True for the same follow-up.
                            SyncSiteClientInfo(controller, False)
                            Return CommActionResult_e.COMPLETE_CHECKED
                        Else
                            Return Nothing
                        End If
                    End If
                Else
                    Return CommActionResult_e.COMPLETE
                End If
			End If
		Catch ex As Exception
			mUnknownExceptionHandler.HandleException(ex, True)
		Finally
			Disconnect(settings)
		End Try
	End Function

    ''' <summary>
    ''' Maps the two activity flags to one LED state: neither flag set gives NO_STATUS, and receive
    ''' takes precedence over transmit when both are set.
    ''' </summary>
    Private Sub PostCommLED(ByVal bufferactivitywithdirectionrx As Boolean, ByVal bufferactivitywithdirectiontx As Boolean) Handles _accCommServer.ACCLEDchange
        If bufferactivitywithdirectionrx = False And bufferactivitywithdirectiontx = False Then
            RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.NO_STATUS)
        Else
            'BOTH CANNOT BE TRUE!
            If bufferactivitywithdirectionrx = True Then
                RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.INBOUND_STATUS)
            ElseIf bufferactivitywithdirectiontx = True Then
                RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.OUTBOUND_STATUS)
            Else
                RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.NO_STATUS)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the comm server's message text on unchanged, with this manager as the sender.
    ''' </summary>
    Private Sub RaiseMessage(ByVal mes As String) Handles _accCommServer.Message
        RaiseEvent Message(Me, mes)
    End Sub

    Private Sub UpdateRepeaterLCD(ByVal txobuffer() As Byte)
    End Sub

    Private Sub ClosingRepeaterLCD(ByVal txobuffer() As Byte, ByVal b As Boolean)
    End Sub

    Private Sub OnCommServerNotice(ByVal sender As Object, ByVal e As Object) Handles _accCommServer.PostModemCMD, _accCommServer.PostPortProblemMSG
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies every ET, rain and threshold setting from one controller to another, one property at
    ''' a time. If any assignment throws, the properties copied before it keep their new values on
    ''' etDependent.
    ''' </summary>
    Public Shared Sub SyncControllerETValues(ByVal etSource As IETController, ByVal etDependent As IETController)
        Try
            etDependent.ETAmount = etSource.ETAmount
            etDependent.ETCoast = etSource.ETCoast
            etDependent.ETMode = etSource.ETMode
            etDependent.ETRate24Hour = etSource.ETRate24Hour
            etDependent.Rainfall = etSource.Rainfall
            etDependent.Rainthreshold = etSource.Rainthreshold
            etDependent.Tempthreshold = etSource.Tempthreshold
            etDependent.Windthreshold = etSource.Windthreshold
            etDependent.ETandRainRetrieved = etSource.ETandRainRetrieved
            ' Assigns the result of Clone rather than etSource's own retrieval-point reference. A
            ' null retrieval point, or a clone of another type, throws here after the earlier
            ' properties are already set.
            etDependent.ETandRainRetrievalPoint = CType(etSource.ETandRainRetrievalPoint.Clone(), ACCETandRainRetrievalPoint)
        Catch ex As Exception
            ' This method is Shared and cannot reach mUnknownExceptionHandler, so it builds its own
            ' handler.
            Dim handler As New UnexpectedExceptionHandler("SyncMGR")
            handler.HandleException(ex, True)
        End Try
    End Sub

#Region " Public Events "

#End Region
#Region " Public Properties "

#End Region
#End Region

End Class
