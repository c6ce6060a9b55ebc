' Reads data from ACC controllers (global settings, a custom manual, station parameters and daily
' flow detail) and reports each step to listeners through events. Most read methods follow the
' same order: check the controller address or command data, get the firmware version, ask
' CommServer for the data, store it on the controller or the command, then post a result. The
' three UpdateGUI overloads are the reporting path. One posts a failure item and records it in the
' parent's last report, one posts a result followed by a Stop marker, and one builds the
' commentary item that the other two and the readers use. The version structure and the
' flow-detail alarm and log fields are class-level state shared between these reads.
Imports GenericCommManager
Imports L337Toolkit
Imports IMSCore
Imports IMSCore.Extensions
Imports GenericCommManager.mdlDeclarations
Imports System.Text
Imports DraraRen
Imports ControllerEmulation

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer


    ''' <summary>
    ''' Mode alarm data for the flow-detail read, filled by ReadModeAlarmsViaSerialOrTCP at the end
    ''' of RetrieveFlowDetail together with the three log arrays below.
    ''' </summary>
    Private _flowDetailModeAlarms As AccServerCore.AccCoreFramework.structModeAlarms
    Private _flowDetailAlarmLogs() As AccServerCore.AccCoreFramework.structAlarmEventLog
    Private _flowDetailStationLogs() As AccServerCore.AccCoreFramework.structStationEventLog
    Private _flowDetailSystemLogs() As AccServerCore.AccCoreFramework.structSystemEventLog

    ''' <summary>
    ''' Version structure shared by RetrieveCustomManual and RetrieveFlowDetail; both pass it to
    ''' GetControllerVersion, so each call works on the same field.
    ''' </summary>
    Private _controllerVersion As AccServerCore.AccCoreFramework.structVersion




    ''' <summary>
    ''' Connects, syncs the version and loads globals for the controller whose address is in
    ''' CmdData. Any step that fails gives Failure, and the Finally block disconnects on every path,
    ''' including when the connect itself failed.
    ''' </summary>
    Private Function ConnectAndLoadGlobals(ByVal command As GenericCommManager.mdlDeclarations.CommAction) As GenericCommManager.mdlDeclarations.CommActionResult_e
        Dim version As AccServerCore.AccCoreFramework.structVersion
        ' Receives the version from SyncVersion; it is local and is dropped when the function
        ' ends.
        version = Nothing

        Dim settings As PortSettings
        settings = command.PortSettings

        Try
            ' verify this to be specified
            '
            If command.CmdData Is Nothing Then
                Return CommActionResult_e.Failure
            End If

            ' CmdData is late bound, so the comparison with zero runs before IsNumeric. A value
            ' that can't be compared raises an exception, and the catch turns it into Failure,
            ' just as a zero or negative address does.
            If Not (command.CmdData > 0) Then
                Return CommActionResult_e.Failure
            End If

            If Not IsNumeric(command.CmdData) Then
                Return CommActionResult_e.Failure
            End If

            Dim address As Integer
            ' For example, a CmdData of "12" passes all three checks and becomes address 12.
            address = CType(command.CmdData, Integer)

            If Not _connect(settings, False) Then
                Return CommActionResult_e.Failure
            End If

            ' The version has to be synced before LoadGlobals runs against the same open
            ' connection.
            If Not SyncVersion(address, version, True) Then
                Return CommActionResult_e.Failure
            End If

            If Not LoadGlobals(address, False) Then
                Return CommActionResult_e.Failure
            End If

            Return CommActionResult_e.Success

        Catch castEx As InvalidCastException
            Return CommActionResult_e.Failure
        Catch ex As Exception
            Return CommActionResult_e.Failure
        Finally
            Disconnect(settings)
        End Try

    End Function


    ''' <summary>
    ''' Post both a start a stop result for monitoring and spooling results and errors
    ''' </summary>
    ''' <param name="action"></param>
    ''' <param name="devRef"></param>
    ''' <param name="site"></param>
    ''' <param name="controller"></param>
    ''' <param name="programRef"></param>
    ''' <param name="overrideMessage"></param>
    Private Sub UpdateGUI(ByVal action As GenericCommManager.mdlDeclarations.CommActionType_e, ByVal devRef As Object, ByVal site As IMSCore.CoreFramework.SiteBase, ByVal controller As IMSCore.CoreFramework.ControllerBase, Optional ByVal programRef As Object = Nothing, Optional ByVal overrideMessage As String = "")
        ' Builds a failure record from the action and its device. The record is raised as an event
        ' and also appended to Parent.LastCommReport, so the failure is both shown live and kept
        ' for the report.
        Dim commError As New GenericCommError
        Dim failedCommand As New CommAction

        Dim failureItem As CommFailureItem
        Try

            ' The failed count goes up before anything else, so it grows even if building the
            ' record later throws.
            IncrementFailedCount()

            failedCommand.Action = action
            failedCommand.DevRef = devRef

            If Not controller Is Nothing Then
                ' A controller with communication disabled replaces whatever action failed. The
                ' posted item then shows CommunicationDisabled with a localized message, and any
                ' overrideMessage from the caller is dropped.
                If Not controller.CommEnabled Then
                    action = CommActionType_e.CommunicationDisabled
                    overrideMessage = I18n.GetString("SYNC_COMMDIS_487")
                End If
            End If
            failedCommand.Action = action
            failedCommand.OverrideMessage = overrideMessage
            commError.TransmittedCommand = failedCommand

            ' Only the time of day is stored, as a long time string.
            commError.ErrorTime = Now.ToLongTimeString

            commError.RootCommand = RootCommand
            commError.ControllerRef = controller
            commError.SiteRef = site

            If Not programRef Is Nothing Then
                commError.ProgramRef = programRef
            End If

            failureItem = commError.AsCommFailureItem

            RaiseEvent PostCommFailureItem(Me, failureItem)
            Parent.LastCommReport.CommFailures.Add(failureItem)


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Post both results and errors
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="result"></param>
    ''' <param name="siteRef"></param>
    ''' <param name="controllerRef"></param>
    Private Sub UpdateGUI(ByVal message As String, ByVal result As CommActionResult_e, Optional ByVal siteRef As Object = Nothing, Optional ByVal controllerRef As Object = Nothing)
        ' Posts a final result line and then a Stop marker. When the communication was cancelled,
        ' only the Stop marker is posted.
        Dim controller As IMSCore.CoreFramework.ControllerBase
        Dim site As IMSCore.CoreFramework.SiteBase

        Try
            ' Arguments of the wrong type are ignored and left as Nothing, so the commentary item
            ' is posted without that site or controller.
            If TypeOf siteRef Is IMSCore.CoreFramework.SiteBase Then
                site = siteRef
            End If

            If TypeOf controllerRef Is IMSCore.CoreFramework.ControllerBase Then
                controller = controllerRef
            End If

            If Not ComCancelled Then
                ' Success maps to ResultSuccess; every other result value maps to ResultFailure.
                UpdateGUI(message, CType(IIf(result = CommActionResult_e.Success, CommMSGType_e.ResultSuccess, CommMSGType_e.ResultFailure), CommMSGType_e), site, controller, False)
            End If
            UpdateGUI("", CommMSGType_e.Stop, Nothing, Nothing, False)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Post a result or error for monitoring and spooling results and errors
    ''' 
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="msgType"></param>
    ''' <param name="site"></param>
    ''' <param name="controller"></param>
    ''' <param name="isDetail"></param>
    Private Sub UpdateGUI(ByVal message As String, ByVal msgType As GenericCommManager.mdlDeclarations.CommMSGType_e, Optional ByVal site As IMSCore.CoreFramework.SiteBase = Nothing, Optional ByVal controller As IMSCore.CoreFramework.ControllerBase = Nothing, Optional ByVal isDetail As Boolean = False)
        ' Builds one commentary item and raises it with the CommentaryMessage activity type.
        ' Missing site or controller values are replaced with placeholders instead of being
        ' rejected.
        Dim indent As Integer

        Dim item As CommListenerItem
        Dim siteName As String
        Dim controllerName As String

        Try

            ' A negative _commNumber is reset to zero here and then used as the indent, so the
            ' indent is never below zero.
            If _commNumber < 0 Then
                _commNumber = 0
            End If

            indent = _commNumber

            item = New CommListenerItem

            item.Message = message
            ' An empty message is posted as a single space, never as an empty string.
            If Len(item.Message) = 0 Then
                item.Message = " "
            End If

            item.CommMSGType = msgType

            item.SiteRef = site
            item.ControllerRef = controller

            If Not site Is Nothing Then
                siteName = site.FullName
            Else
                siteName = " "
            End If

            If Not controller Is Nothing Then
                ' If reading the controller's FullName throws, the error is swallowed and
                ' controllerName stays Nothing, while the ID is still filled in.
                Try
                    controllerName = controller.FullName
                Catch ex As Exception
                End Try
            Else
                controllerName = " "
            End If

            ' validate the sitebase device
            '
            If Not site Is Nothing Then
                item.SiteID = site.SiteID
                item.SiteName = site.FullName

            Else
                ' make a sitebase dummy
                item.SiteID = -1
                item.SiteName = siteName

            End If

            If Not controller Is Nothing Then
                item.ControllerID = controller.ControllerID
                item.ControllerName = controllerName

            Else
                item.ControllerID = -1
                item.ControllerName = controllerName
            End If

            item.Time = Now()

            item.Indent = indent

            RaiseEvent PostCommListenerItem(Me, item, CommServerActivityType_e.CommentaryMessage)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Return the ACC server connected to us
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property AccCommServer() As AccServerCore.ACCCommServer
        Get
            Return _accCommServer
        End Get
    End Property


    ''' <summary>
    ''' Records the failed command, then posts at most one warning that explains the likely cause.
    ''' The checks run in this order: OS port types, port number zero, modem problems, no
    ''' connection, and finally a plain port description. The first check that matches returns.
    ''' </summary>
    Private Sub LogActionResults(ByVal settings As PortSettings, ByVal command As CommAction, ByVal site As IMSCore.CoreFramework.SiteBase, ByVal controller As IMSCore.CoreFramework.ControllerBase)
        Try
            Dim invalidPort As Boolean


            UpdateGUI(command.Action, command.DevRef, site, controller, Nothing, "")

            ' For OS direct and OS comm ports, only a "could not" message with the port
            ' description is shown, and the later checks are skipped.
            If settings.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.OSDirectPort Or _
                    settings.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.OSCommPort Then
                UpdateGUI(I18n.GetString("SYNC_COULDNO_2345") & ": " & GetPortDescription(settings), CommMSGType_e.Warning, Nothing, Nothing)
                Return
            End If

            If settings.PortNumber = 0 Then
                invalidPort = True
            End If

            If invalidPort = True Then
                UpdateGUI(String.Format(I18n.GetString("SYNC_INVALID_488"), GetPortDescription(settings)), CommMSGType_e.Warning, Nothing, Nothing)
                Return
            End If


            If settings.IsModem Then

                ' The localized message uses site.FullName. With a Nothing site this throws, and
                ' the outer catch hands the exception to the handler.
                If settings.PhoneNumber.Length = 0 Then
                    UpdateGUI(String.Format(I18n.GetString("SYNC_PHONENU_489"), site.FullName), CommMSGType_e.Warning, Nothing, Nothing)
                    Return
                End If

                ' report modem result code
                '
                If Not settings.ErrorObject Is Nothing Then
                    If TypeOf settings.ErrorObject Is ModemResponses Then
                        Dim responseText As String
                        ' Removes "_e" from the response name, ignoring case. A name such as
                        ' Busy_e is posted as Busy.
                        responseText = Replace(settings.ErrorObject.ToString, "_e", "", 1, , CompareMethod.Text)
                        UpdateGUI(String.Format(I18n.GetString("SYNC_MODEMRE_490"), responseText), CommMSGType_e.Warning, Nothing, Nothing)
                        Return
                    Else
                        UpdateGUI(I18n.GetString("SYNC_PROBLEM_491"), CommMSGType_e.Warning, Nothing, Nothing)
                        Return
                    End If
                End If

                ' A modem with a phone number and no error object gets no warning beyond the
                ' failure item already posted.
                Return
            End If

            If settings.ConnectionType = DraraRen.GlobalUtility.CommConnectionType.NoConnection Then
                UpdateGUI(String.Format(I18n.GetString("SYNC_PROBLEM_492"), GetPortDescription(settings)), CommMSGType_e.Warning, Nothing, Nothing)
                Return
            Else
                ' Any other connection type reports only its port description as a warning.
                UpdateGUI(GetPortDescription(settings), CommMSGType_e.Warning, Nothing, Nothing)
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads station parameters for the controller's address into stationParams and returns
    ''' CommServer's result. If an exception occurs, the function returns the default False once the
    ''' handler has run.
    ''' </summary>
    Private Function ReadStationParameters(ByVal controller As IMSCore.CoreFramework.ACCController, ByRef stationParams As AccServerCore.AccCoreFramework.structStationParameters, ByVal count As Integer) As Boolean
        Dim ok As Boolean
        Try
            ok = True
            ' Count is set before the call so the request carries how many stations to read; for
            ' example, count 8 asks for 8.
            stationParams.Count = count
            If Not CommServer.GetStationParameters(controller.ControllerAddress, stationParams) Then
                ok = False
                Return False
            End If

            Return True


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    '''   Download an build a custom manual given gerver description information
    ''' </summary>
    ''' <param name="command"></param>
    ''' <param name="controller"></param>
    ''' <param name="notify"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RetrieveCustomManual(ByVal command As CommAction, ByVal controller As IMSCore.CoreFramework.ACCController, Optional ByVal notify As Boolean = True) As CommActionResult_e
        ' The settings are resolved before the Try so that the Finally block can disconnect them
        ' on every exit path.
        Dim settings As PortSettings
        settings = IMSCore.IMMSTools.GetACCSitePortSettings(controller)

        Try
            Dim manual As IMSCore.CoreFramework.CustomManual
            Dim manualData As AccServerCore.AccCoreFramework.structCustomManual

            If command Is Nothing Then
                Return CommActionResult_e.Failure
            End If

            ' Cleared first so the flag is True only after a successful download in this call.
            controller.CustomManualRetrieved = False

            ' DevRef has to hold the CustomManual that receives the data; its LocalID picks the
            ' program number to request.
            manual = command.DevRef

            ' tell user what we are doing
            '
            UpdateGUI(I18n.GetString("SYNC_RETRIEV_493"), CommMSGType_e.Command, controller.Site, controller)

            ' A True result from CheckControllerAddress means the request must stop here. Windows
            ' events are pumped before returning Failure.
            If CheckControllerAddress(command.Action, command, controller) Then
                ProcessWindowsEvents()
                Return CommActionResult_e.Failure
            End If

            If _connect(settings, False) Then
                ProcessWindowsEvents()


                ' we may reach this point and have the ACC set to 
                ' an unknown firmware version meaning it always needs
                ' to be reset for every communication while the 
                ' custom manual is received
                '
                If Not GetControllerVersion(controller, _controllerVersion, True, True) Then
                    Return CommActionResult_e.Failure
                End If

                manualData = New AccServerCore.AccCoreFramework.structCustomManual

                manualData.ProgramNo = manual.LocalID
                ' On success the raw structure is stored on the manual, the controller is marked,
                ' and the mode/alarm exchange runs with the new data. The result of that exchange
                ' becomes the overall result.
                If CommServer.GetCustomManual(controller.ControllerAddress, manualData) = True Then

                    UpdateGUI(I18n.GetString("SYNC_CUSTOMM_494"), CommMSGType_e.Success, controller.Site, controller)

                    manual.RetrievedCustomManual = manualData
                    controller.CustomManualRetrieved = True

                    ' Compile the MC30 description table command with the new retrieved data
                    '
                    If PerformModeAlarmCom(controller, CType(Nothing, FlowTotalsParameters)) Then
                        Return CommActionResult_e.Success
                    Else
                        Return CommActionResult_e.Failure
                    End If

                Else  ' GetCustomManual
                    ' On a failed download, a GetCustomManual failure item is posted and then a
                    ' warning line, and the result is Failure.
                    UpdateGUI(CommActionType_e.GetCustomManual, controller, controller.Site, controller, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_CUSTOMM_495"), CommMSGType_e.Warning, controller.Site, controller)
                    Return CommActionResult_e.Failure
                End If


            Else   ' PortSettings
                Return CommActionResult_e.Failure

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
            Return CommActionResult_e.Failure
        Finally
            Disconnect(settings)

        End Try
    End Function

    ''' <summary>
    ''' Retrieve and report a single date of flow
    ''' </summary>
    ''' <param name="command"></param>
    ''' <param name="controller"></param>
    ''' <param name="flowDay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RetrieveFlowDetailForDay(ByVal command As CommAction, ByVal controller As IMSCore.CoreFramework.ACCController, ByVal flowDay As Date) As ControllerEmulation.SharedLib.ACCFlowDataPoints
        ' Requests one day's flow points using the date part only, stores any non-empty result on
        ' the controller, and returns the points. It returns Nothing on cancellation, on a
        ' CommServer failure, or on an exception. Unlike the multi-day reader, it performs no
        ' address or version check.
        Dim errCode As AccServerCore.AccCoreFramework.AccCore.CommErrors
        Dim dayOnly As Date
        Dim request As AccServerCore.AccCoreFramework.structFlowDataPoints
        Dim points As ControllerEmulation.SharedLib.ACCFlowDataPoints
        Try
            dayOnly = flowDay.Date

            request = New AccServerCore.AccCoreFramework.structFlowDataPoints
            request.FlowDate = dayOnly

            UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_496"), flowDay.ToShortDateString), CommMSGType_e.Command, controller.Site, controller, True)

            If CommServer.GetFlowDataPoints(controller.ControllerAddress, request, errCode) Then
                ' A cancellation that arrives after a successful read drops the data without
                ' storing it.
                If ComCancelled = True Then
                    Return Nothing
                End If

                UpdateGUI(" ... Get Flow Detail succeeded", CommMSGType_e.Success, controller.Site, controller)

                points = QueryFlowData(controller, request)

                If Not points Is Nothing AndAlso points.Count > 0 Then
                    ' Only sets that contain at least one point are written, using the current
                    ' connection string; an empty set is still returned to the caller.
                    IMSCore.CoreFramework.ACCController.AddDetailFlowDataPoints(controller, points, ApplicationFeaturesManager.CurrentConnectionString)
                End If

                Return points


            Else
                ' Here to handle the situation where flow data may not be available yet
                '
                Select Case errCode
                    ' Both "no data for the date" and "program not in custom manual" count as
                    ' information rather than failure, and both show the same text.
                    Case AccServerCore.AccCoreFramework.AccCore.CommErrors.NoFlowDataForDate
                        UpdateGUI(" ... No Flow data for specified date", CommMSGType_e.Information, controller.Site, controller)
                    Case AccServerCore.AccCoreFramework.AccCore.CommErrors.CustomManualDoesNotContainProgram
                        UpdateGUI(" ... No Flow data for specified date", CommMSGType_e.Information, controller.Site, controller)

                    Case Else
                        UpdateGUI(" ... Get Flow Detail failed", CommMSGType_e.Warning, controller.Site, controller)

                End Select

                ' don't feel this to be an error, only an information needing to be reported.
                '

                Return Nothing

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)

        End Try
    End Function


    ''' <summary>
    ''' Reads flow detail for one chosen date or for a run of recent days, collects the point sets
    ''' in ActiveCommand.ReturnData, and then reads mode alarms and logs. It returns True only when
    ''' the alarm read succeeds and no day failed with an unexpected error. Cancellation, a Nothing
    ''' command or controller, and any exception all end in False. This method makes no connect or
    ''' disconnect call of its own.
    ''' </summary>
    Private Function RetrieveFlowDetail(ByVal command As CommAction, ByVal controller As IMSCore.CoreFramework.ACCController) As Boolean

        Dim flowArgs As ControllerEmulation.SharedLib.ACCDetailFlowArguments


        Dim flowList As New List(Of ControllerEmulation.SharedLib.ACCFlowDataPoints)

        Try

            If Not command Is Nothing Then


                If command.CmdData Is Nothing Then
                    Return False
                End If

                ' Cleared first so that a run that collects nothing leaves no data from an earlier
                ' command.
                ActiveCommand.ReturnData = Nothing

                Dim singleDate As Boolean
                Dim dayCount As Short
                Try
                    If TypeOf command.CmdData Is ControllerEmulation.SharedLib.ACCDetailFlowArguments Then
                        flowArgs = command.CmdData
                        ' With no SingleDate, NumberOfDays sets the range. With a SingleDate, the
                        ' loop runs exactly once. Other CmdData types, or any exception while
                        ' reading the arguments, fall back to one day.
                        If flowArgs.SingleDate Is Nothing Then
                            singleDate = False
                            dayCount = flowArgs.NumberOfDays

                        Else
                            singleDate = True
                            dayCount = 1
                        End If

                    Else
                        dayCount = 1
                    End If

                Catch ex As Exception
                    dayCount = 1
                End Try

                ' dayCount is kept within 1 to 31. For example, NumberOfDays 0 becomes 1 and 45
                ' becomes 31.
                If dayCount <= 0 Then
                    dayCount = 1
                End If

                If dayCount > 31 Then
                    dayCount = 31
                End If

                ' New as of the ACC Controller object being passed down from the macro program 
                '
                If Not controller Is Nothing Then
                    Dim allOk As Boolean
                    allOk = True

                    If CheckControllerAddress(command.Action, command, controller) Then
                        ProcessWindowsEvents()
                        Return False
                    End If

                    ' this only works if we are connected to a latest Acc firmware 
                    '
                    If Not GetControllerVersion(controller, _controllerVersion, True, True) Then
                        Return False
                    End If

                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_497"), CommMSGType_e.Command, controller.Site, controller)

                    Dim today As Date
                    today = Now().Date

                    Try
                        Dim dateText As String
                        Dim dateKey As String

                        Dim dayIndex As Integer
                        For dayIndex = 0 To dayCount - 1

                            Dim currentDate As Date
                            Dim requestedDate As Date
                            If singleDate Then

                                currentDate = flowArgs.SingleDate

                                dateText = String.Format(I18n.GetString("SYNC_FOR_498"), currentDate.ToShortDateString)

                                requestedDate = currentDate

                            Else
                                ' Days count back from today: with dayCount 3, dayIndex 0, 1 and 2
                                ' request today, yesterday and the day before. DateValue removes
                                ' the time part.
                                currentDate = DateValue(Now.AddDays(-dayIndex))

                                dateText = String.Format(I18n.GetString("SYNC_FOR_498"), currentDate.ToShortDateString)

                                requestedDate = currentDate

                            End If


                            Dim request As AccServerCore.AccCoreFramework.structFlowDataPoints
                            request = New AccServerCore.AccCoreFramework.structFlowDataPoints

                            request.FlowDate = currentDate

                            dateKey = Month(currentDate) & "-" & DateAndTime.Day(currentDate) & "-" & Year(currentDate)

                            Dim errCode As AccServerCore.AccCoreFramework.AccCore.CommErrors

                            ' CommServer is asked for a date only when RecordExists returns True
                            ' for it; other dates are skipped without a message.
                            If RecordExists(controller, currentDate) Then

                                UpdateGUI(String.Format(I18n.GetString("SYNC_RETRIEV_499"), dateText), CommMSGType_e.SubCommand, controller.Site, controller, True)

                                If CommServer.GetFlowDataPoints(controller.ControllerAddress, request, errCode) Then
                                    If ComCancelled = True Then
                                        Return False
                                    End If


                                    Dim points As ControllerEmulation.SharedLib.ACCFlowDataPoints
                                    points = QueryFlowData(controller, request)
                                    ' Every non-Nothing set is added to the returned list,
                                    ' including empty ones, while only non-empty sets are written
                                    ' through AddDetailFlowDataPoints.
                                    If Not points Is Nothing Then

                                        ' This accumulates returned daily flow data values if multiple dates were requested
                                        ' 
                                        flowList.Add(points)

                                    End If

                                    If Not points Is Nothing AndAlso points.Count > 0 Then
                                        IMSCore.CoreFramework.ACCController.AddDetailFlowDataPoints(controller, points, ApplicationFeaturesManager.CurrentConnectionString)
                                    End If

                                    UpdateGUI(" ... Get Flow Detail succeeded", CommMSGType_e.Success, controller.Site, controller)
                                Else
                                    ' Here to handle the situation where flow data may not be available yet
                                    '
                                    Select Case errCode
                                        Case AccServerCore.AccCoreFramework.AccCore.CommErrors.NoFlowDataForDate
                                            UpdateGUI(" ... No Flow data for specified date", CommMSGType_e.Information, controller.Site, controller)
                                        Case AccServerCore.AccCoreFramework.AccCore.CommErrors.CustomManualDoesNotContainProgram
                                            UpdateGUI(" ... No Flow data for specified date", CommMSGType_e.Information, controller.Site, controller)
                                        ' Only unexpected error codes clear allOk; the two "no
                                        ' data" codes leave the run successful.
                                        Case Else
                                            UpdateGUI(" ... Get Flow Detail failed", CommMSGType_e.Warning, controller.Site, controller)
                                            allOk = False
                                    End Select

                                    ' don't feel this to be an error, only an information needing to be reported.
                                End If


                            End If

                            ' Cancellation is checked after each day, so at most one more request
                            ' runs after a cancel.
                            If ComCancelled = True Then
                                Return False
                            End If
                        Next

                        If ComCancelled = True Then
                            Return False
                        End If


                        ' Now update the flow totals and read any alarm or event data
                        '
                        If flowList.Count > 0 Then
                            ' ReturnData is set before the alarm read, so the collected days stay
                            ' on the command even when the later read fails and the method returns
                            ' False.
                            ActiveCommand.ReturnData = flowList
                        End If

                        ' Fills the four shared flow-detail fields. The overall result needs both
                        ' this read and allOk to be True.
                        If ReadModeAlarmsViaSerialOrTCP(controller, _flowDetailModeAlarms, _flowDetailAlarmLogs, _flowDetailStationLogs, _flowDetailSystemLogs, False, True, Nothing, False) Then
                            If allOk Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If


                    Catch ex As Exception
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try

                End If  ' controller is nothing

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

        ' Reached after a caught exception, a Nothing command or a Nothing controller.
        Return False
    End Function

End Class
