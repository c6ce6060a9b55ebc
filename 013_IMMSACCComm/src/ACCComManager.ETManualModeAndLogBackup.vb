' Two jobs are handled here: moving the comm log file aside once it grows past about 5 MB, and
' handling ET (evapotranspiration) when a controller is in manual mode. CreateETRetrievalEvent
' copies sensor readings and the controller's ET/rain retrieval point into an event, and stores a
' fresh ETCoast value on the controller as a side effect. DoETInManualMode reads that ETCoast (or
' the 24-hour rate), computes a pro-rated ET amount from the time since the last retrieval, and
' writes the results back into the controller's retrieval point. It then zeroes applied minutes
' and ET program runtimes and hands the controller to the shared ControllerBase ET update
' routines. CreateETDailyDetailRec removes one controller's ETDetailDataPoints rows for one date.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Imports AccServerCore.AccCoreFramework.AccCore
Imports DraraRen.GlobalUtility
Imports ControllerEmulation
Imports ControllerEmulation.CommonLib64
Imports ControllerEmulation.SharedLib
Imports System.Net.Sockets
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports System.Text
Imports ETCalc.ETCalculation
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.StationRunData
Imports AccServerCore.AccCoreFramework
Imports System.Security.Permissions
Imports GenericCommManager
Imports DraraRen
Imports L337Toolkit
Imports L337Toolkit.FileUtility
Imports System.Xml.XPath

Partial Public Class ACCComManager
    Implements IACCComServer

#Region "Methods"


    ''' <summary>
    ''' The log is renamed to ETComm_M.D.YYYY_HHMM.SS.am|pm.log in the folder chosen by
    ''' GetFolderPath2MoveLogFile, but only when it is larger than 5,000,000 bytes. Month and day
    ''' are not zero-padded and the hour stays on a 24-hour clock even though am/pm is appended, so
    ''' 14:30:07 gives "1430.07.pm" and 9:05:07 gives "0905.07.am".
    ''' </summary>
    Private Sub BackupACCCommLogFile(ByVal Path2Log As String)
        Dim dc As FileInfo
        Dim s As String
        Dim m As String
        Dim PostFix As String
        Dim HHMMSS As String

        Try

            ' FileInfo.Length throws FileNotFoundException when no file exists at Path2Log, and
            ' the outer handler catches it.
            dc = New FileInfo(Path2Log)

            If DateTime.Now.Hour.ToString().Length = 1 Then
                s = "0" + DateTime.Now.Hour.ToString()
            Else
                ' With Option Strict Off the two-digit Integer hour is converted to String
                ' implicitly.
                s = DateTime.Now.Hour
            End If

            If DateTime.Now.Minute.ToString().Length = 1 Then
                m = "0" + DateTime.Now.Minute.ToString()
            Else
                m = DateTime.Now.Minute
            End If

            If DateTime.Now.Hour < 12 Then
                PostFix = "am"
            Else
                PostFix = "pm"
            End If

            ' The "00" format pads seconds, so 7 becomes "07".
            HHMMSS = Format(DateTime.Now.Second, "00")


            'Make sure the file is at least 5MB
            If dc.Length > (5000000) Then
                Try

                    ' Only files over the size threshold reach this point. A Nothing or empty
                    ' folder means the folder lookup failed, and the log is left where it is.
                    Dim filepath As String = GetFolderPath2MoveLogFile()
                    If String.IsNullOrEmpty(filepath) Then Exit Sub

                    ' After the move no file remains at Path2Log, so the next log write starts a
                    ' new file. If two backups land in the same second, MoveTo throws because the
                    ' target already exists, and the inner handler reports it.
                    dc.MoveTo(filepath & "\ETComm_" & DateTime.Now.Month & "." & DateTime.Now.Day & "." & DateTime.Now.Year & "_" & s & m & "." & HHMMSS & "." & PostFix & ".log")

                Catch excpt As Exception
                    mUnknownExceptionHandler.HandleException(excpt, True)
                End Try

            End If

        Catch excpt As Exception
            mUnknownExceptionHandler.HandleException(excpt, True)
        End Try

    End Sub


    ''' <summary>
    ''' The backup folder depends on the entry assembly name. Names matching IMMS* use
    ''' CommonApplicationData\GarviNia\IMMS, names matching Surveyor* use the application startup
    ''' folder, and any other name uses CommonApplicationData\GarviNia\&lt;assembly name&gt;. The
    ''' function returns Nothing on any exception.
    ''' </summary>
    Private Shared Function GetFolderPath2MoveLogFile() As String
        Try
            Dim asmName As System.Reflection.AssemblyName
            ' GetEntryAssembly returns Nothing when the entry point is not managed code. GetName
            ' then throws, and the outer catch turns that into a Nothing result.
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            asmName = asm.GetName()

            ' Like uses binary (case-sensitive) comparison because no Option Compare is set, so
            ' "IMMSServer" matches and "immsServer" does not.
            If asmName.Name Like "IMMS*" Then
                ' A failure to create the IMMS folder is swallowed and the path is still returned.
                ' Any resulting error then surfaces in the caller's MoveTo and is handled there.
                Try
                    If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS") Then
                        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS")
                    End If
                Catch ex As Exception
                End Try

                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS"
            End If

            If asmName.Name Like "Surveyor*" Then
                Return Application.StartupPath
            End If

            ' Unlike the IMMS branch, a failure to create this folder goes to the outer handler
            ' and the function returns Nothing.
            If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & asmName.Name) Then
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & asmName.Name)
            End If

            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & asmName.Name

        Catch ex As Exception
            Dim handler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ACCClasses")
            handler.HandleException(ex, True)
        End Try

        ' Reached only after an exception, because every successful branch returns earlier.
        Return Nothing
    End Function


    ''' <summary>
    ''' The event is built from two sources: weather values from stSR, and mode, accumulations and
    ''' rolling rate from the controller's ETandRainRetrievalPoint. The function returns Nothing if
    ''' an unexpected exception escapes to the outer handler.
    ''' </summary>
    Public Function CreateETRetrievalEvent(ByVal cmd As CommAction, ByVal ctlr As ControllerBase, ByVal stSR As structETSensorReadings) As ETRetrivalEvent
        Dim ethandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SyncMGR")

        Try
            Dim EV As ETRetrivalEvent = New ETRetrivalEvent

            'Extract the Common (read) data frame values


            If stSR.Revision = 255 Then  'We need to get it direct from the controller

                EV.Revision = CStr(255)
                Return EV

            End If

            EV.ETMode = ctlr.ETandRainRetrievalPoint.Mode


            Try
                ' A failure reading the ET accumulation is reported, but a failure on the rain
                ' accumulation below is ignored silently. In both cases the event field keeps its
                ' default value.
                EV.ETAccumulation = ctlr.ETandRainRetrievalPoint.LastETAccumulation
            Catch exp As Exception
                ethandler.HandleException(exp, True)
            End Try

            Try
                EV.RainAccumulation = ctlr.ETandRainRetrievalPoint.lastRainAccumulation ' inches

            Catch exp As Exception

            End Try


            EV.RollingETRate = ctlr.ETandRainRetrievalPoint.Last24HourETRate

            EV.CommActionType = cmd.Action

            EV.Temp = stSR.Temperature

            EV.Humidity = stSR.Humidity

            EV.Solar = stSR.SolarRadiation

            EV.WindHour = stSR.WindHour

            EV.WindMinute = stSR.WindMinute

            EV.Revision = stSR.Revision

            ' Controller must be set before GetAveragedET because the event is passed to it.
            EV.Controller = ctlr

            ' This ETCoast value is what DoETInManualMode uses later when called with
            ' blnUseETCoast True.
            ctlr.ETCoast = GetAveragedET(3, ctlr, EV)

            Return EV

        Catch e As Exception
            ethandler.HandleException(e, True)

        End Try

    End Function

    ''' <summary>
    ''' ETVal is an output: it receives the pro-rated ET, 0 when the elapsed time is zero, negative
    ''' or unknown, and at most 1.75. The function returns False only when the last retrieval time
    ''' lies in the future or an unexpected exception occurs.
    ''' </summary>
    Public Function DoETInManualMode(ByVal cmd As CommAction, ByVal ctlr As ControllerBase,
        ByRef ETVal As Double, ByVal blnUseETCoast As Boolean, Optional ByVal blnAsWarning As Boolean = False) As Boolean
        Try
            Dim comErr As Object
            Dim blnReconcileStaLog As Boolean
            Dim stlog() As structStationEventLog

            Dim strETRate As String 'place to store the ET rate in String form for display in the GUI

            Dim RetrievalDelta As Integer
            Dim RetrievalDeltaInHours As Double
            Dim RetrievalDeltaMinutes As String

            strETRate = ctlr.ETRateUnitsDisplayText

            ' RainON is taken from HasSeparateDebugFile and only passed on as WriteToCommLog's
            ' third argument.
            Dim RainON As Boolean = ctlr.HasSeparateDebugFile

            If blnAsWarning Then
                UpdateGUI(I18n.GetString("SYNC_RUNNING_582"), CommMSGType_e.ACCWarning2, ctlr.Site, ctlr, False)
            Else
                UpdateGUI(I18n.GetString("SYNC_RUNNING_582"), CommMSGType_e.Normal, ctlr.Site, ctlr, False)
            End If
            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Running ET in Manual Mode", False, RainON)

            Dim waterFlowConvFact As Double
            ' The factor only affects displayed and logged rounding. Stored values such as
            ' ETAmount stay unconverted.
            waterFlowConvFact = 1.0#
            If ctlr.Site.System.WaterFlowUnit <> FlowUnit_e.Gallons Then
                waterFlowConvFact = ControllerBase.InchesToMillimeters(1.0#)
            End If

            Dim ETRainRate As Double
            Dim rainfall As Double

            ' Coast mode uses the controller's ETCoast rate and forces rainfall to 0. Otherwise
            ' the controller's ETRate24Hour and its Rainfall are used. Either way, the mode chosen
            ' is recorded on the retrieval point.
            If blnUseETCoast Then
                ETRainRate = ctlr.ETCoast
                ctlr.ETandRainRetrievalPoint.Mode = ETMode.COAST
                UpdateGUI(String.Format(I18n.GetString("SYNC_USINGET_583"), Math.Round((ETRainRate * waterFlowConvFact), 2), strETRate), CommMSGType_e.Information, ctlr.Site, ctlr, False) ' [Sync] Using ET Coast rate of # in/24 hours
                WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Using ET Coast rate = " & ctlr.ETCoast, False, RainON)
                rainfall = 0

            Else ' use rolling 24 ET rate
                ETRainRate = ctlr.ETRate24Hour ' This is the rolling 24 hour ET rate
                ctlr.ETandRainRetrievalPoint.Mode = ETMode.NonCoast
                UpdateGUI(String.Format(I18n.GetString("SYNC_USUALET_584"), Math.Round((ctlr.ETRate24Hour * waterFlowConvFact), 2), strETRate), CommMSGType_e.Information, ctlr.Site, ctlr, False) ' [Sync] Using Site's usual ET rate of # in/24 hours
                rainfall = ctlr.Rainfall
                WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Using Manual ET rate = " & ctlr.ETRate24Hour, False, RainON)

            End If

            Dim ETRatePerHour As Double 'used to store the ET rate as a per hour rate

            ' For example, a daily rate of 0.24 gives 0.01 per hour.
            ETRatePerHour = ETRainRate / 24.0# 'Computer an hourly ET rate based on the 24Hour Rate

            blnReconcileStaLog = False

            Try
                WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Computing Pro-rated ET amount", False, RainON)

                ' A retrieval time that is not a date, or is earlier than 2005-01-01, counts as
                ' unknown and leads to zero ET.
                If IsDate(ctlr.ETandRainRetrievalPoint.RetrievalTime) AndAlso ctlr.ETandRainRetrievalPoint.RetrievalTime >= DateValue("2005-01-01 00:00:00") Then

                    WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Last ET Retrieval time = " & ctlr.ETandRainRetrievalPoint.RetrievalTime, False, ctlr.HasSeparateDebugFile)

                    ' DateDiff counts minute boundaries crossed, not full elapsed minutes. With
                    ' 0.01 per hour, 150 minutes gives 2.5 hours and an ET of 0.025.
                    RetrievalDelta = DateDiff(DateInterval.Minute, ctlr.ETandRainRetrievalPoint.RetrievalTime, Now)

                    UpdateGUI(String.Format(I18n.GetString("SYNC_LASTETS_585"), ctlr.ETandRainRetrievalPoint.RetrievalTime), CommMSGType_e.Information2, ctlr.Site, ctlr, False)
                    If RetrievalDelta > 0 Then

                        RetrievalDeltaInHours = RetrievalDelta / 60.0#
                        ETVal = ETRatePerHour * RetrievalDeltaInHours

                        ' The cap limits long gaps. At 0.01 per hour, eight days (11,520 minutes)
                        ' gives 1.92, which is cut to 1.75.
                        If ETVal > 1.75 Then
                            ETVal = 1.75
                            UpdateGUI("Computed ET = " & Math.Round(ETVal * waterFlowConvFact, 4) & ctlr.ETUnitsDisplayText, CommMSGType_e.Information2, ctlr.Site, ctlr, False)
                            UpdateGUI("Computed ET limit of " & Math.Round(1.75 * waterFlowConvFact, 4) & " enforced", CommMSGType_e.Information2, ctlr.Site, ctlr, False)
                            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": ET being restriced to " & Math.Round(1.75 * waterFlowConvFact, 4) & ctlr.ETUnitsDisplayText, False, RainON)

                        End If

                        RetrievalDeltaMinutes = DHMS(CType(Now, DateTime), CType(ctlr.ETandRainRetrievalPoint.RetrievalTime, DateTime), False)

                        WriteToCommLog("Time since last ET Retrieve = " & RetrievalDeltaMinutes, False, RainON)

                        UpdateGUI("Computed ET Accumulation = " & Math.Round(ETVal * waterFlowConvFact, 4) & ctlr.ETUnitsDisplayText, CommMSGType_e.Information2, ctlr.Site, ctlr, False)
                        WriteToCommLog("Computed ET Accumulation = " & Math.Round(ETVal * waterFlowConvFact, 4) & ctlr.ETUnitsDisplayText, False, RainON)


                    ElseIf RetrievalDelta = 0 Then
                        ' A retrieval in the same minute accrues nothing, but unlike the
                        ' future-time case below, processing continues and the controller state is
                        ' still updated.
                        RetrievalDeltaInHours = 0.0
                        ETVal = 0.0


                        UpdateGUI(String.Format(I18n.GetString("SYNC_LASTETS_585"), ctlr.ETandRainRetrievalPoint.RetrievalTime), CommMSGType_e.Information2, ctlr.Site, ctlr, True)
                        WriteToCommLog("Last ET Sync Time = " & ctlr.ETandRainRetrievalPoint.RetrievalTime, False, False)
                        UpdateGUI(I18n.GetString("SYNC_NOETACC_586"), CommMSGType_e.ACCWarning2, ctlr.Site, ctlr, True) ' No ET accrual since last Sync
                        WriteToCommLog("No ET accrual since last Sync", False, RainON)

                    Else
                        ' A negative delta means the stored retrieval time is in the future. The
                        ' method returns False before any controller state is written, and the
                        ' caller's ETVal is set to 0.
                        RetrievalDeltaInHours = CDbl(RetrievalDelta / 60.0#)
                        ETVal = 0.0
                        UpdateGUI(String.Format(I18n.GetString("SYNC_LASTSYN_587"), Math.Round(RetrievalDeltaInHours, 4)), CommMSGType_e.ACCWarning2, ctlr.Site, ctlr, False) 'Last Sync Time exceeds current time by # hours
                        WriteToCommLog("Last Sync Time exceeds current time by " & Math.Round(RetrievalDeltaInHours, 4) & " hours", False, RainON)
                        WriteToCommLog("Exiting DoETInManualMode", False, RainON)
                        Return False


                    End If
                    blnReconcileStaLog = True


                    WriteToCommLog("blnReconcileStaLog = True", False, RainON)

                Else
                    UpdateGUI(I18n.GetString("SYNC_LASTETS_588"), CommMSGType_e.ACCWarning2, ctlr.Site, ctlr, True) ' Computed ET Accumulation = 0, since last Sync Time is unknown
                    UpdateGUI("Computed ET Accumulation = 0, since last Sync Time is unknown", CommMSGType_e.ACCWarning2, ctlr.Site, ctlr, True)
                    WriteToCommLog("Computed ET Accumulation = 0, since last Sync Time is unknown", False, RainON)


                    ETVal = 0
                End If
            Catch excpt As Exception
                ' Errors here are only logged. ETVal keeps whatever value it held, possibly the
                ' caller's incoming value, and processing continues.
                WriteToCommLog("Error in DoETInManualMode: Manual ET accrual calculation section", False, RainON)
            End Try

            ' From here on the results are written back to the controller whether the elapsed time
            ' was positive, zero or unknown.
            ctlr.ETAmount = ETVal
            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": ETAmount = " & ETVal, False, RainON)
            ctlr.Rainfall = rainfall
            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Rainfall = " & rainfall, False, RainON)

            ctlr.ETandRainRetrievalPoint.LastETAccumulation = ETVal
            ctlr.ETandRainRetrievalPoint.lastRainAccumulation = rainfall

            ctlr.ETandRainRetrievalPoint.Last24HourETRate = ETRainRate
            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": ET Rate used = " & ETRainRate, False, RainON)

            ' Moving RetrievalTime to Now makes the next call pro-rate only from this point, so
            ' the same hours are not counted twice.
            ctlr.ETandRainRetrievalPoint.LastRetrievalTime = Now
            ctlr.ETandRainRetrievalPoint.RetrievalTime = Now
            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Updating ET RetrievalTime property (DoETInManualMode) = " & ctlr.ETandRainRetrievalPoint.RetrievalTime, False, ctlr.HasSeparateDebugFile)


            ' The cumulative totals keep growing across calls. These lines add to them and never
            ' reset them.
            ctlr.ETandRainRetrievalPoint.CumulativeET += ETVal ' Track total ET since last Measurement
            ctlr.ETandRainRetrievalPoint.CumulativeRainfall += rainfall

            Dim ComErrs As CommErrors
            comErr = ComErrs


            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Resetting WaterAppliedMinutes for stations to zero", False, RainON)
            ' Applied minutes are zeroed before the station log is read and processed below.
            For Each sta As Station In ctlr.StationList
                sta.WaterAppliedMinutes = 0.0
            Next


            ' Only ACC controllers have SSGs and a station log, so both steps are type-checked.
            If TypeOf ctlr Is ACCController Then
                WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Resetting WaterAppliedMinutes for ssgs to zero", False, RainON)
                For Each ssg As SSG In CType(ctlr, ACCController).SSGList
                    ssg.WaterAppliedMinutes = 0D
                Next

            End If

            If TypeOf ctlr Is ACCController Then


                stlog = Nothing

                ' When the shared port is closed, the read is skipped and only logged, and the
                ' method still goes on to return True.
                If AccCommServer.ComPortRef.IsOpen Then
                    WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Executing Get Station Log", False, RainON)


                    ' The log is processed only when the read reports success.
                    If ReadStationLogFromAccController(CType(ctlr, ACCController), stlog, comErr) Then
                        ProcessStationLog(CType(ctlr, ACCController), stlog, True)
                    End If

                Else

                    WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Unable to retrieve station log, AccCommServer connection is currently closed", False, RainON)

                End If

            End If

            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Resetting runtimes", False, RainON)
            ' Only ET programs have their runtimes zeroed. ACC programs also have their SSG
            ' runtimes zeroed.
            For Each cprg As ProgramBase In ctlr.ProgramsList
                If cprg.IsETProgram = True Then
                    For Each rt As RuntimeBase In cprg.Runtimes
                        rt.Duration = 0.0
                    Next
                    If TypeOf cprg Is ACCProgram Then
                        For Each rt As RuntimeBase In CType(cprg, ACCProgram).RuntimesSSGs
                            rt.Duration = 0.0
                        Next
                    End If
                End If
            Next


            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Calling shared function UpdateControllerProgramsForET", False, RainON)
            ' Both shared routines run last, after ETAmount, Rainfall, the retrieval point and the
            ' zeroed runtimes are already set on ctlr.
            ControllerBase.UpdateControllerProgramsForET(ctlr)

            WriteToCommLog(ctlr.Site.FullName & ", " & ctlr.FullName & ": Calling shared function UpdateControllerCycleAndSoakForET", False, RainON)
            ControllerBase.UpdateControllerCycleAndSoakForET(ctlr)

            Return True


        Catch excpt As Exception
            ' Any controller state written before the failure is kept.
            mUnknownExceptionHandler.HandleException(excpt, True)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Although named as a create, this method only deletes existing ETDetailDataPoints rows whose
    ''' controller ID and date marker match ctlr and the date part of dt.
    ''' </summary>
    Private Sub CreateETDailyDetailRec(ByVal ctlr As ACCController, ByVal dt As DateTime)

        Try
            Using conn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)

                Using da As New SqlClient.SqlDataAdapter()

                    Try
                        Using com As New SqlCommand

                            Try
                                com.Connection = conn
                                com.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                                com.CommandType = CommandType.Text

                                com.CommandText = "Delete from ETDetailDataPoints where [controllerID] = @controllerID and [datemarker] = @datemarker"
                                com.Parameters.AddWithValue("@controllerID", CType(ctlr, IMSCore.CoreFramework.ControllerBase).ControllerID)
                                ' The marker is text built from midnight of dt in the sortable
                                ' pattern, for example "…T00:00:00". Rows only match if they were
                                ' stored in that same text form.
                                com.Parameters.AddWithValue("@datemarker", Format(dt.Date, CultureInfo.CurrentUICulture.DateTimeFormat.SortableDateTimePattern))

                                ' The connection is opened only when it is closed. The Using
                                ' blocks dispose the command and the connection on exit.
                                If com.Connection.State = ConnectionState.Closed Then
                                    com.Connection.Open()
                                End If

                                ' Deleting zero rows is not an error, so a missing date or
                                ' controller passes silently.
                                com.ExecuteNonQuery()

                            Catch e As Exception
                                ' Failures in the delete are reported here and do not reach the
                                ' outer handlers.
                                mUnknownExceptionHandler.HandleException(e, True)
                            End Try

                        End Using

                    Catch e As Exception
                    End Try

                End Using

            End Using

        Catch e As Exception
            mUnknownExceptionHandler.HandleException(e, True)
        End Try

    End Sub


#End Region

End Class
