' Retries one failed controller command, recorded as a CommandFailureItem, by matching its command
' name to the send or request routine that goes with it. Before each attempt it posts a localized
' progress message through UpdateGUI. The first group of cases only re-sends and then leaves the
' Select, so the Function reaches its end with the default Boolean False and the failure entry is
' left alone. The second group checks the routine's Boolean result: on True it removes that
' command name from Controller.CommandFailures and returns True, and otherwise it posts a
' CommFailuresExist message and returns False. Per-program cases take an ACCProgram from
' Controller.ProgramsList at a fixed zero-based index, and exceptions go to
' mUnknownExceptionHandler rather than being rethrown.
Imports IMMSACCComm.mdlDeclarations
Imports L337Toolkit
Imports System.Threading
Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation.ControllerEmulation
Imports ACCServerCore.AccServerCore
Imports GenericCommManager
Imports ETCalcLib.ETCalcAPI
Imports Fenlazo.Enumerations
Imports Fenlazo.Structures

Partial Public Class ACCComManager
    Implements IACCComServer

#Region "Controller-General Class"
    '=======================================================================================================


#Region " Exception Object"

    'The unexpected Exception object

#End Region

#Region " Variables"



#End Region

#Region "Command Failure Retry Function"

    ''' <summary>
    ''' We're trying to retry all failed commands on this controller. Other failures may occur when thsi function is called
    ''' </summary>
    ''' <param name="Cmd">The command that failed</param>
    ''' <param name="Controller">The controller that failes an execute command</param>
    ''' <returns>Boolean</returns>
    Private Function RetryExecuteCommand(ByVal Cmd As CommandFailureItem, ByVal Controller As ACCController) As Boolean

        ' Any exception thrown below, including a missing or wrongly typed ProgramsList entry,
        ' goes to mUnknownExceptionHandler and then falls out of the Function, so the caller gets False and the
        ' failure entry stays in CommandFailures.
        Try

            'when this is loaded, we should clear out the command failure list of this controller.
            'Also, MC is always some sort of success. If memory fails, the thread will report it as such. This should not generate
            'a new command failure.
            UpdateGUI("", CommMSGType_e.CommBaseInfo, Nothing, Nothing, False)

            ' Only Cmd.CommandName is read from the failure item, so two failure items with the
            ' same name are retried in exactly the same way.
            Select Case Cmd.CommandName

                ' Each case from here down to SendConditionsV2Program6 reports, calls the routine
                ' and ignores its outcome. Control then drops out of the Select to End Function,
                ' so the Function returns the default False, and CommandFailures is not touched in
                ' these branches.
                Case enumCommandName.SendNetworkStats
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_720"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) ' Trying to retrieve current conditions
                    ' Network stats are retried by fetching hourly data again. Both the
                    ' controller's RetrievedController and the controller itself are passed in.
                    RetrieveHourlyData(Controller.RetrievedController, Controller)

                Case enumCommandName.SendNetSel
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_721"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending all net seltone settings
                    ' This uses the one-argument overload. The SendNetSelV2 case further down
                    ' calls the same routine with a second argument of False and checks what it
                    ' returns.
                    SendNetselTones(Controller)

                Case enumCommandName.SendConditions
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_722"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending Conditions file
                    ' This uses the one-argument overload and ignores its result, unlike the
                    ' SendConditionsV2 case, which passes False and acts on the returned Boolean.
                    SendConditions(Controller)

                Case enumCommandName.SendConfiguration
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_723"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending configuration details
                    ' The configuration resend goes only through SendConfiguration; whether it
                    ' succeeded is not looked at here.
                    SendConfiguration(Controller)

                Case enumCommandName.SendSecuritySetup
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_724"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Sending security setup file
                    ' The security setup resend has its result ignored like the cases above, so
                    ' this branch always ends with the Function returning False.
                    SendSecuritySetup(Controller)

                Case enumCommandName.SendDeadbandCoils
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_725"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'sending deadband coils setup file
                    ' SendDeadbandCoils takes only the controller; any program data it needs is
                    ' read from the controller by that routine.
                    SendDeadbandCoils(Controller)

                Case enumCommandName.SendCalendar
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_726"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'sending calendar file
                    ' The calendar resend is fire-and-forget in this branch. A failure inside
                    ' SendCalendar that does not throw leaves no trace here.
                    SendCalendar(Controller)

                Case enumCommandName.SendAnalogCalibration
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_727"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'sending analog calibration file
                    ' Analog calibration is sent for the whole controller, unlike the
                    ' SendCalibrate cases, which pass a single program.
                    SendAnalogCalibration(Controller)

                Case enumCommandName.SendShedSetup
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_728"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'sending shed setup file
                    ' The shed setup resend is the last single-routine case whose result is not
                    ' checked.
                    SendShedSetup(Controller)

                Case enumCommandName.SendConditionsV2Program1
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_729"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'sending general setpoints
                    ' The ProgramsList index is the program number minus one: Program1 reads index
                    ' 0 and Program6 reads index 5. If the list is too short, or the entry is not
                    ' an ACCProgram, the exception is thrown here and ends up in the Catch.
                    SendProgram(Controller, CType(Controller.ProgramsList(0), ACCProgram))

                Case enumCommandName.SendConditionsV2Program2
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_730"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' Program2 reads index 1, so the list needs at least two entries.
                    SendProgram(Controller, CType(Controller.ProgramsList(1), ACCProgram))

                Case enumCommandName.SendConditionsV2Program3
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_731"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' Program3 reads index 2.
                    SendProgram(Controller, CType(Controller.ProgramsList(2), ACCProgram))

                Case enumCommandName.SendConditionsV2Program4
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_732"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' Program4 reads index 3.
                    SendProgram(Controller, CType(Controller.ProgramsList(3), ACCProgram))

                Case enumCommandName.SendConditionsV2Program5
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_733"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' Program5 reads index 4.
                    SendProgram(Controller, CType(Controller.ProgramsList(4), ACCProgram))

                Case enumCommandName.SendConditionsV2Program6
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_734"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' Program6 reads index 5, which needs at least six entries in ProgramsList.
                    SendProgram(Controller, CType(Controller.ProgramsList(5), ACCProgram))

                ' From here to the end, every case has the same shape. It reports, then calls the
                ' routine. On True it posts SYNC_COMMAND_736 as CommStarted, clears this command's
                ' failure entry and returns True. On False it posts SYNC_COMMAND_737 as
                ' CommFailuresExist and returns False.
                Case enumCommandName.SendCommand
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_735"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False)
                    ' The retry is judged only by the Boolean that SendCommand returns.
                    If SendCommand(Controller) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        ' Remove is called with this branch's own command name, so a later pass
                        ' over CommandFailures will not pick it up again. If the call above threw,
                        ' this line is skipped and the entry stays.
                        Controller.CommandFailures.Remove(enumCommandName.SendCommand)
                        Return True
                    Else
                        ' CommFailuresExist tells the GUI that failures remain. The entry is still
                        ' in CommandFailures because nothing was removed on this path.
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False) 'Failed to retrieve command
                        Return False
                    End If

                Case enumCommandName.SendConditionsV2
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_738"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending Conditions file
                    ' This is the same SendConditions routine as in the SendConditions case, but
                    ' with False as a second argument and its result checked.
                    If SendConditions(Controller, False) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        ' Only the SendConditionsV2 entry is removed. A separate SendConditions
                        ' entry, if one is listed, is left in place.
                        Controller.CommandFailures.Remove(enumCommandName.SendConditionsV2)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                Case enumCommandName.SendNetSelV2
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_739"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending seltones Version 2
                    ' This is the same routine as in the SendNetSel case, called with False as a
                    ' second argument.
                    If SendNetselTones(Controller, False) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendNetSelV2)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' The calibration cases pass one program and no controller. Each case uses its own
                ' fixed index: SendCalibrate 0, SendCalibrateV2 1, SendCalibrateV4 2,
                ' SendCalibrateV5 3, SendCalibrateV6 4, SendCalibrateV7 5.
                Case enumCommandName.SendCalibrate
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_740"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    ' Index 0 is the first program, the same one SendConditionsV2Program1 sends.
                    If SendCalibration(CType(Controller.ProgramsList(0), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrate)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                Case enumCommandName.SendCalibrateV2
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_741"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    ' Index 1 is the second program in ProgramsList.
                    If SendCalibration(CType(Controller.ProgramsList(1), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrateV2)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                Case enumCommandName.SendCalibrateV4
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_742"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    ' SendCalibrateV4 reads index 2, the third program.
                    If SendCalibration(CType(Controller.ProgramsList(2), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrateV4)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                Case enumCommandName.SendCalibrateV5
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_743"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    ' SendCalibrateV5 reads index 3, the fourth program.
                    If SendCalibration(CType(Controller.ProgramsList(3), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrateV5)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                Case enumCommandName.SendCalibrateV6
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_744"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    ' SendCalibrateV6 reads index 4, the fifth program.
                    If SendCalibration(CType(Controller.ProgramsList(4), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrateV6)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If
                ' SendCalibrateV7 reads index 5, so ProgramsList must hold at least six ACCProgram
                ' entries, or the Catch handles the out-of-range access.
                Case enumCommandName.SendCalibrateV7
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_745"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending air flow calibration
                    If SendCalibration(CType(Controller.ProgramsList(5), ACCProgram)) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendCalibrateV7)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' This is the only case here that calls SendSeasonFinal. Its success clears just
                ' the SendSeasonFinal entry.
                Case enumCommandName.SendSeasonFinal
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_746"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'last call to the controller
                    If SendSeasonFinal(Controller) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendSeasonFinal)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' RequestSeasonFinal is also called by the next two cases. Each of them removes
                ' only its own command name on success.
                Case enumCommandName.RequestSeasonFinal

                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_747"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'Resending season final file
                    ' On success only the RequestSeasonFinal entry is cleared, even though two
                    ' more command names use the same routine.
                    If RequestSeasonFinal(Controller) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.RequestSeasonFinal)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' This calls RequestSeasonFinal, like the case above, but clears the
                ' SendSeasonFinalCom entry when the call returns True.
                Case enumCommandName.SendSeasonFinalCom
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_748"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'last call to the controller
                    ' If this call succeeds, any separate RequestSeasonFinal entry in
                    ' CommandFailures stays until that entry is retried on its own.
                    If RequestSeasonFinal(Controller) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.SendSeasonFinalCom)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' RequestCurrentConfig is retried with the same RequestSeasonFinal routine and
                ' clears only its own entry.
                Case enumCommandName.RequestCurrentConfig
                    UpdateGUI(I18n.GetString("SYNC_RETRYIN_749"), CommMSGType_e.CommRunInfo, Controller.Site, Controller, False) 'last call to the controller
                    ' The result reported here is whatever RequestSeasonFinal returns for this
                    ' controller.
                    If RequestSeasonFinal(Controller) = True Then
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_736"), CommMSGType_e.CommStarted, Controller.Site, Controller, False) 'Success!")
                        Controller.CommandFailures.Remove(enumCommandName.RequestCurrentConfig)
                        Return True
                    Else
                        UpdateGUI(I18n.GetString("SYNC_COMMAND_737"), CommMSGType_e.CommFailuresExist, Controller.Site, Controller, False)
                        Return False
                    End If

                ' Any other command name does nothing. The Function returns False by default, and
                ' the entry stays in CommandFailures.
                Case Else 'Unknown command, no need to act on here.
            End Select

        Catch ex As Exception
            ' The exception is handed to the shared handler and nothing follows it, so the
            ' Function returns False. Any CommandFailures removal that would have come after the
            ' call that threw does not happen.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function
#End Region

#End Region

End Class
