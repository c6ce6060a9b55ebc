' Localised captions and disposal for the overview calendar control. translate fills each label,
' column header and button from the shared I18n lookup and logs any failure instead of throwing.
' Dispose releases the designer's component container before the base UserControl cleans up.
Imports System.Text
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class ctlOverviewCalendar
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Each control instance has its own handler, tagged with the control name, so failures in
    ''' translate are reported under this control.
    ''' </summary>
    Private LogFile As New L337Toolkit.UnexpectedExceptionHandler("ctlOverviewCalendar")

    'Required by the Windows Form Designer

    Private Sub translate()
        ' All assignments share one Try, so a failed lookup skips every caption after it and those
        ' controls keep their earlier text.
        Try
            Me.Label1.Text = GenericCommManager.I18n.GetString("FRMP_STARTDA_369")
            Me.Label2.Text = GenericCommManager.I18n.GetString("FRMP_ENDDATE_370")
            ' The font family and style also come from the lookup, so each language can choose its
            ' own; the size of 9.75 points and the charset of 0 stay fixed.
            Me.lblItsTheMonth.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75F, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblItsTheMonth.Text = GenericCommManager.I18n.GetString("CTLO_OCTOBER_1558")
            Me.chSite.Text = GenericCommManager.I18n.GetString("CTLL_SITE_271")
            Me.chController.Text = GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
            Me.chStation.Text = GenericCommManager.I18n.GetString("FRMA_STATION_871")
            Me.chStartdate.Text = GenericCommManager.I18n.GetString("CTLA_STARTDA_1246")
            Me.chStarttime.Text = GenericCommManager.I18n.GetString("FORM_STARTTI_62")
            Me.chEndtime.Text = GenericCommManager.I18n.GetString("CTLO_ENDTIME_1559")
            Me.chRuntime.Text = GenericCommManager.I18n.GetString("CTLO_RUNTIME_1560")
            Me.chDescription.Text = GenericCommManager.I18n.GetString("CTCO_DESCRIP_241")
            Me.chModeID.Text = GenericCommManager.I18n.GetString("FORM_MODE_94")
            Me.chTotalflow.Text = GenericCommManager.I18n.GetString("CTLO_ESTFLOW_1561")
            Me.btnPrint.Text = GenericCommManager.I18n.GetString("CTLL_PRINT_264")
            Me.btnUpdateOverview.Text = GenericCommManager.I18n.GetString("CTLO_UPDATEO_1562")
            Me.btnViewAll.Text = GenericCommManager.I18n.GetString("CTLA_VIEWALL_1208")
            Me.btnHideAll.Text = GenericCommManager.I18n.GetString("CTLA_HIDEALL_1207")
        Catch ex As Exception
            LogFile.HandleException(ex, True)
        End Try

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components is Nothing when the designer created no components, so this check avoids
            ' a null call.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False.
        MyBase.Dispose(disposing)
    End Sub

End Class
