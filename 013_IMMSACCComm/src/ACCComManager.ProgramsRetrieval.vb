' Retrieves every program listed for one controller through the communication server and stores
' the raw results on the controller's retrieved record, reporting each outcome to the GUI. For
' each list entry it builds a fresh program structure and requests it. On success it appends the
' structure to RAW_FCPPrograms, hands it to ProcessPrograms, resets the timeout counter and clears
' the matching command failure. A program that keeps failing is reported as failed and marks a
' timeout failure, but the loop continues with the next program. Cancellation or a communication
' error stops the whole retrieval at once.
Option Explicit On

Imports GenericCommManager.mdlDeclarations
Imports AccServerCore.AccCoreFramework
Imports AccServerCore.AccCoreFramework.AccCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports ControllerEmulation
Imports DraraRen
Imports GenericCommManager.Constants
Imports GenericCommManager.DbOperation

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer




    ''' <summary>
    ''' This function retrieves all of the programs for a given controller.  Each program is retried
    ''' a limited number of times before it is logged as failed.
    ''' </summary>
    ''' <returns>
    ''' True if all of the programs are retrieved correctly from the controller.
    ''' False if there is a timeout or user interruption error.
    ''' </returns>
    Private Function RetrieveAllPrograms(ByVal Controller As IMSCore.CoreFramework.ACCController) As Boolean
        Try
            Dim RetryCount As Integer
            Dim ACCCntrl As IMSCore.CoreFramework.ACCControllerRetrieved
            Dim ProgramNumber As Integer
            Dim Prog As IMSCore.CoreFramework.ACCProgram

            Dim FCPProgram As AccServerCore.AccCoreFramework.structFCPProgram

            Dim AllProgramsRetrieved As Boolean = True

            ACCCntrl = Controller.RetrievedController

            Dim PA As Integer = Controller.ControllerAddress

            If ACCCntrl Is Nothing Then
                Return False
            End If

            FCPProgram.ProgramStarts = New AccServerCore.AccCoreFramework.FCPStartTime(9) {}
            ' Clearing first means the list holds only programs fetched in this pass, and programs
            ' that failed are simply absent from it.
            ACCCntrl.RAW_FCPPrograms.Clear()

            ' With no programs the function returns True, after
            ' RAW_FCPPrograms has already been cleared.
            If Controller.ProgramsList.Count = 0 Then Return True
            For ProgramNumber = 0 To Controller.ProgramsList.Count - 1
                Prog = Controller.ProgramsList.Item(ProgramNumber)
                ' Each program gets a fresh structure and its own start-time array; the bound 9
                ' gives ten slots, indices 0 to 9.
                FCPProgram = New AccServerCore.AccCoreFramework.structFCPProgram(0)
                FCPProgram.ProgramStarts = New AccServerCore.AccCoreFramework.FCPStartTime(9) {}
                FCPProgram.ProgramNo = Prog.ProgramIndex

                RetryCount = 0

                ' RetryCount goes 0, 1, 2, so a program gets three attempts with a one-second wait
                ' between them, about two seconds of waiting before it is given up.
                While True
                    Dim CommErr As CommErrors = 0
                    If CommServer.GetFCPProgram(PA, FCPProgram, CommErr) Then
                        ACCCntrl.RAW_FCPPrograms.Add(FCPProgram)
                        UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_517"), Prog.ProgramLetter), CommMSGType_e.Successful, Controller.Site, Controller, False)

                        ProcessPrograms(ACCCntrl, FCPProgram)
                        ResetTimeoutCounter(Controller)
                        ' Only list positions 0 to 5 have a matching command-failure entry, so
                        ' later positions clear nothing here.
                        Select Case ProgramNumber
                            Case 0
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataA)
                            Case 1
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataB)
                            Case 2
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataC)
                            Case 3
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataD)
                            Case 4
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataE)
                            Case 5
                                ClearCommandFailure(Controller, enumCommandName.enumCmdDDSDataF)
                        End Select
                        ' Leaves the retry loop and skips the failure handling below it.
                        Continue For
                    End If
                    ' These checks run after every failed attempt and abort the remaining programs
                    ' without reporting the current one as failed.
                    If ComCancelled Then
                        Return False
                    End If
                    If CommErrorOccurred() Then
                        Return False
                    End If

                    If RetryCount >= 2 Then Exit While
                    delay_ms(1000)
                    RetryCount = RetryCount + 1
                End While
                ' Reached only after the third failed attempt; it forces a False result while the
                ' loop moves on.
                AllProgramsRetrieved = False
                UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_518"), Prog.ProgramLetter), CommMSGType_e.Failed, Controller.Site, Controller, False)
                SetTimeoutToFailure(Controller)
            Next

            If AllProgramsRetrieved Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' After the handler runs, the function reaches its end without a Return, so it yields
            ' the Boolean default False.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

End Class
