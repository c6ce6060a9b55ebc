' Connects to the active controller and brings it into sync as one attempt that can stop at any
' stage with a False result. ConnectAndSynchronize works in a fixed order: it optionally opens the
' port, then runs the address check, the comm-enabled check and the firmware version read, decides
' availability, loads globals and flow totals, optionally resets sync flags, and finally calls
' m_dlInitACCCommServer. It reports progress and failures through UpdateGUI along the way. It
' leaves its outcome in the shared fields _connectedVersion and _controllerAvailable as well as in
' the return value. When that last step fails for a link-critical action, RetryFailedCommands
' replays the controller's recorded command failures in up to two passes and reports whatever
' still fails.
Option Strict On
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports IMSCore
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region " Private Members "

    ''' <summary>
    ''' Holds the version from the latest attempt that got past the version read. Its
    ''' FirmwareVersion drives both the displayed version text and the 301 threshold. A failed read
    ''' returns before this field is assigned, so the previous value stays.
    ''' </summary>
    Private _connectedVersion As structVersion
    ''' <summary>
    ''' Set False when comms are disabled, when the version read fails, or inside the old-firmware
    ''' time windows, and True otherwise once the version is known. Paths that return earlier (port
    ''' failure, address check) leave the previous value in place. The function's return value is
    ''' separate from this flag, so an attempt can return True while this flag is False.
    ''' </summary>
    Private _controllerAvailable As Boolean

#End Region

    ''' <summary>
    ''' Runs one connection attempt. It opens the port unless openPort is False, connects, reads and
    ''' reports the firmware version, sets _controllerAvailable, and then synchronizes. It returns True only when
    ''' m_dlInitACCCommServer succeeds. Any exception goes to mUnknownExceptionHandler and the function returns False.
    ''' </summary>
    Private Function ConnectAndSynchronize(ByVal action As CommAction, Optional ByVal openPort As Boolean = True, Optional ByVal synchronize As Boolean = True) As Boolean
        Try
            ' The port settings come from the action and are used only for opening the port.
            Dim settings As GenericCommManager.mdlDeclarations.PortSettings = action.PortSettings
            Dim controller As ACCController = Me.ActiveController
            SetSelectedObject(controller)
            ' AndAlso short-circuits, so with openPort False _connect is never called and the
            ' attempt goes straight on to the progress message and the address check.
            If openPort AndAlso Not _connect(settings, False) Then
                Return False
            End If
            UpdateGUI(String.Format(I18n.GetString("SYNC_PERFORM_650"), IMMSTools.GetFormattedControllerName(controller, False)), mdlDeclarations.CommMSGType_e.OperationMessage, controller.Site, controller, False)
            ' A True result from this connect step runs ProcessWindowsEvents and ends the attempt without
            ' synchronizing.
            If CheckControllerAddress(mdlDeclarations.CommActionType_e.ConnectToTCU, action, controller) Then
                Me.ProcessWindowsEvents()
                Return False
            End If
            ' This check runs after CheckControllerAddress, so a disabled controller still goes
            ' through the address check first. Both flags are cleared, so nothing marks the
            ' controller as available or its globals as retrieved.
            If Not controller.CommEnabled Then
                Me._controllerAvailable = False
                controller.LastRetrievedGlobals.Retrieved = False
                UpdateGUI(String.Format(I18n.GetString("CTLC_COMMDIS_1280"), controller.ControllerAddress), mdlDeclarations.CommMSGType_e.ErrorMessage, Nothing, Nothing, False)
                Return False
            End If
            ' The version is read into _controllerVersion. On failure the troubleshooting messages are sent only
            ' while comms are still enabled; the attempt ends either way.
            If Not GetControllerVersion(controller, _controllerVersion, True, False) Then
                Me._controllerAvailable = False
                controller.LastRetrievedGlobals.Retrieved = False
                If controller.CommEnabled Then
                    UpdateGUI(ActiveCommand.Action, action.DevRef, controller.Site, controller, Nothing, I18n.GetString("SYNC_COMMMOD_690"))
                    UpdateGUI(String.Format(I18n.GetString("SYNC_ACCINTE_691"), controller.ControllerAddress), mdlDeclarations.CommMSGType_e.InformationMessage, Nothing, Nothing, False)
                    UpdateGUI(I18n.GetString("SYNC_CHECKFA_692"), mdlDeclarations.CommMSGType_e.GeneralMessage, Nothing, Nothing, False)
                    UpdateGUI(I18n.GetString("SYNC_CHECKFA_693"), mdlDeclarations.CommMSGType_e.GeneralMessage, Nothing, Nothing, False)
                    UpdateGUI(I18n.GetString("SYNC_CHECKCO_694"), mdlDeclarations.CommMSGType_e.GeneralMessage, Nothing, Nothing, False)
                    UpdateGUI(ActiveCommand.Action, action.DevRef, controller.Site, controller, Nothing, I18n.GetString("SYNC_COULDNO_695"))
                End If
                Return False
            End If
            Me._connectedVersion = Me._controllerVersion
            Dim versionText As String = CStr(Me._connectedVersion.FirmwareVersion / 100)
            ' Overwrites the value from the line above. Example: FirmwareVersion 301 gives 3.01
            ' formatted "N2" as "3.01". EngineeringRevision 1234 gives 1.234 formatted "N3" as
            ' "1.234", and Right keeps "234", so the text is "3.01.234". A revision of 5 gives
            ' "0.005" and then "005". Both formats follow the current culture's number settings.
            versionText = Format(Val(Me._connectedVersion.FirmwareVersion) / 100, "N2") & "." & Right(Format(Me._connectedVersion.EngineeringRevision / 1000, "N3"), 3)
            UpdateGUI(String.Format(I18n.GetString("SYNC_FACEPAC_633"), versionText), mdlDeclarations.CommMSGType_e.WarningMessage, controller.Site, controller, False)
            ' For firmware 301 and below, _controllerAvailable is False inside two local-time windows and True
            ' outside them. Later firmware always sets _controllerAvailable True. This block does not return, so the
            ' steps below still run and _controllerAvailable carries the result.
            If Me._connectedVersion.FirmwareVersion <= 301 Then
                Dim currentTime As DateTime = Now
                Dim timeOfDay As TimeSpan = currentTime.TimeOfDay
                Dim firstWindowStart As TimeSpan = New TimeSpan(9, 58, 59)
                Dim firstWindowEnd As TimeSpan = New TimeSpan(10, 59, 59)

                Dim secondWindowStart As TimeSpan = New TimeSpan(19, 58, 59)
                Dim secondWindowEnd As TimeSpan = New TimeSpan(20, 59, 59)

                ' And binds tighter than Or, so this reads (inside the first window) Or (inside
                ' the second), and both bounds are inclusive. Example: 10:30:00 is 37800 seconds,
                ' which lies between 35939 and 39599, so it is inside. 09:58:58 is 35938 seconds,
                ' one below the start, so it is outside. The non-short-circuit operators evaluate
                ' every comparison.
                If timeOfDay.TotalSeconds >= firstWindowStart.TotalSeconds And timeOfDay.TotalSeconds <= firstWindowEnd.TotalSeconds Or timeOfDay.TotalSeconds >= secondWindowStart.TotalSeconds And timeOfDay.TotalSeconds <= secondWindowEnd.TotalSeconds Then
                    Me._controllerAvailable = False
                    ' Inside a window the notice goes out twice: once as an information line and
                    ' once against the current command's action. The attempt then carries on to
                    ' load globals and initialize.
                    UpdateGUI(I18n.GetString("SYNC_CONTROL_696"), mdlDeclarations.CommMSGType_e.InformationMessage, controller.Site, controller, True)
                    UpdateGUI(ActiveCommand.Action, action.DevRef, controller.Site, controller, Nothing, I18n.GetString("SYNC_CONTROL_696"))
                Else
                    Me._controllerAvailable = True
                End If
            Else
                Me._controllerAvailable = True
            End If
            ' _commNumber is raised by 2 only while LoadControllerGlobals runs and is lowered again after it. Its result
            ' does not change the flow. The globals are kept as the last retrieved and the controller is
            ' stamped with this communication's time, under which its flow totals are stored.
            Me._commNumber += 2
            If Not Me.LoadControllerGlobals(controller, True) Then
            End If
            Me._commNumber -= 2
            Me.SYNC_FLOWTOT(controller, True)
            ' With the ResetSync feature on, sync flags are cleared before m_dlInitACCCommServer runs.
            If ApplicationFeaturesManager.ResetSync Then
                ACCController.ResetSyncFlags(controller)
            End If
            ' The caller's synchronize flag is used only here. On success, a 500 ms delay runs
            ' before True is returned.
            If Me.m_dlInitACCCommServer(controller, synchronize) Then
                delay_ms(500)
                Return True
            End If
            ' A failed initialization leads to retries only for LinkCritical actions. The result
            ' stays False even if every retry succeeds, because nothing after this call changes
            ' it.
            If action.CommandLevel = mdlDeclarations.CommandLevel_e.LinkCritical Then
                Me.RetryFailedCommands(controller)
            End If
            Return False
        Catch ex As Exception
            ' No Return follows the handler, so the False result comes from the Function's default
            ' Boolean value once execution leaves the Try block.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Replays the controller's recorded command failures and then reports any that remain, each
    ''' under an action type chosen by its command name. It is called only from
    ''' ConnectAndSynchronize when initialization fails for a LinkCritical action.
    ''' </summary>
    Private Sub RetryFailedCommands(ByVal controller As ACCController)
        Try
            ' When communication has been cancelled, nothing is retried or reported.
            If Me.ComCancelled Then Exit Sub
            If controller.CommandFailures.Count > 0 Then
                ' Works from a sorted snapshot of the failure collection, so the loop is not
                ' walking the collection that RetryExecuteCommand may change.
                Dim failures As List(Of CommandFailureItem) = controller.CommandFailures.ToSortedArray
                If Not failures Is Nothing AndAlso failures.Count > 0 Then
                    ' Makes at most two retry passes over the snapshot.
                    For attempt As Integer = 0 To 1
                        For Each item As CommandFailureItem In failures
                            ' The timeout count is checked before each item. Once it reaches 2,
                            ' the remaining items in that pass are skipped, but the loop still
                            ' walks them.
                            If controller.ConsecutiveTimeouts < 2 Then Me.RetryExecuteCommand(item, controller)
                        Next
                        ' If the live collection is empty after a pass, the second pass is
                        ' skipped.
                        If controller.CommandFailures.Count = 0 Then
                            Exit For
                        End If
                    Next
                    ' Takes a new snapshot so that only commands still failing after the retries
                    ' are reported.
                    failures = controller.CommandFailures.ToSortedArray
                    If failures.Count > 0 Then
                        For Each item As CommandFailureItem In failures
                            ' Each remaining command name maps to one UpdateGUI call. Names not
                            ' listed here produce no report.
                            Select Case item.CommandName
                                Case enumCommandName.ReadContact
                                    ' Wrapping controller in parentheses makes VB pass it by
                                    ' value. A ByRef parameter in UpdateGUI therefore could not
                                    ' replace the caller's controller variable.
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_CONTACT_697"))
                                Case enumCommandName.ReadProgramLam
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_698"))
                                Case enumCommandName.ReadProgramLei
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_699"))
                                Case enumCommandName.ReadProgramSquareWEI
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_700"))
                                Case enumCommandName.ReadProgramSquareWAI
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_701"))
                                Case enumCommandName.ReadProgramSquareWRI
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_702"))
                                Case enumCommandName.ReadProgramSquareWAMI
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_703"))
                                Case enumCommandName.ReadProgramTrigger
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_PROGRAM_704"))
                                Case enumCommandName.ReadDirector
                                    ' These cases report under their own action types with empty
                                    ' text, unlike the ReadSpecific cases, which carry a localized
                                    ' message.
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.DirectorLinkCheck, (controller), controller.Site, controller, Nothing, "")
                                Case enumCommandName.ReadSiteNames
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.CheckRS485Integrity, (controller), controller.Site, controller, Nothing, "")
                                Case enumCommandName.ReadsetPoint
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ConvertTo2306, (controller), controller.Site, controller, Nothing, "")

                                Case enumCommandName.ReadLZDL
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.SendStableSetPoints, (controller), controller.Site, controller, Nothing, "")
                                Case enumCommandName.ReadI_O_Stable
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.PetDog, (controller), controller.Site, controller, Nothing, "")
                                Case enumCommandName.ReadLamSound
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_705"))
                                Case enumCommandName.ReadContact_2050
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_706"))
                                Case enumCommandName.ReadVolume
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_707"))
                                Case enumCommandName.ReadAGOrTheater_TembelStart
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_708"))
                                Case enumCommandName.ReadAGOrTheater_TembelEnd
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_709"))
                                Case enumCommandName.ReadAGOrTheater_DembelStart
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_710"))
                                Case enumCommandName.ReadAGOrTheater_DembelEnd
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_711"))
                                Case enumCommandName.ReadAGOrTheater_WembelStart
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_712"))
                                Case enumCommandName.ReadAGOrTheater_WembelEnd
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_713"))

                                Case enumCommandName.ReadLamSound_2050
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_714"))
                                Case enumCommandName.ReadLamZoneShift
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_715"))
                                Case enumCommandName.ReadLamSound_0593
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_716"))
                                Case enumCommandName.ReadLamZoneShift_0593
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_717"))
                                Case enumCommandName.ReadContact_0593
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_718"))
                                Case enumCommandName.ReadVolume_0593
                                    Me.UpdateGUI(mdlDeclarations.CommActionType_e.ReadSpecific, (controller), controller.Site, controller, Nothing, I18n.GetString("SYNC_RETRIEV_719"))
                            End Select
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception from any retry or report ends the remaining retries and reports and
            ' goes to the same handler as ConnectAndSynchronize, so the caller still gets its
            ' False result.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
