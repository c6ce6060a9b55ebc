' Retrieves ET and rainfall totals from one ACC controller over the CommServer link and applies
' them to the controller's ET programs. It falls back to DoETInManualMode when the controller is
' set to manual, when its firmware checks fail, or when the totals cannot be read.
' SendControllerGetET first checks the address and version and may queue other ET-dependent
' controllers on the same site. It then makes sure the controller is set to use its ET sensor and
' reads sensor readings, ET detail data and the ET and rain accumulations. A good accumulation
' read is rate-clamped, stored on ETandRainRetrievalPoint and followed by station-log processing
' and ET program recalculation. Unless the controller is Nothing, the Finally block always writes
' an ET retrieval event, gathers station logs for queued controllers and, for some active
' commands, zeroes the cumulative totals.
#Region " Imports "
Imports System.Collections.ObjectModel
Imports AccServerCore.AccCoreFramework
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports L337Toolkit.L337Toolkit
#End Region

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region " Public Functions "

    ''' <summary>
    ''' Returns True when ET was applied, either from sensor totals or through DoETInManualMode, and
    ''' False on an address, version, configuration or cancellation failure, after an exception, or
    ''' when t is Nothing. On the fallback paths the result is whatever DoETInManualMode returns. p
    ''' receives the sensor readings and is also what the Finally block passes to
    ''' CreateETRetrievalEvent in Auto mode; g is only forwarded to GetControllerVersion.
    ''' </summary>
    Private Function SendControllerGetET(ByVal o As GenericCommManager.mdlDeclarations.CommAction, _
                                         ByVal t As ACCController, ByVal g As Boolean, _
                                         ByRef p As structETSensorReadings) As Boolean
        Try
            ' Exit Function leaves the Boolean result at its default False, and the Finally block
            ' does nothing because it also tests t for Nothing.
            If t Is Nothing Then
                Exit Function
            End If
            WriteToCommLog("Retrieving ET for Controller " & t.FullName & ", in function SendControllerGetET", False, t.HasSeparateDebugFile)
            ' IsValid is set before any check so that the Finally block, which runs even after the
            ' early returns below, takes the mode-based event branch. On those early returns the
            ' event type follows whatever Mode the retrieval point already held.
            t.ETandRainRetrievalPoint.IsValid = True

            'check addressed controller here
            If CheckControllerAddress(o.Action, o, t) Then
                ' A True result from CheckControllerAddress is treated as an invalid address.
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Invalid Address", False, t.HasSeparateDebugFile)
                ProcessWindowsEvents()
                Return False
            End If
            ProcessWindowsEvents()
            ' The version is read into the _controllerVersion field, which READACCETVERSION reads
            ' later, so this call must come before the Auto-mode capability check.
            If Not GetControllerVersion(t, Me._controllerVersion, g, True) Then
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Com module check failed", False, t.HasSeparateDebugFile)
                Return False
            End If
            ' Both ET and rain units text come from ETUnitsDisplayText and are only used in
            ' messages; the stored values are never scaled.
            Dim m As ETMode = t.ETMode
            Dim retCheck As New ETCapabilityCheck
            Dim et_unitstext As String = t.ETUnitsDisplayText
            Dim et_accum, rain_accum As Double
            Dim rain_unitstext As String = t.ETUnitsDisplayText
            Dim bIsDate As Boolean = IsDate(t.ETandRainRetrievalPoint.RetrievalTime)
            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": IsDate(ctlr.ETandRainRetrievalPoint.RetrievalTime) = " & CStr(IIf(IsDate(t.ETandRainRetrievalPoint.RetrievalTime) = True, "True", "False")), False, t.HasSeparateDebugFile)
            ' This inner Try isolates the queuing of other controllers: an exception here is
            ' reported and this controller's ET retrieval carries on.
            Try
                If Not o.ParentCommand Is Nothing Then
                    ' Only an ET/rain-only parent command queues other controllers; the queue is
                    ' worked through in this call's Finally block.
                    If o.ParentCommand.IsETRainGetOnly Then
                        Select Case o.CommandLevel
                            Case GenericCommManager.mdlDeclarations.CommandLevel_e.Programs
                                If Not o.ParentCommand Is Nothing Then
                                    If Not o.ParentCommand.DevRef Is Nothing Then
                                        If TypeOf o.ParentCommand.DevRef Is ACCController Then
                                            ' Candidates are this controller's ET dependents as
                                            ' reported by the site's system. The filter keeps only
                                            ' ACC controllers on the same site, drops this
                                            ' controller and comm-disabled ones, and skips any
                                            ' already queued or already gathered, so each is
                                            ' queued at most once per parent command.
                                            Dim ETManagers As Collection(Of IETController) = t.Site.System.GetAllETDependents(t.ControllerID)
                                            'perforam full "get logs" for all ET managers
                                            For Each Manager As IETController In ETManagers
                                                If TypeOf Manager Is ACCController AndAlso _
                                                   DirectCast(Manager, ACCController).Site Is t.Site AndAlso _
                                                   Not Manager Is t AndAlso _
                                                   DirectCast(Manager, ControllerBase).CommEnabled AndAlso _
                                                   Not o.ParentCommand.ControllersToGatherLogsFor.Contains(Manager) AndAlso _
                                                   Not o.ParentCommand.ControllersLogsGathered.ContainsKey(Manager.ControllerID) Then
                                                    o.ParentCommand.ControllersToGatherLogsFor.Add(Manager)
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            ' Same queuing as the Programs case, but only when the parent command
                            ' targets a whole SiteACC.
                            Case GenericCommManager.mdlDeclarations.CommandLevel_e.Site
                                If Not o.ParentCommand Is Nothing Then
                                    If Not o.ParentCommand.DevRef Is Nothing Then
                                        If TypeOf o.ParentCommand.DevRef Is SiteACC Then
                                            Dim ETManagers As Collection(Of IETController) = t.Site.System.GetAllETDependents(t.ControllerID)
                                            'perforam full "get logs" for all ET managers
                                            For Each Manager As IETController In ETManagers
                                                If TypeOf Manager Is ACCController AndAlso _
                                                   DirectCast(Manager, ACCController).Site Is t.Site AndAlso _
                                                   Not Manager Is t AndAlso _
                                                   DirectCast(Manager, ControllerBase).CommEnabled AndAlso _
                                                   Not o.ParentCommand.ControllersToGatherLogsFor.Contains(Manager) AndAlso _
                                                   Not o.ParentCommand.ControllersLogsGathered.ContainsKey(Manager.ControllerID) Then
                                                    o.ParentCommand.ControllersToGatherLogsFor.Add(Manager)
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                        End Select
                    End If
                End If
            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try

            ' The stored readings are replaced before any read, using the argument 255. If
            ' GetETSensorReadings returns False later, the controller keeps this value; 255 is
            ' what the code treats as no reading for ET24Hour and et_accum.
            t.ETSensorReadings = New structETSensorReadings(255)

            '************************************************************************
            ' ET and rain totals
            '************************************************************************

            'ET Gage and ACC new 2/25

            If t.IsETConnected Then
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & " ET Sensor is connected to controller", False, t.HasSeparateDebugFile)
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Retrieving ET and Rain Accumulations", False, t.HasSeparateDebugFile)
                UpdateGUI(I18n.GetString("SYNC_RETRIEV_589"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgActivity, t.Site, t, True)
            Else
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & " ET Sensor is not connected to controller", False, t.HasSeparateDebugFile)
            End If

            ' Manual mode never reads the sensor. The work goes to DoETInManualMode, and the
            ' method returns True whatever that call returns. With Mode at Manual, the Finally
            ' block writes a MANUAL event using LastETAccumulation.
            If m = ETMode.Manual Then
                t.ETandRainRetrievalPoint.Mode = m
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ETMode = <Manual>", False, t.HasSeparateDebugFile)
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Doing ET in manual mode", False, t.HasSeparateDebugFile)
                UpdateGUI(I18n.GetString("SYNC_ETMODE_590"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgActivity, t.Site, t, False)
                Me.DoETInManualMode(o, t, et_accum, False, False)
                UpdateGUI(I18n.GetString("SYNC_ETANDRA_591"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                Return True
            Else
                ' Mode is set to Auto before the sensor check, so the not-connected return below
                ' still reaches the Finally block as an Auto event built from p as it stands.
                t.ETandRainRetrievalPoint.Mode = ETMode.Auto
                If Not t.IsETConnected Then
                    UpdateGUI(I18n.GetString("SYNC_ACCNOTC_592"), GenericCommManager.mdlDeclarations.CommMSGType_e.msgalarm, t.Site, t, False)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC not configured to use ET Sensor", False, t.HasSeparateDebugFile)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                    Return False
                Else
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC is configured to use ET Sensor", False, t.HasSeparateDebugFile)
                    UpdateGUI(I18n.GetString("SYNC_ETMODE_593"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgActivity, t.Site, t, False)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET Mode = <Auto>", False, t.HasSeparateDebugFile)
                    'Run auto retrieval properly here for 20
                    Dim tmpRetVal As ETRetrievalResult = Me.READACCETVERSION(o, t, retCheck, Me._controllerVersion)
                    Dim mOverride As SharedLib.ETMode = SharedLib.ETMode.Manual
                    ' A cancelled session stops here, before any further traffic with the
                    ' controller.
                    If Me.ComCancelled Then
                        Return False
                    Else
                        If retCheck.FPOK Then
                            If retCheck.MasterModOK Then
                                mOverride = SharedLib.ETMode.Auto
                            Else
                                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Invalid Master Mod Version, unable to run in Auto ET mode.", False, t.HasSeparateDebugFile)
                                DoETInManualMode(o, t, et_accum, True, False)
                                Return True
                            End If
                        Else
                            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Invalid FP, unable to run in Auto ET mode.", False, t.HasSeparateDebugFile)
                            DoETInManualMode(o, t, et_accum, True, False)
                            Return True
                        End If
                    End If
                End If
            End If


            Dim tmpMult As Double
            ' tmpMult only scales values shown in the GUI and the log: 1 for gallon-based systems,
            ' otherwise the factor InchesToMillimeters returns for 1.0. et_accum and rain_accum
            ' are stored unscaled.
            If t.Site.System.WaterFlowUnit = FlowUnit_e.Gallons Then
                tmpMult = 1
            Else
                tmpMult = ControllerBase.InchesToMillimeters(1.0)
            End If

            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Executing CommServer function GetETUsageSettings", False, t.HasSeparateDebugFile)
            Dim m_noResponse As AccCore.CommErrors
            Dim useETConfig As Boolean
            ' A True return only means the call completed; m_noResponse must also be zero before
            ' useETConfig is acted on.
            If CommServer.GetETUsageSettings(CType(t.ControllerAddress, Short), useETConfig, m_noResponse, Nothing) Then

                ' m_noResponse is an AccCore.CommErrors value used here as a Boolean, so any
                ' nonzero error code counts as no response.
                If m_noResponse Then
                    UpdateGUI(I18n.GetString("SYNC_ACCETSE_598"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC ET Sensor configuration could not be retrieved", False, t.HasSeparateDebugFile)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                    Return False
                Else
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETUsageSettings OK", False, t.HasSeparateDebugFile)

                    ' If the controller is not set to use its ET sensor, it is switched on with
                    ' ConfigureETUsageSettings. Retrieval continues only when that call returns
                    ' True and reports error code 0; any other outcome returns False.
                    If useETConfig = False Then
                        UpdateGUI(I18n.GetString("SYNC_ACCCURR_594"), GenericCommManager.mdlDeclarations.CommMSGType_e.msgalarm, t.Site, t, True)
                        UpdateGUI(I18n.GetString("SYNC_ACCBEIN_595"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgWarn, t.Site, t, False)
                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC being configured to use ET Sensor", False, t.HasSeparateDebugFile)

                        ' Cleared so that a code left by GetETUsageSettings cannot be read as a
                        ' configuration error.
                        m_noResponse = Nothing
                        If CommServer.ConfigureETUsageSettings(CType(t.ControllerAddress, Short), True, False, m_noResponse) Then
                            If m_noResponse = 0 Then
                                UpdateGUI(I18n.GetString("SYNC_ACCETSE_596"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
                                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC ET Sensor configuration succeeded", False, t.HasSeparateDebugFile)
                                'goon
                            Else
                                UpdateGUI(I18n.GetString("SYNC_ACCETSE_597"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC ET Sensor configuration failed", False, t.HasSeparateDebugFile)
                                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                                Return False
                            End If
                        Else
                            UpdateGUI(I18n.GetString("SYNC_ACCETSE_597"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC ET Sensor configuration failed", False, t.HasSeparateDebugFile)
                            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                            Return False
                        End If
                    Else
                        'goon
                    End If
                End If
            Else
                UpdateGUI(I18n.GetString("SYNC_ACCSENS_599"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ACC ET Sensor configuration could not be retrieved", False, t.HasSeparateDebugFile)
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                Return False
            End If
            ' Second cancellation check, placed after configuration and before the sensor and
            ' accumulation reads.
            If Me.ComCancelled Then
                Return False
            End If

            ' The readings outcome only chooses the GUI message; retrieval goes on to the
            ' accumulation read either way.
            Dim get_et_sensor_readings_success As Boolean = True
            'Execute retrieval of ET sensor readings here
            UpdateGUI(I18n.GetString("SYNC_RETRIEV_600"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgActivity, t.Site, t, False)
            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Executing GetETSensorReadings", False, t.HasSeparateDebugFile)

            ' When the call returns True, p is stored on the controller even if an error code came
            ' back or ET24Hour is 255. Counting as success also needs error code 0 and ET24Hour
            ' not equal to 255.
            If CommServer.GetETSensorReadings(CType(t.ControllerAddress, Short), p, m_noResponse) Then
                t.ETSensorReadings = p
                If m_noResponse = 0 Then
                    If Not p.ET24Hour = 255 Then
                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETSensorReadings OK", False, t.HasSeparateDebugFile)
                    Else
                        get_et_sensor_readings_success = False
                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETSensorReadings Error or Failure", False, t.HasSeparateDebugFile)
                    End If
                Else
                    get_et_sensor_readings_success = False
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETSensorReadings Error or Failure", False, t.HasSeparateDebugFile)
                End If
            Else
                get_et_sensor_readings_success = False
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETSensorReadings Error or Failure", False, t.HasSeparateDebugFile)
            End If

            If get_et_sensor_readings_success Then
                UpdateGUI(I18n.GetString("SYNC_ETSENSO_601"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
            Else
                UpdateGUI(I18n.GetString("SYNC_UNABLET_602"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
            End If

            ' Cleared so the readings error code does not carry into the accumulation read.
            m_noResponse = Nothing

            'If trouble comming ETSensorReadings, then just use controller's 24 hour ET total

            Dim lastETandRainRetrieval As New List(Of Date)

            UpdateGUI(I18n.GetString("SYNC_RETRIEV_603"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgWarn, t.Site, t, False)
            ' The results of both detail-data calls only choose which status message is shown;
            ' neither one stops the retrieval.
            If Me.AccComSyncETDetailData(o, t, lastETandRainRetrieval, 6) Then
                UpdateGUI(I18n.GetString("SYNC_ETDETAI_604"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
            Else
                UpdateGUI(I18n.GetString("SYNC_HISTORI_605"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
            End If
            If Me.ComBuildETDetailDataHourlyGraphs(o, t) Then
                UpdateGUI(I18n.GetString("SYNC_CURRENT_606"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
            Else
                UpdateGUI(I18n.GetString("SYNC_TODAYSH_607"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
            End If

            WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Executing CommServer.GetETandRainfallAccumulation", False, t.HasSeparateDebugFile)

            ' Note the argument order: rain_accum comes before et_accum.
            If CommServer.GetETandRainfallAccumulation(CType(t.ControllerAddress, Short), rain_accum, et_accum, m_noResponse) Then

                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": GetETandRainfallAccumulation succeeded", False, t.HasSeparateDebugFile)

                ' The reset is requested right after a successful read, before the 255 check and
                ' the rate validation, and its result is ignored.
                If CommServer.ResetETandRainfallAccumulation(CType(t.ControllerAddress, Short), m_noResponse) Then
                End If

                ' An et_accum of 255 is treated as lost sensor communication, and that branch
                ' hands over to manual mode.
                If et_accum <> 255 Then

                    Dim invalidETDetected As Boolean = False

                    ' Clamping needs enforcement switched on and a RetrievalTime that is a date.
                    ' When RetrievalTime is not a date, the raw value is kept.
                    If t.ETRateMinMaxEnforced AndAlso IsDate(t.ETandRainRetrievalPoint.RetrievalTime) Then
                        ' The rate is ET per day over the time since the last good retrieval. For
                        ' example, 1440 minutes is 24 hours or 1 day, so an et_accum of 0.05 gives
                        ' a rate of 0.05 per day.
                        Dim tTimeDiffMinutes As Single = DateDiff(DateInterval.Minute, t.ETandRainRetrievalPoint.RetrievalTime, Now())
                        If tTimeDiffMinutes > 0 Then
                            Dim tTimeDiffHours As Single = tTimeDiffMinutes / 60.0
                            Dim tTimeDiffDays As Single = tTimeDiffHours / 24.0
                            'find rate
                            Dim tCalRate As Single = et_accum / tTimeDiffDays
                            ' Intervals under 18 hours are never clamped. A minimum or maximum of
                            ' 0 or less switches that side off, and at most one side applies.
                            ' Example for the minimum: 24 hours, et_accum 0.05 and ETRateMin 0.1
                            ' give a rate of 0.05, which is below 0.1.
                            If tTimeDiffHours >= 18 Then
                                'if rate < min set to min
                                If (t.ETRateMin > 0.0 AndAlso (tCalRate < t.ETRateMin)) Then
                                    'recompute using min
                                    UpdateGUI(String.Format(I18n.GetString("SYNC_ETRATEM_608"), System.Math.Round((t.ETRateMin * tmpMult), 4)), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgWarn, t.Site, t, False)
                                    ' The replacement is the minimum daily rate prorated by hours;
                                    ' in the example, 24 * 0.1 / 24 = 0.1 replaces 0.05.
                                    Dim tRainResults As Double = tTimeDiffHours * (t.ETRateMin / 24)
                                    UpdateGUI("Computed ET = " & Math.Round((tRainResults * tmpMult), 4) & " " & et_unitstext, GenericCommManager.mdlDeclarations.CommMSGType_e.msgwarn, t.Site, t, False)
                                    et_accum = tRainResults
                                    ' invalidETDetected suppresses the normal ET and rain GUI
                                    ' messages below. The log lines and stored values are written
                                    ' either way, using the clamped ET.
                                    invalidETDetected = True
                                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET Accumulation Computed = " & Math.Round((et_accum * tmpMult), 4) & " " & et_unitstext, False, t.HasSeparateDebugFile)
                                    'if rate > max set to max
                                ElseIf (t.ETRateMax > 0.0 AndAlso (tCalRate > t.ETRateMax)) Then
                                    'recompute using max
                                    UpdateGUI(String.Format(I18n.GetString("SYNC_ETRATEM_609"), System.Math.Round((t.ETRateMax * tmpMult), 4)), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgWarn, t.Site, t, False)
                                    ' Example for the maximum: 36 hours, et_accum 0.6 and
                                    ' ETRateMax 0.3 give a rate of 0.6 / 1.5 = 0.4, which is above
                                    ' 0.3, so et_accum becomes 36 * 0.3 / 24 = 0.45.
                                    Dim tRainResults As Double = tTimeDiffHours * (t.ETRateMax / 24)
                                    UpdateGUI("Computed ET = " & Math.Round((tRainResults * tmpMult), 4) & " " & et_unitstext, GenericCommManager.mdlDeclarations.CommMSGType_e.msgwarn, t.Site, t, False)
                                    et_accum = tRainResults
                                    invalidETDetected = True
                                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET Accumulation Computed = " & Math.Round((et_accum * tmpMult), 4) & " " & et_unitstext, False, t.HasSeparateDebugFile)
                                End If
                            End If
                        End If
                    End If

                    If Not invalidETDetected Then
                        UpdateGUI(String.Format(I18n.GetString("SYNC_ETACCUM_610"), Math.Round((et_accum * tmpMult), 4), et_unitstext), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, True)
                    End If
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET Accumulation = " & Math.Round((et_accum * tmpMult), 4) & " " & et_unitstext, False, t.HasSeparateDebugFile)

                    If Not invalidETDetected Then
                        UpdateGUI(String.Format(I18n.GetString("SYNC_RAINACC_611"), Math.Round((rain_accum * tmpMult), 4), rain_unitstext), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, True)
                    End If
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Rain Accumulation = " & Math.Round((rain_accum * tmpMult), 4) & " " & rain_unitstext, False, t.HasSeparateDebugFile)
                    ' Unscaled values go to both the controller and the retrieval point. The
                    ' cumulative totals keep growing with each good read until the Finally block
                    ' zeroes them for certain active commands.
                    t.ETAmount = et_accum
                    t.Rainfall = rain_accum
                    t.ETandRainRetrievalPoint.LastETAccumulation = et_accum
                    t.ETandRainRetrievalPoint.lastRainAccumulation = rain_accum

                    'add to cumulative 
                    t.ETandRainRetrievalPoint.CumulativeET += et_accum
                    t.ETandRainRetrievalPoint.CumulativeRainfall += rain_accum

                    ' Last24HourETRate uses the possibly clamped et_accum. It must run before
                    ' RetrievalTime moves to Now below, because it measures the interval from the
                    ' previous retrieval; for example, 0.45 over 36 hours gives 0.3 per day. If no
                    ' minutes have passed, the old rate stays.
                    If IsDate(t.ETandRainRetrievalPoint.RetrievalTime) Then
                        Dim tTimeDiffMinutes As Single = DateDiff(DateInterval.Minute, t.ETandRainRetrievalPoint.RetrievalTime, Now())
                        If tTimeDiffMinutes > 0 Then
                            Dim tTimeDiffHours As Single = tTimeDiffMinutes / 60.0
                            Dim tTimeDiffDays As Single = tTimeDiffHours / 24.0
                            Dim tCalRate As Single = et_accum / tTimeDiffDays
                            t.ETandRainRetrievalPoint.Last24HourETRate = tCalRate
                        End If
                    End If

                    ' RetrievalTime only moves on a valid read, so the next call's interval covers
                    ' all time since the last good read, including failed attempts in between.
                    t.ETandRainRetrievalPoint.RetrievalTime = Now()
                    t.ETandRainRetrievalPoint.LastRetrievalTime = Now()
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Updating ET RetrievalTime property (SendControllerGetET) = " & t.ETandRainRetrievalPoint.RetrievalTime, False, t.HasSeparateDebugFile)

                Else
                    ' The lost-communication branch hands over to DoETInManualMode with the
                    ' parent's ActiveCommand instead of o and both trailing flags True. That
                    ' call's result becomes the method's result, and the station log and program
                    ' updates below are skipped.
                    UpdateGUI(I18n.GetString("SYNC_ETSENSO_612"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgActivity, t.Site, t, False)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET Sensor Status = <LOST COMM>", False, t.HasSeparateDebugFile)
                    UpdateGUI(GenericCommManager.mdlDeclarations.CommActionType_e.GetETandRain, t, t.Site, t, Nothing, I18n.GetString("SYNC_FAILEDT_613"))

                    UpdateGUI(I18n.GetString("SYNC_ETANDRA_614"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": ET and Rain Totals Retrieve failed", False, t.HasSeparateDebugFile)

                    ' Retrieve failed therefore we are running in ET manual mode for now
                    ' if required we can also use ET coasting mode here
                    If Me.DoETInManualMode(Me.Parent.ActiveCommand, t, et_accum, True, True) Then
                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                        Return True
                    Else
                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting SendControllerGetET", False, t.HasSeparateDebugFile)
                        Return False
                    End If
                End If
                ' Water-applied minutes for every station and SSG are zeroed before the station
                ' log is read, so whatever ProcessStationLog records starts from zero. If the log
                ' read fails, they stay at zero.
                For Each ssta As StationACC In t.StationList
                    ssta.WaterAppliedMinutes = 0
                Next
                For Each tSSG As SSG In t.SSGList
                    tSSG.WaterAppliedMinutes = 0
                Next
                Events = Nothing
                Dim stationLogs() As structStationEventLog = Nothing

                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Executing Get Station Log", False, t.HasSeparateDebugFile)
                ' A failed station-log read is only logged; the runtime reset and the ET
                ' recalculation below still run.
                If Me.ReadStationLogFromAccController(t, stationLogs, m_noResponse) Then
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Get Station Log succeeded", False, t.HasSeparateDebugFile)
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Processing Station Log", False, t.HasSeparateDebugFile)
                    Me.ProcessStationLog(t, stationLogs, True)
                Else
                    WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Station Log was not retrieved", False, t.HasSeparateDebugFile)
                End If

                'reset runtimes for et programs
                'should have been called before reset ret totals
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Resetting program runtimes for ET Programs", False, t.HasSeparateDebugFile)
                ' Non-ET programs keep their durations. Each ET program has both its station
                ' Runtimes and its RuntimesSSGs zeroed before UpdateControllerProgramsForET runs
                ' for the controller.
                For Each ET_pg As ACCProgram In t.ProgramsList
                    If ET_pg.IsETProgram Then
                        For Each rtb As RuntimeBase In ET_pg.Runtimes
                            rtb.Duration = 0
                        Next
                        For Each rtb As RuntimeBase In ET_pg.RuntimesSSGs
                            rtb.Duration = 0
                        Next
                    End If
                Next

                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Calling shared function UpdateControllerProgramsForET", False, t.HasSeparateDebugFile)
                ' The ET program update comes before the cycle-and-soak update, the same order
                ' used for queued controllers in the Finally block.
                IMSCore.CoreFramework.ControllerBase.UpdateControllerProgramsForET(t)

                '''''''''''''''''''Mainly for Cycle and Soak ACC''''''''''''''''''''''''
                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Calling shared function UpdateControllerCycleAndSoakForET", False, t.HasSeparateDebugFile)
                IMSCore.CoreFramework.ControllerBase.UpdateControllerCycleAndSoakForET(t)

                UpdateGUI(I18n.GetString("SYNC_ETANDRA_591"), GenericCommManager.mdlDeclarations.CommMSGType_e.MsgDefault, t.Site, t, False)
                Return True
            Else
                ' A failed accumulation call takes the same manual fallback as a 255 value, also
                ' with the parent's ActiveCommand, but without the lost-comm messages.
                UpdateGUI(GenericCommManager.mdlDeclarations.CommActionType_e.GetETandRain, t, t.Site, t, Nothing, I18n.GetString("SYNC_FAILEDT_613"))
                UpdateGUI(I18n.GetString("SYNC_ETANDRA_614"), GenericCommManager.mdlDeclarations.CommMSGType_e.Alarm, t.Site, t, False)
                'put controller in manual ET Mode
                'need empty command object with one argument
                If Me.DoETInManualMode(Me.Parent.ActiveCommand, t, et_accum, True, True) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' After an exception, the function returns its default False, and the Finally block
            ' still records an event.
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            If Not t Is Nothing Then
                ' The Using block disposes the connection when the Finally work ends, including
                ' when the inner Catch below reports an error.
                Using SQLConn As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    ' The mode chooses the event. Auto passes the sensor readings p, while Coast
                    ' and Manual pass LastETAccumulation with 0 and a text tag. A False IsValid
                    ' uses the two-argument form.
                    If t.ETandRainRetrievalPoint.IsValid Then
                        Dim tEvent As ETRetrivalEvent
                        Select Case t.ETandRainRetrievalPoint.Mode
                            Case SharedLib.ETMode.Auto
                                tEvent = Me.CreateETRetrievalEvent(o, t, p)
                                If Not tEvent Is Nothing Then
                                    tEvent.WriteToDB(SQLConn)
                                End If
                            Case SharedLib.ETMode.Coast
                                tEvent = Me.CreateETRetrievalEvent(o, t, t.ETandRainRetrievalPoint.LastETAccumulation, 0, "ETCOAST")
                                If Not tEvent Is Nothing Then
                                    tEvent.WriteToDB(SQLConn)
                                End If
                            Case SharedLib.ETMode.Manual
                                tEvent = Me.CreateETRetrievalEvent(o, t, t.ETandRainRetrievalPoint.LastETAccumulation, 0, "MANUAL")
                                If Not tEvent Is Nothing Then
                                    tEvent.WriteToDB(SQLConn)
                                End If
                        End Select
                    Else
                        Dim tEvent As ETRetrivalEvent = Me.CreateETRetrievalEvent(o, t)
                        If Not tEvent Is Nothing Then
                            tEvent.WriteToDB(SQLConn)
                        End If
                    End If
                    Try
                        'gather logs from all ET managers on the site if the current controller is the only active ET manager on the site and the current controller is not based at this station


                        If Not o.ParentCommand Is Nothing AndAlso Not o.ParentCommand.ControllersToGatherLogsFor Is Nothing AndAlso o.ParentCommand.ControllersToGatherLogsFor.Count > 0 Then
                            ' Inside the function, SendControllerGetET reads its own pending
                            ' return value, so queued controllers are processed only when this
                            ' call is returning True.
                            If SendControllerGetET Then
                                For Each Manager As IETController In o.ParentCommand.ControllersToGatherLogsFor
                                    If TypeOf Manager Is ACCController AndAlso Not Manager Is t Then
                                        Dim stationLogs() As structStationEventLog = Nothing
                                        Dim commErr As AccCore.CommErrors
                                        ' The ContainsKey check keeps the Add below from failing
                                        ' on a duplicate ControllerID and stops a controller being
                                        ' handled twice within one parent command.
                                        If Not o.ParentCommand.ControllersLogsGathered.ContainsKey(Manager.ControllerID) Then
                                            'retrieve logs here
                                            If DirectCast(Manager, ACCController).CommEnabled Then
                                                WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Executing Get Station Log", False, t.HasSeparateDebugFile)

                                                ' Reading also needs the comm port to be open. A
                                                ' closed port or a failed read skips the processing,
                                                ' but the controller is still marked as gathered.
                                                If Me.AccCommServer.ComPortRef.IsOpen AndAlso Me.ReadStationLogFromAccController(DirectCast(Manager, ACCController), stationLogs, commErr) Then
                                                    Me.ProcessStationLog(DirectCast(Manager, ACCController), stationLogs, True)
                                                    '  Do not cherry pick events and do not monitor ET prior to CF
                                                    'reset runtimes for et programs
                                                    'should have been called before reset ret totals
                                                    For Each ET_pg As ACCProgram In DirectCast(Manager, ACCController).ProgramsList
                                                        If ET_pg.IsETProgram Then
                                                            For Each rtb As RuntimeBase In ET_pg.Runtimes
                                                                rtb.Duration = 0
                                                            Next
                                                            For Each rtb As RuntimeBase In ET_pg.RuntimesSSGs
                                                                rtb.Duration = 0
                                                            Next
                                                        End If
                                                    Next
                                                    IMSCore.CoreFramework.ControllerBase.UpdateControllerProgramsForET(DirectCast(Manager, ACCController))
                                                    '''''''''''''''''''Mainly for Cycle and Soak ACC''''''''''''''''''''''''
                                                    IMSCore.CoreFramework.ControllerBase.UpdateControllerCycleAndSoakForET(DirectCast(Manager, ACCController))
                                                End If
                                            End If
                                            ' The controller is added outside the CommEnabled and
                                            ' read checks, so a disabled or unreachable controller
                                            ' is not tried again within this parent command.
                                            o.ParentCommand.ControllersLogsGathered.Add(Manager.ControllerID, Manager)
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        ' For these four actions, the cumulative ET and rain totals are zeroed at
                        ' the end of every call, including failed ones. Under other actions, the
                        ' totals keep growing with each good read.
                        Select Case Me.Parent.ActiveCommand.Action
                            Case GenericCommManager.mdlDeclarations.CommActionType_e.GetDiagACC, _
                                GenericCommManager.mdlDeclarations.CommActionType_e.GetProgramParameters, _
                                GenericCommManager.mdlDeclarations.CommActionType_e.StartCycleSoak, _
                                GenericCommManager.mdlDeclarations.CommActionType_e.GetSensorReadings
                                t.ETandRainRetrievalPoint.CumulativeET = 0
                                t.ETandRainRetrievalPoint.CumulativeRainfall = 0
                        End Select

                        WriteToCommLog(t.Site.FullName & ", " & t.FullName & ": Exiting function SendControllerGetET", False, t.HasSeparateDebugFile)
                    Catch ex As Exception
                        ' Errors in the queued-log and reset work are reported here, so they do
                        ' not escape the Finally block.
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try
                End Using
            End If
        End Try
    End Function

#End Region

End Class
