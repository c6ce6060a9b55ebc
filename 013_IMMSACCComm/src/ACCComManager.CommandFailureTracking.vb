' Records which controller commands are still outstanding during a sync, tracks consecutive
' timeouts, and turns controller status alarms into resend flags. The check routines add a failure
' entry for each command about to be sent. SyncProgramTimes sends each flagged program and removes
' its SetProgramTime entry when the send succeeds, so any entry left in CommandFailures marks a
' command that never completed. ManageCurStatus sets the Send* flags that both the check routines
' and SyncProgramTimes read. One _timeoutCounter belongs to this manager instance and is copied
' into the current controller and into AccCommServer whenever it changes.
Imports System.Runtime.InteropServices
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.Interfaces.ACC
Imports ETCalc
Imports L337Toolkit
Imports IMMSACCComm.ACCComManager
Imports System.Drawing
Imports AccServerCore.AccCoreFramework
Imports AccServerCore
Imports GenericCommManager
Imports ControllerEmulation
Imports IMMSACCComm.DebugManager
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class ACCComManager
    Implements IACCComServer

#Region " Member Variables "

    ''' <summary>
    ''' Counts consecutive timed-out sends on the manager itself, not per controller.
    ''' SetTimeoutToFailure raises it and ResetTimeoutCounter sets it back to zero.
    ''' </summary>
    Dim _timeoutCounter As Short

#End Region

#Region " Public Methods/Routines/Subs "

#Region " Sync "

    ''' <summary>
    ''' Returns True when every flagged program synced, and also when the list is empty or nothing
    ''' is flagged. A failed program sets the result to False but the loop goes on to the next
    ''' program. If an exception is handled here, the function ends without a Return and so yields
    ''' False.
    ''' </summary>
    Private Function SyncProgramTimes(ByVal o As ACCController) As Boolean

        Try
            Dim state As Boolean = True
            If o.ProgramsList.Count > 0 Then

                For CurrentProgram = 0 To o.ProgramsList.Count - 1
                    Dim loopProgram As ACCProgram = o.ProgramsList.Item(CurrentProgram)

                    If loopProgram.SendHeader Or loopProgram.SendRuntimes Then
                        Dim programString As String = _
                                               String.Format(I18n.GetString("SYNC_0PROGRA_653"), _
                                                             IMMSTools.GetFormattedControllerName(o, False), _
                                                              loopProgram.ProgramLetter)
                        ' Once SyncFinished is set, the remaining programs are abandoned and the
                        ' result is False even if earlier programs succeeded.
                        If SyncFinished Then Return False
                        UpdateGUI( _
                                String.Format(I18n.GetString("SYNC_SENDING_654"), programString), _
                                            CommMSGType_e.Status, o.Site, o, False)

                        ' Pumping the message queue lets a cancel request be processed before the
                        ' next send. Exiting on ComCancelled keeps whatever state has built up so
                        ' far, which can still be True.
                        System.Windows.Forms.Application.DoEvents()
                        If ComCancelled Then Exit For
                        InitLastAttemptedCommand()

                        If SyncProgramData(loopProgram) Then
                            UpdateGUI( _
                                String.Format(I18n.GetString("SYNC_PROGRAM_655"), loopProgram.ProgramLetter), CommMSGType_e.Complete, Nothing, Nothing, False)


                            Call ResetTimeoutCounter(o)
                            ' ProgramIndex 1 to 6 maps to programs A to F, so ProgramIndex 3
                            ' removes the SetProgramTimeC entry. Any other index clears nothing,
                            ' and its failure entry stays recorded.
                            Select Case loopProgram.ProgramIndex
                                Case 1 : ClearCommandFailure(o, enumCommandName.SetProgramTimeA)
                                Case 2 : ClearCommandFailure(o, enumCommandName.SetProgramTimeB)
                                Case 3 : ClearCommandFailure(o, enumCommandName.SetProgramTimeC)
                                Case 4 : ClearCommandFailure(o, enumCommandName.SetProgramTimeD)
                                Case 5 : ClearCommandFailure(o, enumCommandName.SetProgramTimeE)
                                Case 6 : ClearCommandFailure(o, enumCommandName.SetProgramTimeF)
                            End Select
                        Else
                            state = False
                            ' This call only counts timeouts, so other communication errors mark
                            ' the sync failed without moving the counter.
                            SetTimeoutToFailure(o)
                            UpdateGUI( _
                                  String.Format(I18n.GetString("SYNC_PROGRAM_656"), loopProgram.ProgramLetter), CommMSGType_e.Error, Nothing, Nothing, False)
                        End If
                    End If
                Next
            End If
            Return state
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function
    Private Sub SetTimeoutToFailure(ByVal o As ACCController)
        Try
            ' For example, three timed-out programs in a row leave the counter,
            ' ConsecutiveTimeouts and TimeOutCounter all at 3. A success in between sets all three
            ' back to 0.
            If Me.AccCommServer.LastCommError = AccCoreFramework.AccCore.CommErrors.ErrorTimeout Then
                Me._timeoutCounter += 1
                o.ConsecutiveTimeouts = Me._timeoutCounter
                Me.AccCommServer.TimeOutCounter = Me._timeoutCounter
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes ControllerBase rather than ACCController, so any controller type can have its timeout
    ''' count reset.
    ''' </summary>
    Private Sub ResetTimeoutCounter(ByVal o As ControllerBase)

        Try
            Me._timeoutCounter = 0
            o.ConsecutiveTimeouts = Me._timeoutCounter
            Me.AccCommServer.TimeOutCounter = Me._timeoutCounter
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every pending failure entry for the controller. It leaves Site.CommandFailureCount
    ''' unchanged.
    ''' </summary>
    Private Sub ClearCommandFailureTime(ByVal o As ACCController)

        Try
            o.CommandFailures.Clear()


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The site-wide count is raised before the item is added. If Add raises an exception that is
    ''' handled here, the count already includes that item.
    ''' </summary>
    Private Overloads Sub AddCommandFailure(ByVal o As ACCController, ByVal CF As CommandFailureItem)
        Try
            o.Site.CommandFailureCount += 1
            o.CommandFailures.Add(CF)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
        End Sub


    ''' <summary>
    ''' Registers all fifteen sensor read commands without checking any flags.
    ''' </summary>
    Private Sub CheckAllCommandFailures(ByVal o As ACCController)

        Try
            AddCommandFailure(o, enumCommandName.GetSensorActiveInactive)
            AddCommandFailure(o, enumCommandName.GetSensorGroup1)
            AddCommandFailure(o, enumCommandName.GetSensorGroup2)
            AddCommandFailure(o, enumCommandName.GetSensorGroup3)
            AddCommandFailure(o, enumCommandName.GetSensorGroup4)
            AddCommandFailure(o, enumCommandName.GetSensorContactsOpenClosed)
            AddCommandFailure(o, enumCommandName.GetSensorDurationOpen)
            AddCommandFailure(o, enumCommandName.GetSensorBleedOffTime)
            AddCommandFailure(o, enumCommandName.GetSensorName)
            AddCommandFailure(o, enumCommandName.GetSensorRainThresholdStatus)
            AddCommandFailure(o, enumCommandName.GetSensorFreezeThresholdStatus)
            AddCommandFailure(o, enumCommandName.GetSensorStatus)
            AddCommandFailure(o, enumCommandName.GetSensorCPR)
            AddCommandFailure(o, enumCommandName.GetSensorRainFreeze)
            AddCommandFailure(o, enumCommandName.GetSensorFlowOperation)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Registers only the commands whose data is flagged to be sent, so each one should later be
    ''' removed by a successful send.
    ''' </summary>
    Private Sub CheckControllerCommandFailures(ByVal o As ACCController)

        Try
            If o.SendContactInfo Then
                AddCommandFailure(o, enumCommandName.SetControllerContactInfo)
            End If
            ' This inner Try keeps an exception from the globals or the budget and window checks
            ' from skipping the program registrations below.
            Try
                ' With zero stations, no water budget or water window command is registered.
                If o.LastRetrievedGlobals.ControllerGlobals.NumberOfStations <> 0 Then
                    If SendWaterBudgets(o) Then AddCommandFailure(o, enumCommandName.SetControllerWaterBudgets)
                    If SendWaterWindows(o) Then AddCommandFailure(o, enumCommandName.SetControllerWaterWindows)
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try

            ' Reads list positions 0 to 5 as programs A to F. A list with fewer than six programs
            ' throws here, and the outer handler then skips every registration that follows.
            If o.ProgramsList.Item(0).SendHeader Or o.ProgramsList.Item(0).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeA)
            If o.ProgramsList.Item(1).SendHeader Or o.ProgramsList.Item(1).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeB)
            If o.ProgramsList.Item(2).SendHeader Or o.ProgramsList.Item(2).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeC)
            If o.ProgramsList.Item(3).SendHeader Or o.ProgramsList.Item(3).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeD)
            If o.ProgramsList.Item(4).SendHeader Or o.ProgramsList.Item(4).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeE)
            If o.ProgramsList.Item(5).SendHeader Or o.ProgramsList.Item(5).SendRuntimes Then AddCommandFailure(o, enumCommandName.SetProgramTimeF)
            ' One SetProgramName entry stands for all programs, registered when any program has
            ' SendProgramName set.
            If IsProgramNameSet(o) Then AddCommandFailure(o, enumCommandName.SetProgramName)
            If o.SendPMVSettings Then AddCommandFailure(o, enumCommandName.SetPMVSettings)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stops at the first sensor with SendSensor set. A controller with no sensors gives False, and
    ''' so does a handled exception.
    ''' </summary>
    Private Function IsSensorSet(ByVal o As ACCController) As Boolean
        Try
            Dim Sensor As SensorACC

            For Each Sensor In o.Sensors
                If Sensor.SendSensor Then Return True
            Next

            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Checks every response of every sensor and returns True at the first one with
    ''' SendSensorOperation set.
    ''' </summary>
    Private Function IsSensorResponsesSet(ByVal o As ACCController) As Boolean
        Try
            Dim Sensor As SensorACC
            Dim Response As ACCSensorResponse

            For Each Sensor In o.Sensors
                For Each Response In Sensor.SensorResponses
                    If Response.SendSensorOperation Then Return True
                Next
            Next

            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Private Function IsProgramNameSet(ByVal o As ACCController) As Boolean

        Try
            Dim _Program As ProgramBase

            For Each _Program In o.ProgramsList
                If _Program.SendProgramName Then Return True
            Next

            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Wraps the command in a new CommandFailureItem with only CommandName set, then goes through
    ''' the item overload so the site count is raised too.
    ''' </summary>
    Private Overloads Sub AddCommandFailure(ByVal o As ACCController, ByVal enumCommand As enumCommandName)
        Try
            Dim CF As New CommandFailureItem
            CF.CommandName = enumCommand
            AddCommandFailure(o, CF)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
            End Try
    End Sub

    ''' <summary>
    ''' Removes the entry keyed by this command. If the key is absent, nothing changes, so calling
    ''' this twice does no harm.
    ''' </summary>
    Private Sub ClearCommandFailure(ByVal o As ACCController, ByVal enumCommand As enumCommandName)

        Try
            If o.CommandFailures.ContainsKey(enumCommand) Then
                o.CommandFailures.Remove(enumCommand)


            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Each alarm flag in Sts is checked on its own, so several flags in one status can each add
    ''' their own resend marks. ColdMemoryReset, PowerOutage, StartTimeOptionChanged and
    ''' StationSizeChanged all fall back to ACCController.ResetSyncFlags.
    ''' </summary>
    Private Sub ManageCurStatus(ByRef SyncStatus As SyncStatus, ByVal Sts As structModeAlarms, ByRef o As ACCController)

        Dim Station As Station
        Dim StationGroup As SSG
        Dim Program As ProgramBase
        Dim FlowStation As Station
        Dim NameStation As Station
        Dim MyProgram As ProgramBase
        Dim SSG2 As SSG

        Try
            If Sts.ColdMemoryReset Then
                ACCController.ResetSyncFlags(o)
            End If
            ' A cycle soak change marks both the stations and the station groups for a parameter
            ' resend.
            If Sts.CycleSoakChanged Then
                For Each Station In o.StationList
                    Station.SendStationParameters = True
                Next
                For Each StationGroup In o.SSGList
                    StationGroup.SendSSGParameters = True
                Next
            End If
            ' Setting both SendRuntimes and SendHeader makes SyncProgramTimes and
            ' CheckControllerCommandFailures treat every program as pending.
            If Sts.FCPChanged Then
                For Each Program In o.ProgramsList
                    Program.SendRuntimes = True
                    Program.SendHeader = True
                Next
            End If
            If Sts.FlowPropertyChanged Then
                For Each FlowStation In o.StationList
                    FlowStation.SendStationParameters = True
                Next
            End If
            ' Names are stored on stations, station groups and programs. All three are flagged,
            ' and program names are later gathered into one SetProgramName entry by
            ' IsProgramNameSet.
            If Sts.NamesChanged Then
                For Each NameStation In o.StationList
                    NameStation.SendStationParameters = True
                Next
                For Each SSG2 In o.SSGList
                    SSG2.SendSSGParameters = True
                Next
                For Each MyProgram In o.ProgramsList
                    MyProgram.SendProgramName = True
                Next
            End If
            If Sts.PowerOutage Then
                ACCController.ResetSyncFlags(o)
            End If
            ' SendPMVSettings is what makes CheckControllerCommandFailures register the
            ' SetPMVSettings command.
            If Sts.PumpSettingsChanged Then
                o.SendPMVSettings = True
            End If
            If Sts.SSGProgrammingChanged Then
                For Each SSG2 In o.SSGList
                    SSG2.SendSSGParameters = True
                Next
            End If
            If Sts.StartTimeOptionChanged Then
                ACCController.ResetSyncFlags(o)
            End If
            If Sts.StationSizeChanged Then
                ACCController.ResetSyncFlags(o)
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

#End Region

End Class
