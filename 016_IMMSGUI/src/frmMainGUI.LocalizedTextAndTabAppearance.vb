' Gives the main form's visible text and its three programming tab controls their runtime look, as
' part of the partial frmMainGUI class. ApplyLocalizedText fills sensor titles, menu items,
' toolbar captions and tab headers with strings fetched from I18n by key. ApplyTabAppearance gives
' the controller, site and system tab controls one shared gradient style. Both methods use control
' fields of this form, so those controls must exist before either runs. Each method does all its
' work in one Try block and passes any exception to _exceptionHandler, so a failure ends that
' method early without reaching the caller.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports GenericCommManager

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region ' Declarations


#Region " Form Localization "

    ''' <summary>
    ''' Sets every localized label in one pass. One key can feed several controls: FRMG_SAVE_1995
    ''' captions both the Save menu item and the Save toolbar tool, and FRMG_HOME_1991 both Home
    ''' entries, so changing one translation changes both places.
    ''' </summary>
    Private Sub ApplyLocalizedText()
        ' The assignments run in order inside this single Try. If one lookup throws, every control
        ' after it keeps the text it had before, and every control before it keeps its new text.
        Try
            With Me
                ' The controller and site sensor panels each take three titles from their own
                ' keys, so the site set can read differently from the controller set.
                senControllerSensor3.Title = I18n.GetString("FRMG_SENSOR3_884")
                senControllerSensor2.Title = I18n.GetString("FRMG_SENSOR2_885")
                senControllerSensor1.Title = I18n.GetString("FRMG_SENSOR1_886")
                senSiteSensor3.Title = I18n.GetString("FRMG_SITESEN_887")
                senSiteSensor2.Title = I18n.GetString("FRMG_SITESEN_888")
                senSiteSensor1.Title = I18n.GetString("FRMG_SITESEN_889")

                ' Each top-level menu is set just before its own items, so each group here matches
                ' one menu.
                mnuFile.Text = I18n.GetString("FRMG_FILE_2028")
                mnuSave.Text = I18n.GetString("FRMG_SAVE_1995")
                mnuSaveAs.Text = I18n.GetString("FRMS_SAVEAS_1953")
                mnuPrint.Text = I18n.GetString("CTLL_PRINT_264")
                mnuExit.Text = I18n.GetString("FRMD_EXIT_160")

                mnuView.Text = I18n.GetString("FRMG_VIEW_2029")
                mnuBack.Text = I18n.GetString("FRMG_BACK_1992")
                mnuHome.Text = I18n.GetString("FRMG_HOME_1991")

                mnuReports.Text = I18n.GetString("FRME_REPORTS_1852")
                mnuIrrigationSummary.Text = I18n.GetString("FRMG_IRRIGAT_2034")
                mnuFlowHistory.Text = I18n.GetString("FRMG_FLOWHIS_2035")

                mnuTools.Text = I18n.GetString("FRMG_TOOLS_2030")
                mnuProgramming.Text = I18n.GetString("FRMG_PROGRAM_2036")
                mnuOverview.Text = I18n.GetString("GUIS_OVERVIE_1990")
                mnuSettings.Text = I18n.GetString("FRMG_SETTING_1997")
                mnuHardware.Text = I18n.GetString("FRMG_HARDWAR_2037")
                mnuSynchronize.Text = I18n.GetString("FRMG_SYNCHRO_2038")
                mnuHelp.Text = I18n.GetString("FRMG_HELP_1998")
                mnuIMMSHelp.Text = I18n.GetString("FRMG_IMMSHEL_2039")
                mnuFenlazoWebsite.Text = I18n.GetString("FRMG_HUNTERW_2040")
                mnuAbout.Text = I18n.GetString("FRMG_ABOUTIM_2041")


                ' Tools are found by string key in the first toolbar only, so each key here must
                ' match a tool's key exactly. InstanceProps sets the caption on this toolbar's
                ' instance of the tool, not on the tool's shared properties.
                .UltraToolbarsManager1.Toolbars(0).Tools("Home").InstanceProps.Caption = I18n.GetString("FRMG_HOME_1991")
                .UltraToolbarsManager1.Toolbars(0).Tools("Back").InstanceProps.Caption = I18n.GetString("FRMG_BACK_1992")
                .UltraToolbarsManager1.Toolbars(0).Tools("Print").InstanceProps.Caption = I18n.GetString("CTLL_PRINT_264")
                .UltraToolbarsManager1.Toolbars(0).Tools("SyncAll").InstanceProps.Caption = I18n.GetString("FRMG_SYNCALL_1994")
                .UltraToolbarsManager1.Toolbars(0).Tools("Save").InstanceProps.Caption = I18n.GetString("FRMG_SAVE_1995")
                .UltraToolbarsManager1.Toolbars(0).Tools("Program").InstanceProps.Caption = I18n.GetString("CTLA_PROGRAM_1213")
                .UltraToolbarsManager1.Toolbars(0).Tools("Overview").InstanceProps.Caption = I18n.GetString("GUIS_OVERVIE_1990")
                .UltraToolbarsManager1.Toolbars(0).Tools("Analysis").InstanceProps.Caption = I18n.GetString("FRMG_ANALYSI_883")
                .UltraToolbarsManager1.Toolbars(0).Tools("Login").InstanceProps.Caption = I18n.GetString("FRMG_LOGIN_960")
                .UltraToolbarsManager1.Toolbars(0).Tools("Settings").InstanceProps.Caption = I18n.GetString("FRMG_SETTING_1997")
                .UltraToolbarsManager1.Toolbars(0).Tools("Help").InstanceProps.Caption = I18n.GetString("FRMG_HELP_1998")

                ' These tools are looked up the same way. A key missing from Toolbars(0) raises an
                ' exception here and skips all the tab text below.
                .UltraToolbarsManager1.Toolbars(0).Tools("Add").InstanceProps.Caption = I18n.GetString("TEST_ADD_229")
                .UltraToolbarsManager1.Toolbars(0).Tools("Delete").InstanceProps.Caption = I18n.GetString("ALAR_DELETE_836")
                .UltraToolbarsManager1.Toolbars(0).Tools("Verify").InstanceProps.Caption = I18n.GetString("FRMV_VERIFY_1062")
                .UltraToolbarsManager1.Toolbars(0).Tools("Export").InstanceProps.Caption = I18n.GetString("CTLL_EXPORT_268")
                .UltraToolbarsManager1.Toolbars(0).Tools("Report").InstanceProps.Caption = I18n.GetString("FRMC_REPORT_313")
                .UltraToolbarsManager1.Toolbars(0).Tools("Month").InstanceProps.Caption = I18n.GetString("TOOL_MONTH_1123")
                .UltraToolbarsManager1.Toolbars(0).Tools("Water").InstanceProps.Caption = I18n.GetString("TOOL_WATER_1124")
                .UltraToolbarsManager1.Toolbars(0).Tools("Alarms").InstanceProps.Caption = I18n.GetString("TOOL_ALARMS_1125")
                .UltraToolbarsManager1.Toolbars(0).Tools("Notes").InstanceProps.Caption = I18n.GetString("TOOL_NOTES_1126")
                .UltraToolbarsManager1.Toolbars(0).Tools("NonWW").InstanceProps.Caption = I18n.GetString("TOOL_NONWW_1127")

                ' Controller tabs are found by key string. Their order in the collection can
                ' change without changing which text each tab gets, but renaming a key breaks its
                ' lookup.
                .tabControllerProgramming.Tabs("Controller Scheduling").Text = I18n.GetString("CTLR_CONTROL_1601")
                .tabControllerProgramming.Tabs("Controller Non-Water Windows").Text = I18n.GetString("CTLR_CONTROL_1602")
                .tabControllerProgramming.Tabs("Controller Hardware").Text = I18n.GetString("CTLR_CONTROL_1603")
                .tabControllerProgramming.Tabs("Station Settings").Text = I18n.GetString("CTLR_STATION_1604")
                .tabControllerProgramming.Tabs("Custom Manual").Text = I18n.GetString("FRMG_CUSTOMM_2246")
                .tabControllerProgramming.Tabs("ET Settings").Text = I18n.GetString("FRMG_ETSETTI_942")


                ' Site tabs are found by position, not key, so reordering them would swap their
                ' texts. Index 1 is set before index 0, so a control with only one tab throws
                ' before tab 0 is renamed.
                .tabSiteProgramming.Tabs(1).Text = I18n.GetString("FRMG_SITEHAR_2049")
                .tabSiteProgramming.Tabs(0).Text = I18n.GetString("FRMG_SITENON_2048")

                ' System tabs use the same index scheme and the same 1-then-0 order as the site
                ' tabs above.
                .tabSystemProgramming.Tabs(1).Text = I18n.GetString("FRMG_SYSTEMH_2003")
                .tabSystemProgramming.Tabs(0).Text = I18n.GetString("FRMG_SYSTEMN_2002")

            End With

        Catch ex As Exception
            ' The exception goes to the form's shared handler with a True flag. Nothing is
            ' rethrown, so the caller carries on as if localization had finished.
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region ' Form Localization

    ''' <summary>
    ''' Gives the three programming tab controls one identical style. The three With blocks differ
    ''' only in their target, so a style change must be repeated in each one to keep them matching.
    ''' </summary>
    Private Sub ApplyTabAppearance()
        ' Set the style for the tab controls
        Try

            ' ----------------------------------------------------------------
            ' Controller Main Tab Control
            ' ----------------------------------------------------------------
            With tabControllerProgramming
                .ViewStyle = ViewStyle.VisualStudio
                ' Each area draws a vertical gradient from BackColor, RGB 217,217,217 (a light
                ' gray), at the top to BackColor2, RGB 124,140,156 (a darker blue-gray), at the
                ' bottom. Element alignment fits the gradient to each area's own bounds.
                .ClientAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .ClientAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .ClientAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ClientAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                ' The header strip uses the same two colors as the client area, so the tab row
                ' matches the page beneath it.
                .TabHeaderAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .TabHeaderAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .TabHeaderAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .TabHeaderAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                ' The active tab gets the same gradient plus a dark blue border. The border is the
                ' only setting here that marks the selected tab apart from the header area.
                .ActiveTabAppearance.BackGradientStyle = GradientStyle.Vertical
                .ActiveTabAppearance.BackGradientAlignment = GradientAlignment.Element
                .ActiveTabAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ActiveTabAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .ActiveTabAppearance.BorderColor = Color.DarkBlue
            End With


            ' ----------------------------------------------------------------
            ' Site Main Tab Control
            ' ----------------------------------------------------------------
            With tabSiteProgramming
                ' Same settings as the controller tab control above, value for value.
                .ViewStyle = ViewStyle.VisualStudio
                .ClientAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .ClientAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .ClientAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ClientAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .TabHeaderAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .TabHeaderAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .TabHeaderAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .TabHeaderAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .ActiveTabAppearance.BackGradientStyle = GradientStyle.Vertical
                .ActiveTabAppearance.BackGradientAlignment = GradientAlignment.Element
                .ActiveTabAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ActiveTabAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .ActiveTabAppearance.BorderColor = Color.DarkBlue
            End With


            ' ----------------------------------------------------------------
            ' System Main Tab Control
            ' ----------------------------------------------------------------
            With tabSystemProgramming
                ' Same settings again, value for value, so all three programming views look alike.
                .ViewStyle = ViewStyle.VisualStudio
                .ClientAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .ClientAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .ClientAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ClientAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .TabHeaderAreaAppearance.BackGradientStyle = GradientStyle.Vertical
                .TabHeaderAreaAppearance.BackGradientAlignment = GradientAlignment.Element
                .TabHeaderAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .TabHeaderAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .ActiveTabAppearance.BackGradientStyle = GradientStyle.Vertical
                .ActiveTabAppearance.BackGradientAlignment = GradientAlignment.Element
                .ActiveTabAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ActiveTabAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
                .ActiveTabAppearance.BorderColor = Color.DarkBlue
            End With

        Catch ex As Exception
            ' As in ApplyLocalizedText, an error here leaves any control not yet styled with its
            ' earlier look. The error goes to the handler with the True flag.
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

End Class
