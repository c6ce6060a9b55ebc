' Reads flow totals and module version data from an ACC controller, copies the flow totals into
' the controller object, and reports both to the GUI and comm log. It also checks ET hardware
' readiness, builds ET retrieval events and appends lines to the comm debug log files.
' SYNC_FLOWTOT fills the shared FlowTotals field through GetFlowTotals. It then copies the first
' flow entry into the controller's eight-slot FlowTotals array and its status snapshot. The
' READACCETVERSION overloads set flags on a caller-owned ETCapabilityCheck; the overload without a
' version argument first fetches one into the MyVersion field. WriteToCommLog runs only when the
' ET comm log feature is on, and it rolls a log file over once it passes 5,000,000 bytes.
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports ControllerEmulation

Partial Public Class ACCComManager
    Implements IACCComServer
#Region "Properties/Variables/Events/Enum"
    ''' <summary>
    ''' Raised by 2 around the detailed flow logging block in SYNC_FLOWTOT and lowered by 2
    ''' afterwards; nothing else in this file reads it.
    ''' </summary>
    Private Devel As Integer
    ''' <summary>
    ''' Overwritten by each successful GetFlowTotals call, so it holds the totals from the most
    ''' recent read until the next one.
    ''' </summary>
    Private FlowTotals As AccCoreFramework.structFlowTotals
    ''' <summary>
    ''' Filled by CommServer.GetVersion in the two-argument READACCETVERSION; SYNC_VERSION and the
    ''' other READACCETVERSION overload take a ByRef parameter of the same name that hides this
    ''' field.
    ''' </summary>
    Private MyVersion As AccCoreFramework.structVersion
    ''' <summary>
    ''' Main target file of WriteToCommLog, which also checks it for rollover after every write
    ''' attempt.
    ''' </summary>
    Private sACCCommDebugPath As String
    ''' <summary>
    ''' Second log target, written only when WriteToCommLog is asked to; its size is checked for
    ''' rollover on every call anyway.
    ''' </summary>
    Private sACCCommDebugPathCurrent As String

#End Region
#Region "Sync functions"
    ''' <summary>
    ''' Name: SYNC_FLOWTOT
    ''' Sync Flow totals to the controller object and log totals to comm log.
    ''' </summary>
    ''' <param name="DestinationCtlr"></param>
    ''' <param name="DoLogging"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	7/26/2005	Created
    '''  MLG 947        4/5/2011	Changed Flow to Today flow totals to fix bug 440.
    '''                             Changed FlowTotals back to an array to maintain comatability with all consumers
    '''                             of FlowTotals making minimal changes.
    ''' </history>
    Private Sub SYNC_FLOWTOT(ByVal DestinationCtlr As ACCController, ByVal DoLogging As Boolean)
        Try
            ' Check for true sync; DO the sync
            Dim flowunit As String

            ' Logged totals are formatted with the thread's culture, so group and decimal
            ' separators follow the user's locale even in the English-only log lines.
            Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            ' Scales only the logged figures; the values stored on the controller and in the
            ' snapshot stay in the raw units returned by the read.
            Dim multiplier As Double = 1.0
            Dim sCurrentFlowLine As String
            Dim sDestFlowLine As String
            ' The controller copy, the snapshot and the logged lines (through Slot) all use flow
            ' entry 0; any other entries in FlowTotals.Flow are ignored.
            Const channel As Integer = 0

            Select Case DestinationCtlr.Site.System.WaterFlowUnit
                ' GPM keeps the multiplier at 1.0 and takes its unit text from the localized
                ' string table, while the other units use fixed English constants.
                Case FlowUnit_e.GPM
                    flowunit = I18n.GetString("FRMD_GPM_333")
                Case FlowUnit_e.LPM
                    ' A raw total of 100 logs as 378.50 with this factor.
                    multiplier = 3.785
                    '!!NOTE: English Only for Comm Logging.
                    flowunit = UNITS_LPM
                Case FlowUnit_e.CubicMeters
                    ' 1 gallon is about 0.003785 m³, so a raw 100 logs as 0.38. If WaterFlowUnit
                    ' matches none of these cases, flowunit stays Nothing and the unit line logs
                    ' an empty unit.
                    multiplier = 0.003785411784
                    '!!NOTE: English Only for Comm Logging.
                    flowunit = UNITS_M3PH
            End Select

            ' On success, the read also resets the controller's timeout counter; on failure, the
            ' else branch marks the timeout as failed and leaves the controller's previous totals
            ' untouched.
            If Me.GetFlowTotals(DestinationCtlr, FlowTotals) Then
                Me.UpdateGUI(I18n.GetString("SYNC_GETFLOW_568"), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)
                Me.ResetTimeoutCounter(DestinationCtlr)

                ' The array order is Today, Yesterday, ThisWeek, LastWeek, ThisMonth, LastMonth,
                ' ThisYear, LastYear, so consumers index it by position.
                DestinationCtlr.FlowTotals(0) = CDbl(FlowTotals.Flow(channel).Today)
                DestinationCtlr.FlowTotals(1) = CDbl(FlowTotals.Flow(channel).Yesterday)
                DestinationCtlr.FlowTotals(2) = CDbl(FlowTotals.Flow(channel).ThisWeek)
                DestinationCtlr.FlowTotals(3) = CDbl(FlowTotals.Flow(channel).LastWeek)
                DestinationCtlr.FlowTotals(4) = CDbl(FlowTotals.Flow(channel).ThisMonth)
                DestinationCtlr.FlowTotals(5) = CDbl(FlowTotals.Flow(channel).LastMonth)
                DestinationCtlr.FlowTotals(6) = CDbl(FlowTotals.Flow(channel).ThisYear)
                DestinationCtlr.FlowTotals(7) = CDbl(FlowTotals.Flow(channel).LastYear)

                If DoLogging Then
                    Devel = Devel + 2
                    Dim Slot As Integer = 0

                    ' output flow detail to logger - get unit of measure
                    UpdateGUI("", CommMSGType_e.NoMessage, Nothing, Nothing, False) ' output blank line
                    UpdateGUI(I18n.GetString("SYNC_FLOWTOT_569"), CommMSGType_e.NoDisplay, DestinationCtlr.Site, DestinationCtlr, True)    ' echo message
                    'ML
                    UpdateGUI(String.Format(I18n.GetString("SYNC_SYSTEMU_570"), flowunit), CommMSGType_e.NoDisplay, DestinationCtlr.Site, DestinationCtlr, True)
                    ' "N" gives two decimals with group separators, so a Today of 1234 in GPM
                    ' becomes "TODAY = 1,234.00", which is 16 characters long.
                    sCurrentFlowLine = "TODAY = " & (FlowTotals.Flow(Slot).Today * multiplier).ToString("N", culture)
                    ' Padding to 35 characters lines up the right-hand column; the 16-character
                    ' example gains 19 spaces, while a left part longer than 35 is left as is and
                    ' the second label follows it directly.
                    sDestFlowLine = sCurrentFlowLine.PadRight(35, Convert.ToChar(" "))
                    sDestFlowLine = sDestFlowLine & "YESTERDAY = " & (FlowTotals.Flow(Slot).Yesterday * multiplier).ToString("N", culture)
                    UpdateGUI(sDestFlowLine, CommMSGType_e.LogAndDisplay, DestinationCtlr.Site, DestinationCtlr, True)
                    sCurrentFlowLine = "WEEK-TO-DATE = " & (FlowTotals.Flow(Slot).ThisWeek * multiplier).ToString("N", culture)
                    sDestFlowLine = sCurrentFlowLine.PadRight(35, Convert.ToChar(" "))
                    sDestFlowLine = sDestFlowLine & "LAST WEEK = " & (FlowTotals.Flow(Slot).LastWeek * multiplier).ToString("N", culture)
                    UpdateGUI(sDestFlowLine, CommMSGType_e.LogAndDisplay, DestinationCtlr.Site, DestinationCtlr, True)
                    sCurrentFlowLine = "MONTH-TO-DATE = " & (FlowTotals.Flow(Slot).ThisMonth * multiplier).ToString("N", culture)
                    sDestFlowLine = sCurrentFlowLine.PadRight(35, Convert.ToChar(" "))
                    sDestFlowLine = sDestFlowLine & "LAST MONTH = " & (FlowTotals.Flow(Slot).LastMonth * multiplier).ToString("N", culture)
                    UpdateGUI(sDestFlowLine, CommMSGType_e.LogAndDisplay, DestinationCtlr.Site, DestinationCtlr, True)
                    sCurrentFlowLine = "YEAR-TO-DATE = " & (FlowTotals.Flow(Slot).ThisYear * multiplier).ToString("N", culture)
                    sDestFlowLine = sCurrentFlowLine.PadRight(35, Convert.ToChar(" "))
                    sDestFlowLine = sDestFlowLine & "LAST YEAR = " & (FlowTotals.Flow(Slot).LastYear * multiplier).ToString("N", culture)
                    UpdateGUI(sDestFlowLine, CommMSGType_e.LogAndDisplay, DestinationCtlr.Site, DestinationCtlr, True)

                    UpdateGUI("", CommMSGType_e.NoMessage, Nothing, Nothing, False)
                    Devel = Devel - 2

                End If
                ' LOG LOGGER #####################################################################
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.LastMonth = CStr(FlowTotals.Flow(channel).LastMonth)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.LastWeek = CStr(FlowTotals.Flow(channel).LastWeek)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.LastYear = CStr(FlowTotals.Flow(channel).LastYear)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.ThisMonth = CStr(FlowTotals.Flow(channel).ThisMonth)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.ThisWeek = CStr(FlowTotals.Flow(channel).ThisWeek)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.ThisYear = CStr(FlowTotals.Flow(channel).ThisYear)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.Today = CStr(FlowTotals.Flow(channel).Today)
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.YesterDay = CStr(FlowTotals.Flow(channel).Yesterday)
                ' These status flags change only on a successful read, and together with the
                ' copied totals they mark the snapshot, its flow summary and the site system for
                ' saving.
                DestinationCtlr.LastComStatusSnapshot.DataStatus = SharedLib.DataStatus_e.NeedsSave
                DestinationCtlr.LastComStatusSnapshot.LastFlowSummary.DataStatus = SharedLib.DataStatus_e.NeedsSave
                DestinationCtlr.Site.System.DataStatus = SharedLib.DataStatus_e.Dirty
                ' ###################################################################################

            Else
                Me.UpdateGUI(I18n.GetString("SYNC_GETCURR_571"), CommMSGType_e.LogOnly, Nothing, Nothing, False)
                Me.SetTimeoutToFailure(DestinationCtlr)
            End If

        Catch ex As Exception
            ' Any exception is handled here and the sub returns normally, so if one occurs partway
            ' through, the slots or snapshot fields already written keep their new values.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Formats one version line per known module type for display. The ByRef MyVersion parameter
    ''' hides the field of the same name.
    ''' </summary>
    Friend Sub SYNC_VERSION(ByRef MyVersion As AccCoreFramework.structVersion)

        Dim S As String
        Dim Inx As Integer

        Try

            ' Nothing is reported unless the active command is a comm check, so ordinary syncs
            ' skip version output entirely.
            If Not ActiveCommand.IsCommCheck Then Return

            ' An empty ModuleInfo array produces no output; an unset one raises an exception on
            ' Length that the catch block handles.
            If MyVersion.ModuleInfo.Length > 0 Then
                For Inx = 0 To MyVersion.ModuleInfo.Length - 1
                    Select Case MyVersion.ModuleInfo(Inx).ModType
                        Case AccCoreFramework.enumModuleTypes.ETModule '3
                            ' ET modules at or above 2550 get an error message instead of a
                            ' version string.
                            If MyVersion.ModuleInfo(Inx).ModVersion < 2550 Then
                                ' Version text is ModVersion/100 with two decimals, then a dot,
                                ' then the last three characters of ModEngRev/1000 with three
                                ' decimals. For example, ModVersion 412 and ModEngRev 7 give
                                ' "4.12" & "." & "007" = "4.12.007", with the decimal separator
                                ' taken from the current culture.
                                S = Format(Val(MyVersion.ModuleInfo(Inx).ModVersion) / 100, "N2") & "." & Right(Format(MyVersion.ModuleInfo(Inx).ModEngRev / 1000, "N3"), 3)
                                Call UpdateGUI(String.Format(I18n.GetString("SYNC_ETSENSO_572"), S), CommMSGType_e.LogAndDisplay, Nothing, Nothing, True)
                            Else
                                Call UpdateGUI(I18n.GetString("SYNC_ETSENSO_573"), CommMSGType_e.QuickError, Nothing, Nothing, True)
                            End If
                        Case AccCoreFramework.enumModuleTypes.MasterModule '0
                            S = Format(Val(MyVersion.ModuleInfo(Inx).ModVersion) / 100, "N2") & "." & Right(Format(MyVersion.ModuleInfo(Inx).ModEngRev / 1000, "N3"), 3)
                            UpdateGUI(String.Format(I18n.GetString("SYNC_MASTERM_574"), S), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)
                        Case AccCoreFramework.enumModuleTypes.AdMirrSlave
                            S = Format(Val(MyVersion.ModuleInfo(Inx).ModVersion) / 100, "N2") & "." & Right(Format(MyVersion.ModuleInfo(Inx).ModEngRev / 1000, "N3"), 3)
                            UpdateGUI(String.Format(I18n.GetString("SYNC_ADMSLOT_1987"), MyVersion.ModuleInfo(Inx).SlotNumber, S), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)
                        Case AccCoreFramework.enumModuleTypes.AdMirrAux
                            ' When both numbers are zero, the aux slot gets only its slot-number
                            ' message with no version.
                            If (MyVersion.ModuleInfo(Inx).ModVersion + MyVersion.ModuleInfo(Inx).ModEngRev) > 0 Then
                                S = Format(Val(MyVersion.ModuleInfo(Inx).ModVersion) / 100, "N2") & "." & Right(Format(MyVersion.ModuleInfo(Inx).ModEngRev / 1000, "N3"), 3)
                                UpdateGUI(String.Format(I18n.GetString("SYNC_ADMAUXS_1988"), MyVersion.ModuleInfo(Inx).SlotNumber, S), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)
                            Else
                                UpdateGUI(String.Format(I18n.GetString("SYNC_ADMAUXS_575"), MyVersion.ModuleInfo(Inx).SlotNumber), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)
                            End If
                        ' ATDMSBus and ATDMSMirror modules, and any type not listed, produce no
                        ' output.
                        Case AccCoreFramework.enumModuleTypes.ATDMSBus
                            '' This added to avoid problem MLG 221
                        Case AccCoreFramework.enumModuleTypes.ATDMSMirror
                            '' This added to avoid problem MLG 221
                        Case AccCoreFramework.enumModuleTypes.Slave
                            S = Format(Val(MyVersion.ModuleInfo(Inx).ModVersion) / 100, "N2") & "." & Right(Format(MyVersion.ModuleInfo(Inx).ModEngRev / 1000, "N3"), 3)

                            'ML
                            UpdateGUI(String.Format(I18n.GetString("SYNC_STATION_576"), MyVersion.ModuleInfo(Inx).SlotNumber, S), CommMSGType_e.LogAndDisplay, Nothing, Nothing, False)


                    End Select
                Next Inx
            End If

        Catch Ex As Exception
            mUnknownExceptionHandler.HandleException(Ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Checks ET readiness from version data the caller has already read. Unlike the other
    ''' overload, this one does not query the controller.
    ''' </summary>
    Private Function READACCETVERSION(ByVal CMD As CommAction, ByVal CTLR As ACCController, ByRef ET_Cap As AccCoreFramework.ETCapabilityCheck, ByRef MyVersion As AccCoreFramework.structVersion) As ETRetrievalResult
        Try
            Dim Result As Boolean

            Dim MasterModOK As Boolean
            Dim ETSensorOK As Boolean

            ' Result is fixed at True here, so the Failed early exit below is not taken in this
            ' overload.
            Result = True

            Dim bUseAccommDir As Boolean = CTLR.HasSeparateDebugFile
            Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": Performing ET Hardware Readiness check.", False, bUseAccommDir)
            Try


                ' Check for command misses
                If Not Result Then READACCETVERSION = ETRetrievalResult.Failed : Exit Function

                ' validate ET Capabilities
                If MyVersion.FirmwareVersion >= 400 Then
                    ET_Cap.FPOK = True
                Else
                    Call UpdateGUI(I18n.GetString("SYNC_ACCFACE_577"), CommMSGType_e.QuickError, CTLR.Site, CTLR, False)
                    Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": ACC facepack is not ET capable. Version < 400", False, bUseAccommDir)
                End If

                ET_Cap.Versions = MyVersion
                ' The ET_Cap flags are only ever set to True here, so flags left True by an
                ' earlier use of the same structure stay True.
                If MyVersion.ModuleInfo.Length > 0 Then
                    ' for each module 
                    For i As Integer = 0 To MyVersion.ModuleInfo.Length - 1
                        ' check sensor and master modules
                        Select Case MyVersion.ModuleInfo(i).ModType
                            Case AccCoreFramework.enumModuleTypes.ETModule
                                UpdateGUI(I18n.GetString("SYNC_ACCISET_578"), CommMSGType_e.LogAndDisplay, CTLR.Site, CTLR, False)
                                ' Any ET module present counts as OK; its version only chooses
                                ' between the version message and the error message.
                                ETSensorOK = True
                                ET_Cap.ETSensorOK = True
                                ' if new sensor module
                                If MyVersion.ModuleInfo(i).ModVersion < 2550 Then
                                    Dim S As String

                                    S = Format(Val(MyVersion.ModuleInfo(i).ModVersion) / 100, "N2") & "." & _
                                                 Right(Format(MyVersion.ModuleInfo(i).ModEngRev / 1000, "N3"), 3)
                                    Call UpdateGUI(String.Format(I18n.GetString("SYNC_ETSENSO_572"), S), CommMSGType_e.LogAndDisplay, CTLR.Site, CTLR, False)
                                Else
                                    ' FAIL
                                    Call UpdateGUI(I18n.GetString("SYNC_ETSENSO_573"), CommMSGType_e.QuickError, CTLR.Site, CTLR, True)
                                End If
                            Case AccCoreFramework.enumModuleTypes.MasterModule
                                ' A master module counts only when its ModVersion is 400 or more.
                                If MyVersion.ModuleInfo(i).ModVersion >= 400 Then
                                    MasterModOK = True
                                    ET_Cap.MasterModOK = True
                                Else
                                    ' FAIL
                                    Call UpdateGUI(I18n.GetString("SYNC_ACCMAST_579"), CommMSGType_e.QuickError, CTLR.Site, CTLR, True)
                                End If
                            Case Else  ' do nothing
                        End Select
                    Next
                End If
                '  return combined return
                If MasterModOK And ETSensorOK Then
                    READACCETVERSION = ETRetrievalResult.OK
                Else
                    Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": ET Hardware Readiness Check = NOT SUPPORTED", False, bUseAccommDir)
                    READACCETVERSION = ETRetrievalResult.NotSupported
                End If

            Catch ex As Exception
                ' After a handled exception, the function returns ETRetrievalResult's default
                ' (zero) value because nothing was assigned.
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try


        Catch Ex As Exception
            mUnknownExceptionHandler.HandleException(Ex, True)

        End Try
    End Function

    ''' <summary>
    ''' Reads the version from the controller first, then applies the same readiness rules as the
    ''' other overload. The fetched data is left in the MyVersion field.
    ''' </summary>
    Private Function READACCETVERSION(ByVal CMD As CommAction, ByVal CTLR As ACCController, ByRef ET_Cap As AccCoreFramework.ETCapabilityCheck) As ETRetrievalResult
        Try
            Dim Result As Boolean

            Dim MasterModOK As Boolean
            Dim ETSensorOK As Boolean

            ' The controller address is narrowed with CShort; the version lands in the MyVersion
            ' field, which persists on the instance after this call.
            Result = CommServer.GetVersion(CShort(CTLR.ControllerAddress), MyVersion, AccCoreFramework.AccCore.CommErrors.NoError)

            Dim bUseAccommDir As Boolean = CTLR.HasSeparateDebugFile
            ' The readiness log line is written before the read result is checked, so it appears
            ' even when the read fails.
            Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": Performing ET Hardware Readiness check.", False, bUseAccommDir)
            Try


                ' Check for command misses
                If Not Result Then READACCETVERSION = ETRetrievalResult.Failed : Exit Function

                ' validate ET Capabilities
                If MyVersion.FirmwareVersion >= 400 Then
                    ET_Cap.FPOK = True
                Else
                    Call UpdateGUI(I18n.GetString("SYNC_ACCFACE_577"), CommMSGType_e.QuickError, CTLR.Site, CTLR, False)
                    Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": ACC facepack is not ET capable. Version < 400", False, bUseAccommDir)
                End If

                ET_Cap.Versions = MyVersion
                If MyVersion.ModuleInfo.Length > 0 Then
                    ' for each module 
                    For i As Integer = 0 To MyVersion.ModuleInfo.Length - 1
                        ' check sensor and master modules
                        Select Case MyVersion.ModuleInfo(i).ModType
                            Case AccCoreFramework.enumModuleTypes.ETModule
                                UpdateGUI(I18n.GetString("SYNC_ACCISET_578"), CommMSGType_e.LogAndDisplay, CTLR.Site, CTLR, False)
                                ETSensorOK = True
                                ET_Cap.ETSensorOK = True
                                ' if new sensor module
                                If MyVersion.ModuleInfo(i).ModVersion < 2550 Then
                                    Dim S As String
                                    S = Format(Val(MyVersion.ModuleInfo(i).ModVersion) / 100, "N2") & "." & _
                                                 Right(Format(MyVersion.ModuleInfo(i).ModEngRev / 1000, "N3"), 3)
                                    ' Identical to the other overload's ET branch except for the
                                    ' message key used for the version text.
                                    Call UpdateGUI(String.Format(I18n.GetString("SYNC_ETSENSO_581"), S), CommMSGType_e.LogAndDisplay, CTLR.Site, CTLR, False)
                                Else
                                    ' FAIL
                                    Call UpdateGUI(I18n.GetString("SYNC_ETSENSO_573"), CommMSGType_e.QuickError, CTLR.Site, CTLR, True)
                                End If

                            Case AccCoreFramework.enumModuleTypes.MasterModule
                                If MyVersion.ModuleInfo(i).ModVersion >= 400 Then
                                    MasterModOK = True
                                    ET_Cap.MasterModOK = True
                                Else
                                    ' FAIL
                                    Call UpdateGUI(I18n.GetString("SYNC_ACCMAST_579"), CommMSGType_e.QuickError, CTLR.Site, CTLR, True)
                                End If
                            Case Else  ' do nothing
                        End Select


                    Next
                End If
                '  return combined return
                If MasterModOK And ETSensorOK Then
                    READACCETVERSION = ETRetrievalResult.OK
                Else
                    Me.WriteToCommLog(CTLR.Site.FullName & ", " & CTLR.FullName & ": ET Hardware Readiness Check = NOT SUPPORTED", False, bUseAccommDir)
                    READACCETVERSION = ETRetrievalResult.NotSupported
                End If

            Catch ex As Exception
                mUnknownExceptionHandler.HandleException(ex, True)
            End Try


        Catch Ex As Exception
            mUnknownExceptionHandler.HandleException(Ex, True)

        End Try
    End Function

#End Region


    ''' <summary>
    ''' Builds an event from accumulations and a revision supplied by the caller. Weather readings
    ''' are zeroed, and the rolling rate is carried over from the controller's last retrieval point.
    ''' </summary>
    Public Function CreateETRetrievalEvent(ByVal cmd As CommAction, ByVal ctlr As ControllerBase, ByVal ETVal As Double, ByVal rain As Double, ByVal Rev As String) As ETRetrivalEvent

        Try
            Dim retData As ETRetrivalEvent
            retData = New ETRetrivalEvent()
            ' we should pass this info from under the hood
            retData.ETMode = ctlr.ETMode
            retData.ETAccumulation = ETVal
            retData.RainAccumulation = rain
            ' we don't need an update for this value, just don't
            '   loose the value we got on our last rtrv cmd
            retData.RollingETRate = ctlr.ETandRainRetrievalPoint.Last24HourETRate
            retData.CommActionType = cmd.Action
            retData.Temp = 0
            retData.Humidity = 0
            retData.Solar = 0
            retData.WindHour = 0
            retData.WindMinute = 0
            retData.Revision = Rev
            retData.Controller = ctlr

            ' The controller must implement IETController; if it does not, DirectCast throws, the
            ' handler runs, and the function returns Nothing instead of an event.
            ctlr.ETCoast = Me.GetAveragedET(3, DirectCast(ctlr, ControllerEmulation.IETController), retData)
            Return retData
        Catch ex As Exception
            Dim m_excephandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SyncMGR")
            m_excephandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Builds an event for an ACC controller with no new readings: both accumulations are zero and
    ''' Revision holds the literal "INVALID".
    ''' </summary>
    Public Function CreateETRetrievalEvent(ByVal cmd As CommAction, ByVal ctlr As ACCController) As ETRetrivalEvent


        Try
            Dim retData As ETRetrivalEvent
            retData = New ETRetrivalEvent()
            ' we should pass this info from under the hood
            retData.ETMode = ctlr.ETandRainRetrievalPoint.Mode
            retData.ETAccumulation = 0.0
            retData.RainAccumulation = 0.0
            ' we don't need an update for this value, just don't
            '   loose the value we got on our last rtrv cmd
            retData.RollingETRate = ctlr.ETandRainRetrievalPoint.Last24HourETRate
            retData.CommActionType = cmd.Action
            retData.Temp = 0
            retData.Humidity = 0
            retData.Solar = 0
            retData.WindHour = 0
            retData.WindMinute = 0
            ' Revision is fixed text rather than a value read from the controller, unlike the
            ' overload that accepts a revision argument.
            retData.Revision = "INVALID"
            retData.Controller = ctlr
            ' call to shared function to calculate et coast (clearsky)
            ctlr.ETCoast = Me.GetAveragedET(3, DirectCast(ctlr, ControllerEmulation.IETController), retData)


            Return retData
        Catch ex As Exception
            Dim m_excephandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SyncMGR")
            m_excephandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary> Write to the comm log. </summary>
    Private Function WriteToCommLog(ByVal Line As String, Optional ByVal ExtraLines As Boolean = False, Optional ByVal bWriteAccCommOnlyAsWell As Boolean = False) As Boolean
        ' When the ET comm log feature is off, this returns before any file is opened, so no
        ' rollover check runs either.
        If Not ApplicationFeaturesManager.WriteToETCommLog Then Return Nothing
        Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")

        Try
            Dim i = Now
            ' The timestamp is the date, the short time, then ":ss:fff"; for example, second 7 and
            ' millisecond 42 append ":07:042" before " -- " and the text.
            Dim logline As String = Now.Date & " " & FormatDateTime(i, DateFormat.ShortTime) & ":" & Format(i.Second, "00") & ":" & Format(i.Millisecond, "000") & " -- " & Line

            ' Each call opens the file in append mode and closes it again, so no handle is held
            ' between calls.
            Using swd As New System.IO.StreamWriter(sACCCommDebugPath, True)
                swd.AutoFlush = True
                If ExtraLines Then
                    ' With ExtraLines set, the Line text is dropped and WriteLine of CrLf leaves
                    ' two line breaks in the file.
                    swd.WriteLine(ControlChars.CrLf)
                Else
                    swd.WriteLine(logline)
                End If
                swd.Close()
            End Using

            ' The same line goes to the second file only on request, so it holds a subset of the
            ' main log's entries.
            If bWriteAccCommOnlyAsWell Then
                Using swd As New System.IO.StreamWriter(sACCCommDebugPathCurrent, True)
                    swd.AutoFlush = True
                    If ExtraLines Then
                        swd.WriteLine(ControlChars.CrLf)
                    Else
                        swd.WriteLine(logline)
                    End If
                    swd.Close()
                End Using
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        Finally
            'keep loggger to 5meg
            Try
                ' Runs in Finally, so the size check happens even after a failed write; each file
                ' is backed up separately once it exceeds 5,000,000 bytes.
                Dim f As New System.IO.FileInfo(sACCCommDebugPath)
                Dim fmtDate As String
                fmtDate = "00"
                If f.Exists Then
                    If f.Length > 5000000 Then ' 5M
                        BackupACCCommLogFile(sACCCommDebugPath)
                    End If
                End If
                ' The second file is checked even when this call did not write to it.
                f = New System.IO.FileInfo(sACCCommDebugPathCurrent)
                If f.Exists Then
                    If f.Length > 5000000 Then ' 5M
                        BackupACCCommLogFile(sACCCommDebugPathCurrent)
                    End If
                End If
            Catch e As Exception
                myExceptionHandler.HandleException(e, True)
            End Try

        End Try


    End Function
End Class
