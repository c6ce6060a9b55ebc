' Lays out a user control whose upper panel holds a grid beneath a strip of four buttons with
' translated captions, with a rain and ET values control docked along the bottom. Fields hold the
' controller, the settings items and an ET calculator. They also hold per-grid state such as
' rainfall, irrigation and past crop ET arrays, column indexes and row-selection flags. Option
' Compare Text makes string comparisons in this file ignore case.
Option Compare Text

#Region " Imports Statements "

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Linq.Enumerable
Imports System.Resources

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Imports GenericCommManager.LanguageTranslator
Imports RenvaVio.DataGridViewUtils

Imports L337Toolkit

Imports IMMSACCComm

Imports IMSCore.CoreFramework

Imports IMMSControlsSupport

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

#Region " Class Scoped Variables "

    'Used to handle any unexpected exceptions
    Private _UnexpectedExceptionHandler As New UnexpectedExceptionHandler("ctlETSettings")

#Region " Grid Declarations "

    ''' <summary>
    ''' Declared WithEvents so methods of this class can handle the controller's events through
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents _controller As ControllerBase

    'Temporary storage for controller and cultivar data.
    Private _etsettingsitems As ETSettingsItems
    Private _eetranslator As ETEnumStringConversion

    'Declare an et calc object.
    Private _etcalc As New ETCalc.ETCalc

#Region " Grid Combobox declarations "

#End Region

#End Region

#End Region

#Region " Private Variables "
#Region " Grid Variables "
    Private _bUserInitiated As Boolean
    Private _bInformationLoaded As Boolean

    'Reference to our edit plant types child form
    Private WithEvents _frmEditPlant As frmEditPlantTypes

#End Region
#Region " ET Variables "
    Private _curActivePlantIndex As Integer
    Private _selPlant As Plants
    Private _CommandedButton As MouseButtons
    Private _ClickCellControl As Control
    'Handle Control leave events or the deselection of rows
    Private _gridLeaveEvent As Boolean
    Private _isDeselectingRow As Boolean


    Private _TotalRainfall As Double() 'Array of Rainfall values
    Private _IrrigationAmount As Double() 'Array of manually applied irrigation values
    Private _PastCropETList As Double() 'Array of past crop ET values
    Private _bRainfallChanged As Boolean 'Either the rainfall grid or one of its related values changed.
    Private _dRainfallAmount As Double
    'Columns set for visibility array
    Private _colVisibilityArrayColCount As Integer
    Private _plantColIndex As Integer
    Private _cropDaysLeftColIndex As Integer
    Private _bLayoutInitialized As Boolean
    'Save Plants Event
    Public Event SavePlants As SavePlantsEventHandler
    Private _colVisibilityArray As Integer()
    Private _previousCellText As String
    Private _previousCellValue As Decimal
    Private _plantTable As Hashtable
    Private _columnVisibility As New ETSettingsColumnVisibility
#End Region
#End Region

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block lets the base class release its resources even when disposing the
        ' component container throws. The container is disposed only on an explicit Dispose call,
        ' not during finalization.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grdETSettings = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnRainfall = New System.Windows.Forms.Button
        Me.btnCycleSoak = New System.Windows.Forms.Button
        Me.btnConfigPlant = New System.Windows.Forms.Button
        Me.btnETRuntimes = New System.Windows.Forms.Button
        Me.pnlET = New System.Windows.Forms.Panel
        Me.pnlTest = New System.Windows.Forms.Panel
        Me.CtlETandRainValues1 = New RenvaVio.ctlETandRainValues
        CType(Me.grdETSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlET.SuspendLayout()
        Me.pnlTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdETSettings
        '
        Appearance4.BackColor = System.Drawing.SystemColors.Control
        Appearance4.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grdETSettings.DisplayLayout.Appearance = Appearance4
        Me.grdETSettings.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.grdETSettings.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdETSettings.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.Color.Gainsboro
        Me.grdETSettings.DisplayLayout.EmptyRowSettings.RowAppearance = Appearance5
        Me.grdETSettings.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Appearance6.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance6.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance6.BorderColor = System.Drawing.SystemColors.Window
        Me.grdETSettings.DisplayLayout.GroupByBox.Appearance = Appearance6
        Appearance7.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdETSettings.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance7
        Me.grdETSettings.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance12.BackColor2 = System.Drawing.SystemColors.Control
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance12.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdETSettings.DisplayLayout.GroupByBox.PromptAppearance = Appearance12
        Me.grdETSettings.DisplayLayout.MaxColScrollRegions = 1
        Me.grdETSettings.DisplayLayout.MaxRowScrollRegions = 1
        Me.grdETSettings.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.grdETSettings.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdETSettings.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdETSettings.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdETSettings.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grdETSettings.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance3.BackColor = System.Drawing.SystemColors.Window
        Me.grdETSettings.DisplayLayout.Override.CardAreaAppearance = Appearance3
        Appearance1.BorderColor = System.Drawing.Color.Silver
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grdETSettings.DisplayLayout.Override.CellAppearance = Appearance1
        Me.grdETSettings.DisplayLayout.Override.CellPadding = 0
        Me.grdETSettings.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdETSettings.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdETSettings.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdETSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdETSettings.Location = New System.Drawing.Point(0, 0)
        Me.grdETSettings.Name = "grdETSettings"
        Me.grdETSettings.Size = New System.Drawing.Size(789, 267)
        Me.grdETSettings.TabIndex = 6
        '
        'btnRainfall
        '
        Me.btnRainfall.Location = New System.Drawing.Point(540, 13)
        Me.btnRainfall.Name = "btnRainfall"
        Me.btnRainfall.Size = New System.Drawing.Size(155, 23)
        Me.btnRainfall.TabIndex = 11
        Me.btnRainfall.Text = GenericCommManager.I18n.GetString("CTLE_APPLYRA_1458")
        Me.btnRainfall.UseVisualStyleBackColor = True
        '
        'btnCycleSoak
        '
        Me.btnCycleSoak.Location = New System.Drawing.Point(351, 13)
        Me.btnCycleSoak.Name = "btnCycleSoak"
        Me.btnCycleSoak.Size = New System.Drawing.Size(145, 23)
        Me.btnCycleSoak.TabIndex = 10
        Me.btnCycleSoak.Text = GenericCommManager.I18n.GetString("CTLE_CALCULA_1459")
        Me.btnCycleSoak.UseVisualStyleBackColor = True
        '
        'btnConfigPlant
        '
        Me.btnConfigPlant.Location = New System.Drawing.Point(27, 12)
        Me.btnConfigPlant.Name = "btnConfigPlant"
        Me.btnConfigPlant.Size = New System.Drawing.Size(107, 23)
        Me.btnConfigPlant.TabIndex = 9
        Me.btnConfigPlant.Text = GenericCommManager.I18n.GetString("CTLE_CONFIGU_1460")
        Me.btnConfigPlant.UseVisualStyleBackColor = True
        '
        'btnETRuntimes
        '
        Me.btnETRuntimes.Location = New System.Drawing.Point(178, 11)
        Me.btnETRuntimes.Name = "btnETRuntimes"
        Me.btnETRuntimes.Size = New System.Drawing.Size(129, 23)
        Me.btnETRuntimes.TabIndex = 8
        Me.btnETRuntimes.Text = GenericCommManager.I18n.GetString("CTLE_CALCULA_1461")
        Me.btnETRuntimes.UseVisualStyleBackColor = True
        '
        'pnlET
        '
        Me.pnlET.Controls.Add(Me.grdETSettings)
        Me.pnlET.Controls.Add(Me.pnlTest)
        Me.pnlET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlET.Location = New System.Drawing.Point(0, 0)
        Me.pnlET.Name = "pnlET"
        Me.pnlET.Size = New System.Drawing.Size(789, 267)
        Me.pnlET.TabIndex = 29
        '
        'pnlTest
        '
        Me.pnlTest.Controls.Add(Me.btnRainfall)
        Me.pnlTest.Controls.Add(Me.btnETRuntimes)
        Me.pnlTest.Controls.Add(Me.btnConfigPlant)
        Me.pnlTest.Controls.Add(Me.btnCycleSoak)
        Me.pnlTest.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTest.Location = New System.Drawing.Point(0, 0)
        Me.pnlTest.Name = "pnlTest"
        Me.pnlTest.Size = New System.Drawing.Size(789, 42)
        Me.pnlTest.TabIndex = 13
        Me.pnlTest.Visible = True
        '
        'CtlETandRainValues1
        '
        Me.CtlETandRainValues1.Controller = Nothing
        Me.CtlETandRainValues1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlETandRainValues1.Location = New System.Drawing.Point(0, 267)
        Me.CtlETandRainValues1.Name = "CtlETandRainValues1"
        Me.CtlETandRainValues1.Size = New System.Drawing.Size(789, 252)
        Me.CtlETandRainValues1.SystemObject = Nothing
        Me.CtlETandRainValues1.TabIndex = 14
        '
        'ctlETSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlET)
        Me.Controls.Add(Me.CtlETandRainValues1)
        Me.Name = "ctlETSettings"
        Me.Size = New System.Drawing.Size(789, 510)
        CType(Me.grdETSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlET.ResumeLayout(False)
        Me.pnlTest.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Public, unlike the other designer fields, so code outside the assembly can reach the grid.
    ''' </summary>
    Public WithEvents grdETSettings As Infragistics.Win.UltraWinGrid.UltraGrid
    ''' <summary>
    ''' Inside this panel the grid is added before the button strip. WinForms docks controls from
    ''' the last added backward, so the 42-pixel Top strip takes its space first and the Fill grid
    ''' gets the rest.
    ''' </summary>
    Friend WithEvents pnlET As System.Windows.Forms.Panel
    Friend WithEvents btnConfigPlant As System.Windows.Forms.Button
    Friend WithEvents btnETRuntimes As System.Windows.Forms.Button
    Friend WithEvents btnCycleSoak As System.Windows.Forms.Button
    Friend WithEvents btnRainfall As System.Windows.Forms.Button
    Friend WithEvents pnlTest As System.Windows.Forms.Panel
    ''' <summary>
    ''' Added to the user control after pnlET, so its Bottom dock takes 252 pixels first and pnlET
    ''' fills what remains. The layout code sets its Controller and SystemObject to Nothing.
    ''' </summary>
    Friend WithEvents CtlETandRainValues1 As ctlETandRainValues
End Class
