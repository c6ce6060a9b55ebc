' Option Compare Text makes the string = and Select Case comparisons below ignore case. This part
' of the settings control handles the evapotranspiration (ET) source panel. It covers the ET
' installed checkbox, the rain, temperature and wind threshold inputs, the ET source combo box,
' the toolbar buttons that send ET commands to the controller, and the pump/master valve setting
' combos. Every handler writes straight to _controller, catches its own exceptions and passes them
' to _handler. Handlers that react to control changes exit while _populating is set, so code that
' changes a control must hold that flag to avoid running the handler again.
Option Compare Text

Imports System.Xml.Serialization
Imports System.Drawing.Printing
Imports System.Drawing.Design
Imports System.Collections.ObjectModel
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports L337Toolkit
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib

Partial Public Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

#Region " Delegates / Events "

    Public Delegate Sub ControllerSettingsDataChangedEventHandler()

    Public Delegate Sub ModifyControllerEventHandler(ByVal curCtlr As ControllerBase, ByVal ctlrType As ControllerType_e)
    Public Delegate Sub RefreshProgrammingScreenEventHandler()
    Public Delegate Sub ETSensorConnectionChangedEventHandler()

    Public Delegate Sub SetContactInfoEventHandler(ByVal sender As Object, ByVal ctlr As ControllerBase)

    Public Delegate Sub PumpMasterValveData1ChangedEventHandler(ByVal pmtv As IMSCore.IMMSEnums.ACCPMVSettingType_e)
    Public Delegate Sub PumpMasterValveData2ChangedEventHandler(ByVal pmtv As IMSCore.IMMSEnums.ACCPMVSettingType_e)
#End Region

#Region "Class Level Declarations"

    ''' <summary>
    ''' This is the combo index captured on MouseDown, so it can be restored when the user declines
    ''' to unassign the ET source.
    ''' </summary>
    Private _oldSelection As Integer
    ''' <summary>
    ''' This is True only while CallForRefreshGUI runs from the ET source combo handler, and that
    ''' handler's Finally always resets it.
    ''' </summary>
    Private _reload As Boolean
    ''' <summary>Populate's guard, which Populate and UpdateThresholds hold as loadingGUI.</summary>
    Private Property _populating As Boolean
        Get
            Return loadingGUI
        End Get
        Set(ByVal value As Boolean)
            loadingGUI = value
        End Set
    End Property
    ''' <summary>
    ''' This holds the ET sources dialog only while ShowETSources has it open.
    ''' </summary>
    Private _frmETSources As frmETSources
    Private _handler As UnexpectedExceptionHandler
#End Region

#Region "Population and setting"
    Private Delegate Sub InvokeGuiDelegate()
    Private Delegate Sub InvokeRefreshDelegate()
    Public Delegate Sub PopulateDelegate()
#End Region


    'yes this should be made threadsafe as any type of control like this should be. However we have no threading with the GUI so there is no need.
#Region "ET SourceSettings"
    ''' <summary>
    ''' Checking the box with no ET source makes the controller its own source. If a source already
    ''' exists, the user must confirm replacing it. Unchecking also needs confirmation, and then
    ''' clears the source of every dependent controller. Either way, the sweep that follows resets
    ''' ET programming on any controller left without a source.
    ''' </summary>
    Private Sub chkETInstalled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkETInstalled.CheckedChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            If chkETInstalled.Checked Then
                If _controller.ETSource Is Nothing Then
                    _controller.IsETConnected = True
                    _controller.ETSource = _controller
                Else
                    ' Declining keeps the existing source and disconnects this controller's
                    ' sensor.
                    Dim dr As DialogResult = MessageBox.Show(I18n.GetString("CTLC_AREYOUS_1347"), I18n.GetString("CTLC_ETSENSO_1323"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If dr <> Windows.Forms.DialogResult.Yes Then
                        Try
                            ' Setting Checked raises CheckedChanged again, and the guard makes
                            ' that nested call exit at once. Finally still runs on the Exit Sub
                            ' inside Try, so the guard is always cleared.
                            _populating = True
                            chkETInstalled.Checked = False
                            _controller.IsETConnected = False
                            Exit Sub
                        Catch ex As Exception
                            'exit because we are exiting sub
                            Exit Sub
                        Finally
                            _populating = False
                        End Try
                    End If
                    _controller.IsETConnected = True
                    _controller.ETSource = _controller
                End If

            Else
                Dim dr As DialogResult = MessageBox.Show(I18n.GetString("CTLC_AREYOUS_1348"), I18n.GetString("CTLC_ETSENSO_1323"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If dr <> Windows.Forms.DialogResult.Yes Then
                    Try
                        _populating = True
                        chkETInstalled.Checked = True
                        Exit Sub
                    Catch ex As Exception
                        'exit because we are exiting sub
                        Exit Sub
                    Finally
                        _populating = False
                    End Try
                End If
                ' Dependents lose their source before this controller disconnects, so the sweep
                ' below finds them with no source and resets them too.
                Dim etDeps As Collection(Of IETController) = Me.Controller.Site.System.GetAllETDependents(_controller.ControllerID)
                If etDeps IsNot Nothing Then
                    For Each etD As IETController In etDeps
                        etD.ETSource = Nothing
                    Next
                End If

                _controller.IsETConnected = False
                ' A controller fed by another controller's source keeps that source; only a
                ' self-sourced controller clears it.
                If _controller.ETSourceID = _controller.ControllerID Then
                    _controller.ETSource = Nothing
                End If
            End If

            ' This walks every controller in every site, not just this one, because the dependents
            ' cleared above may be on other sites.
            For Each s As SiteBase In _controller.Site.System.SystemSites
                For Each c As ControllerBase In s.SiteControllers
                    If c.ETSource Is Nothing Then
                        For Each st As Station In c.StationList
                            ' Only positive indexes are reset; for example, 3 becomes 0, while 0
                            ' or a negative value is left unchanged.
                            If st.ProgramIndex > 0 Then st.ProgramIndex = 0
                        Next
                        If TypeOf c Is ACCController Then
                            Dim acc As ACCController
                            acc = c
                            For Each sg As SSG In acc.SSGList
                                If sg.ProgramIndex > 0 Then sg.ProgramIndex = 0
                            Next
                        End If
                        For Each p As ProgramBase In c.ProgramsList
                            If p.IsETProgram Then p.IsETProgram = False
                        Next
                    End If
                Next
            Next

            ' An ACC controller's sensor locations return to Default on every toggle, whether the
            ' box was checked or unchecked.
            If TypeOf _controller Is ACCController Then
                For Each Sensor As SensorACC In DirectCast(_controller, ACCController).Sensors
                    Sensor.SensorLocation = SensorLocationType.Controller
                Next
            End If
            ' The ET sensor panel is rebuilt from the changed controller before the rest of the
            ' GUI is asked to refresh.
            PopulateACCETSensor()
            _controller.CallForRefreshGUI()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxRain_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxRain.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            ' Both rain inputs write the same property. This one stores the value as shown, while
            ' the metric one converts it first.
            _controller.Rainthreshold = Convert.ToDouble(udMaxRain.Value)
            'does not need to have a screen refresh
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxRainMetric_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxRainMetric.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            ' The millimetre value is converted with MillimetersToInches, so the stored threshold
            ' stays in the same unit that udMaxRain shows directly.
            _controller.Rainthreshold = ControllerBase.MillimetersToInches(Convert.ToDouble(udMaxRainMetric.Value))
            'doesn't need screen refresh
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    'id love to add a check so I dont mash values otherwise I have to add events to every control that has changed and can greatly reduce performance
    'though for now, I'll do exactly that as this is a critical piece of software.
    Private Sub udMaxTemp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxTemp.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            _controller.Tempthreshold = Convert.ToDouble(udMaxTemp.Value)
            'not needed
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxTempMetric_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxTempMetric.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            ' The Celsius entry is converted with CelsiumToFahrenheit before it is stored, which
            ' matches the unit udMaxTemp writes unchanged.
            _controller.Tempthreshold = ControllerBase.CelsiumToFahrenheit(Convert.ToDouble(udMaxTempMetric.Value))
            'not needed.
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxWind_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxWind.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            _controller.Windthreshold = Convert.ToDouble(udMaxWind.Value)
            'not needed
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udMaxWindMetric_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udMaxWindMetric.ValueChanged
        Try
            If _populating Then Exit Sub
            If _controller Is Nothing Then Exit Sub
            ' The kph entry is converted with KphToMph before it is stored, which matches the unit
            ' udMaxWind writes unchanged.
            _controller.Windthreshold = ControllerBase.KphToMph(Convert.ToDouble(udMaxWindMetric.Value))
            'not needed
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowETSources()
        Try
            _frmETSources = New frmETSources

            _frmETSources.StartPosition = FormStartPosition.CenterScreen
            _frmETSources.SystemObject = Controller.Site.System
            ' ShowDialog blocks until the user closes the dialog. The form is then disposed and
            ' Populate reloads the panel, because the dialog can change ET sources across the
            ' whole system.
            _frmETSources.ShowDialog()
            _frmETSources.Dispose()
            Populate()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub tbarBtnETSources_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbarBtnETSources.Click
        Try
            ShowETSources()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This sends the ET sensor mode command, but only for a controller that is not a BController
    ''' and is an ET source. Other cases exit silently.
    ''' </summary>
    Private Sub tbarBtnSendETSensor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbarBtnSendETSensor.Click
        Try
            If Controller Is Nothing Then Exit Sub
            If TypeOf Controller Is BController Then Exit Sub
            If Not Controller.IsETSource Then Exit Sub
            Dim ca As CommAction
            ca = New CommAction
            ca.DevRef = Controller
            ca.DevType = DeviceType_e.ACC
            ca.Action = CommActionType_e.SET_CONTROLLER_ETSOURCESENSOR_MODE
            ' The command is set as ActiveCommand first, because ExecuteCommCommand takes no
            ' arguments and runs after it.
            Controller.Site.System.ComMGR.ActiveCommand = ca
            Controller.Site.System.ComMGR.ExecuteCommCommand()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _controller_RefreshGuiForUnitsChange() Handles _controller.RefreshGuiForUnitsChange
        Try
            ' Only the base settings are rebuilt when units change, which redraws the imperial and
            ' metric threshold inputs.
            PopulateBaseSettings()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub tbarUseSensor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbarUseSensor.Click
        Try
            If Controller Is Nothing Then Exit Sub
            If TypeOf Controller Is BController Then Exit Sub
            If Not Controller.IsETSource Then Exit Sub
            Dim ca As CommAction
            ca = New CommAction
            ca.DevRef = Controller
            ca.DevType = DeviceType_e.ACC
            ' The dialog opens with the current connection state. OK or Yes sends True, No sends
            ' False, and any other result, such as Cancel, sends no command.
            Using f As New frmETSensorUsage
                f.InitialValue = Controller.IsETConnected
                Dim dr As DialogResult = f.ShowDialog
                Select Case dr
                    Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                        ca.CmdData = True
                        ca.Action = CommActionType_e.SET_CONTROLLER_USE_ETSOURCESENSOR
                        Controller.Site.System.ComMGR.ActiveCommand = ca
                        Controller.Site.System.ComMGR.ExecuteCommCommand()
                    Case Windows.Forms.DialogResult.No
                        ca.CmdData = False
                        ca.Action = CommActionType_e.SET_CONTROLLER_USE_ETSOURCESENSOR
                        Controller.Site.System.ComMGR.ActiveCommand = ca
                        Controller.Site.System.ComMGR.ExecuteCommCommand()
                End Select
            End Using
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboETSource_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboETSource.MouseDown
        Try
            ' This is captured before the drop-down opens, so SelectionChangeCommitted can go back
            ' to it.
            _oldSelection = cboETSource.SelectedIndex
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboETSource_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboETSource.SelectionChangeCommitted
        Try
            If _controller Is Nothing Then Exit Sub
            If _populating Then Exit Sub
            ' Any text other than the localized "not assigned" entry (CTLC_NOTASSI_1297) is looked
            ' up as a controller. A lookup that finds nothing clears the source without asking,
            ' and then goes through the same cleanup as a confirmed unassignment.
            If String.Compare(cboETSource.SelectedItem.ToString(), I18n.GetString("CTLC_NOTASSI_1297"), True) <> 0 Then
                Dim ctlr As ControllerBase = MyControllerFromETSourceString(cboETSource.SelectedItem.ToString())
                If ctlr IsNot Nothing Then
                    _controller.ETSource = ctlr
                Else
                    _controller.ETSource = Nothing
                End If
            Else
                Dim dr As DialogResult = MessageBox.Show(I18n.GetString("CTLC_AREYOUS_1350"), I18n.GetString("CTLC_ETSENSO_1351"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If dr <> Windows.Forms.DialogResult.Yes Then
                    ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so
                    ' no guard is needed here.
                    cboETSource.SelectedIndex = _oldSelection
                    Exit Sub
                Else
                    _controller.ETSource = Nothing
                End If
            End If
            ' With no source, this controller's stations, SSGs and programs drop their ET
            ' programming. Its dependents lose their source, and its own sensor is disconnected.
            ' Unlike the checkbox handler, only this controller is reset, not every controller in
            ' the system.
            If _controller.ETSource Is Nothing Then
                For Each t As Station In _controller.StationList
                    If t.ProgramIndex > 0 Then t.ProgramIndex = 0
                Next
                If TypeOf _controller Is ACCController Then
                    For Each l As SSG In CType(_controller, ACCController).SSGList
                        If l.ProgramIndex > 0 Then l.ProgramIndex = 0
                    Next
                End If
                For Each p As ProgramBase In _controller.ProgramsList
                    If p.IsETProgram = True Then p.IsETProgram = False
                Next
                Dim etDeps As Collection(Of IETController) = Me.Controller.Site.System.GetAllETDependents(_controller.ControllerID)
                If etDeps IsNot Nothing Then
                    For Each etD As IETController In etDeps
                        etD.ETSource = Nothing
                    Next
                End If
                _controller.IsETConnected = False

                Try
                    _populating = True
                    ' The guard stops chkETInstalled_CheckedChanged from running again and showing
                    ' its confirmation while the box is cleared from code.
                    chkETInstalled.Checked = False
                Catch ex As Exception

                Finally
                    _populating = False
                End Try

            Else
                ' When another controller supplies the ET data and this one is not a source
                ' itself, its own sensor connection is dropped and the box is cleared to match.
                If _controller.IsETSource = False Then
                    _controller.IsETConnected = False
                    Try
                        _populating = True
                        chkETInstalled.Checked = False
                    Catch ex As Exception

                    Finally
                        _populating = False
                    End Try
                End If
            End If
            _reload = True
            Controller.CallForRefreshGUI()
        Catch ex As Exception
            _handler.HandleException(ex, True)
        Finally
            _reload = False
        End Try
    End Sub

    ''' <summary>
    ''' With Option Compare Text, the cases match the localized unit names ignoring case. Text that
    ''' matches none of them leaves the Select and returns the enum's zero value.
    ''' </summary>
    Private Function WaterFlowSettingFromString(ByVal unitText As String) As WaterFlowSetting_e
        Select Case unitText
            Case I18n.GetString("CTLC_GPH_2147")
                Return WaterFlowSetting_e.GPH
            Case I18n.GetString("FRMD_GPM_333")
                Return WaterFlowSetting_e.GPM
            Case I18n.GetString("MDLD_LPM_382")
                Return WaterFlowSetting_e.LPM
            Case I18n.GetString("CTLC_M3PH_2148")
                Return WaterFlowSetting_e.M3PH
        End Select
    End Function

    ''' <summary>
    ''' A setting the user picks for pump/master valve 1 or 2 in the pump box goes to the host as
    ''' PumpMasterValveData1Changed or 2Changed. Only ACC controllers have these valves.
    ''' </summary>
    Private Sub PMVSettingCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim cbo As ComboBox = CType(sender, ComboBox)
            ' A combo with no selection, or a controller that is not an ACC, raises nothing.
            If Not TypeOf Controller Is ACCController OrElse cbo.SelectedItem Is Nothing Then Exit Sub
            ' Only the localized Normally On text (compared ignoring case under Option Compare
            ' Text) gives Normally_On. Every other entry maps to Normally_Closed.
            Dim setting As ACCPMVSettingType_e = If(I18n.GetString("CTLP_NORMALL_1576") = cbo.SelectedItem.ToString(), ACCPMVSettingType_e.Normally_On, ACCPMVSettingType_e.Normally_Closed)
            ' Valve 1 is identified by comparing the sender's reference with the combo instance,
            ' and any other combo wired to this handler reports as valve 2.
            If cbo Is CtlPMVSettings1.cboPMV1 Then
                RaiseEvent PumpMasterValveData1Changed(setting)
            Else
                RaiseEvent PumpMasterValveData2Changed(setting)
            End If
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

#End Region


End Class
