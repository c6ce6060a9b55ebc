' Declares the state of a Windows Forms user control that shows a controller's properties: private
' fields for working values and the bound controller, the child controls that make up its layout,
' and the events it can raise to listeners. The child controls sit in nested panels and splitters
' covering name and type, description and flow limit, contact lines, address and station counts,
' and ET source and thresholds. Each control field is declared WithEvents, so any method in the
' class with a Handles clause on one of them is attached or detached automatically whenever that
' field is assigned. Option Compare Text makes string comparisons and Like tests written in this
' file case-insensitive.
Option Compare Text

Imports IMSCore
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports ControllerEmulation.Processes
Imports GenericCommManager
Imports ETCalc
Imports RenvaVio.DownStreamEvents
Imports L337Toolkit

''' <summary>
''' <para>Contains the processing to display the properties for a Controller</para>
''' </summary>
''' <remarks></remarks>
Partial Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds Nothing until assigned, so any use of it must come after its assignment.
    ''' </summary>
    Private m_exceptionHandler As UnexpectedExceptionHandler
    ''' <summary>
    ''' These three working values start as Nothing, 0 and False until code assigns them.
    ''' </summary>
    Private m_textValue As String
    Private m_numberValue As Integer
    Private m_flag As Boolean
    ''' <summary>
    ''' Because this field is WithEvents, assigning a different controller moves every Handles-bound
    ''' handler from the old instance to the new one, and setting it to Nothing unhooks them, so
    ''' swapping controllers needs no manual AddHandler or RemoveHandler.
    ''' </summary>
    Private WithEvents _controller As ControllerBase
    ''' <summary>
    ''' Independent of m_flag and also starts False.
    ''' </summary>
    Private m_secondFlag As Boolean
    ''' <summary>
    ''' These two fields are not WithEvents, so events raised by these objects reach this control
    ''' only through explicit AddHandler calls.
    ''' </summary>
    Private m_treeNode As CommanderTreenode
    Private m_commCheckInfo As ControllerCommCheckInfo

    Friend WithEvents UltraGroupBoxCustom1 As RenvaVio.UltraGroupBoxCustom
    Friend WithEvents pnlACCDataTop As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlPropsRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents txtStationCount As System.Windows.Forms.TextBox
    Friend WithEvents txtADM1Present As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxFirmwareVersion As System.Windows.Forms.TextBox
    Friend WithEvents chkDST As System.Windows.Forms.CheckBox
    Friend WithEvents cboAddresses As System.Windows.Forms.ComboBox
    Friend WithEvents Splitter10 As System.Windows.Forms.Splitter
    Friend WithEvents pnlACCLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblDetectedStationCount As System.Windows.Forms.Label
    Friend WithEvents lblStationCount As System.Windows.Forms.Label
    Friend WithEvents lblADM1 As System.Windows.Forms.Label
    Friend WithEvents lblRevNum As System.Windows.Forms.Label
    Friend WithEvents lblDaylightSavings As System.Windows.Forms.Label
    Friend WithEvents lblACCAddress As System.Windows.Forms.Label
    Friend WithEvents pnlET As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlETSend As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlETThresholds As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlETValuesRight As RenvaVio.ctlFlickerFreePanel
    ''' <summary>
    ''' Maximum temperature, rain and wind each have two NumericUpDown fields, one plain and one
    ''' with a Metric suffix, placed in separate panels. A change to one set does not update the
    ''' other unless code copies the value across.
    ''' </summary>
    Friend WithEvents udMaxTemp As System.Windows.Forms.NumericUpDown
    Friend WithEvents udMaxRain As System.Windows.Forms.NumericUpDown
    Friend WithEvents Splitter13 As System.Windows.Forms.Splitter
    Friend WithEvents pnlETValuesLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlETSensor As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlStCt As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents btnCommCheck As System.Windows.Forms.Button
    Friend WithEvents pnlAutoAdjustStationCount As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents btnAutoCorrectStationCount As System.Windows.Forms.Button
    Friend WithEvents Splitter7 As System.Windows.Forms.Splitter
    Friend WithEvents txtDetectedStationCount As System.Windows.Forms.TextBox
    Friend WithEvents pnlETSource As RenvaVio.ctlFlickerFreePanel
    ''' <summary>
    ''' Each ToolStripButton raises its own Click event, and the ToolStrip also raises ItemClicked
    ''' for any of its items, so a handler on either can react to these buttons.
    ''' </summary>
    Friend WithEvents tbarETSensor As System.Windows.Forms.ToolStrip
    Friend WithEvents tbarBtnSendETSensor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarBtnETSources As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkETInstalled As System.Windows.Forms.CheckBox
    Friend WithEvents cboETSource As System.Windows.Forms.ComboBox
    Friend WithEvents lblETSource As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlETMetricThresholds As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents udMaxWindMetric As System.Windows.Forms.NumericUpDown
    Friend WithEvents udMaxTempMetric As System.Windows.Forms.NumericUpDown
    Friend WithEvents udMaxRainMetric As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlETEnglishThresholds As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents tbarUseSensor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter9 As System.Windows.Forms.Splitter
    Friend WithEvents udMaxWind As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' Handlers run synchronously on the raising thread, in the order they were added. RaiseEvent
    ''' with no subscribers does nothing.
    ''' </summary>
    Public Event ModifyController As ModifyControllerEventHandler
    Public Event PumpMasterValveData1Changed As PumpMasterValveData1ChangedEventHandler
    Public Event PumpMasterValveData2Changed As PumpMasterValveData2ChangedEventHandler
    Public Event RefreshProgrammingScreen As RefreshProgrammingScreenEventHandler
    Public Event ControllerSettingsDataChanged As ControllerSettingsDataChangedEventHandler
    Public Event SetContactInfo As SetContactInfoEventHandler
    Public Event ETSensorConnectionChanged As ETSensorConnectionChangedEventHandler

    ''' <summary>
    ''' Starts as Nothing unless something assigns it, so disposal code must test it before calling
    ''' Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend fields can be reached from any code in the same assembly, so renaming or removing one
    ''' can break callers outside this class.
    ''' </summary>
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents pnlCtrl As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents grpCtrl As System.Windows.Forms.GroupBox
    Friend WithEvents lblControllerSettings As System.Windows.Forms.Label
    Friend WithEvents grpBoxPumpMVSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblPumpMVSettings As System.Windows.Forms.Label
    Friend WithEvents pnlPump As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlContactInfo As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblContactInfoHeader As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents pnlContactInfoContainer As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlCILeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblLine4 As System.Windows.Forms.Label
    Friend WithEvents lblLine3 As System.Windows.Forms.Label
    Friend WithEvents lblLine2 As System.Windows.Forms.Label
    Friend WithEvents lblLine1 As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlContactInfoLines As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents txtContactInfo4 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo3 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo1 As System.Windows.Forms.TextBox
    Friend WithEvents pnlNameAndType As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlNameTypeLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlNameTypeRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents chkICCV2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlDescRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    ''' <summary>
    ''' NumericUpDown values are Decimal. Values the user enters are clamped to Minimum and Maximum,
    ''' while assigning an out-of-range Value in code throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents udMaxControllerFlow As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxWaterFlow As System.Windows.Forms.Label
    Friend WithEvents CtlPMVSettings1 As RenvaVio.ctlPMVSettings
    ''' <summary>
    ''' One ToolTip serves many controls; each control's text is set through SetToolTip on this
    ''' single instance.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlDescLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlFlow As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlDesc As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Splitter12 As System.Windows.Forms.Splitter
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents cboGPM As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Images are looked up by index or key, so reordering the list shifts any index-based
    ''' reference.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Holds Nothing until a form is created. If the form is shown modelessly and then closed, it
    ''' is disposed while this field still refers to it, so reuse should check IsDisposed first.
    ''' </summary>
    Private m_frmETSources As frmETSources
End Class
