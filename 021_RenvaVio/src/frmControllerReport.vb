' Collects the options for a controller report in a modal dialog: which sections to include, the
' output format and a save path. The caller opens it through the ShowDialog overload, which
' records the report type and sets the window height. Generate calls ChooseReportLocation, which
' builds a dated default file name and asks for a path, then copies the checkbox and format
' choices into the ControllerReport object. Cancel, a declined save or an error leaves
' ControllerReport as Nothing, so the caller reads that property after the dialog closes and
' treats Nothing as no report.
Option Compare Text

Imports IMMSControlsSupport
Imports GenericCommManager

Public Class frmControllerReport
    Dim m_eh As New L337Toolkit.UnexpectedExceptionHandler("frmControllerReport")
    Dim m_ControllerParent As IMSCore.CoreFramework.ControllerBase
    ''' <summary>
    ''' Holds the result object. The constructor resets it to Nothing, and only a completed Generate
    ''' leaves it filled in.
    ''' </summary>
    Dim m_ControllerReportOptsClass As ControllerReportObject = New ControllerReportObject
    ''' <summary>
    ''' Set by the ShowDialog overload. It decides the prefix of the default file name in
    ''' ChooseReportLocation.
    ''' </summary>
    Dim m_reportType As DocumentReportExportType



    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return m_ControllerParent
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            m_ControllerParent = Value
        End Set
    End Property
    Public Property ControllerReport() As ControllerReportObject
        Get
            Return m_ControllerReportOptsClass
        End Get
        Set(ByVal Value As ControllerReportObject)
            m_ControllerReportOptsClass = Value
        End Set
    End Property
    Private Function ChooseReportLocation() As Boolean
        Try
            Dim sRptType As String
            Dim retVal As Boolean
            Dim sFilename As String
            Dim sExtension As String
            Dim sFullFileName As String
            Dim sFileNameFromCtrl As String
            ' A fresh object on each call, so a path or options from an earlier attempt never
            ' carry over.
            m_ControllerReportOptsClass = New ControllerReportObject

            'Make sure the reports folder exists so it can be used as the initial directory of the file dialog
            If System.IO.Directory.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports") = False Then
                System.IO.Directory.CreateDirectory(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports")
            End If


            sExtension = ""
            If optPDF.Checked Then
                sExtension = "pdf"
            ElseIf optText.Checked Then
                sExtension = "txt"
            ElseIf optXPS.Checked Then
                sExtension = "xps"
            End If
            sFilename = String.Empty

            ' For SGSettings the default name becomes the controller's FullName, an underscore and
            ' the date as yyyy-MM-dd. This needs Controller to be set before Generate is clicked.
            sFilename = Format(Date.Now, "yyyy-MM-dd")

            Select Case m_reportType
                Case DocumentReportExportType.SGSettings
                    sFileNameFromCtrl = m_ControllerParent.FullName & "_" & sFilename
                Case DocumentReportExportType.AnalysisReport
                    sFileNameFromCtrl = "AnalysisReport_" & sFilename
            End Select


            ' At least one section must be ticked. Otherwise no dialog appears, retVal stays False
            ' and Generate closes the form with no report.
            If chkETSettings.Checked Or chkScheduling.Checked Or chkStationsSSGs.Checked Then
                Using SaveDialog1 As New SaveFileDialog

                    ''''document management
                    SaveDialog1.InitialDirectory = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports"
                    sFullFileName = sFileNameFromCtrl & "." & sExtension
                    ' Invalid characters are stripped from the whole name, extension included,
                    ' before it is offered as the default.
                    sFileNameFromCtrl = FileNameHelper.RemoveInvalidCharacters(sFullFileName)

                    SaveDialog1.FileName = sFileNameFromCtrl
                    SaveDialog1.Filter = "IMMS Report Document (*." & sExtension & ")|*." & sExtension & "|All files (*.*)|*.*"

                    If SaveDialog1.ShowDialog(Me) = DialogResult.OK Then
                        ' ReportPath is set and True returned only for a non-empty file name. An
                        ' empty name still returns False.
                        If Len(SaveDialog1.FileName) > 0 Then
                            m_ControllerReportOptsClass.ReportPath = SaveDialog1.FileName
                            retVal = True
                        End If
                    Else
                        retVal = False
                    End If

                End Using
            End If

            Return retVal
        Catch ex As Exception
            ' After an exception the function returns the default Boolean, False, so the caller
            ' treats it as a declined save.
            m_eh.HandleException(ex, True)
        End Try
    End Function

    Private Sub GenerateReport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateReport.Click
        Try
            ' Cleared first, because ChooseReportLocation creates the new object that the lines
            ' below fill in.
            m_ControllerReportOptsClass = Nothing
            If ChooseReportLocation() = True Then

                ' Hardware, custom manuals and non-water windows are always excluded, since the
                ' form has no controls for them.
                m_ControllerReportOptsClass.IncludeControllerHardware = False
                m_ControllerReportOptsClass.IncludeCustomManuals = False


                m_ControllerReportOptsClass.IncludeNonWaterWindows = False

                m_ControllerReportOptsClass.IncludeScheduling = chkScheduling.Checked
                m_ControllerReportOptsClass.IncludeStationSSGSettings = chkStationsSSGs.Checked

                m_ControllerReportOptsClass.IncludeETSettings = chkETSettings.Checked


                ' Uses the same radio buttons that chose the file extension, so ReportType and the
                ' saved file's extension agree.
                If optPDF.Checked = True Then
                    m_ControllerReportOptsClass.ReportType = ControllerReportType.PDFReport
                ElseIf optText.Checked = True Then
                    m_ControllerReportOptsClass.ReportType = ControllerReportType.PlainText
                ElseIf optXPS.Checked = True Then
                    m_ControllerReportOptsClass.ReportType = ControllerReportType.XPSReport

                End If


            Else
                m_ControllerReportOptsClass = Nothing
            End If
            ' The form closes whether or not a report was set up. The caller tells the two apart
            ' by whether ControllerReport is Nothing.
            Me.Close()
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub


    Public Sub New()
        InitializeComponent()
        Try

            ' Starting at Nothing means that closing the window without Generate also reports no
            ' result.
            m_ControllerReportOptsClass = Nothing
            Me.StartPosition = FormStartPosition.CenterParent
            AutoTranslateForm()
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the caption of each control with the localized string for its I18n key.
    ''' </summary>
    Private Sub AutoTranslateForm()
        Try
            chkScheduling.Text = GenericCommManager.I18n.GetString("FRMC_SCHEDUL_1770")
            chkStationsSSGs.Text = GenericCommManager.I18n.GetString("FRMC_STATION_1771")
            chkETSettings.Text = GenericCommManager.I18n.GetString("FRMG_ETSETTI_942")

            btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
            btnGenerateReport.Text = GenericCommManager.I18n.GetString("FRMC_GENERAT_1772")
            optText.Text = GenericCommManager.I18n.GetString("FRMC_TEXTFIL_1773")
            optXPS.Text = GenericCommManager.I18n.GetString("FRMC_XPSMICR_1774")
            optPDF.Text = GenericCommManager.I18n.GetString("FRMC_PDFDOCU_1775")
            Label1.Text = GenericCommManager.I18n.GetString("FRMV_REPORTT_1067")
            lblSections.Text = GenericCommManager.I18n.GetString("FRMC_REPORTS_1776")
            Me.Text = GenericCommManager.I18n.GetString("FRMC_CONTROL_1777")

        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Public Overloads Sub ShowDialog(ByVal opts As DocumentReportExportType)
        Try
            m_reportType = opts
            If opts = DocumentReportExportType.SGSettings Then
                ' The height is applied before the base ShowDialog, so the window opens at the
                ' size chosen for the report type.
                Me.Height = 389
            Else
                Me.Height = 239
            End If
            MyBase.ShowDialog()
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Clearing the result tells the caller that the user cancelled.
            m_ControllerReportOptsClass = Nothing
            Me.Close()

        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub


    Private Sub frmControllerReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try


            ' Scheduling starts ticked, so the section check in ChooseReportLocation passes unless
            ' the user unticks every box.
            chkScheduling.Checked = True


        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

End Class
