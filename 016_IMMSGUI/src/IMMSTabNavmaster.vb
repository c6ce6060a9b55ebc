' Switches which of six views fills the navigation area and runs the modal settings and login
' flows. NavTo stores the passed system object, hides the views that are not wanted and prepares
' the chosen one by docking it and giving it the system before it builds its content. The Settings
' path saves current visibility, shows the settings dialog, applies any flow-unit change through
' DetermineAndExecuteUnitsChange and the shared DoUnitsChange, restores the views and signals unit
' or language changes to the system. hScreen and the five view properties must be assigned before
' NavTo, since the branches use them directly; caught exceptions go to the class's handler.
Option Strict On
Option Explicit On

Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports GenericCommManager
Imports RenvaVio
Imports ITranslation
Imports DraraRen

Public Class IMMSTabNavmaster

    ''' <summary>
    ''' Used by both NavTo and DetermineAndExecuteUnitsChange for the exceptions they catch.
    ''' </summary>
    Private _myExceptionHandler As New UnexpectedExceptionHandler("IMMSGUINavmaster")

    ''' <summary>
    ''' Overwritten on every NavTo call; the overview, analysis and settings paths and the units
    ''' conversion read it after that.
    ''' </summary>
    Private WithEvents _priam As IMSCore.CoreFramework.IMMSSystem

    ''' <summary>
    ''' Assigned only through the hScreen property; NavTo uses it without a Nothing check, so it
    ''' must be set first.
    ''' </summary>
    Private WithEvents _hScreen As RenvaVio.ctlHomeScreen

    ''' <summary>
    ''' navmode picks the branch, cmdLevel matters only for SystemProgramming_e, and logmgr only for
    ''' Login. SiteProgramming_e, ControllerProgramming_e and any unlisted mode change nothing but
    ''' the stored system object.
    ''' </summary>
    Public Sub NavTo(ByVal navmode As IMMSGUIEnumerations.NavMode_gui, ByVal cmdLevel As IMSCore.IMMSEnums.IMMSCommandType_e, ByVal sysObj As IMSCore.CoreFramework.IMMSSystem, Optional ByRef logmgr As LoginMGR = Nothing)
        Try
            ' Stored before the Select so every view filled below receives this call's system.
            _priam = sysObj

            Select Case navmode
                Case IMMSGUIEnumerations.NavMode_gui.HomeScreen_e
                    _hScreen.Dock = DockStyle.Fill
                    _hScreen.Visible = True
                    sysProgScreen.Visible = False
                    siteProgScreen.Visible = False
                    ctrlProgScreen.Visible = False
                    overviewScreen.Visible = False
                    Analysis.Visible = False
                Case IMMSGUIEnumerations.NavMode_gui.SystemProgramming_e
                    _hScreen.Visible = False
                    sysProgScreen.Visible = False
                    siteProgScreen.Visible = False
                    ctrlProgScreen.Visible = False
                    overviewScreen.Visible = False
                    Analysis.Visible = False
                    ' All views were hidden just above, so a cmdLevel matching none of the three
                    ' cases leaves the area empty.
                    Select Case cmdLevel
                        Case IMSCore.IMMSEnums.IMMSCommandType_e.SystemProgramming_e
                            sysProgScreen.Visible = True
                            sysProgScreen.Dock = DockStyle.Fill
                        Case IMSCore.IMMSEnums.IMMSCommandType_e.SiteProgramming_e
                            siteProgScreen.Visible = True
                            siteProgScreen.Dock = DockStyle.Fill
                        Case IMSCore.IMMSEnums.IMMSCommandType_e.ControllerProgramming_e
                            ctrlProgScreen.Visible = True
                            ctrlProgScreen.Dock = DockStyle.Fill
                    End Select
                Case IMMSGUIEnumerations.NavMode_gui.Overview_e
                    _hScreen.Visible = False
                    sysProgScreen.Visible = False
                    siteProgScreen.Visible = False
                    ctrlProgScreen.Visible = False
                    Analysis.Visible = False
                    ' Dock is written only when it is not already Fill.
                    If overviewScreen.Dock <> DockStyle.Fill Then
                        overviewScreen.Dock = DockStyle.Fill
                    End If
                    ' DateChange(0) runs first; GenerateAndDisplay runs last so it builds from
                    ' this call's system with IsReport set to False.
                    overviewScreen.DateChange(0)
                    overviewScreen.Visible = True
                    overviewScreen.System_IMMS = _priam
                    overviewScreen.IsReport = False
                    overviewScreen.GenerateAndDisplay()

                Case IMMSGUIEnumerations.NavMode_gui.Analysis_e
                    _hScreen.Visible = False
                    sysProgScreen.Visible = False
                    siteProgScreen.Visible = False
                    ctrlProgScreen.Visible = False
                    overviewScreen.Visible = False
                    ' The view is placed and sized to its parent before docking; a view with no
                    ' Parent throws here and the handler receives the exception.
                    Analysis.Location = New Point(0, 0)
                    Analysis.Width = Analysis.Parent.Width
                    Analysis.Height = Analysis.Parent.Height
                    Analysis.SystemObject = _priam
                    Analysis.Dock = DockStyle.Fill
                    Analysis.SystemObject = _priam
                    ' The content is built while the view is still hidden and shown only
                    ' afterwards.
                    Analysis.RunAndDisplay()
                    Analysis.Visible = True
                Case IMMSGUIEnumerations.NavMode_gui.Settings

                    ' Visibility of the six views in a fixed order, restored by index after the
                    ' dialog closes; both places must keep the same order.
                    Dim vizRecall() As Boolean = {_hScreen.Visible(), sysProgScreen.Visible(), siteProgScreen.Visible(), ctrlProgScreen.Visible(), overviewScreen.Visible, Analysis.Visible}

                    _hScreen.Visible = False
                    sysProgScreen.Visible = False
                    siteProgScreen.Visible = False
                    ctrlProgScreen.Visible = False
                    overviewScreen.Visible = False
                    Analysis.Visible = False


                    ' Unit and language are read before the dialog opens so they can be compared
                    ' with the form's values once it closes.
                    Dim unitVal As ControllerEmulation.FlowUnit_e = _priam.WaterFlowUnit
                    Dim frm As New frmSettings
                    Dim vc As IMSCore.CoreFramework.ControllerBase
                    ' vc stays Nothing unless the selected object is a controller, and only then
                    ' is it asked to refresh after the dialog.
                    If TypeOf (_priam.SelectedObject) Is IMSCore.CoreFramework.ControllerBase Then
                        vc = CType(_priam.SelectedObject, IMSCore.CoreFramework.ControllerBase)
                    End If
                    Dim lng As ITranslation.translationLanguage = mdlApplicationFeatures.ApplicationFeaturesManager.Language

                    frm.SystemObject = _priam
                    ' init runs after SystemObject is set; ShowDialog blocks until the form
                    ' closes.
                    frm.init()
                    frm.ShowDialog()

                    ' Conversion runs while every view is hidden, before they are restored and
                    ' refreshed.
                    DetermineAndExecuteUnitsChange(frm, unitVal)

                    _hScreen.Visible = vizRecall(0)
                    sysProgScreen.Visible = vizRecall(1)
                    siteProgScreen.Visible = vizRecall(2)
                    ctrlProgScreen.Visible = vizRecall(3)
                    overviewScreen.Visible = vizRecall(4)
                    Analysis.Visible = vizRecall(5)

                    If Not vc Is Nothing Then vc.CallForRefreshGUIForUnitsChange()

                    ' The system is signalled whenever the form's unit differs from the unit read
                    ' before the dialog, independent of whether the conversion ran.
                    If Not frm.UnitChanged() = unitVal Then _priam.SignalUnitsChange()

                    ' On a language change the user is informed, the new language is stored
                    ' application-wide, and then the system is signalled.
                    If Not (lng = frm.Language) Then
                        MessageBox.Show(GenericCommManager.I18n.GetString("GUIS_LANGCHA_2180"), GenericCommManager.I18n.GetString("FRMS_LANGUAG_1037"), MessageBoxButtons.OK)
                        mdlApplicationFeatures.ApplicationFeaturesManager.Language = frm.Language()
                        _priam.SignalLanguageChange()
                    End If
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' disposed here.
                    frm.Dispose()

                Case IMMSGUIEnumerations.NavMode_gui.Report
                    ' Report and Month only set the overview's report flag; no view is shown,
                    ' hidden or regenerated.
                    overviewScreen.IsReport = True

                    'These is likely no condition under which the nav is toggling with the calendar showing... and also isreport false so no cluttered if stmt for now.
                Case IMMSGUIEnumerations.NavMode_gui.Month
                    overviewScreen.IsReport = False
                Case IMMSGUIEnumerations.NavMode_gui.Login
                    Dim frm As New frmLoginMonsta
                    ' A passed manager is reused; otherwise a new one is created and initialized
                    ' before its UserType is read.
                    If Not logmgr Is Nothing Then
                        frm.LoginManager = logmgr
                    Else
                        frm.LoginManager = New LoginMGR()
                        frm.LoginManager.Initialize()
                    End If
                    With frm.LoginManager
                        ' Administrators and users get the dialog with different first arguments;
                        ' for any other UserType no dialog is shown and no privilege check runs.
                        Select Case .UserType
                            Case mdlApplicationFeatures.EnumUserType.Administrator
                                frm.ShowDialog(True, True)
                                ' Runs after the dialog closes, so UserType is read again at that
                                ' point.
                                .VerifyUserPriveleges(.UserType, True)
                            Case mdlApplicationFeatures.EnumUserType.User
                                frm.ShowDialog(False, True)
                                .VerifyUserPriveleges(.UserType, True)
                        End Select
                    End With
                    frm.Dispose()
                Case IMMSGUIEnumerations.NavMode_gui.SiteProgramming_e

                Case IMMSGUIEnumerations.NavMode_gui.ControllerProgramming_e

            End Select

        Catch exc As Exception
            ' A failure partway through a branch leaves the views in whatever visibility state
            ' they had reached.
            Me._myExceptionHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so it works only from its arguments: it sets the system's flow unit, then converts
    ''' every site, its controllers and, for conventional sites, their stations from each one's own
    ''' unit into the new one and records the new unit. The analysis view gets the system at the
    ''' end.
    ''' </summary>
    Public Shared Sub DoUnitsChange(ByVal priam As IMSCore.CoreFramework.IMMSSystem, ByVal ctlAnals As RenvaVio.ctlAnalysis, ByVal unts As ControllerEmulation.FlowUnit_e)
        Dim siteUnits As ControllerEmulation.WaterFlowSetting_e
        Try
            ' Set first; the Select below reads the property back, so the branch follows the unit
            ' the system now holds.
            priam.WaterFlowUnit = unts
            For Each site As IMSCore.CoreFramework.SiteBase In priam.SystemSites
                ' Only CubicMeters, GPM and LPM targets convert; any other value leaves every site
                ' as it was, apart from the system unit.
                Select Case priam.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        Select Case site.WaterFlowUnits
                            Case ControllerEmulation.WaterFlowSetting_e.GPH
                                ' Factors turn each source unit into cubic metres per hour: 1 US
                                ' gallon is 0.003785411784 m3, so 100 GPH gives 0.3785 m3/h; GPM
                                ' uses 60 times that (100 GPM gives 22.71 m3/h) and LPM uses 0.06
                                ' (100 LPM gives 6 m3/h).
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.003785411784)
                            Case ControllerEmulation.WaterFlowSetting_e.GPM
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.22712470704)
                            Case ControllerEmulation.WaterFlowSetting_e.LPM
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.06)
                            ' Already in the target unit, so the value is kept and only the unit
                            ' is rewritten below.
                            Case ControllerEmulation.WaterFlowSetting_e.M3PH
                        End Select
                        ' siteUnits carries the target unit into each controller of this site.
                        site.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.M3PH
                        siteUnits = site.WaterFlowUnits
                        ' Each controller is converted from its own unit, which need not match the
                        ' site's previous unit.
                        For Each ctrl As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                            Select Case ctrl.WaterFlowUnits
                                Case ControllerEmulation.WaterFlowSetting_e.GPH
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 0.003785411784)
                                Case ControllerEmulation.WaterFlowSetting_e.GPM
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 0.22712470704)
                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 0.06)
                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                            End Select
                            ctrl.WaterFlowUnits = siteUnits
                            ' Station flows are converted only for conventional sites; stations of
                            ' other sites keep their values and units.
                            If TypeOf site Is IMSCore.CoreFramework.SiteConventional Then
                                For Each stn As IMSCore.CoreFramework.Station In ctrl.StationList
                                    Select Case stn.WaterFlowSetting
                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                            stn.WaterFlow = CSng(stn.WaterFlow * 0.003785411784)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                                            stn.WaterFlow = CSng(stn.WaterFlow * 0.22712470704)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                            stn.WaterFlow = CSng(stn.WaterFlow * 0.06)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                                    End Select
                                Next
                            End If
                        Next
                    Case ControllerEmulation.FlowUnit_e.GPM
                        Select Case site.WaterFlowUnits
                            Case ControllerEmulation.WaterFlowSetting_e.GPH
                                ' To GPM: GPH is divided by 60 (120 GPH gives 2 GPM), LPM times
                                ' 0.2642 (100 LPM gives 26.42 GPM), and M3PH times 4.4029 (10 m3/h
                                ' gives 44.03 GPM).
                                site.MaxWaterFlow = site.MaxWaterFlow / 60
                            Case ControllerEmulation.WaterFlowSetting_e.GPM
                            Case ControllerEmulation.WaterFlowSetting_e.LPM
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.2642007926023778)
                            Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 4.40286753930247)
                        End Select
                        site.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.GPM
                        siteUnits = site.WaterFlowUnits
                        For Each ctrl As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                            Select Case ctrl.WaterFlowUnits
                                Case ControllerEmulation.WaterFlowSetting_e.GPH
                                    ctrl.MaxWaterFlow = ctrl.MaxWaterFlow / 60
                                Case ControllerEmulation.WaterFlowSetting_e.GPM
                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 0.2642007926023778)
                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 4.40286753930247)
                            End Select
                            ctrl.WaterFlowUnits = siteUnits
                            If TypeOf site Is IMSCore.CoreFramework.SiteConventional Then
                                For Each stn As IMSCore.CoreFramework.Station In ctrl.StationList
                                    Select Case stn.WaterFlowSetting
                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                            stn.WaterFlow = CSng(stn.WaterFlow * 0.2642007926023778)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM
                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            stn.WaterFlow = CSng(stn.WaterFlow * 4.40286753930247)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM
                                    End Select
                                Next
                            End If
                        Next
                    Case ControllerEmulation.FlowUnit_e.LPM
                        Select Case site.WaterFlowUnits
                            Case ControllerEmulation.WaterFlowSetting_e.GPH
                                ' To LPM: GPH times 3.785/60 (60 GPH gives 3.785 LPM), GPM times
                                ' 3.785 (10 GPM gives 37.85 LPM), and M3PH times 1000/60 (3 m3/h
                                ' gives 50 LPM).
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.0630901964)
                            Case ControllerEmulation.WaterFlowSetting_e.GPM
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 3.785)
                            Case ControllerEmulation.WaterFlowSetting_e.LPM
                            Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                site.MaxWaterFlow = CSng(site.MaxWaterFlow * 16.6666666666667)
                        End Select
                        site.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.LPM
                        siteUnits = site.WaterFlowUnits
                        For Each ctrl As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                            Select Case ctrl.WaterFlowUnits
                                Case ControllerEmulation.WaterFlowSetting_e.GPH
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 0.0630901964)
                                Case ControllerEmulation.WaterFlowSetting_e.GPM
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 3.785)
                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                    ctrl.MaxWaterFlow = CSng(ctrl.MaxWaterFlow * 16.6666666666667)
                            End Select
                            ctrl.WaterFlowUnits = siteUnits
                            If TypeOf site Is IMSCore.CoreFramework.SiteConventional Then
                                For Each stn As IMSCore.CoreFramework.Station In ctrl.StationList
                                    Select Case stn.WaterFlowSetting
                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                            stn.WaterFlow = CSng(stn.WaterFlow * 0.0630901964)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                                            stn.WaterFlow = CSng(stn.WaterFlow * 3.785)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            stn.WaterFlow = CSng(stn.WaterFlow * 16.6666666666667)
                                            stn.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                                    End Select
                                Next
                            End If
                        Next
                End Select
            Next
            ' Assigned after every site is converted, so the analysis view receives the system in
            ' its new units.
            ctlAnals.SystemObject = priam
        Catch exc As Exception
            ' The method is Shared and cannot reach the instance's handler, so it creates its own.
            Dim handler As New UnexpectedExceptionHandler("GUISupport")
            handler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the form's unit differs from the one read before the dialog: a notice is
    ''' shown, and conversion runs only if the form was not cancelled and the notice returned OK.
    ''' The instance's Analysis view is passed so it gets the converted system.
    ''' </summary>
    Private Sub DetermineAndExecuteUnitsChange(ByVal frm As frmSettings, ByVal unitVal As ControllerEmulation.FlowUnit_e)
        Try
            If frm.UnitChanged <> unitVal Then
                Dim res As DialogResult = MessageBox.Show(GenericCommManager.I18n.GetString("GUIS_UNITCHA_1114"), GenericCommManager.I18n.GetString("GUIS_UNITSCH_1115"), MessageBoxButtons.OK)
                If Not frm.Cancelled AndAlso res = DialogResult.OK Then
                    DoUnitsChange(_priam, Analysis, frm.UnitChanged)
                End If
            End If
        Catch exc As Exception
            Me._myExceptionHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Whatever screen is assigned here is the one NavTo later docks, shows and hides.
    ''' </summary>
    Public Property hScreen() As RenvaVio.ctlHomeScreen
        Get
            Return _hScreen
        End Get
        Set(ByVal value As RenvaVio.ctlHomeScreen)
            _hScreen = value
        End Set
    End Property

    ''' <summary>
    ''' These auto-implemented views start as Nothing and must be assigned before NavTo, since most
    ''' branches hide each one of them.
    ''' </summary>
    Public Property sysProgScreen() As Infragistics.Win.UltraWinTabControl.UltraTabControl

    Public Property siteProgScreen() As Infragistics.Win.UltraWinTabControl.UltraTabControl

    Public Property ctrlProgScreen() As Infragistics.Win.UltraWinTabControl.UltraTabControl

    Public Property overviewScreen() As RenvaVio.ctlOverviewCalendar

    Public Property Analysis() As RenvaVio.ctlAnalysis

End Class
