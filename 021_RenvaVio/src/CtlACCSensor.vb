' Edits a controller's flow-meter settings and the per-program responses of up to four sensors,
' all held on the ACCController assigned through Controller. Populate rebuilds the
' program-by-sensor grid from each sensor's SensorResponses. It then runs SetFlowMeter to refill
' the location, address and port lists, and binds each sensor to its site-response panel. Grid
' edits pass through a floating combo placed over the cell, and the combo and text handlers write
' straight into FlowMeter; several of them then call Populate again. _IsCancelling is raised
' during Populate so the flow-type handler ignores the refill. Option Compare Text makes every
' string = and Select Case here case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Color
Imports System.Drawing.FontFamily
Imports System.Drawing.Drawing2D
Imports System.Timers
Imports System.Convert

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports IMSCore.CoreFramework
Imports IMSCore
Imports IMSCore.IMMSEnums
Imports ControllerEmulation.SharedLib
Imports GenericCommManager


Public Class ctlACCSensor

    ' Create instance of exception handler
    Private ignore As New L337Toolkit.UnexpectedExceptionHandler("ctlACCSensor")
    ''' <summary>
    ''' Floating editor for the response grid. LoadSetupData fills it with one label per
    ''' eACCSensorResponse value in enum order, parents it inside ugdRespProg and hides it.
    ''' BeforeEnterEditMode moves it over the active cell, and AfterExitEditMode reads its choice
    ''' and hides it again. Populate sets SelectedIndex from a response's integer value, which lines
    ''' up with the item list only while the enum values run 0, 1, 2 in that order.
    ''' </summary>
    Friend WithEvents cboACCSensorResponse As New System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Holds one item per SensorTypes_e value, starts at index 0 and is kept hidden; its
    ''' SelectedIndexChanged handler writes to _currentSensorResp by matching the item text against
    ''' fixed names.
    ''' </summary>
    Friend WithEvents cboSiteResponse As New System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The response behind the grid cell being edited. BeforeEnterEditMode picks it from the sensor
    ''' for the cell's column and the entry for the cell's row. AfterExitEditMode and the
    ''' cboSiteResponse handler then set its ProgramResponse.
    ''' </summary>
    Private _currentSensorResp As ACCSensorResponse
    ''' <summary>
    ''' Declared WithEvents so Refresh_UI runs on the controller's RefreshGui event and rebuilds the
    ''' view; it is assigned only through the Controller setter.
    ''' </summary>
    Private WithEvents _ctrl As ACCController
    ''' <summary>
    ''' cancellation flag - prevents setting and validating during 
    ''' populate function.
    ''' </summary>
    ''' <remarks></remarks>
    Private _IsCancelling As Boolean
    ' the four sensor site response panels, in sensor order
    Private _siteResponseCtrls(3) As ctlACCSensorSiteResponse

    ''' <summary>
    ''' Lets Populate re-invoke itself on the control's own thread when it is called from another
    ''' one, such as a RefreshGui event raised off the UI thread.
    ''' </summary>
    Public Delegate Sub PopulateDelegate()

#Region "Events"

    ''' <summary>
    ''' Raised by btnSend_Click only after a Yes answer, carrying the controller whose FlowMeter and
    ''' sensors this control has already been editing in place.
    ''' </summary>
    Public Event SendFlowSensorAndSensorConfiguration(ByVal sender As Object, ByVal ctlr As ACCController)

#End Region

#Region "Private SubProcedures"

#Region "Methods"
    ''' <summary>
    ''' ConfigureForNewUI()
    ''' Removes specific pieces from ctlACCSensor that are addressed
    ''' with new UI changes. This routine should be called from
    ''' the containing form when the form wants to show the new UI
    ''' controls.
    ''' </summary>
    '''
    Public Sub ConfigureForNewUI()
        Try
            ' Only the button goes. Populate still shows or hides pnlSend by RetrieveMode each
            ' time it runs, so the panel itself can reappear.
            Me.btnSend.Visible = False
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub
#End Region

#Region "ctlACCSensor Loaded"

    ''' <summary>
    ''' InitializeComponent must come first so the designer controls exist before LoadSetupData
    ''' fills and hooks them. No controller is set yet, so only lists and layout are prepared here;
    ''' the data arrives later through Controller.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try

            ' clean up flicker
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
            Me.UpdateStyles()
            ' turn off any tooltips that don't meet requirements
            For Each ctl As Control In Me.Controls
                ' Me.Controls lists only direct children, so controls nested inside panels are not
                ' passed to SetDocClassTT here.
                IMMSControlsSupport.SetDocClassTT(ctl)
            Next

            ' LoadSetupData catches and logs its own errors and returns normally, so the size and
            ' alignment lines below still run if it fails.
            LoadSetupData()

            cboACCSensorResponse.Height = 16
            txtKfactor.TextAlign = HorizontalAlignment.Left
            txtOffset.TextAlign = HorizontalAlignment.Left
        Catch ex As Exception
            ' Log exception
            Ignore.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "Control Property"


    ''' <summary>
    ''' The setter stores the controller even when nothing is shown, so the getter always returns
    ''' the last value assigned. The view is rebuilt only while the application is on the ACC
    ''' screen's SensorConfig sub-screen. Other callers of Populate, such as Refresh_UI and the
    ''' address handlers, do not check the screen.
    ''' </summary>
    Public Property Controller() As ACCController
        Get
            Return Me._ctrl
        End Get
        Set(ByVal Value As ACCController)
            Me._ctrl = Value

            If Not ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.ACC Then
                Return
            End If

            If Not ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.SensorConfig Then
                Return
            End If

            Populate()
        End Set
    End Property

#End Region

#Region "LoadSetupData"

    ''' <summary>
    ''' One-time setup run from the constructor, before any controller exists. Besides filling the
    ''' fixed lists, it hooks the owner-draw handlers for the address and port combos.
    ''' Unexp_DrawItem picks its drawing by the combo's Tag, so those combos need the Tag values
    ''' FSDecAddress and FSDecPort for anything to be painted.
    ''' </summary>
    Private Sub LoadSetupData()
        Try

            AddHandler cboFSDecAddress.DrawItem, AddressOf Unexp_DrawItem
            AddHandler cboFSDecAddress.MeasureItem, AddressOf Unexp_MeasureItem
            AddHandler cboFSPort.DrawItem, AddressOf Unexp_DrawItem
            AddHandler cboFSPort.MeasureItem, AddressOf Unexp_MeasureItem

            ' Index i of this array is paired with Sensors.Item(i) in Populate and
            ' SetFlowMeterAndSensor. The order here is therefore the sensor order on screen, and
            ' the loops there expect no more than four sensors.
            _siteResponseCtrls(0) = CtlACCSensorSiteResponse1
            _siteResponseCtrls(1) = CtlACCSensorSiteResponse2
            _siteResponseCtrls(2) = CtlACCSensorSiteResponse3
            _siteResponseCtrls(3) = CtlACCSensorSiteResponse4

            Dim respStr As String

            Dim respList As Array = System.Enum.GetValues(GetType(eACCSensorResponse))

            For Each resp As eACCSensorResponse In respList
                If resp = eACCSensorResponse.Ignore Then
                    respStr = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163")
                ElseIf resp = eACCSensorResponse.Pause Then
                    respStr = GenericCommManager.I18n.GetString("CTLA_PAUSE_2165")
                ElseIf resp = eACCSensorResponse.Suspend Then
                    respStr = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164")
                End If
                cboACCSensorResponse.Items.Add(respStr)
            Next resp
            ' Parenting the combo inside the grid puts it in the grid's coordinate space, which is
            ' why BeforeEnterEditMode can place it straight at the cell's RectInsideBorders.
            Me.ugdRespProg.Controls.Add(cboACCSensorResponse)
            cboACCSensorResponse.Visible = False

            Dim SiteRespList As Array = System.Enum.GetValues(GetType(SensorTypes_e))

            ' The items are the enum values themselves, not translated labels, so the displayed
            ' text is each member's name.
            For Each SiteResp As SensorTypes_e In SiteRespList
                cboSiteResponse.Items.Add(SiteResp)
            Next SiteResp

            Dim ft As Array = System.Enum.GetValues(GetType(FlowMeterType_e))
            Dim stFT As String

            ' Labels come from GetFlowTypeDescription in FlowMeterType_e order. Populate selects
            ' an item with FindString on that same label, and cboType_SelectedIndexChanged maps
            ' the label back to a type. The list and both methods must stay in step.
            For Each flowType As FlowMeterType_e In ft
                stFT = Me.GetFlowTypeDescription(flowType)
                cboType.Items.Add(stFT)
            Next flowType

            ' default for Type dropdown should be None
            cboType.SelectedIndex = 0
            cboSiteResponse.SelectedIndex = 0 ' default for SiteReponse combo
            cboSiteResponse.Visible = False 'Don't want this displayed in the grid until a valid cell is selected

            Try
                ' Caps the name typed into txtName, which txtName_TextChanged copies into
                ' FlowMeterName on every change. Its own Try lets DisableOtherDescription still
                ' run if this step fails.
                txtName.MaxLength = 35
            Catch ex As Exception
                ' Log exception
                Ignore.HandleException(ex, True)
            End Try
            ' K-factor and offset start greyed out; they are enabled only when cboType reaches the
            ' Other label.
            DisableOtherDescription()
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#Region "FlowSensor"

#Region "SetFlowMeterAndSensor"


    ''' <summary>
    ''' Rebuilds the controller's port/address registry and cleans sensor addresses against it;
    ''' SetFlowMeter reaches this only when the station count is above 84. The checks below look
    ''' keys up as address text plus a port letter, e.g. "3A". The flow meter is registered first,
    ''' then each ADM1 sensor, and a sensor whose Add fails is marked port not set.
    ''' </summary>
    Private Function SetFlowMeterAndSensor() As Object
        Try
            ' set sensor and flow meter's address and port
            If Not Me.Controller Is Nothing Then
                ' Emptying the registry first means each call starts from the current addresses
                ' only, so a sensor moved off an address no longer blocks it.
                DirectCast(Me.Controller.PortAddressMGR, Generic.Dictionary(Of String, ControllerEmulation.SharedLib.IACCSensor)).Clear()
                'NOTE: FlowMeterAddress/Port only applies to FlowSensors and not ACCSensors
                If Me.Controller.FlowMeter.SensorLocation = SensorLocationType.ADM1 Then
                    ' Address 0 is the flow meter's off state, so its port flag follows the
                    ' address: 0 forces PortNotSet on and any other address clears it. The flag is
                    ' written only when it differs.
                    If Me.Controller.FlowMeter.Address = 0 Then
                        If Me.Controller.FlowMeter.PortNotSet = False Then Me.Controller.FlowMeter.PortNotSet = True
                    Else
                        If Me.Controller.FlowMeter.PortNotSet = True Then Me.Controller.FlowMeter.PortNotSet = False
                    End If
                End If
                ' Registering the flow meter before any sensor means that, when Add reports False
                ' for a clash, the sensor and not the flow meter is the one marked not set in the
                ' loop below.
                If (Me.Controller.PortAddressMGR.Add(Me.Controller.FlowMeter)) Then
                End If
                For Each sensorItem As SensorACC In Me.Controller.Sensors
                    If (sensorItem.SensorLocation = SensorLocationType.ADM1) Then
                        If Me.Controller.PortAddressMGR.Add(sensorItem) Then
                            If (sensorItem.IsPortA) Then
                                ' A sensor holding a real address on port A takes that address
                                ' away from the flow meter's address list, so the meter cannot be
                                ' given it. SetFlowMeter rebuilt the list as 0 to 5 just before
                                ' this call.
                                If sensorItem.Address <> 0 AndAlso Not sensorItem.PortNotSet Then
                                    Me.cboFSDecAddress.Items.Remove(sensorItem.Address)
                                End If
                            End If
                        Else 'For duplicate address and port, which should only be for flow-sensor
                            sensorItem.PortNotSet = True 'set the duplicate sensor to its port to None
                        End If
                    End If
                Next sensorItem

                If Not _ctrl.Sensors Is Nothing Then
                    Dim index As Integer
                    For index = 0 To _ctrl.Sensors.Count - 1
                        Dim sensor As Sensor = _ctrl.Sensors.Item(index)
                        ' Second pass over the same sensors. Any sensor not on ADM1 is reset to
                        ' address 0 with its port not set.
                        If (DirectCast(sensor, SensorACC).SensorLocation <> SensorLocationType.ADM1) Then 'make sure acc-sensor has no flow config
                            If DirectCast(sensor, SensorACC).Address <> 0 Then
                                DirectCast(sensor, SensorACC).Address = 0
                            End If
                            If Not DirectCast(sensor, SensorACC).PortNotSet Then

                                DirectCast(sensor, SensorACC).PortNotSet = True
                            End If
                        Else 'make sure acc-sensor have no duplicated address with flow-sensor.
                            ' An ADM1 sensor with no port chosen loses its address once both ports
                            ' of that address are registered. Example: a sensor at address 3 with
                            ' PortNotSet True, while keys "3A" and "3B" are both in the registry,
                            ' gets address 0. If only "3A" is there, it keeps 3.
                            If DirectCast(sensor, SensorACC).PortNotSet AndAlso DirectCast(sensor, SensorACC).Address > 0 _
                                AndAlso ((DirectCast(Me.Controller.PortAddressMGR, Generic.Dictionary(Of String, ControllerEmulation.SharedLib.IACCSensor)).ContainsKey(CStr(DirectCast(sensor, SensorACC).Address) & "A")) _
                                And (DirectCast(Me.Controller.PortAddressMGR, Generic.Dictionary(Of String, ControllerEmulation.SharedLib.IACCSensor)).ContainsKey(CStr(DirectCast(sensor, SensorACC).Address) & "B"))) _
                                AndAlso DirectCast(sensor, SensorACC).Address <> 0 Then
                                DirectCast(sensor, SensorACC).Address = 0
                            End If
                        End If
                        ' Hands each sensor to the panel at the same index; Populate repeats this
                        ' binding at its end.
                        Me._siteResponseCtrls(index).Sensor = DirectCast(_ctrl.Sensors.Item(index), SensorACC)

                    Next index
                End If
            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Function

#End Region

#Region "SetFlowMeter"

    ''' <summary>
    ''' Refills the flow-meter location, address and port combos from the controller; it is called
    ''' at the end of Populate. The address list is rebuilt as 0 to 5 each time, and then the
    ''' station count decides whether the section is editable at all. Location, address and port are
    ''' then selected to match FlowMeter.
    ''' </summary>
    Private Sub SetFlowMeter()
        Try
            Dim index As Integer
            Dim tmpCtlr As ACCController
            Dim useOther As Boolean

            ' Without a controller nothing is cleared, so the combos keep their previous items.
            If _ctrl Is Nothing Then Return
            Me.cboFSDecAddress.Items.Clear()
            Me.cboFSPort.Items.Clear()
            For index = 0 To 5
                Me.cboFSDecAddress.Items.Add(index)
            Next index
            ' Above 84 stations the section is configured. With 84 or fewer (e.g. exactly 84),
            ' every flow-meter combo is disabled, the labels turn grey, and the method returns
            ' before the location list is filled. That empty list is why Populate selects a
            ' location only when the list has items.
            If _ctrl.StationList.Count > 84 Then
                'for the station more than 84, give some enable.
                SetFlowMeterAndSensor()
            Else
                'for the station less than 84
                'now, all the flow-meter is disabled
                Me.cboFSLocation.Enabled = False
                Me.cboFSLocation.Enabled = False
                Me.cboFSDecAddress.Enabled = False
                Me.cboFSPort.Enabled = False
                Me.lblFSDecoderAddress.BackColor = Color.Gray
                Me.lblFSLocation.BackColor = Color.Gray
                Me.lblSensorDecoderAddress.BackColor = Color.Gray
                Me.lblSensorLocation.BackColor = Color.Gray
                Me.lblSensorPort.BackColor = Color.Gray
                Me.lblFSPort.BackColor = Color.Gray
                Exit Sub
            End If


            If Not TypeOf _ctrl Is ACCController Then Return
            tmpCtlr = CType(_ctrl, ACCController)
            Dim fm As FlowMeter
            fm = tmpCtlr.FlowMeter

            Me.cboFSDecAddress.Text = tmpCtlr.FlowMeter.Address

            Me.cboFSLocation.Enabled = True ' makes user decide to enable flow-meter and/or sensors
            Me.cboFSLocation.Items.Clear()

            ' bis RC191, 192, 196
            useOther = False ' SW31-10-0012 Enhancement #5 -- ET no longer an available option

            ' A Controller location needs no decoder address or port, so those two combos are
            ' locked; any other location unlocks them.
            If fm.SensorLocation = SensorLocationType.Controller Then
                Me.cboFSDecAddress.Enabled = False
                Me.cboFSPort.Enabled = False
                Me.lblFSDecoderAddress.BackColor = System.Drawing.Color.Gray
                Me.lblFSPort.BackColor = System.Drawing.Color.Gray
            Else
                Me.cboFSDecAddress.Enabled = True ' config when the sensor is not control location
                Me.cboFSPort.Enabled = True
                Me.lblFSDecoderAddress.BackColor = System.Drawing.Color.Gainsboro
                Me.lblFSPort.BackColor = System.Drawing.Color.Gainsboro

            End If
            ' With useOther False, only the Controller and ADM1 entries are added and the ET
            ' branches are never entered. The list therefore holds at most two labels, in enum
            ' order.
            Dim locationItems() As SensorLocationType = System.Enum.GetValues(GetType(SensorLocationType))
            Dim strLoc As String

            For Each sensorLoc As SensorLocationType In locationItems

                If sensorLoc = SensorLocationType.Controller Then
                    cboFSLocation.Items.Add(GenericCommManager.I18n.GetString("CTLL_CONTROL_272"))
                ElseIf sensorLoc = SensorLocationType.ADM1 Then
                    cboFSLocation.Items.Add(GenericCommManager.I18n.GetString("CTLA_ADM_2159"))
                    'Next 3 Else-Ifs tied to the useOther boolean that determines WHEN it is OK to list LINEAR_101
                ElseIf useOther Then
                    If sensorLoc = SensorLocationType.ETRain Then
                        strLoc = GenericCommManager.I18n.GetString("CTLA_ETRAIN_2160")
                    ElseIf sensorLoc = SensorLocationType.ETTemp Then
                        strLoc = GenericCommManager.I18n.GetString("CTLA_ETTEMP_2161")
                    ElseIf sensorLoc = SensorLocationType.ETWind Then
                        strLoc = GenericCommManager.I18n.GetString("CTLA_ETWIND_2162")
                        cboFSLocation.Items.Add(strLoc)
                    End If
                End If
            Next

            Dim index1, index2 As Integer

            ' FindString is a case-insensitive prefix match that returns -1 when nothing matches.
            ' SelectedIndex = -1 clears the selection rather than failing.
            If fm.SensorLocation = SensorLocationType.Controller Then
                index1 = cboFSLocation.FindString(GenericCommManager.I18n.GetString("CTLL_CONTROL_272"))
                cboFSLocation.SelectedIndex = index1
            Else
                index2 = cboFSLocation.FindString(GenericCommManager.I18n.GetString("CTLA_ADM_2159"))
                cboFSLocation.SelectedIndex = index2
            End If

            ' Sets the box text to the meter's address. With owner drawing, address 0 or a
            ' Controller location is painted as dashes.
            cboFSDecAddress.Text = fm.Address

            ' Port choices depend on location and address. A location other than ADM1 gives an
            ' empty list. ADM1 with address 0 gives only the not-set label. ADM1 with an address
            ' above 0 gives the A label, plus not-set when PortNotSet is on. Example: address 2
            ' with PortNotSet False yields just A.
            Dim portItems() As SensorPort_e = System.Enum.GetValues(GetType(SensorPort_e))
            If _ctrl.FlowMeter.SensorLocation = SensorLocationType.ADM1 Then
                If _ctrl.FlowMeter.Address > 0 Then 'FlowMeter.Address= 0 means FlowMeter disabled
                    'now, populate all the port
                    For Each portItem As SensorPort_e In portItems
                        If portItem = SensorPort_e.A Then
                            cboFSPort.Items.Add(GenericCommManager.I18n.GetString("FRMG_A_944"))
                        End If
                    Next portItem
                    If Me._ctrl.FlowMeter.PortNotSet Then
                        cboFSPort.Items.Add(GenericCommManager.I18n.GetString("MDLD_NOTSET_380"))
                    End If
                Else 'VAlue = none for SB, B and C
                    cboFSPort.Items.Add(GenericCommManager.I18n.GetString("MDLD_NOTSET_380"))
                End If
            End If
            ' The port is matched by the PortDesignation enum name as a prefix of the localized
            ' labels. A selection happens only when a label starts with that name; otherwise the
            ' port box is left with no selection.
            cboFSPort.SelectedIndex = cboFSPort.FindString(Controller.FlowMeter.PortDesignation.ToString())

            ' Location labels are reset to the normal colour here because an earlier call with 84
            ' stations or fewer may have greyed them.
            Me.lblFSLocation.BackColor = Color.Gainsboro
            Me.lblSensorLocation.BackColor = Color.Gainsboro

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#End Region

#Region "Populate"

    ''' <summary>
    ''' ' populate Acc Sensor Response grid
    ''' Note: this is for the Acc sensor station, not for the acc-flow-sensor. 
    ''' The acc-flow-sensor is taken care by the new grid of Flow Sensor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Populate()
        ' Rebuilds the program-by-sensor grid: one row per program in ProgramsList and one column
        ' per sensor number 1 to 4, each cell holding the translated response. It then runs
        ' SetFlowMeter and rebinds the site panels. The body runs with _IsCancelling set, and the
        ' Finally clears it even after an error, so combo changes made while refilling are not
        ' written back as user edits.
        Try
            ' Invoke is synchronous, so a call from another thread returns only after the
            ' UI-thread run has finished.
            If Me.InvokeRequired Then

                ' make sure that the object is actually calling itself.
                Dim d As New PopulateDelegate(AddressOf Me.Populate)
                Me.Invoke(d)

                Return
            End If
            If Me._ctrl Is Nothing Then Return

            _IsCancelling = True

            Dim acsrm As New ACCSensorRespbyProgramMatrix
            'get the grid's response from a sensor or sensors
            Dim sen As SensorAcc
            Dim acsp As ACCSensorResponses

            Dim currentRespIndex As Int32

            Dim resp As ACCSensorResponse
            Dim sensat As String
            If ApplicationFeaturesManager.RetrieveMode Then
                ' In retrieve mode the send panel is hidden, otherwise it is shown; this runs on
                ' every repopulate.
                Me.pnlSend.Hide()
            Else
                Me.pnlSend.Show()
            End If

            ' Is and = share precedence and group left to right, so this reads (_ctrl Is Nothing)
            ' = False. The Items.Count test skips the location step when SetFlowMeter last left
            ' the list empty, as it does for 84 stations or fewer.
            If Me._ctrl Is Nothing = False AndAlso TypeOf _ctrl Is ACCController AndAlso cboFSLocation.Items.Count > 0 Then
                If CType(_ctrl, ACCController).FlowMeter.SensorLocation = SensorLocationType.ADM1 Then

                    sensat = GenericCommManager.I18n.GetString("CTLA_ADM_2159")
                ElseIf CType(_ctrl, ACCController).FlowMeter.SensorLocation = SensorLocationType.Controller Then
                    sensat = GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
                ElseIf CType(_ctrl, ACCController).FlowMeter.SensorLocation = SensorLocationType.ETRain Then
                    sensat = GenericCommManager.I18n.GetString("CTLA_ETRAIN_2160")
                ElseIf CType(_ctrl, ACCController).FlowMeter.SensorLocation = SensorLocationType.ETTemp Then
                    sensat = GenericCommManager.I18n.GetString("CTLA_ETTEMP_2161")
                ElseIf CType(_ctrl, ACCController).FlowMeter.SensorLocation = SensorLocationType.ETWind Then
                    sensat = GenericCommManager.I18n.GetString("CTLA_ETWIND_2162")
                End If
                ' The selection is found by the SensorLocation enum name, passed to FindString as
                ' a case-insensitive prefix. When no label starts with that name, the selection is
                ' cleared.
                Me.cboFSLocation.SelectedIndex = Me.cboFSLocation.FindString(CType(_ctrl, ACCController).FlowMeter.SensorLocation.ToString)
            End If

            Dim tbl As New DataTable

            If Not Me._ctrl Is Nothing Then
                If (TypeOf _ctrl Is ACCController) Then
                    Dim flowType As String = Me.GetFlowTypeDescription(Me._ctrl.FlowMeter.FlowMeterType)

                    ' Changing cboType's index fires cboType_SelectedIndexChanged, which returns
                    ' early because _IsCancelling is set, so selecting the stored type does not
                    ' write it back.
                    Me.cboType.SelectedIndex = Me.cboType.FindString(flowType)

                    Try
                        ' Setting Text fires txtName_TextChanged, which is not gated by
                        ' _IsCancelling and writes the same name back into FlowMeterName.
                        txtName.Text = Me._ctrl.FlowMeter.FlowMeterName

                    Catch ex As Exception
                        ' Log exception
                        Ignore.HandleException(ex, True)
                    End Try
                    ' Offset and Kfactor are only shown when Other is selected
                    If Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_OTHER_2146") Then
                        ' Rounded to two decimals for display, e.g. a K-factor of 1.2345 shows as
                        ' 1.23. The stored value stays unrounded unless the box is validated and
                        ' its Validated handler writes the shown text back.
                        Me.txtOffset.Text = Math.Round(CDbl(Me._ctrl.FlowMeter.Offset), 2)
                        Me.txtKfactor.Text = Math.Round(CDbl(Me._ctrl.FlowMeter.KFactor), 2)
                    Else
                        Me.txtKfactor.Text = ""
                        Me.txtOffset.Text = ""
                    End If

                    ' The column keys Name and Sensor1 to Sensor4 are what the grid layout and
                    ' edit handlers look up. Name must stay the first column, because
                    ' AfterExitEditMode reaches sensor cells as Cells(index + 1).
                    Dim col0 As New DataColumn("Name")
                    tbl.Columns.Add(col0)

                    Dim col1 As New DataColumn("Sensor1")
                    tbl.Columns.Add(col1)

                    Dim col2 As New DataColumn("Sensor2")
                    tbl.Columns.Add(col2)

                    Dim col3 As New DataColumn("Sensor3")
                    tbl.Columns.Add(col3)

                    Dim col4 As New DataColumn("Sensor4")
                    tbl.Columns.Add(col4)

                    ' Row order follows ProgramsList order, and the edit handlers use the row
                    ' index directly as the SensorResponses index. Row i is therefore expected to
                    ' be the program with ProgramIndex i + 1.
                    For Each pgm As ACCProgram In Me._ctrl.ProgramsList


                        Dim prg As ACCSensorRespbyProgram = New ACCSensorRespbyProgram()
                        Dim nr As DataRow

                        If Not _ctrl.Sensors Is Nothing Then
                            For Each sen In _ctrl.Sensors
                                acsp = sen.SensorResponses
                                ' ProgramIndex is 1-based while the response list is 0-based, so
                                ' program 1 reads entry 0.
                                resp = acsp.Item(pgm.ProgramIndex - 1)

                                If Not resp Is Nothing Then
                                    ' Leaves the editor combo on the last response read.
                                    ' BeforeEnterEditMode sets its text again before it is shown,
                                    ' so this is not what the user sees.
                                    Me.cboACCSensorResponse.SelectedIndex = CType(resp.ProgramResponse, Integer)


                                    ' Only sensor numbers 1 to 4 fill a column; any other number
                                    ' leaves prg unchanged.
                                    Select Case sen.SensorNumber
                                        Case 1
                                            prg.Sensor1 = resp.ProgramResponse
                                        Case 2
                                            prg.Sensor2 = resp.ProgramResponse
                                        Case 3
                                            prg.Sensor3 = resp.ProgramResponse
                                        Case 4
                                            prg.Sensor4 = resp.ProgramResponse
                                    End Select
                                End If
                                ' A new row is built on every sensor pass from everything prg
                                ' holds so far. The row kept after the loop is the one from the
                                ' last sensor, which by then carries all four columns.
                                nr = tbl.NewRow
                                nr.Item("Sensor1") = GetSensorRespDescription(prg.Sensor1)
                                nr.Item("Sensor2") = GetSensorRespDescription(prg.Sensor2)
                                nr.Item("Sensor3") = GetSensorRespDescription(prg.Sensor3)
                                nr.Item("Sensor4") = GetSensorRespDescription(prg.Sensor4)

                            Next
                            currentRespIndex = pgm.ProgramIndex
                            prg.Name = pgm.LetterandName
                            acsrm.Add(prg)
                            nr.Item("Name") = prg.Name
                            tbl.Rows.Add(nr)

                        End If
                    Next

                End If
            End If

            ' Binding the new table triggers InitializeLayout, which re-applies the widths, column
            ' order and hidden headers.
            Me.ugdRespProg.DataSource = tbl

            ' Runs inside the same Try, so the flow-meter combos are refilled while _IsCancelling
            ' is still set.
            SetFlowMeter()

            If Not _ctrl.Sensors Is Nothing Then
                Dim index As Integer
                For index = 0 To _ctrl.Sensors.Count - 1
                    ' Rebinds each site panel to its sensor after SetFlowMeter may have changed
                    ' sensor addresses or port flags through SetFlowMeterAndSensor.
                    Me._siteResponseCtrls(index).Sensor = DirectCast(_ctrl.Sensors.Item(index), SensorACC)
                Next index
            End If


        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        Finally
            _IsCancelling = False
        End Try
    End Sub


#End Region

#Region "ugdRespProg"

    ''' <summary>
    ''' Lays out the grid each time a new data source is bound: rows 22 pixels high, a single click
    ''' enters edit mode, and no row selectors. Columns 0 to 3 get locked widths while column 4
    ''' stays resizable. The empty Catch lets a missing column index pass without stopping the loop.
    ''' </summary>
    Private Sub ugdRespProg_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugdRespProg.InitializeLayout

        Try

            Dim rowIndex As Integer
            For rowIndex = 0 To Me.ugdRespProg.Rows.Count - 1
                Me.ugdRespProg.Rows(rowIndex).Height = 22
            Next rowIndex

            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit
            e.Layout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

            Dim columnIndex As Integer
            For columnIndex = 0 To 4
                Try
                    ugdRespProg.DisplayLayout.Bands(0).Columns(columnIndex).LockedWidth = True
                    If (columnIndex = 4) Then
                        ugdRespProg.DisplayLayout.Bands(0).Columns(columnIndex).LockedWidth = False
                    End If

                Catch ex As Exception
                End Try
            Next columnIndex

            ' Name is placed first, then sensors 1 to 4 from left to right.
            ugdRespProg.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor1").Header.VisiblePosition = 2
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor2").Header.VisiblePosition = 3
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor3").Header.VisiblePosition = 4
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor4").Header.VisiblePosition = 5

            ' Widths copy the panels above the grid, plus a pixel or two, so each sensor column
            ' sits under its site-response panel. Sensor4 is not sized here and keeps its unlocked
            ' width.
            ugdRespProg.DisplayLayout.Bands(0).Columns("Name").Width = Me.pnlSensorsLeft.Width + 2
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor1").Width = Me.CtlACCSensorSiteResponse1.Width + 1
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor2").Width = Me.CtlACCSensorSiteResponse2.Width + 1
            ugdRespProg.DisplayLayout.Bands(0).Columns("Sensor3").Width = Me.CtlACCSensorSiteResponse3.Width + 1
            ugdRespProg.DisplayLayout.Bands(0).HeaderVisible = False 'hide all the header

            ugdRespProg.Text = ""
            ugdRespProg.DisplayLayout.Bands(0).ColHeadersVisible = False


        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid's own editor with cboACCSensorResponse, and editing the Name column is
    ''' cancelled. For a sensor column, the cell's key picks the sensor and its row picks the
    ''' program response, which is kept in _currentSensorResp for AfterExitEditMode. The combo is
    ''' then laid over the cell and preset to the cell's current label.
    ''' </summary>
    Private Sub ugdRespProg_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ugdRespProg.BeforeEnterEditMode
        Try

            Dim uiElmt As Infragistics.Win.UIElement
            ' Taken before the column check, so the same element gives the cell bounds used to
            ' place the combo below.
            uiElmt = ugdRespProg.ActiveCell.GetUIElement
            Dim columnIndex As Integer


            If ugdRespProg.ActiveCell.Column.Key = "Name" Then
                e.Cancel = True
                Exit Sub
            Else
                Dim columnKey As String = Me.ugdRespProg.ActiveCell.Column.Key
                Dim rowIndex As Integer = Me.ugdRespProg.ActiveCell.Row.Index
                Select Case columnKey
                    Case "Sensor1"
                        columnIndex = 0
                    Case "Sensor2"
                        columnIndex = 1
                    Case "Sensor3"
                        columnIndex = 2
                    Case "Sensor4"
                        columnIndex = 3
                End Select
                ' Sensor1 to Sensor4 map to Sensors index 0 to 3. The row index is used directly
                ' as the response index, relying on the row order Populate builds.
                Me._currentSensorResp = CType(_ctrl.Sensors.Item(columnIndex), SensorACC).SensorResponses.Item(rowIndex)

            End If

            ' RectInsideBorders is relative to the grid, which is the combo's parent, so the combo
            ' lands exactly over the cell's inner area and takes its width.
            Me.cboACCSensorResponse.Location = New System.Drawing.Point(uiElmt.RectInsideBorders.Left, uiElmt.RectInsideBorders.Top)

            Me.cboACCSensorResponse.Width = uiElmt.RectInsideBorders.Width
            Me.cboACCSensorResponse.BringToFront()
            Me.cboACCSensorResponse.Visible = True
            ' Any text other than the Ignore or Suspend labels, including an empty cell, presets
            ' the combo to Pause.
            If ugdRespProg.ActiveCell.Value.ToString = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163") Then
                Me.cboACCSensorResponse.Text = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163")
            ElseIf ugdRespProg.ActiveCell.Value.ToString = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164") Then
                Me.cboACCSensorResponse.Text = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164")
            Else
                Me.cboACCSensorResponse.Text = GenericCommManager.I18n.GetString("CTLA_PAUSE_2165")
            End If

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try

    End Sub
    ''' <summary>
    ''' Applies the choice made in the floating combo to the model and the grid. Ignore changes only
    ''' the edited sensor. Suspend or Pause is copied to every sensor in the same program row whose
    ''' response is not Ignore, and their cells are refreshed. Example: a row of Ignore, Pause,
    ''' Pause, Ignore with sensor 1 set to Suspend ends as Suspend, Suspend, Suspend, Ignore.
    ''' </summary>
    Private Sub ugdRespProg_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdRespProg.AfterExitEditMode
        Try
            Me.cboACCSensorResponse.Visible = False
            Dim siteRespList(3) As ACCSensorResponse
            Dim currentRespIndex As Integer
            Dim index As Integer

            ' With nothing chosen there is nothing to apply; the combo is already hidden.
            If (Me.cboACCSensorResponse.SelectedItem Is Nothing) Then
                Return
            End If

            ' The active row index is the program's index into each sensor's SensorResponses.
            currentRespIndex = Me.ugdRespProg.ActiveCell.Row.Index
            Select Case Me.cboACCSensorResponse.SelectedItem.ToString()
                Case GenericCommManager.I18n.GetString("CTLA_IGNORE_2163")
                    Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Ignore
                Case GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164")


                    ' with a sensor response of Ignore (i.e. same settings, let the code know about the other responses too
                    For index = 0 To 3
                        siteRespList(index) = CType(Me._ctrl.Sensors.Item(index), SensorACC).SensorResponses.Item(currentRespIndex)
                        ' Responses are compared by enum name. The edited sensor is part of this
                        ' loop too, but its own cell is skipped here because the active cell is
                        ' set after the Select Case.
                        If (siteRespList(index).ProgramResponse.ToString() <> eACCSensorResponse.Ignore.ToString()) Then
                            siteRespList(index).ProgramResponse = eACCSensorResponse.Suspend
                            If (Not (Me.ugdRespProg.ActiveCell Is Me.ugdRespProg.ActiveCell.Row.Cells(index + 1))) Then
                                Me.ugdRespProg.ActiveCell.Row.Cells(index + 1).Value = GetSensorRespDescription(siteRespList(index).ProgramResponse)
                            End If
                        End If
                        ' for some reason it is not automatically checking and updating so it is being forced...

                    Next index
                    Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Suspend
                Case GenericCommManager.I18n.GetString("CTLA_PAUSE_2165")



                    ' with a sensor response of Ignore (i.e. same settings, let the code know about the other responses too
                    For index = 0 To 3
                        siteRespList(index) = CType(Me._ctrl.Sensors.Item(index), SensorACC).SensorResponses.Item(currentRespIndex)
                        If (siteRespList(index).ProgramResponse.ToString() <> eACCSensorResponse.Ignore.ToString()) Then
                            siteRespList(index).ProgramResponse = eACCSensorResponse.Pause
                            If (Not (Me.ugdRespProg.ActiveCell Is Me.ugdRespProg.ActiveCell.Row.Cells(index + 1))) Then
                                Me.ugdRespProg.ActiveCell.Row.Cells(index + 1).Value = GetSensorRespDescription(siteRespList(index).ProgramResponse)
                            End If
                        End If
                        ' for some reason it is not automatically checking and updating so it is being forced...

                    Next index

                    Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Pause ' just set it here so the code reacts for the first one
            End Select


            ' With Option Compare Text these comparisons ignore case. The active cell gets the
            ' chosen label last, after the model and the sibling cells.
            If Me.cboACCSensorResponse.SelectedItem = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163") Then
                Me.ugdRespProg.ActiveCell.Value = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163")
            ElseIf Me.cboACCSensorResponse.SelectedItem = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164") Then
                Me.ugdRespProg.ActiveCell.Value = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164")
            ElseIf Me.cboACCSensorResponse.SelectedItem = GenericCommManager.I18n.GetString("CTLA_PAUSE_2165") Then
                Me.ugdRespProg.ActiveCell.Value = GenericCommManager.I18n.GetString("CTLA_PAUSE_2165")
            End If
        Catch ex As Exception
            ' Log exception
            Ignore.HandleException(ex, True)

        End Try
    End Sub

#End Region

#Region "Flow Sensor Setting"

#Region "cboType SelectedIndexChanged"


    ''' <summary>
    ''' Maps the chosen label back to a FlowMeterType, the reverse of GetFlowTypeDescription: None
    ''' and Other by enum member, and the ten other labels by the numbers 1 to 10. It does nothing
    ''' during Populate, because of _IsCancelling, or when nothing is selected.
    ''' </summary>
    Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboType.SelectedIndexChanged
        Try

            If Me.cboType.SelectedItem Is Nothing Then
                Return
            End If

            If _IsCancelling Then
                Return
            End If

            If Not Me._ctrl Is Nothing Then

                If Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLP_NONE_2072") Then
                    Me._ctrl.FlowMeter.FlowMeterType = FlowMeterType_e.NONE

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2136") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 1

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2137") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 2

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2138") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 3

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2139") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 4

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2140") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 5

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2141") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 6

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2142") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 7

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT3_2143") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 8

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT3_2144") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 9

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_HFSFCT4_2145") Then
                    Me._ctrl.FlowMeter.FlowMeterType = 10

                ElseIf Me.cboType.SelectedItem = GenericCommManager.I18n.GetString("CTLA_OTHER_2146") Then
                    Me._ctrl.FlowMeter.FlowMeterType = FlowMeterType_e.OTHER
                End If
            End If

            ' Other turns on the K-factor and offset boxes and fills them with the stored values
            ' unrounded, unlike Populate, which rounds to two decimals. Every other type greys
            ' them out.
            If String.Compare(Me.cboType.SelectedItem.ToString, GenericCommManager.I18n.GetString("CTLA_OTHER_2146"), True) = 0 Then
                'set the kfactor and offset readonly property
                Me.EnableOtherDescription()

                Me.txtKfactor.Text = CStr(Me.Controller.FlowMeter.KFactor)
                Me.txtOffset.Text = CStr(Me.Controller.FlowMeter.Offset)
            Else
                Me.DisableOtherDescription()
            End If

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#Region "SetOffsetAndKFactorBounds"

    ''' <summary>
    ''' Paired with DisableOtherDescription; only cboType_SelectedIndexChanged enables the boxes,
    ''' when Other is chosen.
    ''' </summary>
    Private Sub EnableOtherDescription()
        Me.txtOffset.Enabled = True
        Me.txtOffset.BackColor = Color.White
        Me.txtKfactor.Enabled = True
        Me.txtKfactor.BackColor = Color.White
        Me.lblOffset.Enabled = True
        Me.lblKfactor.Enabled = True
    End Sub

    ''' <summary>
    ''' Called at setup and whenever cboType leaves Other. It only greys and locks the boxes and
    ''' does not clear their text.
    ''' </summary>
    Private Sub DisableOtherDescription()
        Me.txtOffset.Enabled = False
        Me.txtOffset.BackColor = System.Drawing.Color.Silver
        Me.txtKfactor.Enabled = False
        Me.txtKfactor.BackColor = System.Drawing.Color.Silver

        Me.lblOffset.Enabled = False
        Me.lblKfactor.Enabled = False
    End Sub

#End Region

#Region "Control"


    ''' <summary>
    ''' Writes each change straight into FlowMeterName with no separate save step; the MaxLength of
    ''' 35 set in LoadSetupData bounds it.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Try
            If Not Me._ctrl Is Nothing Then
                Me.Controller.FlowMeter.FlowMeterName = Me.txtName.Text
            End If

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#End Region

#Region "cboSiteResponse"

    ''' <summary>
    ''' Sets the edited response from the fixed names Ignore, Suspend and Pause; with Option Compare
    ''' Text the match ignores case, and any other item text changes nothing. It writes to
    ''' _currentSensorResp, so a sensor cell must have been entered first.
    ''' </summary>
    Private Sub cboSiteResponse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiteResponse.SelectedIndexChanged
        If cboSiteResponse.SelectedItem Is Nothing Then
            Return
        End If

        Select Case cboSiteResponse.SelectedItem.ToString()
            Case "Ignore"
                Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Ignore
            Case "Suspend"
                Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Suspend
            Case "Pause"
                Me._currentSensorResp.ProgramResponse = eACCSensorResponse.Pause
        End Select
    End Sub

#End Region

#Region "btnSend"

    ''' <summary>
    ''' Confirms before raising SendFlowSensorAndSensorConfiguration. For type None, an extra line
    ''' starting with a carriage return is inserted into the confirmation text. For Other, the
    ''' K-factor and offset boxes are copied into FlowMeter first. Any other type adds nothing.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try

            Dim status As DialogResult
            Dim msgText As String
            If Not Controller Is Nothing Then

                If Controller.FlowMeter.FlowMeterType = IMMSEnums.FlowMeterType_e.NONE Then
                    msgText = vbCr & GenericCommManager.I18n.GetString("CTLA_PLEASEN_1234")
                ElseIf Controller.FlowMeter.FlowMeterType = IMMSEnums.FlowMeterType_e.OTHER Then
                    ' These copies rely on converting the box text to the property's type. A
                    ' non-numeric value throws here and is logged, and no confirmation appears.
                    Controller.FlowMeter.KFactor = Me.txtKfactor.Text
                    Controller.FlowMeter.Offset = Me.txtOffset.Text
                Else
                    msgText = ""
                End If
            End If


            ' String.Format treats a Nothing argument as empty, so when msgText was never set the
            ' placeholder simply disappears.
            status = MessageBox.Show(String.Format(GenericCommManager.I18n.GetString("CTLA_AREYOUS_1235"), msgText), GenericCommManager.I18n.GetString("MDLD_SENDFLO_423"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If status = DialogResult.Yes Then
                'Raise the button clicked event if user clicks Yes
                'The form will listen to this event and actually do the saving.
                RaiseEvent SendFlowSensorAndSensorConfiguration(Me, Me.Controller)

            Else
                Exit Sub
            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try


    End Sub

#End Region


#Region "FlowSensor"
#Region "cboFSLocation SelectionChangeCommitted"

    ''' <summary>
    ''' Handles only choices the user makes: SelectionChangeCommitted is not raised when code sets
    ''' SelectedIndex, so SetFlowMeter and Populate selecting a location do not come back here. The
    ''' ADM label sets ADM1 and anything else sets Controller, matching the two entries SetFlowMeter
    ''' puts in the list.
    ''' </summary>
    Private Sub cboFSLocation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFSLocation.SelectionChangeCommitted

        Try
            Dim tmpCtlr As ACCController
            If Not Me._ctrl Is Nothing AndAlso TypeOf Me._ctrl Is ACCController Then
                tmpCtlr = Me._ctrl
                If String.Compare(CStr(cboFSLocation.SelectedItem), GenericCommManager.I18n.GetString("CTLA_ADM_2159"), True) = 0 Then
                    tmpCtlr.FlowMeter.SensorLocation = SensorLocationType.ADM1
                Else
                    tmpCtlr.FlowMeter.SensorLocation = SensorLocationType.Controller
                End If

                ' A Controller location locks address and port; ADM1 unlocks them and settles the
                ' flow meter's address.
                If tmpCtlr.FlowMeter.SensorLocation = SensorLocationType.Controller Then
                    Me.cboFSDecAddress.Enabled = False
                    Me.cboFSPort.Enabled = False
                    Me.lblFSDecoderAddress.BackColor = System.Drawing.Color.Gray
                    Me.lblFSPort.BackColor = System.Drawing.Color.Gray
                Else
                    Me.cboFSDecAddress.Enabled = True ' config when the sensor is not control location
                    Me.cboFSPort.Enabled = True
                    Me.lblFSDecoderAddress.BackColor = System.Drawing.Color.Gainsboro
                    Dim FlowDecoderAddress As Integer
                    FlowDecoderAddress = Me.Controller.FlowMeter.Address
                    Me.lblFSPort.BackColor = System.Drawing.Color.Gainsboro

                    ' Collects the addresses already in use: the flow meter's own address first,
                    ' then each sensor not at the Controller location, without repeats. Because
                    ' the meter's own address is in the list from the start, the check below keeps
                    ' that address and reselects it in the address box.
                    Dim SensorOnFlowMeterAddress As New ArrayList
                    SensorOnFlowMeterAddress.Add(Controller.FlowMeter.Address)
                    Dim sensor As SensorACC
                    For Each sensor In Controller.Sensors
                        If sensor.SensorLocation <> SensorLocationType.Controller AndAlso _
                                SensorOnFlowMeterAddress.Contains(sensor.Address) = False Then
                            SensorOnFlowMeterAddress.Add(sensor.Address)
                        End If
                    Next


                    If SensorOnFlowMeterAddress.Contains(FlowDecoderAddress) Then
                        Controller.FlowMeter.Address = FlowDecoderAddress
                        cboFSDecAddress.SelectedIndex = cboFSDecAddress.FindString(CStr(FlowDecoderAddress))
                    Else
                        ' Tries 0 to 5 in order and keeps the last value absent from the list.
                        ' Example: with 0, 1 and 4 in use, the address ends as 5.
                        For i As Integer = 0 To 5
                            If SensorOnFlowMeterAddress.Count > 0 AndAlso SensorOnFlowMeterAddress.Contains(i) = False Then
                                Controller.FlowMeter.Address = i
                                cboFSDecAddress.SelectedIndex = cboFSDecAddress.FindString(CStr(i))
                            End If
                        Next
                    End If

                End If
                ' Repopulates so the port list, registry and site panels reflect the new location.
                Me.Populate()

            End If

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#End Region
#End Region

#Region "Events"

    ''' <summary>
    ''' Rebuilds the view whenever the controller raises RefreshGui, and Populate handles being
    ''' called from another thread. Unlike the Controller setter, this does not check which screen
    ''' is active.
    ''' </summary>
    Private Sub Refresh_UI() Handles _ctrl.RefreshGui
        Try
            Me.Populate()
        Catch ex As Exception
            ' Log exception
            Ignore.HandleException(ex, True)
        End Try
    End Sub

#Region "FlowSensor"


#Region "cboFSDecAddress DrawItem and MeasureItem"
    ''' <summary>
    ''' Discards typed characters so text cannot be keyed into the port box.
    ''' </summary>
    Private Sub cboFSPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboFSPort.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Sizes items from the selected item's text in the combo's font, so every item gets that same
    ''' height and width. When nothing is selected the call throws, and the empty Catch leaves the
    ''' default size.
    ''' </summary>
    Private Sub Unexp_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Try
            Dim cbo As ComboBox = CType(sender, ComboBox)
            Dim fnt As Font = cbo.Font
            Dim textSize As SizeF = e.Graphics.MeasureString(cbo.SelectedItem.ToString(), fnt)
            e.ItemHeight = CInt(textSize.Height)
            e.ItemWidth = CInt(textSize.Width)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draws the address and port combos, chosen by the sender's Tag, which is read
    ''' late-bound. A selected item gets a white fill, a translucent steel-blue band, bold blue
    ''' centred text and a red outline. Other items get a white fill and regular black text. Values
    ''' that mean no setting are shown as dashes.
    ''' </summary>
    Private Sub Unexp_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Try
            If Not sender Is Nothing AndAlso Not sender.tag Is Nothing Then
                Try
                    Dim cbo As ComboBox = CType(sender, ComboBox)
                    Dim tagName As String = CStr(sender.tag)
                    Select Case tagName
                        Case "FSDecAddress"
                            If Not Controller Is Nothing Then
                                If Not Controller.FlowMeter Is Nothing Then
                                    e.DrawBackground()
                                    If e.Index >= 0 And e.Index < cbo.Items.Count Then
                                        If (e.State And DrawItemState.Selected) <> 0 Then
                                            Dim itemText As String = cbo.Items(e.Index).ToString()
                                            ' Address 0, or any address while the meter sits at
                                            ' the Controller location, is shown as dashes because
                                            ' no decoder address applies.
                                            If itemText = "0" Or Controller.FlowMeter.SensorLocation = SensorLocationType.Controller Then
                                                itemText = "----"
                                            End If
                                            ' An alpha of 200 out of 255 makes the text and band
                                            ' about 78 percent opaque.
                                            Dim selBrush As New SolidBrush(Color.FromArgb(200, Color.MediumBlue))
                                            ' The pen is as wide as the item is tall, and the line
                                            ' runs along the item's vertical middle, so the stroke
                                            ' fills the whole item. Example: bounds at Y 16 with
                                            ' height 16 put the line at y 24, covering 16 to 32.
                                            Dim linePen As New Pen(Color.FromArgb(200, Color.LightSteelBlue), e.Bounds.Height)
                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            e.Graphics.DrawLine(linePen, e.Bounds.X, e.Bounds.Bottom - CInt(e.Bounds.Height / 2), e.Bounds.Right, e.Bounds.Bottom - CInt(e.Bounds.Height / 2))
                                            ' The text anchor is half the item width with centre
                                            ' alignment, so the label sits centred across the
                                            ' item.
                                            Dim textPoint As New PointF(CSng(e.Bounds.Width / 2), e.Bounds.Y)
                                            Dim boldFont As New Font(cboFSDecAddress.Font, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"))
                                            Dim sf As New StringFormat()
                                            sf.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(itemText, boldFont, selBrush, textPoint, sf)
                                            ' Brush, font and format are disposed right after
                                            ' drawing, since a new set is created for each item
                                            ' drawn.
                                            selBrush.Dispose()
                                            boldFont.Dispose()
                                            sf.Dispose()
                                            Dim rect As Rectangle = e.Bounds
                                            rect.Inflate(-1, -1)
                                            rect.Location.Offset(-1, -5)
                                            e.Graphics.DrawRectangle(Pens.Red, rect)
                                            linePen.Dispose()
                                            linePen = Nothing
                                        Else
                                            Dim itemText As String = cbo.Items(e.Index).ToString()
                                            If itemText = "0" Or Controller.FlowMeter.SensorLocation = SensorLocationType.Controller Then
                                                itemText = "----"
                                            End If
                                            Dim textBrush As New SolidBrush(Color.Black)
                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            Dim textPoint As New PointF(CSng(e.Bounds.Width / 2), e.Bounds.Y)
                                            Dim regularFont As New Font(cboFSDecAddress.Font, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                            Dim sf As New StringFormat()
                                            sf.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(itemText, regularFont, textBrush, textPoint, sf)
                                            textBrush.Dispose()
                                            regularFont.Dispose()
                                            sf.Dispose()
                                        End If
                                    End If
                                    e.DrawFocusRectangle()
                                End If
                            End If
                        Case "FSDecPort"
                            If Not Controller Is Nothing Then
                                If Not Controller.FlowMeter Is Nothing Then
                                    e.DrawBackground()
                                    If e.Index >= 0 And e.Index < cbo.Items.Count Then
                                        If (e.State And DrawItemState.Selected) <> 0 Then
                                            Dim portText As String = cbo.Items(e.Index).ToString()
                                            ' For the selected port, dashes replace the text when
                                            ' the meter is at the Controller location, has address
                                            ' 0 or has no port set. Unselected items skip the
                                            ' PortNotSet test.
                                            If Controller.FlowMeter.SensorLocation = SensorLocationType.Controller Or Controller.FlowMeter.Address = 0 Or Controller.FlowMeter.PortNotSet Then
                                                portText = "---"
                                            End If
                                            Dim selBrush As New SolidBrush(Color.FromArgb(200, Color.MediumBlue))
                                            Dim linePen As New Pen(Color.FromArgb(200, Color.LightSteelBlue), e.Bounds.Height)
                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            e.Graphics.DrawLine(linePen, e.Bounds.X, e.Bounds.Bottom - CInt(e.Bounds.Height / 2), e.Bounds.Right, e.Bounds.Bottom - CInt(e.Bounds.Height / 2))
                                            Dim textPoint As New PointF(CSng(e.Bounds.Width / 2), e.Bounds.Y)
                                            ' The port combo borrows cboFSDecAddress's font, so
                                            ' both boxes render alike.
                                            Dim boldFont As New Font(cboFSDecAddress.Font, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"))
                                            Dim sf As New StringFormat()
                                            sf.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(portText, boldFont, selBrush, textPoint, sf)
                                            selBrush.Dispose()
                                            boldFont.Dispose()
                                            sf.Dispose()
                                            Dim rect As Rectangle = e.Bounds
                                            rect.Inflate(-1, -1)
                                            rect.Location.Offset(-1, -5)
                                            e.Graphics.DrawRectangle(Pens.Red, rect)
                                            linePen.Dispose()
                                            linePen = Nothing
                                        Else
                                            Dim portText As String = cbo.Items(e.Index).ToString()
                                            If Controller.FlowMeter.SensorLocation = SensorLocationType.Controller Or Controller.FlowMeter.Address = 0 Then
                                                portText = "---"
                                            End If
                                            Dim textBrush As New SolidBrush(Color.Black)
                                            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
                                            Dim textPoint As New PointF(CSng(e.Bounds.Width / 2), e.Bounds.Y)
                                            Dim regularFont As New Font(cboFSDecAddress.Font, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                            Dim sf As New StringFormat()
                                            sf.Alignment = StringAlignment.Center
                                            e.Graphics.DrawString(portText, regularFont, textBrush, textPoint, sf)
                                            textBrush.Dispose()
                                            regularFont.Dispose()
                                            sf.Dispose()
                                        End If
                                    End If
                                    e.DrawFocusRectangle()
                                End If
                            End If
                    End Select
                Catch ex As Exception
                End Try
            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#End Region
#End Region

    ''' <summary>
    ''' A sensor panel changing its address triggers a repopulate. This reruns SetFlowMeter and,
    ''' above 84 stations, SetFlowMeterAndSensor, so the flow meter's free addresses and the
    ''' registry follow the new sensor address. The other three panels below do the same.
    ''' </summary>
    Private Sub CtlACCSensorSiteResponse1_AddressChanged(ByVal sender As Object, ByVal i As Integer) Handles CtlACCSensorSiteResponse1.AddressChanged
        Try
            Me.Populate()
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

    Private Sub CtlACCSensorSiteResponse2_AddressChanged(ByVal sender As Object, ByVal i As Integer) Handles CtlACCSensorSiteResponse2.AddressChanged
        Try
            Me.Populate()
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

    Private Sub CtlACCSensorSiteResponse3_AddressChanged(ByVal sender As Object, ByVal i As Integer) Handles CtlACCSensorSiteResponse3.AddressChanged
        Try
            Me.Populate()
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

    Private Sub CtlACCSensorSiteResponse4_AddressChanged(ByVal sender As Object, ByVal i As Integer) Handles CtlACCSensorSiteResponse4.AddressChanged
        Try
            Me.Populate()
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#Region "cboFSDecAddress SelectionChangeCommitted"

    ''' <summary>
    ''' Stores the picked address, an Integer from SetFlowMeter's 0 to 5 list. Any address above 0
    ''' puts the meter on port A with the port marked as set; choosing 0 leaves the port flags as
    ''' they were. Populate then rebuilds the port list; e.g. picking 3 gives just the A label.
    ''' </summary>
    Private Sub cboFSDecAddress_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFSDecAddress.SelectionChangeCommitted
        Try
            If Not Me._ctrl Is Nothing Then
                Me.Controller.FlowMeter.Address = CType(Me.cboFSDecAddress.SelectedItem, Integer)
                If Me.Controller.FlowMeter.Address > 0 Then
                    Me.Controller.FlowMeter.IsPortA = True
                    Me.Controller.FlowMeter.PortNotSet = False
                End If
                ' update the grid with the recently configured address.
                Me.Populate()
            End If

        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region
#Region "Slope &amp; Offset"

#Region "Validating"

    ''' <summary>
    ''' Rejects non-numeric text and values outside 0 to 9999.99, both with the same message.
    ''' Setting Cancel keeps focus in the box and stops Validated from running, so FlowMeter is left
    ''' unchanged. Example: 10000 or -1 is refused, while 0 and 250.5 pass.
    ''' </summary>
    Private Sub txtKfactor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtKfactor.Validating
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            If Not IsNumeric(txtKfactor.Text) Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLA_PLEASEE_1236"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                e.Cancel = True
                Exit Sub
            End If

            Dim kfactor As Single = CType(txtKfactor.Text, Single)
            If kfactor < 0.0 OrElse kfactor > 9999.99 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLA_PLEASEE_1236"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                e.Cancel = True
            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub


#End Region

#Region "Text Changed"

    ''' <summary>
    ''' Runs on Validated, so it only sees text that passed txtKfactor_Validating while the control
    ''' was visible, and stores it as KFactor.
    ''' </summary>
    Private Sub txtKfactor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKfactor.Validated
        Try
            If Not Me._ctrl Is Nothing Then
                ' Parsed with the current culture, the same as IsNumeric and CType in Validating.
                Me.Controller.FlowMeter.KFactor = CDbl(txtKfactor.Text)

            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub
#End Region

#End Region

#Region "Offset"

#Region "Validating"

    ''' <summary>
    ''' The same checks as the K-factor, but with a range of 0 to 99.99; e.g. 100 is refused and
    ''' 12.5 passes.
    ''' </summary>
    Private Sub txtOffset_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtOffset.Validating
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            If Not IsNumeric(txtOffset.Text) Then

                MessageBox.Show(GenericCommManager.I18n.GetString("CTLA_PLEASEE_1237"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                e.Cancel = True
                Exit Sub
            End If

            Dim offset As Single = CType(txtOffset.Text, Single)
            If offset < 0 OrElse offset > 99.99 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLA_PLEASEE_1237"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                e.Cancel = True
            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try

    End Sub

#End Region

#Region "Text Changed"

    ''' <summary>
    ''' Runs after txtOffset_Validating accepts the text, and stores it as Offset.
    ''' </summary>
    Private Sub txtOffset_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffset.Validated
        Try
            If Not Me._ctrl Is Nothing Then
                ' Same parsing as the K-factor: the current culture, as in Validating.
                Me.Controller.FlowMeter.Offset = CDbl(txtOffset.Text)

            End If
        Catch exp As Exception
            ' Log exception
            Ignore.HandleException(exp, True)
        End Try
    End Sub

#End Region

#End Region

#Region "Function Methods"

#Region "GetFlowTypeDescription"

    ''' <summary>
    ''' Turns a flow-meter type into its translated label: None and Other by enum member, and the
    ''' rest by the numbers 1 to 10, each with its own label. Any other value gives an empty string,
    ''' which LoadSetupData would add to cboType as a blank item.
    ''' </summary>
    Private Function GetFlowTypeDescription(ByVal flowType As FlowMeterType_e) As String
        Dim description As String = String.Empty
        If flowType = FlowMeterType_e.NONE Then
            description = GenericCommManager.I18n.GetString("CTLP_NONE_2072")
        ElseIf flowType = 1 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2136")
        ElseIf flowType = 2 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2137")
        ElseIf flowType = 3 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT1_2138")
        ElseIf flowType = 4 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2139")
        ElseIf flowType = 5 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2140")
        ElseIf flowType = 6 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2141")
        ElseIf flowType = 7 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT2_2142")
        ElseIf flowType = 8 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT3_2143")
        ElseIf flowType = 9 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT3_2144")
        ElseIf flowType = 10 Then
            description = GenericCommManager.I18n.GetString("CTLA_HFSFCT4_2145")
        ElseIf flowType = FlowMeterType_e.OTHER Then
            description = GenericCommManager.I18n.GetString("CTLA_OTHER_2146")
        End If
        Return description
    End Function

#End Region


#Region "GetSensorRespDescription"

    ''' <summary>
    ''' Gives the translated label for a sensor response, used for grid cells. A value other than
    ''' Ignore, Suspend or Pause yields an empty cell, which BeforeEnterEditMode then presets to
    ''' Pause.
    ''' </summary>
    Private Function GetSensorRespDescription(ByVal resp As eACCSensorResponse) As String
        Dim description As String = String.Empty
        If resp = eACCSensorResponse.Ignore Then
            description = GenericCommManager.I18n.GetString("CTLA_IGNORE_2163")
        ElseIf resp = eACCSensorResponse.Suspend Then
            description = GenericCommManager.I18n.GetString("CTLA_SUSPEND_2164")
        ElseIf resp = eACCSensorResponse.Pause Then
            description = GenericCommManager.I18n.GetString("CTLA_PAUSE_2165")
        End If
        Return description
    End Function

#End Region

#End Region


End Class
