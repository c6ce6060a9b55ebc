' Drives the toolbar and background-download side of the ET and rain values control. Toolbar
' clicks are dispatched by tool key to dialogs, reports, a download, or events raised to the host.
' A BackgroundWorker runs DownLoadET on a worker thread after copying the configured culture onto
' that thread, and its progress is marshalled back to ProgressBar1. The checkbox and rate editors
' write straight into the shared _controller, except while applyingValues is set (or _firstLoad,
' for the rates), which marks changes made by code filling the editors. Each handler sends
' exceptions to the one uEH handler instead of letting them escape.
Option Compare Text

Imports System.Windows.Forms
Imports IMMSControlsSupport
Imports L337Toolkit
Imports Infragistics.Win.UltraWinToolbars
Imports BellaNia
Imports GenericCommManager


Partial Public Class ctlETandRainValues
    Inherits System.Windows.Forms.UserControl

#Region "Events"

    ''' <summary>
    ''' Handler signatures for events raised to the host. Of these, this file raises EditPlants from
    ''' the toolbar and ConfigureColumns after the column dialog closes with OK.
    ''' </summary>
    Public Delegate Sub ApplyManualETandRainEventHandler(ByVal sender As Object)
    Public Delegate Sub ConfigureColumnsEventHandler(ByVal sender As Object, ByVal etCols As ETSettingsColumnVisibility)
    Public Delegate Sub EditPlantsEventHandler(ByVal sender As Object)
    Public Delegate Sub ShowHistoricalETEventHandler(ByVal sender As Object)
    Public Delegate Sub UpdateUIEventHandler(ByVal sender As Object)
#End Region

#Region "Member Variables"
#Region "Control Variables"
    ''' <summary>
    ''' While True, the change handlers below return early, so values pushed into the editors by
    ''' code are not written back to the controller as if the user had edited them.
    ''' </summary>
    Private applyingValues As Boolean
    ''' <summary>
    ''' One handler instance is shared by every catch block here, and each call passes True as the
    ''' second argument.
    ''' </summary>
    Private uEH As New L337Toolkit.UnexpectedExceptionHandler("ctlETandRainValues")
    ''' <summary>
    ''' Holds the manual irrigation rules dialog only while it is shown. It is disposed after
    ''' ShowDialog returns, so afterwards the field refers to a disposed form.
    ''' </summary>
    Private EmulationVals As frmETManIrrRules
#End Region

#End Region

#Region "Events"
#Region "Control Events"
    Private Sub chkSepETLog_CheckedChanged(ByVal m As Object, ByVal n As System.EventArgs) Handles chkSepETLog.CheckedChanged
        Try
            If Me.applyingValues Then Exit Sub

            If Not _controller Is Nothing Then
                ' Unlike the other writers in this file, this one checks for a missing _controller
                ' before assigning.
                _controller.HasSeparateDebugFile = chkSepETLog.Checked
            End If

        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub lbl24Hour_MouseClick(ByVal m As Object, ByVal n As System.Windows.Forms.MouseEventArgs) Handles lbl24Hour.MouseClick
        Try
            If n.Button = MouseButtons.Right Then
                ' Masking ModifierKeys with Keys.Control means Ctrl combined with other modifiers,
                ' such as Ctrl+Shift, still passes. The toggle stays unavailable unless the
                ' WriteToETCommLog feature is on.
                If (mdlApplicationFeatures.ApplicationFeaturesManager.WriteToETCommLog) AndAlso (Control.ModifierKeys And Keys.Control) <> 0 Then
                    If chkSepETLog.Visible Then
                        chkSepETLog.Visible = False
                    Else
                        chkSepETLog.Visible = True
                    End If
                End If
            End If
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try

    End Sub

    Private Sub UltraToolbarsManager1_ToolClick(ByVal m As Object, ByVal n As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            Dim tg As ToolBase
            Dim tk As String
            tg = n.Tool
            If Not tg Is Nothing Then
                tk = tg.Key
                ' Len returns 0 for both an empty key and Nothing, so keyless tools are ignored.
                ' Option Compare Text makes the Select Case matching below case-insensitive, so
                ' "etsources" also matches "ETSources". Keys not listed do nothing.
                If Len(tk) > 0 Then
                    Select Case tk
                        Case "ETSources"
                            LaunchETSourcesForm()
                        Case "Plants"
                            RaiseEvent EditPlants(Me)
                        Case "ETReports"
                            LoadETReports()
                        Case "StationActivity"
                            ShowStationActivity()
                        Case "ManualIrrigationOptions"
                            ' A new dialog is created on each click and given the current
                            ' controller before being shown modally.
                            EmulationVals = New frmETManIrrRules
                            EmulationVals.Controller = Me.Controller
                            EmulationVals.StartPosition = FormStartPosition.CenterParent
                            EmulationVals.ShowDialog()
                            EmulationVals.Dispose()
                        Case "HideShowColumns"
                            Dim hideShow As New frmConfigureETSettingsColumns
                            Try
                                hideShow.StartPosition = FormStartPosition.CenterParent
                                If hideShow.ShowDialog = DialogResult.OK Then
                                    Dim etCols As ETSettingsColumnVisibility = hideShow.ETCols
                                    ' Only OK with a non-empty visibility set raises
                                    ' ConfigureColumns. Cancel, a missing set or an empty set
                                    ' leaves the columns as they were.
                                    If Not etCols Is Nothing AndAlso etCols.Count > 0 Then
                                        RaiseEvent ConfigureColumns(Me, etCols)
                                    End If
                                End If
                            Catch exc As Exception
                                ' Errors from the column dialog are handled here so the Finally
                                ' block still disposes it. Any error thrown by Dispose itself is
                                ' swallowed.
                                uEH.HandleException(exc, True)
                            Finally
                                Try
                                    If Not hideShow Is Nothing Then
                                        hideShow.Dispose()
                                    End If
                                Catch

                                End Try

                            End Try
                        Case "Runtimes"
                            LoadRuntimeReports()
                        Case "GetETRain"
                            DoGetETandRain()
                    End Select
                End If
            End If
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub ETDataworker_DoWork(ByVal m As Object, ByVal n As System.ComponentModel.DoWorkEventArgs) Handles _ETDataworker.DoWork
        Try
            'have to do this here because background thread creates new current thread
            'and apparently doesn't carry current culture information to new thread
            If String.Compare(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then
                ' Each culture assignment has its own Try, so a bad culture name reported for the
                ' UI culture does not skip the formatting culture, and the download still runs.
                Try
                    Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                Catch exc As Exception
                    uEH.HandleException(exc, True)
                End Try
                Try
                    Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                Catch exc As Exception
                    uEH.HandleException(exc, True)
                End Try
            End If
            ' DownLoadET receives the DoWorkEventArgs, so it can report progress and results
            ' through the worker.
            DownLoadET(n)
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Delegate Sub NoParamsDelegate()
    Private Delegate Sub DownloadETDelegate(ByVal e As System.ComponentModel.DoWorkEventArgs)
    ''' <summary>
    ''' Matches UpdateProgress's signature so that method can re-invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub UpdateDownloadJobProgress(ByVal perc As Double)

    Private Sub ETDataworker_ProgressChanged(ByVal m As Object, ByVal n As System.ComponentModel.ProgressChangedEventArgs) Handles _ETDataworker.ProgressChanged
        Try
            UpdateProgress(n.ProgressPercentage)
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub
    Private Sub UpdateProgress(ByVal m As Double)
        Try
            ' When called off the UI thread, the call is re-sent synchronously through Invoke and
            ' this pass exits. The second pass, now on the UI thread, sets the bar.
            If Me.InvokeRequired = True Then
                Dim p As UpdateDownloadJobProgress
                p = AddressOf UpdateProgress
                Me.Invoke(p, New Object() {m})
                Exit Sub
            End If
            ' CInt rounds half to even, so 49.5 becomes 50 and 50.5 becomes 50. A value outside
            ' the bar's range throws and ends in the catch below.
            ProgressBar1.Value = CInt(m)
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub ETDataworker_RunWorkerCompleted(ByVal m As Object, ByVal n As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _ETDataworker.RunWorkerCompleted
        Try
            ' RunWorkerCompleted fires whether the work finished, was cancelled or faulted, so the
            ' bar is reset to 0 in every case.
            UpdateProgress(0)
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub chkEnforceMinMax_CheckedChanged(ByVal m As Object, ByVal n As System.EventArgs) Handles chkEnforceMinMax.CheckedChanged
        Try
            ' This handler skips only on applyingValues. It does not check _firstLoad as the rate
            ' editors do.
            If Me.applyingValues Then Exit Sub
            'should be legit change
            _controller.ETRateMinMaxEnforced = (chkEnforceMinMax.Checked = True)
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub udMaxRate_ValueChanged(ByVal m As Object, ByVal n As System.EventArgs) Handles udMaxRate.ValueChanged
        Try
            ' Populate fills the editors with _firstLoad set; nothing is written back then.
            If Me.applyingValues = True OrElse _firstLoad Then Exit Sub
            ' Example: with min at 0.30, typing 0.20 into max shows the message and sets max to
            ' 0.30. That assignment re-raises ValueChanged, which passes the check and writes
            ' 0.30. This call then writes 0.30 again.
            If (udMaxRate.Value < udMinRate.Value) Then
                MessageBox.Show(I18n.GetString("CTLE_MAXETRA_1431"), I18n.GetString("CTLE_MINMAXE_1432"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                udMaxRate.Value = udMinRate.Value
            End If
            ' Metric entries go back to inches, matching the divisor used by Populate.
            If _controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                _controller.ETRateMax = Convert.ToDouble(udMaxRate.Value)
            Else
                _controller.ETRateMax = IMSCore.CoreFramework.ControllerBase.MillimetersToInches(Convert.ToDouble(udMaxRate.Value))
            End If
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub

    Private Sub udMinRate_ValueChanged(ByVal m As Object, ByVal n As System.EventArgs) Handles udMinRate.ValueChanged
        Try
            ' Populate fills the editors with _firstLoad set; nothing is written back then.
            If Me.applyingValues = True OrElse _firstLoad Then Exit Sub
            ' Mirror of the max check. Example: with max at 0.25, typing 0.40 into min resets min
            ' to 0.25, and ETRateMin receives 0.25 (converted from millimetres first when the unit
            ' is metric).
            If (udMinRate.Value > udMaxRate.Value) Then
                MessageBox.Show(I18n.GetString("CTLE_MINETRA_1433"), I18n.GetString("CTLE_MINMAXE_1432"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                udMinRate.Value = udMaxRate.Value
            End If
            ' Metric entries go back to inches, matching the divisor used by Populate.
            If _controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                _controller.ETRateMin = Convert.ToDouble(udMinRate.Value)
            Else
                _controller.ETRateMin = IMSCore.CoreFramework.ControllerBase.MillimetersToInches(Convert.ToDouble(udMinRate.Value))
            End If
        Catch exc As Exception
            uEH.HandleException(exc, True)
        End Try
    End Sub
#End Region
#End Region


End Class
