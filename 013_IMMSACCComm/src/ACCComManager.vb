' Wraps one AccServerCore.ACCCommServer and exposes controller actions to the generic
' communication layer through the IACCComServer interface. Each action takes a CommAction, reads
' the target ACCController from DevRef and any argument from CmdData, and calls the comm server.
' It posts progress through UpdateGUI and returns a Boolean, or hands results back in
' cmd.ReturnData. Every exception is passed to mUnknownExceptionHandler, so the caller sees False
' or Nothing rather than the error. The constructor must have configured the server before any
' action runs; helpers also read the entry assembly's version and an XML settings file.
#Region "Imports"
Imports AccServerCore.AccCoreFramework.AccCore
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations.ACCAlarms
Imports ControllerEmulation
Imports IMSCore.CoreFramework

#End Region

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region "Declerations"

    ''' <summary>
    ''' Created together with the instance. Because the field is WithEvents, assigning a new server
    ''' through CommServer moves any Handles-clause handlers to the new object.
    ''' </summary>
    Private WithEvents _accCommServer As New AccServerCore.ACCCommServer(0, "127.0.0.1", False, True)
    Private _imms As IMMSSystem
    Private _site As SiteACC
    Private _operator As Object
    Private _controller As ACCController
    Private _program As ACCProgram
    Private _commTime As StartTime
    Private _listenerSite As RuntimeBase
    Private _pac As Station
    Private _servercmd As GenericCommManager.mdlDeclarations.CommAction
    Private _serverControllerBusyFlag As Boolean
    Private _disconnected As Boolean
    Private _commtryCounter As Integer
    Private Const DISCONNECT_MAX_TRYS As Integer = 0
    Private Const MAX_COMM_RETRYS As Integer = 2
    Private Const MAXIMUM_STATION_EVENTS As Integer = 6
    ''' <summary>
    ''' Public and Shared, so a change made from anywhere applies to every instance at once.
    ''' </summary>
    Public Shared FACEPACK_TIMEOFFSET_WARNING As Integer = 300

    'ACC CHANGES
    Public Event Message As MessageEventHandler
    Public Event ControllerModeAlarmsRetrieved As GenericCommManager.mdlDeclarations.IACCComServer.ControllerModeAlarmsRetrievedEventHandler Implements GenericCommManager.mdlDeclarations.IACCComServer.ControllerModeAlarmsRetrieved

    'EVENT VARIABLES
    '********************************************************************************
    Private _ModeAlarms As AccServerCore.AccCoreFramework.structModeAlarms
    ''' <summary>
    ''' These buffers are filled from server replies; _SystemVersion, for example, is passed to
    ''' GetControllerVersion by SendETSensorConfiguration.
    ''' </summary>
    Private _AlarmEventLogs As AccServerCore.AccCoreFramework.structAlarmEventLog()
    Private _StationEventLogs As AccServerCore.AccCoreFramework.structStationEventLog()
    Private _SystemEventLogs As AccServerCore.AccCoreFramework.structSystemEventLog()
    Private _EventModeGlobals As AccServerCore.AccCoreFramework.structEventModeGlobals
    Private _DailyFlowTotal As Single
    Private _SystemFlowTotals As AccServerCore.AccCoreFramework.structFlowTotals
    Private _PACFlowTotals As AccServerCore.AccCoreFramework.structFlowTotals
    Private _StationFlowTotals As AccServerCore.AccCoreFramework.structFlowTotals
    Private _ValveFlowTotals As AccServerCore.AccCoreFramework.structFlowTotals
    Private _SystemVersion As AccServerCore.AccCoreFramework.structVersion
    Private _PACVersion As AccServerCore.AccCoreFramework.structVersion
    Private _IICVersion As AccServerCore.AccCoreFramework.structVersion


    'EVENT VARIABLES
    '**********************************************************************************
    Private _retryFromTimeout As Boolean

    'Acknowlegement Control
    Private _msgDelayCounter As Short
    Private _msgMaxDelayCounter As Short
    Private _msgMaxDelayCntrExeptions As Short
    Private _bTimeOutOccured As Boolean = False
    'Communication Manager Object
    Private _commManager As GenericCommManager.CommunicationManager
    Private _commTransmissionStatus As GenericCommManager.mdlDeclarations.CommTransmissionReport

    'Comm Timers
    Private Const COMMANDTIMER As Integer = 2500
    Private Const SENSORTIMER As Integer = 400
    Private Const FLOWTIMER As Integer = 300
    Private Const RETRYLIMIT As Integer = 2

    'unexpected exeption handeling
    Private _exceptionLock As Object
    Private mUnknownExceptionHandler As L337Toolkit.UnexpectedExceptionHandler

    'debugging Variables
    Private _blnsimulate As Boolean
    Private _masterLogFile As String
    Private _specialLogFile As String

    Private Const LEDstatusScalar As Double = 1.75

#End Region

#Region "Events"
    Public Event LEDStatusCh As GenericCommManager.mdlDeclarations.ICommServer.LEDStatusChEventHandler Implements GenericCommManager.mdlDeclarations.ICommServer.LEDStatusCh
    Public Event PostCommListenerItem As GenericCommManager.mdlDeclarations.ICommServer.PostCommListenerItemEventHandler Implements GenericCommManager.mdlDeclarations.ICommServer.PostCommListenerItem
    Public Event PostCommFailureItem As GenericCommManager.mdlDeclarations.ICommServer.PostCommFailureItemEventHandler Implements GenericCommManager.mdlDeclarations.ICommServer.PostCommFailureItem
    Public Event PostCommCancelled As GenericCommManager.mdlDeclarations.ICommServer.PostCommCancelledEventHandler Implements GenericCommManager.mdlDeclarations.ICommServer.PostCommCancelled
    Public Event PostReportForPrinting As GenericCommManager.mdlDeclarations.ICommServer.PostReportForPrintingEventHandler Implements GenericCommManager.mdlDeclarations.ICommServer.PostReportForPrinting
    Public Event ConfigureCommServer As GenericCommManager.mdlDeclarations.IACCComServer.ConfigureCommServerEventHandler Implements GenericCommManager.mdlDeclarations.IACCComServer.ConfigureCommServer
    Public Event ForcedDisconnect As GenericCommManager.mdlDeclarations.IACCComServer.ForcedDisconnectEventHandler Implements GenericCommManager.mdlDeclarations.IACCComServer.ForcedDisconnect

#End Region

#Region "Properties"
    ''' <summary>
    ''' The constructor's settings (timeout, port destruction, handler removal) are applied only to
    ''' the server created with the field, not to one assigned here.
    ''' </summary>
    Public Property CommServer() As AccServerCore.ACCCommServer
        Get
            Return _accCommServer
        End Get
        Set(ByVal value As AccServerCore.ACCCommServer)
            _accCommServer = value
        End Set
    End Property

#End Region

#Region "System Throttle Contriol"

#End Region

#Region "System Initialization"

    Public Sub New()
        ' Built before the Try because the Catch below needs it to report a failure while the
        ' server is being configured.
        mUnknownExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("SyncMGR")

        ' Both log paths sit in the common application data folder and are only composed here; no
        ' file is opened.
        _masterLogFile = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ETComm.log"
        _specialLogFile = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ETCommSpecial.log"

        Try
            ' Uses the same 5000 value as the other settings in this block; a failure in any of
            ' the three calls skips the ones after it.
            _accCommServer.CommTimeOut = 5000

            _accCommServer.DestroyPortAfterDisconnect = True

            _accCommServer.RemoveDataReceivedHandler()

        Catch excpt As Exception
            mUnknownExceptionHandler.HandleException(excpt, True)
        End Try


    End Sub
#End Region

#Region "Supported Actions"
    ''' <summary>
    ''' Returns True only when ConfigureETUsageSettings succeeds and errCode comes back as NoError;
    ''' every other path, including the Catch, yields False.
    ''' </summary>
    Public Function SendETUsage(ByVal cmd As GenericCommManager.mdlDeclarations.CommAction) As Boolean

        Try
            Dim devObj As IMSCore.CoreFramework.ACCController
            Dim blnOn As Boolean

            ' A DevRef of another type fails this conversion and ends in the Catch with a False
            ' result.
            devObj = cmd.DevRef
            If devObj Is Nothing Then Return False
            If cmd.CmdData Is Nothing Then Return False

            ' CBool turns "True" or 1 into True and 0 into False; a non-numeric string throws and
            ' is handled as above.
            blnOn = CBool(cmd.CmdData)

            ' Posts an empty Blank entry ahead of this action's messages.
            UpdateGUI("", GenericCommManager.mdlDeclarations.CommMSGType_e.Blank, Nothing, Nothing, False)
            UpdateGUI("Sending ET Sensor Usage = " & If(blnOn = True, "(Yes)", "(No)"), GenericCommManager.mdlDeclarations.CommMSGType_e.Information, devObj.Site, devObj, False)

            Dim errCode As AccServerCore.AccCoreFramework.AccCore.CommErrors

            ' errCode is filled by the call and read afterwards. A failed call and a NoError
            ' mismatch both post the same two warnings.
            If Me.CommServer.ConfigureETUsageSettings(devObj.ControllerAddress, blnOn, False, errCode) Then
                If errCode = CommErrors.NoError Then
                    UpdateGUI(I18n.GetString("SYNC_ACCETSE_466"), GenericCommManager.mdlDeclarations.CommMSGType_e.Success, devObj.Site, devObj, False)
                    Return True
                Else
                    UpdateGUI(String.Format(I18n.GetString("SYNC_ACCETSE_467"), errCode.ToString), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, devObj.Site, devObj, False)
                    UpdateGUI(I18n.GetString("SYNC_SENSORM_468"), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, devObj.Site, devObj, False)

                    Return False
                End If
            Else
                UpdateGUI(String.Format(I18n.GetString("SYNC_ACCETSE_467"), errCode.ToString), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, devObj.Site, devObj, False)
                UpdateGUI(I18n.GetString("SYNC_SENSORM_468"), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, devObj.Site, devObj, False)

                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Uses two flags. returnValue only chooses the message the Finally block posts, and boolreturn
    ''' is the value returned. Because Finally runs on every Return, the success or failure line
    ''' appears however the method exits.
    ''' </summary>
    Public Function SendETSensorConfiguration(ByVal cmd As GenericCommManager.mdlDeclarations.CommAction) As Boolean
        Dim devRef As IMSCore.CoreFramework.ACCController
        Dim boolreturn As Boolean

        Dim returnValue As Boolean = True
        Try

            If cmd.DevRef Is Nothing Then Return False
            ' This TypeOf check stops the assignment below from throwing on a wrong DevRef type.
            If TypeOf (cmd.DevRef) IsNot IMSCore.CoreFramework.ACCController Then Return False

            devRef = cmd.DevRef
            If devRef Is Nothing Then Return False

            UpdateGUI("", GenericCommManager.mdlDeclarations.CommMSGType_e.Blank, Nothing, Nothing, False)
            UpdateGUI(I18n.GetString("SYNC_SENDING_469"), GenericCommManager.mdlDeclarations.CommMSGType_e.Information, devRef.Site, devRef, False)

            'Call the Comm Layer
            If Me.CheckControllerAddress(cmd.Action, cmd, devRef) Then
                Call ProcessWindowsEvents()
                returnValue = False
                boolreturn = False
                Return boolreturn
            End If

            ' In a single-line If, every colon-separated statement runs only when the condition
            ' holds, so a failed version read returns False at once. The thresholds are therefore
            ' sent only after the version has been read.
            If Not GetControllerVersion(devRef, _SystemVersion, True, True) Then returnValue = False : boolreturn = False : Return boolreturn

            Dim accerror As AccServerCore.AccCoreFramework.AccCore.CommErrors

            Dim bol As Boolean

            ' The rain, temperature and wind thresholds go out in one call. Only its Boolean
            ' decides the outcome; accerror is never inspected.
            bol = AccCommServer.ConfigureETSensorAlarms(devRef.ControllerAddress, devRef.Rainthreshold, devRef.Tempthreshold, devRef.Windthreshold, accerror)
            If bol = True Then
                boolreturn = True
                Return boolreturn
            End If

            returnValue = False
            boolreturn = False

            Return boolreturn

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            If returnValue = False Then
                If devRef IsNot Nothing Then
                    UpdateGUI(I18n.GetString("SYNC_SENDING_470"), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, devRef.Site, devRef, False)
                Else
                    UpdateGUI(I18n.GetString("SYNC_SENDING_470"), GenericCommManager.mdlDeclarations.CommMSGType_e.Warning, Nothing, Nothing, False)
                End If
            ElseIf devRef IsNot Nothing Then
                UpdateGUI(I18n.GetString("SYNC_SENDING_471"), GenericCommManager.mdlDeclarations.CommMSGType_e.Success, devRef.Site, devRef, False)
            End If
        End Try
        ' Reached only after the Catch, because every path in the Try returns. boolreturn is set
        ' to True only just before a Return, so the value here is False.
        Return boolreturn
    End Function

    Public Shared Function GetApplicationVersion() As String
        Try
            Dim Major, Minor, Build, Revision As Integer
            Major = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Major
            Minor = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Minor
            Build = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Build
            Revision = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Revision
            Return CStr(Major) & "." & CStr(Minor) & "." & CStr(Build) & "." & CStr(Revision)
        Catch ex As Exception
            Exit Function
        End Try

    End Function
#End Region

#Region "Site Information Retrieval Action"
    ''' <summary>
    ''' CmdData goes to FindValidPorts after conversion with CSng, and the port array travels back
    ''' in cmd.ReturnData. The Boolean result is never assigned, so it is False on every path.
    ''' </summary>
    Private Function GetValidPorts(ByVal cmd As GenericCommManager.mdlDeclarations.CommAction) As Boolean

        Try
            Dim ports() As String

            ports = AccCommServer.FindValidPorts(CSng(cmd.CmdData))

            cmd.ReturnData = ports
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function


    ''' <summary>
    ''' Opens Settings.xml read-only in the common application data folder and deserializes it as
    ''' ImmsSettings. A missing file or malformed XML is reported through a new handler tagged
    ''' "CommMGR", and the function then returns Nothing.
    ''' </summary>
    Private Function GetImmsSettingsInfo() As DraraRen.GlobalUtility.ImmsSettings
        'This is just a quick start, serialize class info to file is fast and you can expand as needed as this will only deserliaze whatever data has been serialized into the file (you read as you need)
        Try
            ' This local shadows the _imms field of a different type, so the field is never
            ' changed here.
            Dim _imms As DraraRen.GlobalUtility.ImmsSettings
            Dim file As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"
            Dim reader As New Xml.Serialization.XmlSerializer(GetType(DraraRen.GlobalUtility.ImmsSettings))


            ' Using closes the stream even though the Return happens inside the block.
            Using fs As New System.IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read)
                Dim obj As Object = reader.Deserialize(fs)
                _imms = CType(obj, DraraRen.GlobalUtility.ImmsSettings)
                Return _imms
            End Using
        Catch ex As Exception
            Dim err As New L337Toolkit.UnexpectedExceptionHandler("CommMGR")
            err.HandleException(ex, True)
        End Try
    End Function

#End Region

#Region "ETManager Functions"

#End Region

End Class
