' Fills a settings control with a controller's stations and, for ACCController instances, its
' station groups (SSGs), and sets up the in-grid editors used to change them. Assigning Controller
' runs OnControllerChanged, which resets per-controller state and calls Populate only on the ACC
' Settings screen. Populate sets the flow editor and unit lists from the controller's water flow
' units, clears both grids, then rebuilds them through PopulateStationGrid and, for ACC
' controllers, PopulateSSGPanel. Each station row passes through SyncStationFlowUnit before
' UpdateUnitChangeFlowValue, so the displayed flow uses units matching the controller.
' InitializeEditors must run before Populate, because it adds the editors to the grids and fills
' _numericEditors.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports RenvaVio.clsUtilities
Imports L337Toolkit
Imports GenericCommManager
Imports IMSCore
Imports IMSCore.CoreFramework
Imports DraraRen.modSharedFunctions

Imports IMSCore.IMMSTools

Imports Infragistics
Imports System.Text

#Region "Infragistics Using Statements"

Imports Infragistics.Win.UltraWinGrid

#End Region

Partial Public Class ctlStationSettings
    Inherits UserControl

#Region "private variable"
    ''' <summary>
    ''' Three slots, indexes 0 to 2, filled by InitializeEditors with _decPF, _flowEditor and _limit
    ''' in that order.
    ''' </summary>
    Private _numericEditors(2) As NumericUpDown
    ''' <summary>
    ''' InitializeEditors sets this in its Finally. Populate clears it at entry and again in its own
    ''' Finally.
    ''' </summary>
    Private _editorsJustAdded As Boolean
    Private _retrieveMode As Boolean ' =True use for retrieve only form
    Private _retrieveDisplayType As IMMSEnums.RetrieveStationSSGDisplayType_e
    ''' <summary>
    ''' Copied from the ACCController at each Populate; it selects the argument passed to
    ''' ResetFlowColumnViews.
    ''' </summary>
    Private _flowColumnLocked As Boolean
    ''' <summary>
    ''' Holds the Tag of the first SSG grid row after Populate, or Nothing when that grid has no
    ''' rows.
    ''' </summary>
    Private _firstSSG As SSG

    ''' <summary>
    ''' The site-level flow unit, recorded as the last step of a Populate that did not throw.
    ''' </summary>
    Private _lastFlowUnit As ControllerEmulation.FlowUnit_e
    ''' <summary>
    ''' OnControllerChanged sets this to False, and the Finally of every PopulateStationGrid call
    ''' sets it to True. While it is False, scroll position and active row are neither saved nor
    ''' restored.
    ''' </summary>
    Private _stationGridBuilt As Boolean
    ''' <summary>
    ''' Populate sets this to 0 on each rebuild.
    ''' </summary>
    Private dix As Integer
    ''' <summary>
    ''' Each method here catches System.Exception and passes it to this handler, so the rest of that
    ''' method's work is skipped and no exception reaches its caller.
    ''' </summary>
    Private mExceptionHandler As New UnexpectedExceptionHandler("ctlStationSettings")
    ''' <summary>
    ''' Decides between HideSSGs_Local and ShowSSGs_Local when an ACCController is assigned.
    ''' </summary>
    Private _ssgViewModeOnLoad As SSGViewMode

#End Region

    ''' <summary>
    ''' Determines if the user control will be used to entirely retrieve stuff from the
    ''' controller 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RetrieveMode() As Boolean
        Get
            RetrieveMode = _retrieveMode
        End Get
        Set(ByVal value As Boolean)
            ' The setter only stores the flag. Set this before RetrieveDisplayType, because that
            ' setter refreshes the label only when the flag is already True.
            _retrieveMode = value

        End Set
    End Property
#Region "Private Sub RequestLoadSSG"
    ''' <summary>
    ''' Initiates A StoreEngineering 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RequestLoadSSG()
        ' Only ACCController instances send anything. Any other controller type returns without
        ' action.
        Try
            If TypeOf Controller Is CoreFramework.ACCController Then
                Dim cmd As New mdlDeclarations.CommAction
                cmd.DevRef = Controller
                cmd.DevType = mdlDeclarations.DeviceType_e.Accessory
                cmd.Action = mdlDeclarations.CommActionType_e.LoadSSG
                ' The port settings come from the controller's site, so the command goes through
                ' the site-level communication manager.
                cmd.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Controller)
                ' ExecuteCommCommand takes no argument, so the command must be in ActiveCommand
                ' before it is called.
                Controller.Site.System.ComMGR.ActiveCommand = cmd
                Controller.Site.System.ComMGR.ExecuteCommCommand()
            End If

        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' If Retrieve is True then determines what will be displayed on this form for Accessory
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RetrieveDisplayType() As IMMSEnums.RetrieveStationSSGDisplayType_e
        Get
            RetrieveDisplayType = _retrieveDisplayType
        End Get
        Set(ByVal Value As IMMSEnums.RetrieveStationSSGDisplayType_e)
            ' The value is stored in every case, but the label changes only in retrieve mode.
            _retrieveDisplayType = Value
            If RetrieveMode = True Then
                UpdateRetrieveLabel()
            End If
        End Set
    End Property
#Region "Private Sub UpdateRetrieveLabel"
    ''' <summary>
    ''' Update what will be opened to show the _
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateRetrieveLabel()
        Try
            ' Each of the three retrieve types sets its own localized label text. Any other value
            ' leaves the label as it was.
            Select Case RetrieveDisplayType
                Case IMMSEnums.RetrieveStationSSGDisplayType_e.RetrieveStations
                    lblControllerStations.Text = I18n.GetString("CTLS_CONTROL_1687")

                Case IMMSEnums.RetrieveStationSSGDisplayType_e.RetrieveSSGParameters
                    lblControllerStations.Text = I18n.GetString("CTLS_SSGPARA_1701")

                Case IMMSEnums.RetrieveStationSSGDisplayType_e.RetrieveSSGStations
                    lblControllerStations.Text = I18n.GetString("CTLS_STATION_1702")

                Case Else
                    Exit Sub
            End Select
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Private Sub OnControllerChanged(ByVal Value As IMSCore.CoreFramework.ControllerBase)"
    Private Sub OnControllerChanged(ByVal Value As IMSCore.CoreFramework.ControllerBase)
        Try
            ' If the call comes from a non-UI thread, it runs again synchronously on the control's
            ' thread and this call returns. The rest of the method therefore only touches controls
            ' from their owning thread.
            If InvokeRequired Then
                Invoke(New OnControllerChangedDelegate(AddressOf OnControllerChanged), New Object() {Value})
                Exit Sub

            End If

            ' Both cycle/soak editors take the new controller before any rebuild, so grid edits
            ' act on the current controller.
            _flowDesignation.Visible = False
            _cycleSoakEditor.Controller = Value
            _cycleSoakEditorSSG.Controller = Value
            ' Clearing this stops the next station grid build from restoring a scroll position
            ' saved for the previous controller.
            _stationGridBuilt = False

            ' Populate runs only on the ACC screen with the Settings sub-screen. On any other
            ' screen the grids keep their old rows until Populate is called.
            If ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.ACC Then
                If (ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.Settings) Then
                    Me.Populate()
                End If
            End If
            ' For Nothing and for non-ACC controllers the SSG panel is hidden and the station
            ' panel takes the control's full height. Only ACCController instances use
            ' _ssgViewModeOnLoad.
            If Not (Value Is Nothing) Then
                If TypeOf Value Is CoreFramework.ACCController Then
                    If _ssgViewModeOnLoad = SSGViewMode.HideSSGs Then
                        'Controller setting all SSGs are hidden on screen
                        HideSSGs_Local()

                    Else
                        'Controller setting all SSGs are displayed on screen
                        ShowSSGs_Local()
                    End If
                Else
                    'Single Station only mode, hide SSGViewMode
                    pnlSSGGroup.Visible = False
                    pnlStationDevices.Height = Me.Height
                End If
            Else
                pnlSSGGroup.Visible = False
                pnlStationDevices.Height = Me.Height
            End If
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the flow-related grid columns by passing True to UpdateFlowRelatedColumns; the
    ''' grids are not rebuilt.
    ''' </summary>
    Public Sub BlastIcons()
        Try
            'Reload Values based on controller type and water flow setting in configuration
            UpdateFlowRelatedColumns(True)


        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#Region "Public Property Controller() As IMSCore.CoreFramework.ControllerBase"
    ''' <summary>
    ''' Use to retrieve or set a controller(local controller) on this control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Controller = _Controller
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            ' The field is written before OnControllerChanged runs, so Populate and the editors
            ' read the new controller. Assigning the same controller or Nothing still runs the
            ' full change path.
            _Controller = Value
            OnControllerChanged(Value)
        End Set
    End Property

#End Region

#Region "Private Sub InitializeEditors()"
    ''' <summary>
    ''' Adds every editor to its grid as a hidden child control and fixes the range of _decPF. It
    ''' also fills both flow designation lists. The inner Catch reports setup errors, while the
    ''' outer Finally sets _editorsJustAdded even after a failure.
    ''' </summary>
    Private Sub InitializeEditors()
        Try

            Dim enms() As IMMSEnums.ACCFlowDesignation_e
            Dim str As String
            Dim enm As IMMSEnums.ACCFlowDesignation_e
            Try
                ' Making the editors children of a grid lets them sit over that grid's cells.
                ' Twelve go on the station grid and two on the SSG grid.
                gridStations.Controls.Add(_flowEditor)
                gridStations.Controls.Add(_flowDesignation)
                gridStations.Controls.Add(_limit)
                gridStations.Controls.Add(_delay)
                gridStations.Controls.Add(_flowUnit)
                gridStations.Controls.Add(_decPF)
                gridStations.Controls.Add(_nudMultipleCellsEditor)
                gridStations.Controls.Add(_ctlMultipleCellsEdit)
                gridStations.Controls.Add(_cboDesigMulticellsEdit)
                gridStations.Controls.Add(_cboUnitMulticellEdit)
                gridStations.Controls.Add(_mv)
                gridStations.Controls.Add(_cycleSoakEditor)


                grdSSGs.Controls.Add(_nudMultipleCellsEdit_ForSSGs)
                grdSSGs.Controls.Add(_cycleSoakEditorSSG)


                ' _decPF accepts only whole numbers from 1 to 5.
                _decPF.Maximum = 5
                _decPF.Minimum = 1
                _decPF.Increment = 1
                _decPF.DecimalPlaces = 0
                _decPF.Visible = False
                _flowEditor.Visible = False
                _limit.Visible = False
                _delay.Visible = False
                _flowUnit.Visible = False
                _flowDesignation.Visible = False
                _nudMultipleCellsEditor.Visible = False
                _cboDesigMulticellsEdit.Visible = False
                _cboUnitMulticellEdit.Visible = False
                _ctlMultipleCellsEdit.Visible = False
                _nudMultipleCellsEdit_ForSSGs.Visible = False
                _mv.Visible = False
                _cycleSoakEditor.Visible = False
                _cycleSoakEditorSSG.Visible = False
                ' _numericEditors must already have at least three slots when InitializeEditors runs.
                _numericEditors(0) = _decPF
                _numericEditors(1) = _flowEditor
                _numericEditors(2) = _limit


                _flowDesignation.Items.Clear()
                _cboDesigMulticellsEdit.Items.Clear()


                ' Enum.GetValues returns the members sorted by underlying value, so list index n
                ' is the nth member in that order in both combo boxes.
                enms = CType(System.Enum.GetValues(GetType(IMMSEnums.ACCFlowDesignation_e)), IMMSEnums.ACCFlowDesignation_e())
                For Each enm In enms
                    str = CvtFlowDesignationEnumToName(enm)
                    _flowDesignation.Items.Add(str)
                    _cboDesigMulticellsEdit.Items.Add(str)

                Next
                ' Both designation lists start on the first member.
                _flowDesignation.SelectedIndex = 0
                _cboDesigMulticellsEdit.SelectedIndex = 0


                ' The station count label shows localized N/A until Populate reads an
                ' ACCController.
                lblTrueCountValue.Text = I18n.GetString("CTLC_NA_2149")  ' <N/A>

                pnlSSGGroup.Visible = False


            Catch ex As System.Exception
                mExceptionHandler.HandleException(ex, True)
            End Try
        Finally
            ' _editorsJustAdded is True after InitializeEditors whether or not setup succeeded.
            _editorsJustAdded = True
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Hides every station-grid editor so none stays over a rebuilt grid. The two SSG-grid editors
    ''' are left as they are.
    ''' </summary>
    Private Sub HideStationEditors()
        Try
            'SSG cycle soak setting, flow editor, limit editor and flow unit dropdown.
            _cycleSoakEditor.Visible = False
            _flowEditor.Visible = False
            _limit.Visible = False
            _decPF.Visible = False
            _delay.Visible = False
            _flowUnit.Visible = False
            _flowDesignation.Visible = False
            _mv.Visible = False

            _nudMultipleCellsEditor.Visible = False
            _cboDesigMulticellsEdit.Visible = False
            _cboUnitMulticellEdit.Visible = False
            _ctlMultipleCellsEdit.Visible = False
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#Region "Public Sub Populate()"
    ''' <summary>
    ''' Populate this user control with the active controller
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Populate()
        Try
            ' Same UI-thread marshalling as OnControllerChanged.
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateDelegate(AddressOf Populate))
                Exit Sub
            End If
            _editorsJustAdded = False
            ' With no controller, both grids are unbound and their unbound columns removed.
            ' Editors, labels and panels keep their previous state.
            If Controller Is Nothing Then
                gridStations.DataSource = Nothing
                gridStations.DisplayLayout.Bands(0).Columns.ClearUnbound()
                grdSSGs.DataSource = Nothing
                grdSSGs.DisplayLayout.Bands(0).Columns.ClearUnbound()
                Exit Sub
            End If
            'SSG cycle soak setting, flow editor, limit editor and flow unit dropdown.
            HideStationEditors()
            ' The delay editor and the multi-cell editor both get the controller and work in alarm
            ' delay mode.
            _delay.Controller = _Controller
            _delay.AlarmDelay = True
            _ctlMultipleCellsEdit.Controller = _Controller
            _ctlMultipleCellsEdit.AlarmDelay = True
            ' Both unit lists are cleared because the Select below adds new items. Without the
            ' clear, each Populate would add duplicates.
            _flowUnit.Items.Clear()
            _cboUnitMulticellEdit.Items.Clear()

            'Flow unit = index of combobox, water flow setting enumerations value

            _flowEditor.DecimalPlaces = 2
            _flowEditor.Increment = 0.1D

            ' M3PH adds one unit item with range 0.022712470704 to 1487.666831112, which is 0.1
            ' and 6550 times the 0.22712470704 factor used in UpdateUnitChangeFlowValue. GPM or
            ' GPH adds both gallon items and a range of 0.1 to 393000. LPM adds one item with step
            ' and minimum 0.4 and maximum 24791.8 (6550 × 3.785 = 24791.75). Any other unit adds
            ' no item and keeps the previous range.
            Select Case _Controller.WaterFlowUnits
                Case ControllerEmulation.WaterFlowSetting_e.M3PH

                    Dim sensor As ControllerEmulation.WaterFlowSetting_e = ControllerEmulation.WaterFlowSetting_e.M3PH
                    Dim str As String = CvtFlowUnitEnumToName(sensor)
                    _flowUnit.Items.Add(str)
                    _cboUnitMulticellEdit.Items.Add(str)
                    _flowEditor.Minimum = 0.022712470704D
                    _flowEditor.Maximum = 1487.666831112D

                Case ControllerEmulation.WaterFlowSetting_e.GPM, ControllerEmulation.WaterFlowSetting_e.GPH

                    Dim sensor As ControllerEmulation.WaterFlowSetting_e = ControllerEmulation.WaterFlowSetting_e.GPM
                    Dim str As String = CvtFlowUnitEnumToName(sensor)
                    _flowUnit.Items.Add(str)
                    _cboUnitMulticellEdit.Items.Add(str)

                    sensor = ControllerEmulation.WaterFlowSetting_e.GPH
                    Dim str1 As String = CvtFlowUnitEnumToName(sensor)
                    _flowUnit.Items.Add(str1)
                    _cboUnitMulticellEdit.Items.Add(str1)
                    _flowEditor.Minimum = 0.1D
                    _flowEditor.Maximum = 393000


                Case ControllerEmulation.WaterFlowSetting_e.LPM

                    Dim sensor As ControllerEmulation.WaterFlowSetting_e = ControllerEmulation.WaterFlowSetting_e.LPM
                    Dim str As String = CvtFlowUnitEnumToName(sensor)

                    _flowUnit.Items.Add(str)
                    _cboUnitMulticellEdit.Items.Add(str)
                    _flowEditor.Minimum = 0.4D
                    _flowEditor.Increment = 0.4D
                    _flowEditor.Maximum = 24791.8D



            End Select
            ' For B controllers this replaces whatever the Select set (0 to 10000, step 1, two
            ' decimals) and hides the right header. For other controllers the left header takes
            ' 30% of the width, so a 1000 px control gives 300.
            If TypeOf Controller Is CoreFramework.BController Then
                _flowEditor.Minimum = 0
                _flowEditor.Maximum = 10000
                _flowEditor.Increment = 1
                _flowEditor.DecimalPlaces = 2
                pnlTopHeaderRight.Visible = False
                pnlTopHeaderLeft.Width = Me.Width
            Else
                pnlTopHeaderRight.Visible = True
                pnlTopHeaderLeft.Width = CType(Me.Width * 0.3, Integer)
                ' A non-B controller that reaches this branch must be an ACCController, or the
                ' cast throws. Option Compare Text makes the "<N/A>" comparison case-insensitive.
                If CType(Controller, CoreFramework.ACCController).TrueStationSize = "<N/A>" Then
                    lblTrueCountValue.Text = I18n.GetString("CTLC_NA_2149")
                Else
                    lblTrueCountValue.Text = CType(Controller, CoreFramework.ACCController).TrueStationSize 'i.e., 4096
                End If
            End If
            If _editorsJustAdded Then
                _flowUnit.SelectedIndex = 0
                _cboUnitMulticellEdit.SelectedIndex = 0
            End If


            ' The grids are unbound and their unbound columns removed before rebuilding, so no
            ' columns are left over from the previous controller.
            gridStations.DataSource = Nothing
            gridStations.DisplayLayout.Bands(0).Columns.ClearUnbound()
            grdSSGs.DataSource = Nothing
            grdSSGs.DisplayLayout.Bands(0).Columns.ClearUnbound()

            dix = 0
            ' The order matters here. PopulateSSGPanel binds grdSSGs, so its first row can only be
            ' read after it. The station grid is built first so its rows exist before the flow
            ' column views are reset.
            If TypeOf _Controller Is CoreFramework.ACCController Then
                _flowColumnLocked = CType(_Controller, CoreFramework.ACCController).FlowColumnLocked
                PopulateStationGrid()
                pnlSSGGroup.Visible = True

                PopulateSSGPanel()

                ' The first group row is read only when the grid has at least one row.
                If grdSSGs.Rows.Count > 0 Then
                    _firstSSG = CType(grdSSGs.Rows(0).Tag, CoreFramework.SSG)
                Else
                    _firstSSG = Nothing
                End If
                If _firstSSG IsNot Nothing Then
                    ' Selecting the first SSG through the selection handler fills the member list
                    ' for that group. With no groups, the member list is emptied.
                    grdSSGs_AfterSelectChange(_firstSSG)
                Else
                    lvwSSGMembers.Items.Clear()
                End If
                pnlFlow.Visible = True

                ' ResetFlowColumnViews receives 1 when the flow column is locked, otherwise 0.
                If _flowColumnLocked Then
                    ResetFlowColumnViews(1)
                Else
                    ResetFlowColumnViews(0)
                End If


            Else
                ' Non-ACC controllers get only the station grid. The SSG and flow panels are
                ' hidden, and the flow columns are updated with False.
                PopulateStationGrid()
                pnlSSGGroup.Visible = False
                pnlFlow.Visible = False

                UpdateFlowRelatedColumns(False)

            End If
            ' The count comes from StationList, the same list the grid rows were built from.
            txtStationCount.Text = CStr(_Controller.StationList.Count)

            ' Cached last, so a failure earlier in Populate leaves the previous unit in _lastFlowUnit.
            _lastFlowUnit = Controller.Site.System.WaterFlowUnit
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on success and on failure, so the flag is never left True after Populate.
            _editorsJustAdded = False
        End Try
    End Sub
#End Region

#Region "Private Sub BindSSGGrid()"
    ''' <summary>
    ''' Wraps each SSG of the ACCController in an SSGRecord, in SSGList order, and binds the
    ''' resulting collection. Other controller types leave the grid unchanged.
    ''' </summary>
    Private Sub BindSSGGrid()
        Try
            If TypeOf _Controller Is CoreFramework.ACCController Then
                Dim col As New SSGRecords
                Dim Sg As CoreFramework.SSG
                For Each Sg In CType(_Controller, CoreFramework.ACCController).SSGList
                    Dim rec As New SSGRecord(Sg)
                    col.Add(CType(rec, Object))
                Next

                grdSSGs.DataSource = Nothing   'Force Rebind
                grdSSGs.DataSource = col
                grdSSGs.DataBind()
            End If
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Private Sub PopulateSSGPanel()"
    ''' <summary>
    ''' Clears the member list, then for ACC controllers binds the SSG grid and lists only stations
    ''' not in any SSG. Each list item carries its Station in Tag.
    ''' </summary>
    Private Sub PopulateSSGPanel()
        Try
            lvwSSGMembers.Items.Clear()

            If TypeOf _Controller Is CoreFramework.ACCController Then
                BindSSGGrid()
                Dim Sta As Station
                Dim lvwi As ListViewItem
                Dim str As String
                lvwStations.Items.Clear()
                For Each Sta In CType(_Controller, CoreFramework.ACCController).StationList
                    If Not Sta.IsSSGMember Then
                        ' Under VB string comparison a Nothing name also equals "", so such
                        ' stations take this branch as well. Their label is FullName with both
                        ' parentheses removed and trimmed, so " (A) " becomes "A", inserted into a
                        ' localized template.
                        If Sta.Name = CStr("") Then
                            str = Sta.FullName

                            str = str.Replace("(", "")
                            str = str.Replace(")", "")
                            str = Trim(str)
                            lvwi = New ListViewItem(String.Format(I18n.GetString("CTLS_STA0_1703"), str))
                        Else
                            lvwi = New ListViewItem(Sta.NumberAndName)
                        End If

                        lvwi.Tag = Sta
                        lvwStations.Items.Add(lvwi)
                    End If
                Next
                ' When at least one station is listed, the first one is selected.
                If lvwStations.Items.Count > 0 Then
                    lvwStations.Items.Item(0).Selected = True
                End If
            End If
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Public Function UpdateUnitChangeFlowValue(ByVal sta As CoreFramework.Station) As Single"
    ''' <summary>
    ''' Returns the flow shown in the grid, chosen by the station's WaterFlowSetting. If an
    ''' exception is caught, the return value was never assigned, so the result is 0.
    ''' </summary>
    Public Function UpdateUnitChangeFlowValue(ByVal sta As CoreFramework.Station) As Single
        Try
            Dim result As Single
            If sta Is Nothing = False Then
                ' B controllers show the stored value unconverted, rounded to one place, or two
                ' places for M3PH.
                If TypeOf sta.Controller Is CoreFramework.BController Then
                    Select Case sta.WaterFlowSetting
                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                            result = CSng(Math.Round(sta.WaterFlow, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                            result = CSng(Math.Round(sta.WaterFlow, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                            result = CSng(Math.Round(sta.WaterFlow, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                            result = CSng(Math.Round(sta.WaterFlow, 2))

                    End Select


                Else

                    ' Non-B stations are shown converted from the stored value. L/s is ×60 (2 →
                    ' 120.0), L/min is unchanged, gallons are ×3.785 (2 → 7.6 after rounding to
                    ' one place), and M3PH is ×0.22712470704 to two places (100 → 22.71).
                    ' A setting with no case returns 0.
                    Select Case sta.WaterFlowSetting
                        ' By setting: GPH multiplies by 60 (2.5 → 150.0), GPM is unchanged, LPM
                        ' multiplies by 3.785 (2 → 7.57 → 7.6), and M3PH multiplies by
                        ' 0.22712470704.
                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                            result = CSng(Math.Round(sta.WaterFlow * 60.0, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                            result = CSng(Math.Round(sta.WaterFlow, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                            result = CSng(Math.Round(sta.WaterFlow * 3.785, 1))
                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                            result = CSng(Math.Round(sta.WaterFlow * 0.22712470704, 2))

                    End Select

                End If
            Else
                Select Case sta.WaterFlowSetting
                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                        result = CSng(Math.Round(sta.WaterFlow * 60.0, 1))
                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                        result = CSng(Math.Round(sta.WaterFlow, 1))
                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                        result = CSng(Math.Round(sta.WaterFlow * 3.785, 1))
                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                        result = CSng(Math.Round(sta.WaterFlow * 0.22712470704, 2))
                End Select

            End If

            ' When no case matches, result keeps its initial value, so the function returns 0.
            UpdateUnitChangeFlowValue = result

        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Function
#End Region

#Region "Private Sub SyncStationFlowUnit(ByRef Sta As CoreFramework.Station)"
    ''' <summary>
    ''' Makes the station's flow unit and setting agree with the controller's WaterFlowUnits. Every
    ''' write is guarded by an inequality test, so stations that already match are not assigned.
    ''' Controller GPH with a station set to LPM/LPM gives unit GPM; that setting is not GPH, so it
    ''' becomes GPM. A controller unit outside the four cases leaves the unit alone, and a unit
    ''' outside the three cases leaves the setting alone.
    ''' </summary>
    Private Sub SyncStationFlowUnit(ByRef Sta As CoreFramework.Station)
        Try


            If Not Sta Is Nothing Then

                ' First the station unit is forced from the controller setting. Both gallon
                ' settings map to GPM, LPM maps to LPM and
                ' M3PH maps to CubicMeters.
                Select Case _Controller.WaterFlowUnits
                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                        If Not Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM Then

                            Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM
                        End If

                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                        If Not Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM Then

                            Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM
                        End If
                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                        If Not Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.LPM Then

                            Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.LPM
                        End If

                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                        If Not Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.CubicMeters Then

                            Sta.WaterFlowUnit = ControllerEmulation.FlowUnit_e.CubicMeters
                        End If

                End Select
                ' Then the station setting is derived back from that unit. GPM keeps
                ' GPH if the station already had it; otherwise it becomes
                ' GPM.
                Select Case Sta.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.LPM
                        If Not Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM Then

                            Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                        End If

                    Case ControllerEmulation.FlowUnit_e.GPM
                        If Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPH Then
                            If Not Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPH Then

                                Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPH
                            End If
                        Else

                            If Not Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM Then

                                Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM
                            End If
                        End If

                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        If Not Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH Then

                            Sta.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                        End If

                End Select
            End If

        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region
#Region "Private Sub PopulateStationGrid()"
    ''' <summary>
    ''' Builds one StationGridItem per station in StationList order and binds the collection. It
    ''' then tags each row with its Station, refreshes the flow columns and, on later builds,
    ''' restores the previous scroll position.
    ''' </summary>
    Private Sub PopulateStationGrid()
        Try
            Dim i As Integer
            Dim firstRowIndex As Integer
            ' Scroll position and active row are kept only on rebuilds after the first one for the
            ' current controller. The Controller setter clears _stationGridBuilt.
            If _stationGridBuilt = True Then
                ' Both indexes stay 0 when no first row or active row exists.
                If Not gridStations.ActiveRowScrollRegion.FirstRow Is Nothing Then firstRowIndex = gridStations.ActiveRowScrollRegion.FirstRow.Index
                If Not gridStations.ActiveRow Is Nothing Then i = gridStations.ActiveRow.Index
            End If

            Dim col As New StationGridItems
            ' DataSource is cleared before the new collection is assigned so the grid binds again.
            gridStations.DataSource = Nothing   'Force Rebind
            col.Clear()
            Dim j As Integer
            Dim Sta As Station
            Dim rec As StationGridItem
            Dim ts As TimeSpan
            For j = 0 To _Controller.StationList.Count - 1
                Sta = _Controller.StationList.Item(j)
                rec = New StationGridItem
                ' The localized prefix is followed by LocalID with at least two digits, so 7 →
                ' "07" and 123 → "123".
                rec.FormattedID = String.Format(I18n.GetString("IMMS_STA_2203") & "{0:0#}", Sta.LocalID)
                rec.Name = Sta.Name
                ' The sync runs before reading WaterFlowSetting, so FlowUnits and Flow use the
                ' controller's units. It writes to the Station object itself, not only to the row.
                SyncStationFlowUnit(Sta)
                rec.FlowUnits = CvtFlowUnitEnumToName(Sta.WaterFlowSetting)


                ' CStr formats the Single using the current culture's decimal separator.
                rec.Flow = CStr(UpdateUnitChangeFlowValue(Sta))

                ' Master valve is filled only for these types.
                Select Case _Controller.ControllerType
                    ' For any other controller type, MasterValve, Cycle and Soak keep the
                    ' StationGridItem defaults.
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        rec.MasterValve = Sta.MasterValve
                End Select

                Select Case _Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        ' Minutes are shown as H:MM, so 95 → "1:35".
                        ts = TimeSpan.FromMinutes(Sta.CycleTime)
                        rec.Cycle = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
                        ts = TimeSpan.FromMinutes(Sta.SoakTime)
                        rec.Soak = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
                End Select


                'Display of the FlowDesignation (Non ACC1 Accessories)
                If _Controller.ControllerType = IMMSEnums.ControllerType_e.ACC OrElse _Controller.ControllerType = IMMSEnums.ControllerType_e.ACCDecoder Then
                    ' For ACC and ACCDecoder, each station must be a StationACC or the cast
                    ' throws.
                    rec.MasterValve2 = CType(Sta, CoreFramework.StationACC).MasterValve2
                    rec.FlowDesignation = CvtFlowDesignationEnumToName(CType(Sta, CoreFramework.StationACC).FlowDesignation)
                    rec.FlowLimit = CStr(CType(Sta, CoreFramework.StationACC).FlowLimitPercentage)

                    ' The delay is stored in seconds and shown as M:SS, with hours folded into
                    ' minutes: 3725 → "62:05" and 125 → "2:05".
                    Dim tts As TimeSpan = System.TimeSpan.FromSeconds(CType(Sta, CoreFramework.StationACC).FlowAlarmDelay)
                    Dim sDelay As String

                    If tts.Hours > 0 Then
                        sDelay = String.Format("{0:0}:{1:0#}", (tts.Hours * 60 + tts.Minutes), tts.Seconds)

                    Else
                        sDelay = String.Format("{0:0}:{1:0#}", tts.Minutes, tts.Seconds)

                    End If

                    rec.AlarmDelay = sDelay

                End If

                col.Add(rec)
            Next
            ' The grid creates one row per item in col, in the same order as StationList.
            gridStations.DataSource = col

            Dim StationListGridRow As UltraGridRow
            Dim rowIndex As Int32
            ' Row n gets station n as its Tag and is unhidden. The index check stops the loop from
            ' reading past the end of StationList.
            For Each StationListGridRow In gridStations.Rows
                If rowIndex <= _Controller.StationList.Count - 1 Then
                    StationListGridRow.Tag = Controller.StationList.Item(rowIndex)
                    StationListGridRow.Hidden = False
                End If
                rowIndex += 1
            Next StationListGridRow
            ' Runs after the rows are tagged, so flow column updates can reach each row's station.
            UpdateFlowRelatedColumns()
            If _stationGridBuilt = True Then
                ' Position is restored only when the first visible row is not below the active
                ' row. Exit Sub still runs the Finally, so _stationGridBuilt is set either way.
                If firstRowIndex > i Then Exit Sub
                gridStations.DisplayLayout.RowScrollRegions(0).FirstRow = gridStations.Rows(firstRowIndex)
                If Not gridStations.ActiveRow Is Nothing Then
                    gridStations.ActiveRow = gridStations.Rows(i)

                End If
            End If
        Catch ex As System.Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            ' Marks the grid as built even when the build threw, so the next call saves and
            ' restores the position.
            _stationGridBuilt = True
        End Try
    End Sub

#End Region

End Class
