' Queries an ACC+ controller's communications module and FacePack through CommServer, reports each
' result as a localized line through UpdateGUI, and stores the retrieved globals on the controller
' object. GetControllerVersion is the entry sequence: it checks demo mode, direct mode and
' CommEnabled, reads the module version, then the FacePack version, and then optionally calls
' LoadControllerGlobals. LoadControllerGlobals and LoadGlobals both read the shared
' _EventModeGlobals, compare the FacePack clock with local time using DHMS for the text, and call
' MuteController when done. Failures report an error line and then call the UpdateGUI overload
' that takes ActiveCommand.Action; exceptions go to mUnknownExceptionHandler.
Imports DraraRen.CommOperations
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports IMMSACCComm.GlobalCommand
Imports AccServerCore
Imports L337Toolkit
Imports IMMSACCComm.DataExchangeFramework
Imports System.Reflection
Imports DraraRen
Imports System.Windows.Forms

Partial Public Class ACCComManager


#Region "Device Utilities"
    '  Command: Retrieve Version Number
    '  ================================
    '  This function retrieves the version number of the Communications Module of the ACC+.
    '  If t_FacePackVersion = True, then this function will show the version messages.
    '  If t_Globals = True, then this function will also retrieve the controller globals.

    Private Function GetControllerVersion(ByVal o_Controller As IMSCore.CoreFramework.ACCController, _
                        ByRef objVersion As AccCoreFramework.structVersion, _
                        Optional ByVal t_FacePackVersion As Boolean = True, _
                        Optional ByVal t_Globals As Boolean = True) As Boolean

        Try
            Dim version As Boolean
            Dim strModelName As String
            Dim strFirmwareVer As String
            Dim strRevision As String
            Dim objModuleVersion As AccCoreFramework.structVersion

            ' In demo mode, only controller address 1 at the site whose LocalID is 1 may be
            ' queried. Any other controller gets one error message and the function returns False
            ' before any communication.
            If mdlApplicationFeatures.ApplicationFeaturesManager.IsDemo Then
                If o_Controller.ControllerAddress <> 1 OrElse o_Controller.Site.LocalID <> 1 Then
                    ' A wrong address takes precedence. The second message is shown only when the
                    ' address is 1 but the site's LocalID is not.
                    If o_Controller.ControllerAddress <> 1 Then
                        UpdateGUI( _
                         GenericCommManager.I18n.GetString("SYNC_DEMOMOD_769"), _
                         mdlDeclarations.CommMSGType_e.cmerror, o_Controller.Site, _
                         o_Controller, _
                         True)
                        ' ACC+1 ONLY
                    Else
                        UpdateGUI( _
                         GenericCommManager.I18n.GetString("SYNC_DEMOMOD_770"), _
                         mdlDeclarations.CommMSGType_e.cmerror, o_Controller.Site, _
                         o_Controller, _
                         True)
                        ' SN 00001 ONLY
                    End If

                    Return False
                End If
            End If

            ' Direct mode skips the module and FacePack version queries entirely, so objVersion is
            ' left as the caller passed it. The function returns True whatever
            ' LoadControllerGlobals reports.
            If Me.DirectMode Then
                Me.MuteController(o_Controller.ControllerAddress)
                If t_Globals Then
                    LoadControllerGlobals(o_Controller, True)    'get globals only

                    'not supported in direct mode - use station list
                    o_Controller.StationCount = o_Controller.StationList.Count
                End If
                Return True
            Else
                ' Outside direct mode, a controller with communication disabled gets a warning and
                ' is never contacted.
                If Not o_Controller.CommEnabled Then
                    Me.UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_COMMUNI_771"), o_Controller.FullName), mdlDeclarations.CommMSGType_e.cmwarning, o_Controller.Site, o_Controller, True)
                    Return False
                End If
            End If

            ' The module version is read first. The FacePack version below is requested only if
            ' this call succeeds.
            version = Me.CommServer.GetComModuleVersion(CShort(o_Controller.ControllerAddress), objModuleVersion)

            If Not version Then
                ' When a loopback device is detected, the error text and the action-completion
                ' update are both suppressed, but the function still returns False.
                If Not Me.CommServer.LoopBackDeviceDetected Then
                    Me.UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_COMMMOD_759"), o_Controller.ControllerAddress), _
                     mdlDeclarations.CommMSGType_e.cmerror, o_Controller.Site, o_Controller, False)

                    ' This UpdateGUI overload takes the active action and an empty message. It
                    ' appears to close out the current action for this controller, and it is
                    ' repeated at each failure exit.
                    Me.UpdateGUI(ActiveCommand.Action, o_Controller, o_Controller.Site, o_Controller, Nothing, "")
                End If
                Return False
            End If

            'get command server version - for application compatibility only
            '------------------------------------------------------------------
            Dim str2 As String
            If t_FacePackVersion Then

                'build the version string from its parts (as opposed to parsing from binary firmware_version)
                strFirmwareVer = CStr(objModuleVersion.FirmwareVersion)
                ' FirmwareVersion is stored in hundredths. For example, 215 gives Val("215") / 100
                ' = 2.15, formatted "N2" as "2.15". "N2" follows the current culture, so the
                ' separator may differ.
                strFirmwareVer = Format(Val(strFirmwareVer) / 100, "N2")

                'hardware version xx.yy.zzz
                str2 = CStr(objModuleVersion.HVerH) & "." & Format(objModuleVersion.HVerL, "00") & "." & Format(objModuleVersion.HEng, "000")

                ' Only the last three digits of EngineeringRevision are kept. 7 becomes 0.007,
                ' formatted "0.007", and Right gives "007". 1234 becomes "1.234" and Right gives
                ' "234".
                strRevision = Right(Format(objModuleVersion.EngineeringRevision / 1000, "N3"), 3)

                ' Each known model code maps to a name padded to 16 characters so the message
                ' columns line up. A code outside 0 to 9 leaves strModelName as Nothing, which
                ' String.Format renders as an empty field.
                Select Case objModuleVersion.Model

                    Case 0
                        strModelName = "ACC-COM-HWR     "
                        Exit Select

                    Case 1
                        strModelName = "ACC-COM-POTS    "
                        Exit Select

                    Case 2
                        strModelName = "ACC-COM-GSM     "
                        Exit Select

                    Case 3
                        strModelName = "ACC-COM-GSM-E   "
                        Exit Select

                    Case 4
                        strModelName = "ACC-COM-GPRS    "
                        Exit Select

                    Case 5
                        strModelName = "ACC-COM-GPRS-E  "
                        Exit Select

                    Case 6
                        strModelName = "ACC-COM-LAN-II  "
                        Exit Select

                    Case 7
                        strModelName = "ACC-COM-LAN-I   "
                        Exit Select

                    Case 8
                        strModelName = "ACC-P2P-GPRS    "
                        Exit Select

                    Case 9
                        strModelName = "ACC-P2P-GPRS-E  "
                        Exit Select

                End Select

                ' The module line combines the model name, the firmware text and the three-digit
                ' revision. For example, model 6, firmware 215 and revision 7 give "ACC-COM-LAN-II
                ' ", "2.15" and "007".
                Me.UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_0VERSIO_762"), strModelName, strFirmwareVer, strRevision), mdlDeclarations.CommMSGType_e.cminfo, o_Controller.Site, o_Controller, False)

                'print hardware version
                If objModuleVersion.HVerH = 0 And objModuleVersion.HVerL = 0 And objModuleVersion.HEng = 0 Then
                    ' An all-zero hardware version gets its own message in place of "0.00.000".
                    ' Otherwise str2 is shown, so HVerH 1, HVerL 2 and HEng 3 print as "1.02.003".
                    Me.UpdateGUI(GenericCommManager.I18n.GetString("SYNC_ACCHWIM_761"), mdlDeclarations.CommMSGType_e.cminfo, o_Controller.Site, o_Controller, False)
                Else
                    Me.UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_ACCHWIM_766"), str2), mdlDeclarations.CommMSGType_e.cminfo, o_Controller.Site, o_Controller, False)
                End If

            End If

            ' version is overwritten here, so from this point it reflects only whether the
            ' FacePack version could be read into objVersion.
            If Me.CommServer.GetVersion(CShort(o_Controller.ControllerAddress), objVersion) Then
                version = True
            Else
                version = False
            End If

            If Not version Then
                Me.UpdateGUI(String.Format(GenericCommManager.I18n.GetString("SYNC_COMMMOD_759"), o_Controller.ControllerAddress), mdlDeclarations.CommMSGType_e.cmerror, o_Controller.Site, o_Controller, False)
                Me.UpdateGUI(ActiveCommand.Action, o_Controller, o_Controller.Site, o_Controller, Nothing, "")
                Return False
            End If

            ' SYNC_VERSION receives objVersion only after GetVersion has succeeded, so it never
            ' sees an unfilled structure.
            If t_FacePackVersion Then
                Me.SYNC_VERSION(objVersion)
            End If

            If t_Globals Then
                ' The result of the globals load is not checked. Once the FacePack version has
                ' been read, the function returns True even if loading the globals fails.
                LoadControllerGlobals(o_Controller, True)    'get globals only
            End If

            Return version
        Catch ex As Exception
            ' Any exception, including one raised from UpdateGUI or CommServer, is handed to the
            ' handler and turned into False.
            mUnknownExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ' FUNCTION: DHMS
    '
    ' PURPOSE: 
    '    This function formats the time variance error message for
    '    FacePacks time stamping a future or past time.
    '
    ' VARIABLES:
    '    Date1: Current Time
    '    Date2: Time Reported by FacePack
    '    blnFormatted: [Optional] Default=False; not used.
    '
    ' RETURN PARAMETER:
    '    DHMS: Time Variance in Days, Hours, Minutes, and Seconds.
    Public Function DHMS(ByVal Date1 As Date, ByVal Date2 As Date, Optional ByVal blnFormatted As Boolean = False) As String
        Dim lDays As Long
        Dim lHours As Long
        Dim lMinutes As Long
        Dim lTotalSeconds As Long
        Try
            ' Math.Abs makes the order of the two dates irrelevant. Only the size of the gap is
            ' formatted, not whether the FacePack clock is ahead or behind.
            lTotalSeconds = Math.Abs(DateDiff("s", Date1, Date2))

            ' The total seconds are split by whole-unit division and Mod. For example, 90061 s
            ' gives 1 day with 3661 left, then 1 hour with 61 left, then 1 minute and 1 second.
            lDays = lTotalSeconds \ 86400
            lTotalSeconds = lTotalSeconds Mod 86400

            lHours = lTotalSeconds \ 3600
            lTotalSeconds = lTotalSeconds Mod 3600

            lMinutes = lTotalSeconds \ 60
            lTotalSeconds = lTotalSeconds Mod 60

            ' The days part is omitted when it is zero. For example, 3725 s gives "<1 Hour 2
            ' Minutes 5 Seconds>", and equal dates give "<0 Hours 0 Minutes 0 Seconds>".
            If lDays = 0 Then
                ' IIf picks the singular only for exactly 1. The seconds part has no trailing
                ' space because it is followed by ">".
                Return "<" & lHours & " Hour" & IIf(lHours = 1, " ", "s ") & lMinutes & " Minute" & IIf(lMinutes = 1, " ", "s ") & lTotalSeconds & " Second" & IIf(lTotalSeconds = 1, "", "s") & ">"
            Else
                Return "<" & lDays & " Day" & IIf(lDays = 1, " ", "s ") & lHours & " Hour" & IIf(lHours = 1, " ", "s ") & lMinutes & " Minute" & IIf(lMinutes = 1, " ", "s ") & lTotalSeconds & " Second" & IIf(lTotalSeconds = 1, "", "s") & ">"
            End If
        Catch ex As Exception
            ' After the exception is handled, the function reaches its end without a Return, so
            ' the caller receives Nothing as the text.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function


#End Region

#Region "Device Perform"
    ' FUNCTION: LoadControllerGlobals
    '
    ' PURPOSE: 
    '   Asks FacePack for controller global data and stores it in the controller.
    '
    ' VARIABLES:
    '   o_Controller: Controller being examined
    '   t_ShowSuccessMessages: When False, the informational messages are not shown.
    '
    ' RETURN PARAMETERS: 
    '   True:   FacePack Globals retrieved
    '   False:  Globals not retrieved

    Private Function LoadControllerGlobals(ByVal o_Controller As IMSCore.CoreFramework.ACCController, _
        Optional ByVal t_ShowSuccessMessages As Boolean = True) As Boolean

        Dim s_CheckVersion As Boolean
        Dim s_Version As String
        Dim s_FacepackTime As Date
        Dim l_LocalFacepackTimeDiff As Integer
        Dim s_TimeDifference As String

        Try

            ' Check facepack response
            s_CheckVersion = LoadControllerGlobals(o_Controller)

            ' The rest of this branch runs only when the check call reports success. Every field
            ' used below is then read from the shared _EventModeGlobals.
            If s_CheckVersion Then

                ' The snapshot and the current globals are both set from _EventModeGlobals before any field is
                ' read below, so a later exception still leaves them recorded.
                o_Controller.LastRetrievedGlobals.Retrieved = True
                o_Controller.LastRetrievedGlobals.ControllerGlobals = _EventModeGlobals
                o_Controller.LastCommTimeRaw = Now
                o_Controller.ControllerGlobals = CType(_EventModeGlobals, Object)

                ' In direct mode the station count comes from the locally known station list
                ' rather than from the globals, matching what GetControllerVersion does.
                If Me.DirectMode Then
                    o_Controller.StationCount = o_Controller.StationList.Count
                Else
                    o_Controller.StationCount = CType(_EventModeGlobals.NumberOfStations, Integer)
                End If

                o_Controller.ProgrammableOffDays = CType(_EventModeGlobals.ProgrammedShutdownDays, Integer)

                'build the version string from its parts (as opposed to parsing from binary firmware_version)
                s_Version = CStr(_EventModeGlobals.FirmwareVersion)
                ' The FacePack version uses the same scheme as the module version, joined into one
                ' dotted string. FirmwareVersion 215 and EngineeringRevision 7 give "2.15.007".
                s_Version = Format(Val(s_Version) / 100, "N2") & "." & _
                        Right(Format(_EventModeGlobals.EngineeringRevision / 1000, "N3"), 3)

                If t_ShowSuccessMessages Then
                    Me.UpdateGUI(String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_FACEPAC_633"), s_Version), _
                        mdlDeclarations.CommMSGType_e.cminfo, o_Controller.Site, o_Controller, False)
                End If

                s_FacepackTime = _EventModeGlobals.CurrentDate
                ' The difference is taken as a count of seconds and compared against
                ' FACEPACK_TIMEOFFSET_WARNING. DHMS is used only to produce the readable form once
                ' that limit is exceeded.
                l_LocalFacepackTimeDiff = Math.Abs(DateDiff(DateInterval.Second, Now, s_FacepackTime))

                If l_LocalFacepackTimeDiff > FACEPACK_TIMEOFFSET_WARNING Then

                    s_TimeDifference = DHMS(Now(), s_FacepackTime, False)

                    ' The two warning lines can be suppressed by t_ShowSuccessMessages, but the
                    ' action update below is not. A large clock difference is always reported on
                    ' the active action.
                    If t_ShowSuccessMessages Then
                        Me.UpdateGUI(String.Format( _
                            GenericCommManager.I18n.GetString("SYNC_FACEPAC_775"), s_FacepackTime.ToString()), _
                            mdlDeclarations.CommMSGType_e.cmwarning, Nothing, Nothing, False)
                    End If

                    If t_ShowSuccessMessages Then
                        Me.UpdateGUI(String.Format( _
                            GenericCommManager.I18n.GetString("SYNC_TIMEVAR_776"), s_TimeDifference), _
                            mdlDeclarations.CommMSGType_e.cmwarning, Nothing, Nothing, False)
                    End If

                    ' This update carries the time difference as its message and takes the device
                    ' reference from ActiveCommand, which must be a BasicAction for the cast to
                    ' succeed.
                    Me.UpdateGUI(ActiveCommand.Action, CType(ActiveCommand, mdlDeclarations.BasicAction).DevRef, o_Controller.Site, o_Controller, Nothing, _
                     String.Format( _
                            GenericCommManager.I18n.GetString("SYNC_FACEPAC_777"), s_TimeDifference))
                Else
                    ' Within the allowed difference, the FacePack time is shown as plain
                    ' information rather than as a warning.
                    If t_ShowSuccessMessages Then
                        Me.UpdateGUI( _
                         String.Format( _
                           GenericCommManager.I18n.GetString("SYNC_FACEPAC_775"), s_FacepackTime.ToString()), _
                            mdlDeclarations.CommMSGType_e.cminfo, _
                            Nothing, Nothing, False)
                    End If
                End If
                If t_ShowSuccessMessages Then
                    Me.UpdateGUI(String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_STATION_778"), _EventModeGlobals.NumberOfStations), _
                        mdlDeclarations.CommMSGType_e.cminfo, Nothing, Nothing, False)
                End If

                ' The firmware and engineering numbers are stored raw, not as the formatted
                ' version text built above.
                o_Controller.FirmwareVersion = _EventModeGlobals.FirmwareVersion
                o_Controller.EngineeringVersion = _EventModeGlobals.EngineeringRevision

                ' s_Version is reused here to hold the communication timestamp, local date and
                ' long time joined by " @ ". The same string goes to the site and to the status
                ' snapshot.
                s_Version = Now.ToShortDateString & " @ " & Now.ToLongTimeString

                'set controller site's LastCommtime---------------
                o_Controller.Site.LastCommTime = s_Version

                ' The status snapshot is optional, so it is updated only when one exists.
                If o_Controller.LastComStatusSnapshot IsNot Nothing Then
                    o_Controller.LastComStatusSnapshot.LastCommRecord.LastCommTime = s_Version
                End If
                '-------------------------------------------------

                Try
                    'ensure controller unlocked when the retrieval is complete
                    Me.MuteController(o_Controller.ControllerAddress)
                Catch exMute As Exception

                End Try

                ' The active action is examined here, but none of its cases runs any code.
                Select Case ActiveCommand.Action
                    Case mdlDeclarations.CommActionType_e.caReadPump_NineStation

                    Case mdlDeclarations.CommActionType_e.ReadAlarmHistory

                    Case mdlDeclarations.CommActionType_e.caReadController

                End Select

                Return True

            Else

                ' On failure the globals are marked not retrieved, and the station count falls
                ' back to the local station list so it still has a value.
                o_Controller.LastRetrievedGlobals.Retrieved = False

                o_Controller.StationCount = o_Controller.StationList.Count

                ' The four diagnostic lines appear only for a controller with communication
                ' enabled. A disabled controller fails silently here.
                If o_Controller.CommEnabled Then
                    Me.UpdateGUI(String.Format( _
                     GenericCommManager.I18n.GetString("SYNC_ACCINTE_691"), _
                     o_Controller.ControllerAddress), _
                     mdlDeclarations.CommMSGType_e.cmerror, _
                     Nothing, Nothing, False)
                    Me.UpdateGUI( _
                     GenericCommManager.I18n.GetString("SYNC_CHECKFA_692"), _
                      mdlDeclarations.CommMSGType_e.cmnormal, _
                      Nothing, Nothing, False)
                    Me.UpdateGUI( _
                     GenericCommManager.I18n.GetString("SYNC_CHECKFA_693"), _
                      mdlDeclarations.CommMSGType_e.cmnormal, _
                      Nothing, Nothing, False)
                    Me.UpdateGUI( _
                     GenericCommManager.I18n.GetString("SYNC_CHECKCO_694"), _
                      mdlDeclarations.CommMSGType_e.cmnormal, _
                      Nothing, Nothing, False)
                End If

                Return False
            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Lets the UI process pending messages during long communication work. DoEvents is called only
    ''' when AccCore reports that the current thread is the message thread.
    ''' </summary>
    Private Sub ProcessWindowsEvents()
        Try
            If AccServerCore.AccCoreFramework.AccCore.IsMessageThread() Then Application.DoEvents()
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub IncrementFailedCount()
        Try
            ' CShort raises an OverflowException past 32767. That exception is caught and handled,
            ' so the count then stays at its previous value.
            Me.FailedCount = CShort(Me.FailedCount + 1)
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#Region " Data Exchange Functions (from devices to files)"
    ' FUNCTION: LoadGlobals
    '
    ' PURPOSE: 
    '   Asks the FacePack at the given controller address for its global data
    '   and reports the firmware version, the time variance and the station count.
    '
    ' RETURN PARAMETERS: 
    '   True:   FacePack Globals retrieved
    '   False:  Globals not retrieved

    Private Function LoadGlobals(ByVal intControllerAddress As Integer, Optional ByVal t As Boolean = False) As Boolean
        Dim strVersion As String
        Dim dtTimeDiff As Integer
        Dim tempDate As DateTime
        Dim strTimeDiff As String

        Try
            ' RefreshSystemGlobals fills _EventModeGlobals for the given address. Unlike
            ' LoadControllerGlobals, this method updates no controller object and always shows its
            ' messages.
            If RefreshSystemGlobals(intControllerAddress) Then
                strVersion = CStr(_EventModeGlobals.FirmwareVersion / 100)
                ' The version is formatted as firmware in hundredths plus the last three digits of
                ' the revision. FirmwareVersion 215 and EngineeringRevision 7 give "2.15.007".
                strVersion = Format(Val(_EventModeGlobals.FirmwareVersion) / 100, "N2") & "." & Right(Format(_EventModeGlobals.EngineeringRevision / 1000, "N3"), 3)

                Me.UpdateGUI(String.Format( _
                    GenericCommManager.I18n.GetString("SYNC_FACEPAC_633"), strVersion), _
                    mdlDeclarations.CommMSGType_e.cminfo, Nothing, Nothing, False)

                tempDate = _EventModeGlobals.CurrentDate
                ' The clock check uses the same limit and the same DHMS text as
                ' LoadControllerGlobals.
                dtTimeDiff = Math.Abs(DateDiff(DateInterval.Second, Now, tempDate))

                If dtTimeDiff > FACEPACK_TIMEOFFSET_WARNING Then
                    strTimeDiff = DHMS(Now, tempDate, False)

                    Me.UpdateGUI(String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_FACEPAC_775"), tempDate.ToString()), _
                        mdlDeclarations.CommMSGType_e.cmwarning, Nothing, Nothing, False)

                    Me.UpdateGUI(String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_TIMEVAR_776"), strTimeDiff), _
                        mdlDeclarations.CommMSGType_e.cmwarning, Nothing, Nothing, False)

                    ' With no controller object available, the action update passes Nothing for
                    ' the device, site and controller and carries only the time-difference
                    ' message.
                    Me.UpdateGUI(ActiveCommand.Action, Nothing, Nothing, Nothing, Nothing, _
                     String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_FACEPAC_777"), strTimeDiff))
                Else
                    Me.UpdateGUI(String.Format( _
                        GenericCommManager.I18n.GetString("SYNC_FACEPAC_775"), tempDate.ToString()), _
                        mdlDeclarations.CommMSGType_e.cminfo, Nothing, Nothing, False)
                End If

                Me.UpdateGUI(String.Format( _
                    GenericCommManager.I18n.GetString("SYNC_STATION_778"), _EventModeGlobals.NumberOfStations), _
                    mdlDeclarations.CommMSGType_e.cminfo, Nothing, Nothing, False)

                ' An error while muting is swallowed, so globals that were already retrieved still
                ' count as a success.
                Try
                    'ensure controller unlocked when the retrieval is complete
                    Me.MuteController(intControllerAddress)
                Catch exMute As Exception

                End Try

                Select Case ActiveCommand.Action
                    Case mdlDeclarations.CommActionType_e.caReadPump_NineStation

                    Case mdlDeclarations.CommActionType_e.ReadAlarmHistory

                    Case mdlDeclarations.CommActionType_e.caReadController

                End Select

                Return True
            End If

            ' Execution reaches here only when the refresh failed. The error and the three
            ' follow-up hints are always shown, regardless of CommEnabled.
            Me.UpdateGUI(String.Format( _
             GenericCommManager.I18n.GetString("SYNC_ACCINTE_691"), _
             intControllerAddress), _
             mdlDeclarations.CommMSGType_e.cmerror, _
             Nothing, Nothing, False)
            Me.UpdateGUI( _
             GenericCommManager.I18n.GetString("SYNC_CHECKFA_692"), _
              mdlDeclarations.CommMSGType_e.cmnormal, _
              Nothing, Nothing, False)
            Me.UpdateGUI( _
             GenericCommManager.I18n.GetString("SYNC_CHECKFA_693"), _
              mdlDeclarations.CommMSGType_e.cmnormal, _
              Nothing, Nothing, False)
            Me.UpdateGUI( _
             GenericCommManager.I18n.GetString("SYNC_CHECKCO_694"), _
              mdlDeclarations.CommMSGType_e.cmnormal, _
              Nothing, Nothing, False)

            Return False
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ' FUNCTION: CheckControllerAddress
    '  Reports an error and completes the action when the controller address
    '  is outside the range 1 to 999. Returns True in that case.

    Private Function CheckControllerAddress(ByVal Action As GenericCommManager.mdlDeclarations.CommActionType_e, _
                            ByVal Activity As GenericCommManager.mdlDeclarations.CommAction, _
                            ByVal Controller As IMSCore.CoreFramework.ControllerBase) As Boolean

        Try
            ' The test rejects exactly address 0 and any address above 999. True means the error
            ' line was shown and the action was completed through UpdateGUI.
            If Controller.ControllerAddress = 0 Or Controller.ControllerAddress > 999 Then
                Me.UpdateGUI(String.Format( _
                  GenericCommManager.I18n.GetString("SYNC_INVALID_779"), _
                   Controller.ControllerAddress, IMSCore.IMMSTools.GetFormattedControllerName(Controller, False)), _
                  mdlDeclarations.CommMSGType_e.cmerror, Controller.Site, _
                  Controller, False)

                ' The device reference for completing the action is taken from Activity cast to
                ' BasicAction, so Activity must be of that type.
                Me.UpdateGUI(Action, CType(Activity, mdlDeclarations.BasicAction).DevRef, Controller.Site, Controller, Nothing, "")
                Return True
            End If
        Catch ex As Exception
            ' After an exception, and whenever the address passes the test, the function falls
            ' through and returns the default Boolean value, False.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region

#Region "Private Utility Functions"


    ''' <summary>
    ''' Copies each mode and alarm flag by name from the comm-server structure into an ACCModeAlarms
    ''' object. A flag added to either type has to be added here as well, or it silently keeps its
    ''' default.
    ''' </summary>
    Private Function ConvertModeAlarms(ByVal structModeAlarms As AccCoreFramework.structModeAlarms) As ACCModeAlarms
        Try
            Dim objACCModeAlarmStruct As New ACCModeAlarms
            objACCModeAlarmStruct.ColdMemoryReset = structModeAlarms.ColdMemoryReset
            objACCModeAlarmStruct.ControllerIsIrrigating = structModeAlarms.ControllerIsIrrigating
            objACCModeAlarmStruct.ControllerPauseMode = structModeAlarms.ControllerPauseMode
            objACCModeAlarmStruct.ControllerSuspendMode = structModeAlarms.ControllerSuspendMode
            objACCModeAlarmStruct.DecoderFailed = structModeAlarms.DecoderFailed
            objACCModeAlarmStruct.DecoderOutputModuleOverload = structModeAlarms.DecoderOutputModuleOverload
            objACCModeAlarmStruct.DialInOffPosition = structModeAlarms.DialInOffPosition
            objACCModeAlarmStruct.FCPChanged = structModeAlarms.FCPChanged
            objACCModeAlarmStruct.FlowAlarm = structModeAlarms.FlowAlarm
            objACCModeAlarmStruct.MuteActive = structModeAlarms.MuteActive
            objACCModeAlarmStruct.PowerOutage = structModeAlarms.PowerOutage
            objACCModeAlarmStruct.ProgramPauseMode = structModeAlarms.ProgramPauseMode
            objACCModeAlarmStruct.ProgramSuspendMode = structModeAlarms.ProgramSuspendMode
            objACCModeAlarmStruct.PumpStationOverload = structModeAlarms.PumpStationOverload
            objACCModeAlarmStruct.RainShutdown = structModeAlarms.RainShutdown
            objACCModeAlarmStruct.SensorAlarm = structModeAlarms.SensorAlarm
            objACCModeAlarmStruct.SSGProgrammingChanged = structModeAlarms.SSGProgrammingChanged
            objACCModeAlarmStruct.StagingWaterQueueISFull = structModeAlarms.StagingWaterQueueISFull
            objACCModeAlarmStruct.StationSizeZero = structModeAlarms.StationSizeZero
            objACCModeAlarmStruct.SystemMode = structModeAlarms.SystemMode
            objACCModeAlarmStruct.PinsReset = structModeAlarms.PinsReset
            objACCModeAlarmStruct.StartTimeOptionChanged = structModeAlarms.StartTimeOptionChanged
            objACCModeAlarmStruct.StationSizeChanged = structModeAlarms.StationSizeChanged
            objACCModeAlarmStruct.DateTimeUnitsChanged = structModeAlarms.DateTimeUnitsChanged
            objACCModeAlarmStruct.CustomManualChanged = structModeAlarms.CustomManualChanged
            objACCModeAlarmStruct.PumpSettingsChanged = structModeAlarms.PumpSettingsChanged
            objACCModeAlarmStruct.CycleSoakChanged = structModeAlarms.CycleSoakChanged
            objACCModeAlarmStruct.FlowPropertyChanged = structModeAlarms.FlowPropertyChanged
            objACCModeAlarmStruct.NamesChanged = structModeAlarms.NamesChanged
            objACCModeAlarmStruct.HistoricalDataReset = structModeAlarms.HistoricalDataReset
            objACCModeAlarmStruct.SensorDecoderAlarmPollingStatusChanged = structModeAlarms.SensorDecoderAlarmPollingStatusChanged
            objACCModeAlarmStruct.ETSensorCommFault = structModeAlarms.ETSensorCommFault
            objACCModeAlarmStruct.RTCFault = structModeAlarms.RTCFault

            Return objACCModeAlarmStruct
        Catch ex As Exception
            ' After a handled exception the function returns Nothing, not a partly filled object.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function
#End Region
End Class
