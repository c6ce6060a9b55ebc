' A user control whose constructor builds the designer layout, then sets value ranges and binding
' members on its editor controls, runs editor setup, themes its child controls, styles the two
' grids and sizes the middle splitter. All steps after InitializeComponent share one Try block, so
' an exception stops the remaining setup and goes to the shared exception handler. Option Compare
' Text makes string comparisons with = in this file case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

#Region " Imports "

Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports System.ComponentModel
Imports ControllerEmulation

#End Region

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

#Region " Properties "

    Private WithEvents _Controller As ControllerBase
    ''' <summary>
    ''' Editors declared with New are created during field initialization, before the constructor
    ''' body runs, so the constructor can set their properties directly.
    ''' </summary>
    Private WithEvents _flowEditor As New NumericUpDown
    Private WithEvents _limit As New NumericUpDown
    Private WithEvents _decPF As New NumericUpDown
    Private WithEvents _delay As New ctlMMHHSS
    Private WithEvents _flowUnit As New ComboBox
    Private WithEvents _flowDesignation As New ComboBox
    Private WithEvents _mv As New CheckBox
    Private mStationDevice As IStationDevice
    Private WithEvents _nudMultipleCellsEditor As New NumericUpDown
    Private WithEvents _nudMultipleCellsEdit_ForSSGs As New NumericUpDown
    Private WithEvents _cboDesigMulticellsEdit As New ComboBox
    Private WithEvents _cboUnitMulticellEdit As New ComboBox
    Private WithEvents _ctlMultipleCellsEdit As New ctlMMHHSS

    Private WithEvents _cycleSoakEditor As New ctlCycleSoakEditor
    Private WithEvents _cycleSoakEditorSSG As New ctlCycleSoakEditor


#End Region

#Region " Events "

    Friend WithEvents btnHideShowSSGs As Button
    Public Event ValueChanged As ValueChangedEventHandler

#End Region

#Region " Fields "

    Dim _txtFlowEditor As Control
    Dim _txtLimitEditor As Control

    ''' <summary>
    ''' Declared with upper bound 2, so the array holds three elements at indices 0 to 2.
    ''' </summary>
    Dim _textPF(2) As NumericUpDown
    Dim _activeTextIndex As Integer
    Dim _activeTextValue As Decimal
    Dim _activeTextText As String
    Friend WithEvents SplitContainer1 As ctlFlickerFreeSplitContainer
    Friend WithEvents pnlRt As ctlFlickerFreePanel
    Friend WithEvents lvwStations As ListView
    Friend WithEvents lblAvailableStations As Label
    Friend WithEvents pnlSSGContainer As ctlFlickerFreePanel
    Friend WithEvents Splitter4 As Splitter
    Friend WithEvents lblFlowColumnStatusMessage As Label
    Private _activeTextType As Integer
    Private _bUIReady As Boolean
    Private _bHasChanged As Boolean
    Private _bIsUserEdit As Boolean
    ''' <summary>
    ''' Starts at AllStations until something assigns another value.
    ''' </summary>
    Private _RetrieveStationSSGDisplayType As RetrieveStationSSGDisplayType_e = RetrieveStationSSGDisplayType_e.AllStations
    ''' <summary>
    ''' Starts True, so the first pass through any code that checks it can be told apart from later
    ''' ones.
    ''' </summary>
    Private _bFirstTime As Boolean = True
    Private _ssg As SSG
    Private _flowUnitForNewStation As FlowUnit_e
    Private _pnlRightPreviousWidth As Integer
    Private _bFlickerFlowEditorForInput As Boolean
    Private _StationForSelectedCell As Integer
    Private _LatitudeLongitudeForSelectedCell As String
    Private _newpoint As Integer
    Private _previousCommand As Integer
    Private _CurrentValue As Decimal
    Private _lastMouseButton As MouseButtons
    Private _validFlowRateValues() As Integer
    ''' <summary>
    ''' The constructor and ApplyControlStyles both send caught exceptions here, passing True as the
    ''' second argument.
    ''' </summary>
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlStationSettings")
    Private _ssgViewMode As SSGViewMode

#End Region

#Region " Controls "

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblControllerStations As Label
    Friend WithEvents sptMid As Splitter
    Friend WithEvents pnlSSGGroup As ctlFlickerFreePanel
    Friend WithEvents pnlLeft As ctlFlickerFreePanel
    Friend WithEvents lblssgMembers As Label
    Friend WithEvents lvwSSGMembers As ListView
    Friend WithEvents pnlMid As ctlFlickerFreePanel
    Friend WithEvents btnRemoveStation As Button
    Friend WithEvents btnAddStation As Button
    Friend WithEvents pnlSSGs As ctlFlickerFreePanel
    Friend WithEvents lblSSGs As Label
    Friend WithEvents pnlSSGAddDelete As ctlFlickerFreePanel
    Friend WithEvents btnAddSSG As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents pnlStationDevices As ctlFlickerFreePanel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Splitter3 As Splitter
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents pnlTopHeader As ctlFlickerFreePanel
    Friend WithEvents pnlTopHeaderRight As ctlFlickerFreePanel
    Friend WithEvents btnGetStatus As Button
    Friend WithEvents lblTrueCountValue As Label
    Friend WithEvents lblTrueCount As Label
    Friend WithEvents pnlTopHeaderLeft As ctlFlickerFreePanel

#End Region

#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        Try
            ' The flow range runs from 0.1 to 6550 in steps of 0.1, shown with one decimal place,
            ' so one up-arrow press from 1.0 gives 1.1.
            _flowEditor.Minimum = 0.1D
            _flowEditor.Maximum = 6550D
            _flowEditor.Increment = 0.1D
            _flowEditor.DecimalPlaces = 1
            ' The designation combos show each item's Name and return its Value.
            _flowDesignation.DisplayMember = "Name"
            _flowDesignation.ValueMember = "Value"
            _cboDesigMulticellsEdit.DisplayMember = "Name"
            _cboDesigMulticellsEdit.ValueMember = "Value"
            ' The limit takes whole numbers from 110 to 300, stepping by 1.
            _limit.Minimum = 110D
            _limit.Maximum = 300D
            _limit.Increment = 1D
            ' This runs after the ranges and binding members above, so they are already set when
            ' editor setup runs.
            InitializeEditors()
            ApplyControlStyles()
            GenericCommManager.mdlShared.StyleUltraGrid(gridStations)
            GenericCommManager.mdlShared.StyleUltraGrid(grdSSGs)
            ' This uses the height left by InitializeComponent. Option Strict needs CInt for the
            ' Double quotient, and CInt rounds halves to even, so a height of 301 gives 150.5 and
            ' a MinSize of 150.
            sptMid.MinSize = CInt(Me.Height / 2)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ApplyControlStyles()
        Dim ctl As Control
        Try
            ' Me.Controls lists only direct children, so this loop itself visits just the
            ' top-level controls.
            For Each ctl In Me.Controls
                ' The two grids are skipped here because the constructor styles them with
                ' StyleUltraGrid instead.
                If Not (ctl Is gridStations Or ctl Is grdSSGs) Then
                    IMMSControlsSupport.ApplyControlTheme(ctl)
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is disposed only on explicit disposal, not when disposing is False. It is
        ' Nothing when no designer components were added.
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        ' The base cleanup always runs, whichever branch above was taken.
        MyBase.Dispose(disposing)
    End Sub

End Class
