' Shared helpers for serial communication testing, the communication log file, and alarm and
' sensor text. The log helpers form one path: each write first calls MoveCommLogCheck, which
' renames the log aside once it passes about 5 MB, then appends to the fixed log path.
' WriteCommLog instead buffers formatted lines in the shared _commLogCollection, and
' WriteCommLogItemsToStreamWriter later flushes them. The port tests build a clsHub around a new
' SerialPort, report the outcome by message box or ByRef result, and always close the port in a
' Finally block.
Imports IMSCore
Imports IMSCore.CoreFramework
Imports System.Text
Imports System.Reflection
Imports System.IO.Ports
Imports System.Windows.Forms
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports L337Toolkit

Public Module mdlShared

#Region "Imports"

#End Region

#Region "Constants"

#End Region

#Region "Structures"

#End Region

#Region "Enums Shared"

    Public Enum CommContext
        SendBuffer = 0
        AlarmReturnCommand = 1
        SendEOT = 2
    End Enum

    Public Enum CommResult
        Notprocessed = 0
        Timeout = 1
        ACKReturned = 2
        NAKReturned = 3
        CANReturned = 4
    End Enum

#End Region

#Region "Private Module Level Declarations"
    ''' <summary>
    ''' Held at module level with WithEvents so the handlers at the end of the module log the hub's
    ''' posted, sent and received traffic while CCCLoopTest runs. It is set to Nothing once each
    ''' test finishes.
    ''' </summary>
    Private WithEvents _hubTester As clsHub
    ''' <summary>
    ''' Every handled exception in this module is reported under the "mdlShared" tag, except inside
    ''' ApplicationDataFolderPath.
    ''' </summary>
    Private _exHandler As New UnexpectedExceptionHandler("mdlShared")
#End Region

    Public Function GetSiCiCommLogPath() As String
        ' The log always sits in the common application data folder given by
        ' ApplicationFeaturesManager. Rotation and every writer go through this one path.
        Return ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt"
    End Function

    Public Sub MoveCommLogCheck()
        Try
            If Not System.IO.File.Exists(GetSiCiCommLogPath) Then
                'No Log File exists so do nothing...
                Exit Sub
            End If

            ' The hour is 24-hour and zero-padded, with an am/pm suffix added. Month and day are
            ' not padded. At 09:05:07 the time part of the archive name becomes "0905.07.am".
            Dim fileSiCiCommLog As New System.IO.FileInfo(GetSiCiCommLogPath())
            Dim strAMPM As String
            Dim strHour As String
            Dim strMin As String
            If System.DateTime.Now.Hour.ToString.Length = 1 Then
                strHour = "0" & System.DateTime.Now.Hour.ToString
            Else
                strHour = System.DateTime.Now.Hour
            End If

            If System.DateTime.Now.Minute.ToString.Length = 1 Then
                strMin = "0" & System.DateTime.Now.Minute.ToString
            Else
                strMin = System.DateTime.Now.Minute
            End If

            If System.DateTime.Now.Hour < 12 Then
                strAMPM = "am"
            Else
                strAMPM = "pm"
            End If
            Dim strSec As String = Format(System.DateTime.Now.Second, "00")

            ' The limit is 5,000,000 bytes. A smaller file is left in place, and writers keep
            ' appending to it.
            If fileSiCiCommLog.Length > 5000000 Then
                Try
                    ' The archive goes under the folder from ApplicationDataFolderPath, not the
                    ' log's own folder. A failed move is reported, and the log keeps growing until
                    ' a later check succeeds.
                    fileSiCiCommLog.MoveTo(ApplicationDataFolderPath & "\CommLog2_" & System.DateTime.Now.Month & "." & System.DateTime.Now.Day & "." & System.DateTime.Now.Year & "_" & strHour & strMin & "." & strSec & "." & strAMPM & ".txt")
                Catch ex As Exception
                    _exHandler.HandleException(ex, True)
                End Try
            End If

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Function ApplicationVersionString() As String
        Try
            Dim intMajor As Integer
            Dim intMinor As Integer
            Dim intBuild As Integer
            Dim intRevision As Integer
            intMajor = Assembly.GetEntryAssembly().GetName().Version.Major
            intMinor = Assembly.GetEntryAssembly().GetName().Version.Minor
            intBuild = Assembly.GetEntryAssembly().GetName().Version.Build
            intRevision = Assembly.GetEntryAssembly().GetName().Version.Revision
            Dim sAppVersion As String = intMajor & "." & intMinor & "." & intBuild & "." & intRevision
            Return sAppVersion
        Catch ex As Exception
        End Try
    End Function

    Private Function ApplicationDataFolderPath() As String
        Try
            Dim appName As AssemblyName = Assembly.GetEntryAssembly().GetName()

            ' The folder is chosen from the entry assembly's name. One name prefix gets a fixed
            ' shared subfolder, and a second prefix uses the startup folder. Any other name gets a
            ' subfolder named after the assembly. Missing folders are created before the path is
            ' returned.
            If appName.Name Like "IMMS*" Then
                Try
                    If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS") Then
                        System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS")
                    End If
                Catch ex As Exception

                End Try
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\IMMS"
            ElseIf appName.Name Like "Surveyor*" Then
                Return Application.StartupPath
            Else
                If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & appName.Name) Then
                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & appName.Name)
                End If
                Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GarviNia\" & appName.Name
            End If
        Catch ex As Exception
            ' This branch reports under a separate "ACCClasses" tag rather than the module's
            ' handler.
            Dim _exHandler As New UnexpectedExceptionHandler("ACCClasses")
            _exHandler.HandleException(ex, True)
        End Try
    End Function

    Public Function SensorResponseString(ByVal eValue As IMMSEnums.EnumSensorNum) As String
        ' Choose is 1-based, so response 0 maps to the first string and 2 to the third. Any other
        ' value makes Choose return Nothing.
        SensorResponseString = Choose(eValue + 1, I18n.GetString("MDLS_REPORTO_1133"), I18n.GetString("MDLS_SHUTDOW_1134"), I18n.GetString("ALAR_SHUTDOW_838"))
    End Function

    ''' <summary>
    ''' The alarm code picks a sensor slot. Codes 1, 129 and 200 use Sensors(0), the next of each
    ''' use Sensors(1), and so on. ctlr is late bound, so it must expose Sensors. A
    ''' non-ControllerBase object leaves both ByRef strings untouched.
    ''' </summary>
    Public Sub GetAlarmData(ByRef sResponse As String, ByRef sDescrip As String, ByVal AlarmType As Integer, ByVal ctlr As Object)
        If Not TypeOf ctlr Is ControllerBase Then Exit Sub

        Select Case AlarmType
            Case 1, 129, 200 'sensor #1
                sDescrip = SensorTypeString(ctlr.Sensors(0).SensorType) & " - "
                ' "None - " can only come from SensorTypeString's untranslated "None" for type 0,
                ' so an unconfigured sensor reports "None" as its response.
                If sDescrip <> "None - " Then
                    sResponse = SensorResponseString(ctlr.Sensors(0).SensorResponse)
                Else
                    sResponse = "None"
                End If
            Case 2, 130, 201 'sensor #2
                sDescrip = SensorTypeString(ctlr.Sensors(1).SensorType) & " - "
                If sDescrip <> "None - " Then
                    sResponse = SensorResponseString(ctlr.Sensors(1).SensorResponse)
                Else
                    sResponse = "None"
                End If
            Case 3, 131, 202 'sensor #3
                sDescrip = SensorTypeString(ctlr.Sensors(2).SensorType) & " - "
                If sDescrip <> "None - " Then
                    sResponse = SensorResponseString(ctlr.Sensors(2).SensorResponse)
                Else
                    sResponse = "None"
                End If
            Case Else
                ' An unrecognised code clears only the description. sResponse keeps whatever the
                ' caller passed in.
                sDescrip = ""
        End Select
    End Sub

    Public Function AlarmDescriptionString(ByVal eValue As Integer) As String
        Select Case eValue
            Case 200, 201, 202
                ' Each alarm family is shifted onto Choose's 1-based index. Code 200 minus 199
                ' gives 1, so 202 selects the third string.
                AlarmDescriptionString = Choose(eValue - 199, I18n.GetString("MDLS_SENSOR1_1135"), I18n.GetString("MDLS_SENSOR2_1136"), I18n.GetString("MDLS_SENSOR3_1137"))
            Case 1, 2, 3
                ' Codes 1 to 3 index the list directly, so code 2 selects the second string.
                AlarmDescriptionString = Choose(eValue, I18n.GetString("MDLS_SENSOR1_1138"), I18n.GetString("MDLS_SENSOR2_1139"), I18n.GetString("MDLS_SENSOR3_1140"), I18n.GetString("MDLS_NEWCONT_1141"), I18n.GetString("MDLS_CONTROL_1142"), I18n.GetString("MDLS_CONTROL_1143"), I18n.GetString("MDLS_SITEINI_1144"), I18n.GetString("MDLS_SITEINT_1145"))
            Case 129, 130, 131
                ' 129 minus 128 gives 1, so code 131 selects the third string.
                AlarmDescriptionString = Choose(eValue - 128, I18n.GetString("MDLS_SENSOR1_1146"), I18n.GetString("MDLS_SENSOR2_1147"), I18n.GetString("MDLS_SENSOR3_1148"), "", I18n.GetString("MDLS_CONTROL_1149"), "", "")
            Case 32, 33, 34, 35
                ' 32 minus 31 gives 1, so code 35 selects the fourth string.
                AlarmDescriptionString = Choose(eValue - 31, I18n.GetString("MDLS_NEWINTE_1150"), I18n.GetString("MDLS_INTERFA_1151"), I18n.GetString("MDLS_POORCOM_1152"), I18n.GetString("MDLS_COMMUNI_1153"))
            Case Else
                AlarmDescriptionString = "Unknown"
        End Select
    End Function

    Public Function SensorTypeString(ByVal eValue As Integer) As String
        ' Type 0 returns the literal "None", which GetAlarmData compares against. Types 1 to 5
        ' return localized names, and any other type gives Nothing from Choose.
        SensorTypeString = Choose(eValue + 1, "None", I18n.GetString("MDLS_RAINCLI_1154"), I18n.GetString("MDLS_FREEZEC_1155"), I18n.GetString("MDLS_WINDCLI_1156"), I18n.GetString("MDLS_MWS_1157"), I18n.GetString("MDLS_FLOWCLI_1158"))
    End Function

    Public Function SensorSetting(ByVal eValue As Long, ByVal ctlr As BController) As String
        ' The index is derived for codes 1 to 3 (1 gives slot 0). Codes 129 to 131 subtract
        ' another 128, so 130 gives 129 and then slot 1.
        Dim index As Integer = eValue - 1
        Dim result As String
        Try
            Select Case eValue
                Case 1, 2, 3
                    result = SensorTypeString(CType(ctlr, ControllerBase).Sensors(index).SensorType) & " - "
                Case 129, 130, 131
                    result = SensorTypeString(CType(ctlr, ControllerBase).Sensors(index - 128).SensorType) & " - "
                Case Else
                    result = ""
            End Select
        Catch ex As Exception
            ' A failed cast or a sensor slot that does not exist yields this fixed text instead of
            ' raising.
            result = "Invalid Sensor Index"
        End Try
        Return result
    End Function

    Public Sub InsertItemInArray(ByRef iArray() As Integer, ByVal iIndex As Integer, ByVal iValue As Integer)
        Dim i As Integer
        Try
            ' A one-element array holding 0 counts as empty, so the value replaces it without
            ' growing the array.
            If UBound(iArray, 1) = 0 And iArray(0) = 0 Then
                iArray(0) = iValue
                Exit Sub
            End If

            ' The array grows by one, and elements from iIndex up move one slot right. For {5,7,9}
            ' with index 1 and value 3, the array becomes {5,7,9,0}, then {5,7,7,9}, then
            ' {5,3,7,9}. An index of the old length appends. A larger index throws and is passed
            ' to the handler.
            ReDim Preserve iArray(UBound(iArray, 1) + 1)
            For i = UBound(iArray, 1) - 1 To iIndex Step -1
                iArray(i + 1) = iArray(i)
            Next
            iArray(iIndex) = iValue
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub VerifyModemPort(ByVal iSystemModemPort As Integer, ByRef modemResp As String, ByVal syncObj As Object)

        Dim iResp As Integer
        Dim _tstHub As clsHub

        Try
            Dim viclcommportOpen As New SerialPort
            ' The hub is built before the port-0 check, so the Finally block always has an object
            ' to close.
            _tstHub = New clsHub()
            _tstHub.SynchronizingObject = syncObj
            _tstHub.oCommport = viclcommportOpen

            Dim sMessage As String
            Dim iMsgStyle As Microsoft.VisualBasic.MsgBoxStyle
            Dim sTitle As String
            ' Port 0 means no modem port is configured. The sub returns without showing any
            ' dialog.
            If iSystemModemPort = 0 Then Exit Sub

            ' On success the modem's query response goes back through modemResp. On failure it is
            ' left unchanged.
            If _tstHub.TryToOpen(iSystemModemPort, iResp, True, 10000) Then
                MsgBox(I18n.GetString("MDLS_MODEMFO_1159"), MsgBoxStyle.Information, I18n.GetString("MDLS_MODEMTE_1160"))
                modemResp = _tstHub.ModemQueryResponse


            Else
                ' Codes 4 and 5 get messages that include the port number. Every other failure
                ' code shares one generic message.
                Select Case iResp
                    Case 4
                        sMessage = String.Format(I18n.GetString("MDLS_COM0INU_1161"), iSystemModemPort)
                        iMsgStyle = MsgBoxStyle.Exclamation
                        sTitle = I18n.GetString("MDLS_MODEMTE_1160")
                    Case 5
                        sMessage = String.Format(I18n.GetString("MDLS_COM0INV_1163"), iSystemModemPort)
                        iMsgStyle = MsgBoxStyle.Exclamation
                        sTitle = I18n.GetString("MDLS_MODEMTE_1160")
                    Case Else
                        sMessage = I18n.GetString("MDLS_MODEMNO_1164")
                        iMsgStyle = MsgBoxStyle.Exclamation
                        sTitle = I18n.GetString("MDLS_MODEMTE_1160")
                End Select
                MsgBox(sMessage, iMsgStyle, sTitle)
            End If


        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        Finally
            Try
                ' The port is closed only if still open. Any error while closing is swallowed, so
                ' cleanup cannot hide the earlier outcome.
                If _tstHub.oCommport.IsOpen Then
                    _tstHub.DoPortCloseAsync()
                End If

            Catch ex As Exception

            Finally
                _tstHub = Nothing

            End Try
        End Try


    End Sub

    ''' <summary>
    ''' ePortState doubles as a mode flag. Left at CommTestError, the result is shown in a message
    ''' box. Any other value on entry is overwritten with the numeric test result and no dialog
    ''' appears. An iPort of 0 skips the test, but the Finally block still logs completion.
    ''' </summary>
    Public Sub CCCLoopTest(ByVal sysObj As IMMSSystem, ByVal syncObj As Object, Optional ByRef ePortState As ComPortResponse = ComPortResponse.CommTestError, Optional ByVal iPort As Integer = 0)

        'This Procedure tests a ComPort it uses the clsHub class to perform the tests.

        'The point is to see if there is a SystemInterface (Communication Control Center)
        'to communicate with. The way it works is that if a SystemInterface is attached
        'to the ComPort it returns the characters written to the ComPort.

        Try
            Dim viclcommportOpen As New SerialPort
            Dim iResp As Integer
            Dim sMessage As String

            _hubTester = New clsHub()
            _hubTester.oCommport = viclcommportOpen
            _hubTester.SynchronizingObject = syncObj
            If iPort = 0 Then Exit Sub

            _hubTester.WriteToLog("")
            _hubTester.WriteToLog("Performing CCC Hardwire Test")

            _hubTester.ComPortNumber = iPort
            _hubTester.ComType = IMMSEnums.CommType_e.Hardwire
            ' The loop test's result codes are listed below. The port is closed right after it, so
            ' the follow-up open in case 1 can claim it.
            iResp = _hubTester.ConnectLoopTest
            _hubTester.DoPortCloseAsync()

            Select Case iResp
                Case 1 'Controller is attached.
                    sMessage = I18n.GetString("MDLS_CCCLOOP_1165")
                    ' A controller answer is retested by reopening the port with 1000 as the last
                    ' argument. If the open succeeds, the message is upgraded to the
                    ' connected-interface text.
                    If Not _hubTester.TryToOpen(_hubTester.ComPortNumber, iResp, True, 1000) Then
                        sMessage = I18n.GetString("MDLS_CCCLOOP_1165")
                    Else
                        sMessage = I18n.GetString("MDLS_CCCSICO_1166")

                    End If

                Case 2 'Connection Active with CCC.
                    sMessage = I18n.GetString("MDLS_CCCSICO_1166")
                Case 3 'Connection Active with Com port but there appears to be no loop back.
                    sMessage = I18n.GetString("MDLS_CCCSICO_1167")
                Case 4 'Can't open com port, does not exist.
                    ' The port-error messages show the system object's CCCPort, not iPort.
                    sMessage = String.Format(I18n.GetString("MDLS_COM0INU_1168"), sysObj.CCCPort)

                Case 5 'Com port Invalid, does not exist.
                    sMessage = String.Format(I18n.GetString("MDLS_COM0INV_1169"), sysObj.CCCPort)

                Case 6 'Can't open com port, Unavailable, already being used?
                    sMessage = String.Format(I18n.GetString("MDLS_COM0UNA_1170"), sysObj.CCCPort)

            End Select
            _hubTester.WriteToLog(sMessage)
            If ePortState = ComPortResponse.CommTestError Then
                MsgBox(sMessage, MsgBoxStyle.Exclamation, I18n.GetString("MDLS_COMPORT_1171"))
            Else
                ' The raw code from the cases above is cast straight to ComPortResponse, so the
                ' two numberings must stay aligned.
                ePortState = CType(iResp, ComPortResponse)
            End If
            _hubTester.Disconnect()

        Catch ex As InvalidComPortNumber
            _exHandler.HandleException(ex, True)
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        Finally
            Try
                ' The close is repeated here because an exception can skip the earlier close. The
                ' completion line is logged before the field is cleared so the shared log brackets
                ' the test.
                _hubTester.DoPortCloseAsync()
            Catch ex As Exception

            Finally
                _hubTester.WriteToLog("CCC Hardwire Test Completed")
                _hubTester = Nothing
            End Try
        End Try

    End Sub

    Public Sub WriteCommLogItemsToStreamWriter(ByVal col As ICollection)
        Try
            ' Rotation runs before opening so a full log is moved aside before new lines are
            ' appended.
            MoveCommLogCheck()
            Using sw As New System.IO.StreamWriter(GetSiCiCommLogPath(), True)
                With sw
                    .AutoFlush = True
                    Dim msg As String
                    ' Every entry buffered by WriteCommLog is appended in order. The collection is
                    ' not cleared here.
                    For Each msg In _commLogCollection
                        .WriteLine(msg)
                    Next
                End With
            End Using

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        Finally
            Try

            Catch ex As Exception

            End Try

        End Try

    End Sub

    Public Sub WriteCommMSG(ByVal strMsg As String, Optional ByVal msgOnly As Boolean = False, Optional ByVal stCarRet As Boolean = False, Optional ByVal endCarRet As Boolean = False)

        Try

            Try
                MoveCommLogCheck()
                ' The file is opened in append mode and closed again on every call, with AutoFlush
                ' on. Each line reaches disk immediately, but each call pays an open and rotation
                ' check.
                Using Fs As New System.IO.StreamWriter(GetSiCiCommLogPath(), True)
                    With Fs
                        .AutoFlush = True

                        If Len(strMsg) = 0 Then
                            'determine which commands to screen by setting flag
                            msgOnly = True
                        End If

                        ' An empty message always writes a line holding only a carriage return,
                        ' whatever the other flags say.
                        If Len(strMsg) = 0 Then
                            'insert blank line in log file
                            .WriteLine(vbCr)
                        Else
                            If msgOnly Then
                                'just print the message
                                If stCarRet = True Then
                                    If endCarRet = True Then
                                        .WriteLine(vbCr & strMsg & vbCr)
                                    Else
                                        .WriteLine(vbCr & strMsg)
                                    End If
                                Else  'no return
                                    If endCarRet = True Then
                                        .WriteLine(strMsg & vbCr)
                                    Else
                                        .WriteLine(strMsg)
                                    End If
                                End If

                            Else 'Need to put data on row indicating it is from pc or tc etc.
                                If stCarRet = True Then
                                    If endCarRet = True Then
                                        .WriteLine(vbCr & strMsg & " : " & Now & vbCr)
                                    Else
                                        .WriteLine(vbCr & strMsg & " : " & Now)
                                    End If
                                Else  'no starting return
                                    If endCarRet = True Then
                                        .WriteLine(strMsg & " : " & Now & vbCr)
                                    Else
                                        .WriteLine(strMsg & " : " & Now)
                                    End If
                                End If
                            End If
                        End If
                    End With
                End Using

            Catch ex As Exception
                _exHandler.HandleException(ex, True)

            Finally

            End Try

        Catch ex As Exception
            _exHandler.HandleException(ex, True)

        End Try

    End Sub

    'Deprecated
    Public Sub WriteCommLog(ByVal strMsg As String, Optional ByVal msgOnly As Boolean = False, Optional ByVal stCarRet As Boolean = False, Optional ByVal endCarRet As Boolean = False)

        Try

            Try

                If Len(strMsg) = 0 Then
                    'determine which commands to screen by setting flag
                    msgOnly = True
                End If

                If msgOnly Then
                    'just print the message
                    If stCarRet = True Then
                        If endCarRet = True Then
                            _commLogCollection.Add(vbCr & strMsg & vbCr)
                        Else

                            _commLogCollection.Add(vbCr & strMsg)
                        End If
                    Else  'no return
                        If endCarRet = True Then
                            _commLogCollection.Add(strMsg & vbCr)
                        Else
                            _commLogCollection.Add(strMsg)
                        End If
                    End If

                Else 'Need to put data on row indicating it is from pc or tc etc.
                    If stCarRet = True Then
                        If endCarRet = True Then
                            _commLogCollection.Add(vbCr & strMsg & " : " & Now & vbCr)
                        Else
                            _commLogCollection.Add(vbCr & strMsg & " : " & Now)
                        End If
                    Else  'no starting return
                        If endCarRet = True Then
                            _commLogCollection.Add(strMsg & " : " & Now & vbCr)
                        Else
                            _commLogCollection.Add(strMsg & " : " & Now)
                        End If
                    End If
                End If
            Catch ex As Exception
                _exHandler.HandleException(ex, True)

            Finally
            End Try
        Finally

        End Try

    End Sub

#Region "hubTester Handlers"
    Private Sub _hubTester_MessagePost(ByVal sender As Object, ByVal e As String) Handles _hubTester.MessagePost
        Try
            ' All three hub events log with a timestamp framed by leading and trailing carriage
            ' returns. The three handlers differ only in which event they handle.
            WriteCommMSG(e, False, True, True)
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _hubTester_MessageReceived(ByVal sender As Object, ByVal e As String) Handles _hubTester.MessageReceived
        Try
            WriteCommMSG(e, False, True, True)
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _hubTester_MessageSent(ByVal sender As Object, ByVal e As String) Handles _hubTester.MessageSent
        Try
            WriteCommMSG(e, False, True, True)
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Accudata Specific"
    ''' <summary>
    ''' CCCLoopTest catches this exception separately but handles it the same way as any other
    ''' exception.
    ''' </summary>
    Public Class InvalidComPortNumber
        Inherits System.Exception

        Public Overrides ReadOnly Property Message() As String
            Get
                ' The message is the same fixed English text no matter what message the exception
                ' was constructed with.
                Return "Invalid Com Port Number"
            End Get
        End Property

        Public Overrides Function GetBaseException() As System.Exception
            Return MyBase.GetBaseException()
        End Function

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
    End Class

#End Region

End Module
