' Reads configuration from an ACC controller one item at a time through CommServer, and records a
' day's flow total in the database. Most Setup methods follow the same sequence: take the
' controller's RetrievedController, clear the matching RAW_ collection, and call a CommServer Get
' method with the controller address. On success they store the raw structure, hand it to a
' Resolve/Apply/Process routine that fills the retrieved object, post an information message,
' reset the timeout counter and clear that command's failure. On failure they return False at once
' if ComCancelled is set; otherwise they post an error and usually call SetTimeoutToFailure.
' Exceptions go to mUnknownExceptionHandler, and the function then returns its default value:
' False, or Nothing for QueryFlowData.
Option Strict Off
Option Explicit On

Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports GenericCommManager.mdlAlarms
Imports GenericCommManager.mdlACCStructure
Imports GenericCommManager.mdlDeclarations
Imports DraraRen
Imports L337Toolkit


Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer




#Region " Point-by-Point retrieval "
    ''' <summary>
    ''' Turns the per-minute flow array for one day into flow points and sums them. It then replaces
    ''' that controller's ACCFlowTotals row for the day. For example, if FlowDate is today and it is
    ''' now 10:30:30, indexes 0 to 630 pass the time test (630 is 10:30:00), giving 631 points and
    ''' an incomplete row.
    ''' </summary>
    Private Function QueryFlowData(ByVal acc_ctrlr As IMSCore.CoreFramework.ACCController, ByVal fdat As AccServerCore.AccCoreFramework.structFlowDataPoints) As ControllerEmulation.SharedLib.ACCFlowDataPoints

        Try
            Dim fdp As New ControllerEmulation.SharedLib.ACCFlowDataPoints
            Dim tmpPt As ControllerEmulation.SharedLib.FlowPoint
            Dim i As Integer
            ' Now is read once, so every minute is compared against the same instant rather than a
            ' clock that moves during the loop.
            Dim Curr As Date = Now  'Let's determine whether this is current or past time
            Dim acc_flowsum As Single = 0
            'ors the flow data points
            For i = 0 To fdat.FlowPoints.Length - 1
                With tmpPt
                    .Flow = fdat.FlowPoints(i)
                    ' MinuteVal is the array index, which the time test below treats as minutes
                    ' after midnight of FlowDate.
                    .MinuteVal = i

                    'make sure the time is past current time
                    If fdat.FlowDate.Date.AddMinutes(i) < Curr Then
                        fdp.Add(tmpPt)
                        acc_flowsum += .Flow
                    End If

                End With
            Next

            'Save my retrieval
            Using cn_conn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                If cn_conn.State <> ConnectionState.Open Then
                    cn_conn.Open()
                End If
                ' Deleting first makes a repeated retrieval for the same controller and day
                ' overwrite the earlier total instead of adding a second row.
                Dim cmd_Command As String = "Delete from ACCFlowTotals where controllerid = @ControllerID And CommDate = @CommDate"
                Using cmd_ACCFlowTotals As New SqlClient.SqlCommand(cmd_Command, cn_conn)
                    cmd_ACCFlowTotals.Parameters.AddWithValue("@ControllerID", acc_ctrlr.ControllerID)
                    ' The date is sent as a string in the sortable format. The insert below
                    ' formats it the same way, so the delete matches what a previous insert wrote.
                    cmd_ACCFlowTotals.Parameters.AddWithValue("@CommDate", Format(fdat.FlowDate.Date, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString()))
                    cmd_ACCFlowTotals.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd_ACCFlowTotals.ExecuteNonQuery()
                End Using

                Dim CtrlId As Integer = acc_ctrlr.ControllerID
                ' CInt rounds the Single sum to the nearest integer, with halves going to the even
                ' value (12.5 becomes 12). A sum beyond Integer range throws, and the Catch
                ' handles it.
                Dim TotFlow As Integer = CInt(acc_flowsum)
                Dim dtCommDate As Date = fdat.FlowDate.Date
                Dim strCommDate As String = Format(dtCommDate, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString())
                Dim iscomplete As Boolean = False
                ' 1440 is the number of minutes in a day. The row is complete only when the array
                ' has at least that many entries and all of them lie in the past.
                If fdp.Count >= 1440 Then
                    iscomplete = True
                End If
                Dim acc_Command As String = ""
                If iscomplete Then
                    ' ReportType is always written as 0. IsComplete is 1 or 0, built into the SQL
                    ' text instead of being passed as a parameter.
                    acc_Command = "Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate," & 0 & "," & 1 & ") "
                Else
                    acc_Command = "Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate," & 0 & "," & 0 & ") "
                End If

                ' The connection was opened above, so this check only reopens it if something has
                ' closed it in between.
                If cn_conn.State <> ConnectionState.Open Then
                    cn_conn.Open()
                End If

                Using cmd_ACCFlowTotals As New SqlClient.SqlCommand(acc_Command, cn_conn)
                    cmd_ACCFlowTotals.Parameters.AddWithValue("@ControllerID", CtrlId)
                    cmd_ACCFlowTotals.Parameters.AddWithValue("@TotalFlow", TotFlow)
                    cmd_ACCFlowTotals.Parameters.AddWithValue("@CommDate", strCommDate)
                    cmd_ACCFlowTotals.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd_ACCFlowTotals.ExecuteNonQuery()
                End Using
            End Using 'end using
            ' RetrievalDate keeps the full FlowDate, time included, while the database row uses
            ' only its date part.
            fdp.RetrievalDate = fdat.FlowDate
            Return fdp
        Catch ex As Exception
            ' After the handler runs, the function falls through and returns Nothing, so callers
            ' get no points for this day.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region

#Region " Synchronous ACC functions "

    ''' <summary>
    ''' Uploads/Setups the ACC Contact information.
    ''' </summary>
    Private Function SetupACCContactInfo(ByVal acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved, ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Unlike the other Setup methods, this one receives the retrieved object as a parameter
        ' instead of reading acc_contr.RetrievedController, and it does not check it for Nothing.
        Try
            Dim ControllerAddress As Integer = acc_contr.ControllerAddress
            Dim acc_curInfo As New AccServerCore.AccCoreFramework.structContactInformation

            ' The raw list is cleared before the request, so a failed or cancelled read leaves it
            ' empty rather than holding stale data.
            acc_objRet.RAW_ContactInfo.Clear()
            If CommServer.GetContactInformation(CShort(ControllerAddress), acc_curInfo, Nothing) = True Then

                'verify comm on the CA2004
                acc_objRet.ContactInfo(0) = acc_curInfo.Line1
                acc_objRet.ContactInfo(1) = acc_curInfo.Line2
                acc_objRet.ContactInfo(2) = acc_curInfo.Line3
                acc_objRet.ContactInfo(3) = acc_curInfo.Line4

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_500"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                ' The raw structure is stored after its lines have been copied, keeping both forms
                ' of the same reply.
                acc_objRet.RAW_ContactInfo.Add(acc_curInfo)

                ' These two calls undo what SetTimeoutToFailure and a recorded command failure
                ' mark on the failure path of this and the other Setup methods.
                ResetTimeoutCounter(acc_contr)
                ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_CONTACT)
                Return True

            Else

                ' On cancellation the function returns without posting an error or calling
                ' SetTimeoutToFailure.
                If ComCancelled = True Then Return False

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_501"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                SetTimeoutToFailure(acc_contr)
                Return False

            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sets a program's name .
    ''' </summary>
    Private Function SetupACCProgramNames(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Sends one request per entry in ProgramsList, each asking for a single name. It keeps
        ' going after a failure so the other names are still read, but it returns False if any
        ' request failed. An empty ProgramsList skips the If and returns False by default.
        Dim ProgramNames As AccServerCore.AccCoreFramework.structProgramNames
        ' A one-element array is reused for every request. ProgramNames.ProgNames points at it,
        ' and only element 0 is read back.
        Dim tmpProgName(0) As AccServerCore.AccCoreFramework.structProgName
        Try
            Dim i As Integer
            Dim allRetrieved As Boolean = True
            Dim ContAddr As Integer
            If acc_contr.RetrievedController Is Nothing Then Return False
            Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController

            acc_objRet.RAW_ProgramNames.Clear()
            ContAddr = acc_contr.ControllerAddress

            If acc_contr.ProgramsList.Count > 0 Then
                For i = 0 To acc_contr.ProgramsList.Count - 1
                    Dim templist As IMSCore.CoreFramework.ACCProgram = acc_contr.ProgramsList(i)
                    ' The controller is asked for a zero-based program number. For example,
                    ' ProgramIndex 3 sends ProgNo 2, and the name is written to ProgramsList(2) of
                    ' the retrieved object.
                    tmpProgName(0).ProgNo = templist.ProgramIndex - 1
                    ProgramNames.ProgNames = tmpProgName

                    ' Cancellation is checked before each request, so a cancel part-way through
                    ' leaves RAW_ProgramNames holding only the names already read.
                    If ComCancelled = True Then Return False

                    If CommServer.GetProgramNames(CShort(ContAddr), ProgramNames) = True Then
                        acc_objRet.RAW_ProgramNames.Add(ProgramNames.ProgNames(0))
                        UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_502"), [templist].ProgramLetter, IMSCore.IMMSTools.GetFormattedControllerName(acc_contr, False)), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                        ' A missing name is stored as an empty string; any other name is trimmed
                        ' of surrounding spaces.
                        If ProgramNames.ProgNames(0).ProgName IsNot Nothing Then
                            acc_objRet.ProgramsList(templist.ProgramIndex - 1).ProgramName = Trim(ProgramNames.ProgNames(0).ProgName)
                        Else
                            acc_objRet.ProgramsList(templist.ProgramIndex - 1).ProgramName = ""
                        End If
                        ResetTimeoutCounter(acc_contr)
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_PROGNAME)

                    Else

                        If ComCancelled = True Then Return False

                        allRetrieved = False
                        ' The same SYNC_RETRIEV_502 text is used as on success; only the message
                        ' type marks it as an error.
                        UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_502"), [templist].ProgramLetter, IMSCore.IMMSTools.GetFormattedControllerName(acc_contr, False)), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                        SetTimeoutToFailure(acc_contr)
                    End If
                Next
                If Not allRetrieved Then Return False
                Return True
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sets a controller's station parameters
    ''' </summary>
    Private Function SetupACCTXStationParameters(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean

        ' The station count comes from ControllerGlobals cast to structEventModeGlobals. That
        ' cast, and the Nothing check, happen before the Try, so an exception there reaches the
        ' caller rather than the handler.
        Dim StationParam As AccServerCore.AccCoreFramework.structStationParameters
        Dim globals As AccServerCore.AccCoreFramework.structEventModeGlobals
        With globals
            Dim myGlobals As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
            If myGlobals Is Nothing Then Return False
            Dim ARACnt As Integer = CType(acc_contr.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).NumberOfStations

            myGlobals.RAW_StationParameters.Clear()
            Try

                ' SetupACCStationParameters does the controller read for ARACnt stations. Its True
                ' result is what allows StationParam to be stored and resolved into the retrieved
                ' object.
                If SetupACCStationParameters(myGlobals, StationParam, ARACnt) = True Then
                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_503"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                    myGlobals.RAW_StationParameters.Add(StationParam)
                    ' ResolveStations receives the same station count, so the raw data and the
                    ' resolved stations cover the same range.
                    ResolveStations(myGlobals, StationParam, ARACnt)

                    ResetTimeoutCounter(acc_contr)
                    ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_STATSPCEL)

                    Return True
                Else

                    If ComCancelled = True Then Return False

                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_504"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                    SetTimeoutToFailure(acc_contr)
                    Return False
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try
        End With
    End Function

    ''' <summary>
    ''' Reads the SSG parameter block, stores it raw and passes it to ResolveSSGs. The Nothing check
    ''' comes after the address is read but before anything is cleared.
    ''' </summary>
    Private Function SetupACCSSGParameters(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean

        Dim SSGParam As AccServerCore.AccCoreFramework.structSSGParameters
        Dim ControllerAddress As Integer
        Dim retrievedcontroller As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        With SSGParam
            ControllerAddress = acc_contr.ControllerAddress
            If retrievedcontroller Is Nothing Then Return False
            retrievedcontroller.RAW_SSGParameters.Clear()
            Try
                ' The Count field is filled in on the structure that is sent, so the request
                ' carries this value to GetSSGParameters.
                SSGParam.Count = 20
                If CommServer.GetSSGParameters(CShort(ControllerAddress), SSGParam) = True Then

                    retrievedcontroller.RAW_SSGParameters.Add(SSGParam)

                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_505"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)
                    ResolveSSGs(retrievedcontroller, SSGParam)

                    ResetTimeoutCounter(acc_contr)
                    ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_SSG)
                    Return True
                Else

                    If ComCancelled = True Then Return False

                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_506"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                    SetTimeoutToFailure(acc_contr)
                    Return False
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try
        End With
    End Function

    'This function retrieves MV flag, PMV flag, PMV Startup station
    Private Function SetupACCMasterValveSetting(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean

        ' Reads the pump and master valve operation block and resolves it with
        ' ResolveControllerPMV, following the common success path.
        Dim PMVOperation As AccServerCore.AccCoreFramework.structPMVOperation
        Dim ControllerAddress As Integer
        Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        With PMVOperation

            ControllerAddress = acc_contr.ControllerAddress
            If acc_objRet Is Nothing Then Return False
            acc_objRet.RAW_PMVOperation.Clear()
            Try

                If CommServer.GetPumpMasterValve(CShort(ControllerAddress), PMVOperation) = True Then
                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_507"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                    acc_objRet.RAW_PMVOperation.Add(PMVOperation)
                    ResolveControllerPMV(acc_objRet, PMVOperation)

                    ResetTimeoutCounter(acc_contr)
                    ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_PMV)
                    Return True
                Else

                    ' A failed read here posts an error but does not call SetTimeoutToFailure, so
                    ' the controller's timeout state is left as it was.
                    If ComCancelled = True Then Return False

                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_508"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                    Return False
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try
        End With
    End Function

    'This function retrieves  Start Controller Time Settings
    Private Function SetupStartControllerTimeSettings(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Reads the controller start-time options, then stores and resolves them. A Nothing
        ' retrieved object returns False before the raw list is cleared.
        Dim StartTime As AccServerCore.AccCoreFramework.structControllerStartTimeOptions
        Dim ControllerAddress As Integer
        Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        ControllerAddress = acc_contr.ControllerAddress

        If acc_objRet Is Nothing Then Return False
        acc_objRet.RAW_StartTimeOptions.Clear()

        Try
            If CommServer.GetControllerStartTimeOptions(CShort(ControllerAddress), StartTime) = True Then
                UpdateGUI(I18n.GetString("SYNC_RETRIEV_509"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                acc_objRet.RAW_StartTimeOptions.Add(StartTime)

                ' Resolving runs after the raw copy has been stored, so both are present even if
                ' resolving throws.
                ResolveControllerStartTimeOptions(acc_objRet, StartTime)

                ResetTimeoutCounter(acc_contr)
                ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_VARSTARTTM)
                Return True
            Else

                If ComCancelled = True Then Return False

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_510"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                SetTimeoutToFailure(acc_contr)
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'This function retrieves  Flow Sensor Settings
    Private Function SetupControllerFlowSensorSettings(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Reads the flow sensor settings and resolves them with ResolveControllerFlowSensor, using
        ' the common success and failure pattern.
        Dim FlowSensor As AccServerCore.AccCoreFramework.structControllerFlowSensor
        Dim ControllerAddress As Integer
        Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        ControllerAddress = acc_contr.ControllerAddress

        If acc_objRet Is Nothing Then Return False
        acc_objRet.RAW_FlowSensor.Clear()

        Try

            If CommServer.GetControllerFlowSensor(CShort(ControllerAddress), FlowSensor) = True Then

                acc_objRet.RAW_FlowSensor.Add(FlowSensor)

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_511"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)

                ResolveControllerFlowSensor(acc_objRet, FlowSensor)

                ResetTimeoutCounter(acc_contr)
                ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_FLOWSENS)
                Return True

            Else

                If ComCancelled = True Then Return False

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_512"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                SetTimeoutToFailure(acc_contr)
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'This function retrieves  Sensor Configuration
    Private Function SetupControllerSensorConfiguration(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Reads the sensor configuration, stores it raw and applies it to the retrieved object
        ' with ApplySensorConfiguration.
        Dim SensorConfig As AccServerCore.AccCoreFramework.structControllerSensorConfiguration
        Dim ControllerAddress As Integer
        Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        ControllerAddress = acc_contr.ControllerAddress

        If acc_objRet Is Nothing Then Return False
        acc_objRet.RAW_SensorConfiguration.Clear()

        Try

            If CommServer.GetControllerSensorConfiguration(CShort(ControllerAddress), SensorConfig) = True Then

                acc_objRet.RAW_SensorConfiguration.Add(SensorConfig)

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_513"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)
                ApplySensorConfiguration(acc_objRet, SensorConfig)

                ResetTimeoutCounter(acc_contr)
                ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_SENSORCFG)
                Return True

            Else

                If ComCancelled = True Then Return False

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_514"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                SetTimeoutToFailure(acc_contr)
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'This function retrieves  Sensor Operation
    Private Function SetupControllerSensorOperation(ByVal acc_contr As IMSCore.CoreFramework.ACCController) As Boolean
        ' Reads the sensor operation block and passes it to ResolveSensorResponses after storing
        ' the raw copy.
        Dim SensorOperation As AccServerCore.AccCoreFramework.structSensorOperation
        Dim ControllerAddress As Integer
        Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
        ControllerAddress = acc_contr.ControllerAddress

        If acc_objRet Is Nothing Then Return False
        acc_objRet.RAW_SensorOperation.Clear()

        Try

            If CommServer.GetControllerSensorOperation(CShort(ControllerAddress), SensorOperation) = True Then

                acc_objRet.RAW_SensorOperation.Add(SensorOperation)

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_515"), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)
                ResolveSensorResponses(acc_objRet, SensorOperation)

                ResetTimeoutCounter(acc_contr)
                ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_RET_SENSOROP)
                Return True

            Else

                If ComCancelled = True Then Return False

                UpdateGUI(I18n.GetString("SYNC_RETRIEV_516"), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                SetTimeoutToFailure(acc_contr)
                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'This function retrieves Controller Program in Fixed Cycle times mode
    Private Function SetupACCProgramFixedCycle(ByVal acc_contr As IMSCore.CoreFramework.ACCController, ByVal acc_prog As IMSCore.CoreFramework.ACCProgram) As Boolean

        ' Reads one fixed-cycle program, making up to three requests. The request sends
        ' ProgramIndex itself, while progNo (ProgramIndex - 1) picks which command failure to
        ' clear. For example, ProgramIndex 2 sends ProgramNo 2 and clears CMD_ACC_GETPRGB.
        Try
            Dim acc_objRet As IMSCore.CoreFramework.ACCControllerRetrieved = acc_contr.RetrievedController
            Dim ControllerAddress As Integer = acc_contr.ControllerAddress
            If acc_objRet Is Nothing Then Return False

            Dim param As New AccServerCore.AccCoreFramework.structFCPProgram(0)
            Dim currAttempt As Integer

            ' Ten start-time slots, indexes 0 to 9, are allocated on the structure before it is
            ' sent.
            param.ProgramStarts = New AccServerCore.AccCoreFramework.FCPStartTime(9) {}
            param.ProgramNo = CShort(acc_prog.ProgramIndex)
            Dim progNo As Integer = acc_prog.ProgramIndex - 1
            'Delete any prev entries from the retrieval 
            If acc_objRet.RAW_FCPPrograms.Count > 0 Then
                ' Walking backwards means removing an entry does not shift the positions of
                ' entries not yet visited.
                For i As Integer = acc_objRet.RAW_FCPPrograms.Count - 1 To 0 Step -1
                    Dim templist As AccServerCore.AccCoreFramework.structFCPProgram = acc_objRet.RAW_FCPPrograms(i)
                    ' Stored entries carry the ProgramIndex the request below sends, as
                    ' GetFCPProgram gives it back. Keep both sides consistent when changing
                    ' either.
                    If templist.ProgramNo = acc_prog.ProgramIndex Then
                        acc_objRet.RAW_FCPPrograms.Remove(templist)
                    End If
                Next
            End If
' currAttempt starts at 0. After the first and second failures it is 0 and then 1, both below 2,
' so the request is sent again after a delay of 1000. After the third failure it is 2, the error
' is posted, and the method returns False.
retry:
            If CommServer.GetFCPProgram(CShort(ControllerAddress), param) = True Then

                ' The matching entries were removed above, so this add leaves one entry for this
                ' program number from the current read.
                acc_objRet.RAW_FCPPrograms.Add(param)

                UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_517"), acc_prog.ProgramLetter), CommMSGType_e.Information, acc_contr.Site, acc_contr, False)
                ' ProcessPrograms turns the raw program into the retrieved object's program data.
                ProcessPrograms(acc_objRet, param)

                ResetTimeoutCounter(acc_contr)
                'performance tag
                Select Case progNo

                    Case 0
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGA)
                    Case 1
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGB)
                    Case 2
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGC)
                    Case 3
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGD)
                    Case 4
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGE)
                    Case 5
                        ClearCommandFailure(acc_contr, enumCommandName.CMD_ACC_GETPRGF)

                End Select
                Return True
            Else

                If ComCancelled = True Then Return False

                ' Disposal is checked before each retry, so a disposed manager stops instead of
                ' waiting and resending.
                If Disposed() Then Return False

                If (currAttempt < 2) Then

                    mdlShared.delay_ms(1000)
                    currAttempt += 1
                    GoTo retry
                Else
                    UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_518"), acc_prog.ProgramLetter), CommMSGType_e.Err, acc_contr.Site, acc_contr, False)
                    ' SetTimeoutToFailure runs only after the last attempt, not after the retried
                    ' failures.
                    SetTimeoutToFailure(acc_contr)
                End If

                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region

End Class
