' Connects the communication server's events to the GUI and to this class's own listeners. Modem,
' port-problem and dial messages are shown in the modem monitor, the server's wait signal turns
' the LED off, and forced disconnects are passed on. A synchronizing object is kept here and
' pushed to the server when one exists, and modem connection state is read through the server's
' core reference. The main routine copies ET and rainfall from a controller's ET source to a
' dependent controller and recalculates it. It then writes an ET retrieval event to the database
' according to the retrieval point's mode, and finally resets the controller's ET amount to zero.
Imports GenericCommManager
Imports IMSCore
Imports IMSCore.CoreFramework
Imports ControllerEmulation.SharedLib

Partial Public Class ACCComManager

    ''' <summary>
    ''' Holds the last value given to SynchronizingObject, so the getter still returns it while
    ''' AccCommServer is Nothing.
    ''' </summary>
    Private m_objSynchronizingObject As Object

#Region "Enumerations"
#Region "Communication"
    Public Enum ComPortResponse
        LoopTestPassed = 1
        LoopTestTimeOut = 2
        CommPassed = 3
        CommInUse = 4
        CommPortInvalid = 5
        CommTestError = 6
    End Enum

    ''' <summary>
    ''' Values start at 0 with OK_e and rise by one in declaration order, so Timeout_e is 6.
    ''' </summary>
    Public Enum ModemResponses
        OK_e = 0
        Busy_e
        NoDialtone_e
        NoCarrier_e
        Connect_e
        Error_e
        Timeout_e
    End Enum
#End Region

    Private Enum ETRetrievalResult
        NotSupported = 0
        Failed = 1
        OK = 2
        CommFault = 3
    End Enum

    Private Enum SendGlobalsResult
        Failed = 0
        OK = 1
        InvalidTimeForFPVer = 2
    End Enum

    Private Enum SupportedLogType
        AlarmOnly = 0
        AllLogs = 1
    End Enum
#End Region

#Region "Structures"
    ''' <summary>
    ''' Keeps one flag for each retrieve-all category, all set together by the constructor.
    ''' </summary>
    Private Structure RetrieveAllSummary
        Public ContactInfo As Boolean
        Public ProgramNames As Boolean
        Public StationParameters As Boolean
        Public SSGParameters As Boolean
        Public PMVConfiguration As Boolean
        Public StartTimeOptions As Boolean
        Public FlowSensor As Boolean
        Public SensorsAndOperation As Boolean
        Public Programs As Boolean
        Public Runtimes As Boolean
        Public CustomManuals As Boolean

        ''' <summary>
        ''' Sets all eleven flags to blnVal, so New(True) marks every category at once and
        ''' New(False) clears them all.
        ''' </summary>
        Public Sub New(ByVal blnVal As Boolean)
            ContactInfo = blnVal
            ProgramNames = blnVal
            StationParameters = blnVal
            SSGParameters = blnVal
            PMVConfiguration = blnVal
            StartTimeOptions = blnVal
            FlowSensor = blnVal
            SensorsAndOperation = blnVal
            Programs = blnVal
            Runtimes = blnVal
            CustomManuals = blnVal
        End Sub
    End Structure
#End Region

#Region "Delegates"
    Public Delegate Sub MessageEventHandler(ByVal sender As Object, ByVal strMessage As String)
#End Region

#Region "Properties"
    Public Property SynchronizingObject() As Object Implements IACCComServer.SynchronizingObject
        Get
            Return m_objSynchronizingObject
        End Get
        Set(ByVal value As Object)
            m_objSynchronizingObject = value
            ' If the server does not exist yet, only the local field changes and the server gets
            ' no value from this setter.
            If Not AccCommServer Is Nothing Then
                AccCommServer.SynchronizingObject = value
            End If
        End Set
    End Property
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' The server's Waiting event is reported to listeners as the communication LED switching off.
    ''' </summary>
    Private Sub m_com_waiting() Handles _accCommServer.Waiting
        RaiseEvent LEDStatusCh(Me, LEDCommStatus_e.OFF)
    End Sub

    ''' <summary>
    ''' One handler serves three server events, so modem commands, port-problem messages and
    ''' LED-change text all reach the monitor with the same localized prefix.
    ''' </summary>
    Private Sub WriteToModemMonitor(ByVal o As Object, ByVal strMessage As String) Handles _accCommServer.PostModemCMD, _
      _accCommServer.PostPortProblemMSG, _accCommServer.ACCLEDchange
        Try
            'Write a message to the Modem Monitor.
            Dim strModemCMD As String = I18n.GetString("CTLS_MODEM_1671") & " --> " & strMessage
            ' Shown as a normal message with the two optional arguments left empty and False for
            ' the last flag.
            UpdateGUI(strModemCMD, CommMSGType_e.normal, Nothing, Nothing, False)
        Catch ex As Exception
            ' Exceptions go to the shared handler instead of returning into the server's event
            ' raising.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Dial commands get their own localized prefix, so the monitor shows them apart from other
    ''' modem traffic.
    ''' </summary>
    Private Sub m_com_postModemDialCMD(ByVal o As Object, ByVal strMessage As String) Handles _accCommServer.PostModemDialCMD
        Try
            'Write a message to the Modem Monitor.
            Dim strModemDialCMD As String = I18n.GetString("FORM_DIALING_120") & " --> " & strMessage
            UpdateGUI(strModemDialCMD, CommMSGType_e.normal, Nothing, Nothing, False)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Events"

    Public Sub SetModemLockValue(ByVal blnVal As Boolean, ByVal iModLockTimeout As Integer) Implements IACCComServer.SetModemLockValue
        Try
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Returns what the server's core reports for strModem. If that call throws, the handler runs
    ''' and the function returns its default, False.
    ''' </summary>
    Public Function IsModemConnected(ByVal strModem As String) As Boolean Implements IACCComServer.IsModemConnected
        Try
            IsModemConnected = AccCommServer.ACoreRef.IsModemConnected(strModem)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Device Event Handlers"

    Private Sub D_m_com_ForcedDisconnect(ByVal obj As Object) Handles _accCommServer.ForcedDisconnect
        ' Exceptions thrown by ForcedDisconnect subscribers are passed to the unexpected-exception handler.
        Try
            RaiseEvent ForcedDisconnect(Me)
        Catch exp As Exception
            mUnknownExceptionHandler.HandleException(exp, True)
        End Try

    End Sub

#Region "Controller ET Retreival/Trickle Down to Satellites"
    ''' <summary>
    ''' Updates one dependent controller's ET data, records an ET retrieval event, and always clears
    ''' ETAmount at the end.
    ''' </summary>
    Public Sub DoETTrickleDown(ByVal ctDep As ControllerEmulation.IETController) Implements IACCComServer.DoETTrickleDown
        Try
            ' A Nothing controller leaves at once, and the Finally block below also guards against
            ' Nothing.
            If ctDep Is Nothing Then Exit Sub
            Dim ETvalue As Double
            Dim cbDep As CoreFramework.ControllerBase = CType(ctDep, CoreFramework.ControllerBase)

            If TypeOf ctDep Is IMSCore.CoreFramework.ACCController AndAlso _
                DirectCast(ctDep, CoreFramework.ControllerBase).ControllerAddress = 42 Then
            End If
            ' An ET source does not take values from itself. This Exit Sub still runs the outer
            ' Finally, so a source controller also has its ETAmount set to 0.
            If ctDep.IsETSource Then Exit Sub
            ' Locked and satellite-controlled controllers go through the same steps: sync with the
            ' source, stamp the time, log, copy the accumulations, then recalculate.
            If ctDep.LockWithETSource Then
                SyncControllerETValues(ctDep.ETSource, ctDep)

                ' RetrievalTime and LastRetrievalTime are given the same Now value, and the log
                ' line records it.
                ctDep.ETandRainRetrievalPoint.RetrievalTime = Now
                ctDep.ETandRainRetrievalPoint.LastRetrievalTime = ctDep.ETandRainRetrievalPoint.RetrievalTime
                WriteToCommLog(cbDep.Site.FullName & ", " & cbDep.FullName & ": " & "Updating ET RetrievalTime property (SendControllerGetET) = " & CStr(ctDep.ETandRainRetrievalPoint.RetrievalTime), False, ctDep.HasSeparateDebugFile)

                ' The source's last ET and rain accumulations are copied before the two Update
                ' calls below receive ctDep.
                ctDep.ETAmount = ctDep.ETSource.ETandRainRetrievalPoint.LastETAccumulation
                ctDep.Rainfall = ctDep.ETSource.ETandRainRetrievalPoint.lastRainAccumulation


                CoreFramework.ControllerBase.UpdateControllerProgramsForET(ctDep)
                CoreFramework.ControllerBase.UpdateControllerCycleAndSoakForET(ctDep)

            ElseIf ctDep.ETMode = ETMode.SatControlled Then

                SyncControllerETValues(ctDep.ETSource, ctDep)

                ctDep.ETandRainRetrievalPoint.RetrievalTime = Now
                ctDep.ETandRainRetrievalPoint.LastRetrievalTime = ctDep.ETandRainRetrievalPoint.RetrievalTime

                WriteToCommLog(cbDep.Site.FullName & ", " & cbDep.FullName & ": " & "Updating ET RetrievalTime property (SendControllerGetET) = " & CStr(ctDep.ETandRainRetrievalPoint.RetrievalTime), False, ctDep.HasSeparateDebugFile)
                ctDep.ETAmount = ctDep.ETSource.ETandRainRetrievalPoint.LastETAccumulation
                ctDep.Rainfall = ctDep.ETSource.ETandRainRetrievalPoint.lastRainAccumulation

                CoreFramework.ControllerBase.UpdateControllerProgramsForET(ctDep)
                CoreFramework.ControllerBase.UpdateControllerCycleAndSoakForET(ctDep)

            Else 'Manual mode
                ' Any controller neither locked to its source nor satellite-controlled is handled
                ' by DoETInManualMode with the active command.
                DoETInManualMode(ActiveCommand, ctDep, ETvalue, False, False)
            End If

            'To refine ET history. Not to count Satellite ET.
            If Not ctDep.IsETSource AndAlso TypeOf ctDep Is IMSCore.CoreFramework.BController Then CoreFramework.ControllerBase.ReconcileHistoricalEvents(ctDep)

            ' A new connection is made on each call and disposed in the inner Finally, even when
            ' creating or writing the event throws.
            Dim db As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
            Try

                Dim ctETRetrievalSummary As ETRetrivalEvent
                ' The event type follows the retrieval point's Mode, not ctDep.ETMode. Modes other
                ' than the three cases here write nothing.
                Select Case ctDep.ETandRainRetrievalPoint.Mode

                    Case ETMode.CoastInterval
                        ' A coast interval records the last ET accumulation with 0 and the
                        ' localized coast label.
                        Dim ctETRetrievalSummary_Uncontrolled As ETRetrivalEvent = CreateETRetrievalEvent(ActiveCommand, CType(cbDep, CoreFramework.ControllerBase), CType(cbDep, CoreFramework.ControllerBase).ETandRainRetrievalPoint.LastETAccumulation, 0, I18n.GetString("SYNC_ETCOAST_818"))
                        If Not ctETRetrievalSummary_Uncontrolled Is Nothing Then ctETRetrievalSummary_Uncontrolled.WriteToDB(db)

                    Case ETMode.SatControlled
                        ' Satellite control records the ET source's sensor readings, cast to the
                        ' core framework's reading structure.
                        ctETRetrievalSummary = CreateETRetrievalEvent(ActiveCommand, cbDep, _
                          CType(ctDep.ETSource.ETSensorReadings, AccServerCore.AccCoreFramework.structETSensorReadings))
                        If Not ctETRetrievalSummary Is Nothing Then ctETRetrievalSummary.WriteToDB(db)

                    Case ETMode.Manual
                        ' Manual mode records the controller's own last accumulation with 0 and
                        ' the localized manual label.
                        Dim ctETRetrievalSummary_Manual As ETRetrivalEvent = CreateETRetrievalEvent(ActiveCommand, CType(cbDep, CoreFramework.ControllerBase), ctDep.ETandRainRetrievalPoint.LastETAccumulation, 0, I18n.GetString("SYNC_MANUAL_819"))
                        If Not ctETRetrievalSummary_Manual Is Nothing Then ctETRetrievalSummary_Manual.WriteToDB(db)
                End Select
            Finally
                If Not db Is Nothing Then db.Dispose()
            End Try

        Catch ex As Exception
            ' Errors from any step above, including the database write, are handed to the shared
            ' handler and not rethrown.
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' The reset has its own Try, so a failure while clearing ETAmount is reported without
            ' hiding the earlier handling.
            Try
                'Initialize ET to 0
                If Not ctDep Is Nothing Then ctDep.ETAmount = (0)
            Catch exp As Exception
                mUnknownExceptionHandler.HandleException(exp, True)
            End Try
        End Try
    End Sub

#End Region

#End Region

End Class
