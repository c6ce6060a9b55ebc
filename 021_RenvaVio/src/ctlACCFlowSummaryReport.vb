' Sets up the user control behind the ACC flow summary report: a grid with two charts over it,
' date pickers for a single day or a range, report-type and view-type choices, and buttons for
' update, print, export and detail flow. The constructor runs the designer setup first and then
' sets the starting state. Both charts start hidden, the date pickers use the UI culture's short
' date pattern, and each combo gets two wrapped enum entries with the first one selected.
' InitControls runs after that, and the theme is applied to the panels' child controls. Option
' Compare Text makes plain string comparisons in this file ignore case.
Option Compare Text

Imports GenericCommManager.mdlDeclarations

Imports ACC_SetupLib

Imports System.Collections.Generic
Imports System.ComponentModel

Imports L337Toolkit

Imports IMSCore.CoreFramework
Imports System.Windows.Forms
Imports Infragistics.Documents.Report

Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl
    Private blnFirstTime As Boolean = True
    Private WithEvents _system As IMSCore.CoreFramework.IMMSSystem
    Private blnIsInit As Boolean = False
    Private blnProcessMouseDown As Boolean
    Friend WithEvents CtlNoDataToDisplay1 As ctlNoDataToDisplay


    Private WithEvents _comMGR As GenericCommManager.CommunicationManager
    ''' <summary>
    ''' Each control instance gets its own handler, built with a fixed label. The constructor's
    ''' Catch block sends every startup exception here.
    ''' </summary>
    Dim objExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlACCFlowSummary")
    Private blnReallyClosing As Boolean
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CtlUltraReportPrinter1 As GenericCommManager.ctlUltraReportPrinter
    Friend WithEvents tvwSystem As System.Windows.Forms.TreeView
    Friend WithEvents CtlCommReportMonthView1 As GenericCommManager.ctlCommReportMonthView
    Friend WithEvents btnToday As System.Windows.Forms.Button
    Public WithEvents gridACCFlowTotals As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grpBoxGetCurrent As ctlFlickerFreePanel

    Public Event RetrievingACCFlowSummaryReport As RetrievingACCFlowSummaryReportEventHandler
    Public Event PrintReport As PrintReportEventHandler

    Private blnInit As Boolean

    Private WithEvents ultraChartFlowTotals As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents grpBoxReport As UltraGroupBoxCustom
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents optReportRange As System.Windows.Forms.RadioButton
    Friend WithEvents optReportSingleDay As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Assigning Nothing leaves the field at its type's default value, the same as having no
    ''' initializer at all.
    ''' </summary>
    Private mACCSource As ACCReportSourceType = Nothing
    Friend WithEvents btnDetailFlowPoints As System.Windows.Forms.Button
    Private DemandOrVolumeTable As DataTable
    Private ChainPointIDTable As DataTable
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents dtpSingleDay As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' This is evaluated once, when the instance is built. The time part is cut off, so a control
    ''' created mid-afternoon holds midnight of that same day.
    ''' </summary>
    Private dtToday As Date = Now().Date

    Friend WithEvents cboReportType As System.Windows.Forms.ComboBox
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents udNumberOfDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDetailFlowNumDays As System.Windows.Forms.RadioButton
    Friend WithEvents optDetailFlowRetrieveSingleDay As System.Windows.Forms.RadioButton
    Private WithEvents ultraChartDetailFlow As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents GroupBox1 As ctlFlickerFreePanel
    Friend WithEvents btnRetrieveFlowDetailData As System.Windows.Forms.Button
    Private mdetailACCSource As ACCReportSourceType = Nothing
    Private mACCViewType As ACCReportViewType = Nothing
    Friend WithEvents cboViewType As System.Windows.Forms.ComboBox
    Friend WithEvents lblViewType As System.Windows.Forms.Label
    Friend WithEvents chkCardView As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private mIsLoading As Boolean = False


    Private strViewName As String = ""
    Private ControllerList As New List(Of ControllerBase)

    ''' <summary>
    ''' This pattern gives a four-digit year, then a two-digit month and a two-digit day,
    ''' zero-padded and separated by dots, whatever the user's culture.
    ''' </summary>
    Const strTimeFormat As String = "yyyy.MM.dd"

    Private report As Infragistics.Documents.Report.Report

    Private blnIsDetailFlowError As Boolean = False

    ''' <summary>
    ''' The field is created with the instance, so it already refers to an object when the
    ''' constructor runs.
    ''' </summary>
    Private arguments As ControllerEmulation.SharedLib.ACCDetailFlowArguments = New ControllerEmulation.SharedLib.ACCDetailFlowArguments

    Private resultantController As ControllerBase

    ''' <summary>
    ''' InitializeComponent must come first because every later statement uses controls it creates.
    ''' If any step throws, the Try block skips all remaining steps and the exception goes to
    ''' objExceptionHandler.
    ''' </summary>
    Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        Try
            ' Both charts start hidden, so the grid under them (same bounds) shows; nothing in this
            ' constructor shows them again.
            Me.ultraChartFlowTotals.Visible = False
            Me.ultraChartDetailFlow.Visible = False

            ' A DateTimePicker uses CustomFormat only when Format is Custom, so each picker gets
            ' both settings.
            Me.dtpEnd.Format = DateTimePickerFormat.Custom
            Me.dtpStart.Format = DateTimePickerFormat.Custom
            Me.dtpSingleDay.Format = DateTimePickerFormat.Custom
            ' The pattern comes from CurrentUICulture, not CurrentCulture, so the dates shown
            ' follow the UI language.
            Me.dtpEnd.CustomFormat = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern
            Me.dtpStart.CustomFormat = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern
            Me.dtpSingleDay.CustomFormat = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern

            Me.dtpSingleDay.Enabled = True
            Me.CtlNoDataToDisplay1.Message = "No Report Data"
            ' BringToFront puts the message at the top of its parent's z-order, so it draws over
            ' sibling controls that overlap it.
            Me.CtlNoDataToDisplay1.Size = New Size(189, 31)
            Me.CtlNoDataToDisplay1.BringToFront()

            Me.cboReportType.Items.Clear()
            ' The combo items are wrapper objects, not raw enum values, so code that reads
            ' SelectedItem gets a wrapper back.
            Me.cboReportType.Items.Add(New GenericCommManager.mdlDeclarations.ACCReportSourceTypeWrapper(ACCReportSourceType.acc_CS3000))
            Me.cboReportType.Items.Add(New GenericCommManager.mdlDeclarations.ACCReportSourceTypeWrapper(ACCReportSourceType.acc_ET2000e))
            ' With DropDownList the user cannot type text, so the selection is always one of the
            ' two entries added above. Setting SelectedIndex to 0 picks the CS3000 entry and
            ' raises SelectedIndexChanged while the control is still being built.
            Me.cboReportType.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboReportType.SelectedIndex = 0

            Me.cboViewType.Items.Clear()
            Me.cboViewType.Items.Add(New GenericCommManager.mdlDeclarations.ACCReportViewTypeWrapper(ACCReportViewType.acc_Average))
            Me.cboViewType.Items.Add(New GenericCommManager.mdlDeclarations.ACCReportViewTypeWrapper(ACCReportViewType.acc_Comprehensive))
            Me.cboViewType.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboViewType.SelectedIndex = 0

            ' View type and its label start disabled, while the view combo still has its first
            ' entry, the average view, selected.
            Me.cboViewType.Enabled = False
            Me.lblViewType.Enabled = False

            ' InitControls runs after both combos are filled, so it sees their default selections.
            Me.InitControls()

            ' The card view checkbox stays enabled but hidden, so it can be shown later without
            ' enabling it again.
            Me.chkCardView.Visible = False
            Me.chkCardView.Enabled = True

            ' Controls only holds direct children, so controls nested deeper inside these panels
            ' are not passed to ApplyControlTheme.
            For Each ctl As Control In Me.pnlLeft.Controls
                IMMSControlsSupport.ApplyControlTheme(ctl)
            Next
            For Each ctl As Control In Me.pnlOptions.Controls
                IMMSControlsSupport.ApplyControlTheme(ctl)
            Next
            For Each ctl As Control In Me.pnlRetrieveFlow.Controls
                IMMSControlsSupport.ApplyControlTheme(ctl)
            Next
            ' These settings come after the theming loops, which only pass the panels' children to
            ' ApplyControlTheme, not the panels themselves.
            Me.pnlOptions.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
            Me.pnlLeft.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
            Me.pnlRetrieveFlow.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element

        Catch ex As Exception
            objExceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose (disposing True). The base
        ' class call runs in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "

    Friend WithEvents pnlLeft As UltraGroupBoxCustom
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnHideAll As System.Windows.Forms.Button
    Friend WithEvents btnViewAll As System.Windows.Forms.Button
    Friend WithEvents pnlOptions As UltraGroupBoxCustom
    Friend WithEvents pnlRetrieveFlow As UltraGroupBoxCustom
    Friend WithEvents btnRetrieveFlow As System.Windows.Forms.Button
    Friend WithEvents chkController As System.Windows.Forms.CheckBox
    Friend WithEvents chkProgram As System.Windows.Forms.CheckBox
    Friend WithEvents chkStation As System.Windows.Forms.CheckBox
    Friend WithEvents chkSSG As System.Windows.Forms.CheckBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents lblFlowUnits As System.Windows.Forms.Label
    Friend WithEvents lblFlowUnitsValue As System.Windows.Forms.Label
#End Region

End Class
