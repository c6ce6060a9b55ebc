' Keeps the main form's status bar, cursor, control enabling and Help menu commands in step with
' the rest of the form. CreateStatusPanels builds the status bar panels from the GuiPanel enum and
' tags each with its enum value; SetEmulationPanelEnabled and SetCommPanelsEnabled find panels by
' that tag, and UpdateAlertsPanel finds one by its key. InitializeStatusTexts fills _sessionTable
' with a localized text for most GuiStatus values. Any method that touches controls first checks
' InvokeRequired and, if it is set, re-invokes itself on the form's thread through a matching
' callback delegate. Every handler sends failures to _exceptionHandler and does not rethrow them.
#Region " Option Statements "

Option Explicit On

#End Region

#Region " Imports "

Imports System.Threading
Imports System.IO

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

Imports ET.frmLoginEntry
Imports L337Toolkit.clsLoggingTools
Imports ET.frmMainGUIImport
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlDatabaseAdministration
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSTools

Imports IMMSGUI.IMMSGUITools
Imports IMMSGUI.mdlFormManagement
Imports IMMSGUI.frmMainGUICommMenu
Imports GenericCommManager.I18n

#End Region

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Properties"
    ''' <summary>
    ''' The base class raises Activated first. The splash window is hidden only on the first
    ''' activation after _shutdownRequested is set, because the flag is cleared straight away.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        Try
            If _shutdownRequested Then
                SplashLib.SplashWindow.Current.Hide(Me)
                _shutdownRequested = False
            End If
        Catch ex As Exception
            ' A failure to hide the splash window goes to the shared handler, so activation itself
            ' still finishes.
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Escape re-enables the form's controls only when the comm manager exists and is not
    ''' communicating. The key is always passed on to the base class, so other Escape handling still
    ''' runs.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Try
            ' Before _Priam or its comm manager exist, keys go straight to the base class with no
            ' special handling.
            If _Priam Is Nothing Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If

            If _Priam.ComMGR Is Nothing Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If

            If _Priam.ComMGR.IsCommunicating = False Then
                If keyData = Keys.Escape Then
                    SetControlsEnabled(True)
                End If

            End If

            ' If an exception is handled below, the function ends without a Return and so yields
            ' the Boolean default False.
            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Function

#End Region

#Region " frmMainGUI Methods "

    ''' <summary>
    ''' Builds the status-to-text lookup. Communicating and PerformingJob have empty Case branches,
    ''' which do not fall through in VB, so those two values get no entry in the table.
    ''' </summary>
    Private Sub InitializeStatusTexts()
        Try

            ' Clearing first lets the method run again without the table keeping entries from the
            ' last run.
            Me._sessionTable.Clear()

            ' Distinct drops enum members that share an underlying value, so each status key is
            ' added only once.
            Dim statuses() As Integer = DirectCast(System.Enum.GetValues(GetType(GuiStatus)), Integer())
            For Each i As Integer In statuses.Distinct()
                Dim status As GuiStatus = CType(i, GuiStatus)

                Select Case status
                    Case GuiStatus.Ready
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_READY_890"))
                    Case GuiStatus.Emulating
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_EMULATI_891"))
                    Case GuiStatus.Closing
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_CLOSING_892"))
                    Case GuiStatus.Initial
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_INITIAL_893"))
                    Case GuiStatus.Loading
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_LOADING_894"))
                    Case GuiStatus.Saving
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_SAVINGD_895"))
                    Case GuiStatus.Communicating
                    Case GuiStatus.PerformingBackup
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_BACKING_900"))
                    Case GuiStatus.PerformingJob
                    Case GuiStatus.Restoring
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_RESTORI_898"))
                    Case GuiStatus.SavingCommentsAndLogs
                        Me._sessionTable.Add(status, GenericCommManager.I18n.GetString("FRMG_SAVECOM_899"))
                End Select
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When called from a worker thread, Invoke runs this same method on the form's thread. There
    ''' InvokeRequired is False, so the cursor is set directly.
    ''' </summary>
    Private Sub mSetCursor(ByVal ACursor As System.Windows.Forms.Cursor)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetCursorCallback(AddressOf Me.mSetCursor), New Object() {ACursor})
            Else
                Me.Cursor = ACursor
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Turns the main navigation and work areas on or off together: the tree, toolbars, top-level
    ''' menus, home status panel and the programming, overview and analysis tabs. ProcessCmdKey
    ''' calls it with True when Escape is pressed while no communication is running.
    ''' </summary>
    Private Sub SetControlsEnabled(ByVal bUpStatus As Boolean)
        'THIS SEEMS TO BE A LITTLE BRUTE-FORCE-IFY AND A HANDFUL OF FUNCTIONS SHOULD MANAGE THEIR OWN... ENABLE/DISABLE BEHAVIORS


        If Me.InvokeRequired Then
            ' Invoke blocks until the form's thread has run the call, so the caller does not
            ' continue before the controls have changed state.
            Dim d As New SetControlsEnabledCallback(AddressOf SetControlsEnabled)
            Me.Invoke(d, New Object() {bUpStatus})
        Else

            Try

                If bUpStatus Then
                Else
                End If

                ltvLeftTree.Enabled = bUpStatus
                tlbMain.Enabled = bUpStatus
                Me.UltraToolbarsManager1.Enabled = bUpStatus

                ' Only top-level menu items are switched. Disabling a parent item is enough to
                ' block access to its submenu.
                For Each mnu As MenuItem In Menu.MenuItems

                    mnu.Enabled = bUpStatus

                Next

                scrHome.CtlHomeScreenStatusPanel1.Enabled = bUpStatus
                Me.UltraTabPageControl1.Enabled = bUpStatus
                ctlSelectedObjectContainer1.Enabled = bUpStatus
                CtlRetrievedControllerInfo1.Enabled = bUpStatus

                tabSiteProgramming.Enabled = bUpStatus


                tabControllerProgramming.Enabled = bUpStatus
                ovwOverview.Enabled = bUpStatus
                anaAnalysis.Enabled = bUpStatus

                ' Refresh repaints at once, and DoEvents then pumps pending messages. The change
                ' shows on screen even if the caller goes on with long work on the UI thread
                ' before returning to the message loop.
                Me.Refresh()

                Application.DoEvents()


            Catch ex As Exception

                Me._exceptionHandler.HandleException(ex, True)
            End Try


        End If

    End Sub

    Private Sub MarshalRefresh()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshCallback(AddressOf MarshalRefresh))
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Switches only the status bar panel whose Tag matches GuiPanel.EmulationGraph.
    ''' CreateStatusPanels creates that panel disabled.
    ''' </summary>
    Private Sub SetEmulationPanelEnabled(ByVal bUpStatus As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetEmulationPanelCallback(AddressOf SetEmulationPanelEnabled), New Object() {bUpStatus})
                ' Return stops the worker-thread call here, so the loop runs only on the form's
                ' thread.
                Return
            End If

            For Each panel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel In UltraStatusBar1.Panels
                ' Tag is an Object that holds the boxed GuiPanel value set in CreateStatusPanels,
                ' so this is a loose comparison against the enum.
                If panel.Tag = GuiPanel.EmulationGraph Then
                    panel.Enabled = bUpStatus
                End If
            Next

        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Of all the listed cases, only LastComm and Flow carry a statement. VB Case branches never
    ''' fall through, so those are the only panel tags whose Enabled state changes.
    ''' </summary>
    Private Sub SetCommPanelsEnabled(ByVal bUpStatus As Boolean)
        Dim status As GuiPanel
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetPanelsEnabledCallback(AddressOf SetCommPanelsEnabled), New Object() {bUpStatus})
                Return
            End If

            For Each panel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel In UltraStatusBar1.Panels
                ' The panel's stored GuiPanel tag decides which branch applies.
                status = CType(panel.Tag, GuiPanel)
                Select Case status
                    Case GuiPanel.Alerts
                    Case GuiPanel.Time
                    Case GuiPanel.DatePanel
                    Case GuiPanel.Status
                    Case GuiPanel.LastComm
                        panel.Enabled = bUpStatus
                    Case GuiPanel.EmulationGraph
                    Case GuiPanel.Alarms
                    Case GuiPanel.Flow
                        panel.Enabled = bUpStatus
                    Case GuiPanel.Messages
                End Select
                status = CType(status + 1, GuiPanel)
            Next

        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "Panel Management"

    ''' <summary>
    ''' Rebuilds the status bar from scratch, one panel per handled GuiPanel value, in the order
    ''' Enum.GetValues returns (sorted by underlying value). Each panel gets its enum value as Tag
    ''' and a fixed Key string, which later lookups depend on.
    ''' </summary>
    Private Sub CreateStatusPanels()
        Try
            ' Clearing first lets a repeat call avoid adding a second set of panels.
            UltraStatusBar1.Panels.Clear()

            Dim statuses() As Integer = _
                DirectCast(System.Enum.GetValues(GetType(GuiPanel)), Integer())

            For Each i As Integer In statuses
                Dim status As GuiPanel = CType(i, GuiPanel)
                Dim panel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel

                Select Case status
                    ' The Status panel holds the _statusProgress control, filling the panel, and
                    ' copies its text into it. _PanelStatus keeps a reference so later status
                    ' updates can reach this panel directly.
                    Case GuiPanel.Status
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "Status"
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Adjustable
                        panel.Text = GenericCommManager.I18n.GetString("FRMG_READY_890")
                        _statusProgress.Text = panel.Text
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ControlContainer
                        panel.Padding = New Size(1, 1)
                        _statusProgress.Dock = DockStyle.Fill
                        panel.Control = _statusProgress
                        panel.Width = 200
                        _PanelStatus = panel
                    Case GuiPanel.CommHistory
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "CommHistory"
                        panel.Text = GenericCommManager.I18n.GetString("FRMC_COMMUNI_300")
                        ' The icon load is wrapped on its own, so a failure here leaves the
                        ' CommHistory panel without an image but still added to the bar.
                        Try
                            panel.Appearance.Image = My.Resources.viewcomhistory.ToBitmap
                        Catch ex As Exception
                        End Try
                        panel.Padding = New Size(1, 1)
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Adjustable
                        panel.Width = 170
                        panel.Enabled = True
                        panel.Appearance.ForeColor = Color.Blue
                    ' The emulation button starts disabled. SetEmulationPanelEnabled turns it on
                    ' later.
                    Case GuiPanel.EmulationGraph
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "EmulationGraph"
                        panel.Text = ""
                        panel.Appearance.Image = imgListMisc.Images(2)
                        panel.ToolTipText = GenericCommManager.I18n.GetString("FRMG_DISPLAY_902")
                        panel.Enabled = False
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
                        panel.Padding = New Size(1, 1)
                    Case GuiPanel.Alarms
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "Alarms"
                        panel.Text = GenericCommManager.I18n.GetString("FRMG_CONTROL_903")
                        panel.Enabled = False
                        panel.Appearance.Image = imgListMisc.Images(3)
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
                        panel.Padding = New Size(1, 1)
                    ' The Alerts panel starts as a blank button of four spaces. UpdateAlertsPanel
                    ' later finds it by its "Alerts" key and sets its text, image and visibility.
                    Case GuiPanel.Alerts
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "Alerts"
                        panel.Text = "    "
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Button
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
                    Case GuiPanel.Time
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "Time"
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Time
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
                        ' The clock format follows the 24-hour or 12-hour check. If neither check
                        ' passes, the panel keeps its default format.
                        If Is24HourFormat() Then
                            panel.DateTimeFormat = "H:mm:ss"
                        ElseIf Is12HourFormat() Then
                            panel.DateTimeFormat = "h:mm tt"
                        End If
                        panel.Padding = New Size(1, 1)
                    Case GuiPanel.DatePanel
                        panel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
                        panel.Tag = status
                        panel.Key = "DatePanel"
                        panel.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Date
                        panel.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
                        panel.Padding = New Size(1, 1)
                    ' Enum values without a branch here get no panel, so nothing is added for
                    ' them.
                    Case Else
                        Continue For
                End Select

                UltraStatusBar1.Panels.Add(panel)
            Next

            ' The bar is docked at the bottom only after all panels exist.
            Me.UltraStatusBar1.Dock = DockStyle.Bottom
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Alerts panel only when at least one alert exists and one of them is a database
    ''' archival alert. In every other case the panel is cleared and hidden.
    ''' </summary>
    Private Sub UpdateAlertsPanel()
        Try
            'Thread Safe Update
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateAlertsCallback(AddressOf UpdateAlertsPanel))
            Else

                'Dispatch
                Dim ActivePanel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = UltraStatusBar1.Panels("Alerts")
                ' If no panel has the "Alerts" key, nothing changes.
                If Not ActivePanel Is Nothing Then
                    If _Priam.Alerts.Count = 0 Then
                        ActivePanel.Appearance.Image = Nothing
                        ActivePanel.Text = ""
                        ActivePanel.Visible = False
                    Else
                        If _Priam.Alerts.HasDBArchivalAlert() Then
                            ActivePanel.Appearance.Image = My.Resources.Alerts
                            ActivePanel.Text = GenericCommManager.I18n.GetString("FRMG_ARCHDAT_2166")
                            ActivePanel.Visible = True
                        Else
                            ActivePanel.Appearance.Image = Nothing
                            ActivePanel.Text = ""
                            ActivePanel.Visible = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
#End Region

#End Region

#Region " Menu Events - frmMainGUI "

    ''' <summary>
    ''' Opens the bundled PDF help file from the application startup folder with whatever program is
    ''' registered for PDF files. A dialog for getting a PDF reader appears if the shell starts no
    ''' process or the start throws.
    ''' </summary>
    Private Sub ShowHelpFile(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim HTMLFilePath As String = ApplicationFeaturesManager.StartupPath & "\IMMS ET Help.pdf"
            If System.IO.File.Exists(HTMLFilePath) Then
                Try
                    ' Starting a document path goes through the shell's file association.
                    ' Process.Start returns Nothing when no new process was started, and that case
                    ' is treated the same as a failure.
                    Dim ProcessInstance As Process = Process.Start(HTMLFilePath)
                    If ProcessInstance Is Nothing Then
                        Dim frmAdobeAcrobatLinkInstance As New frmAdobeAcrobatLink
                        frmAdobeAcrobatLinkInstance.Size = New Size(400, 150)
                        frmAdobeAcrobatLinkInstance.StartPosition = FormStartPosition.CenterScreen
                        frmAdobeAcrobatLinkInstance.ShowDialog(Me)

                    End If
                Catch e1 As Exception
                    ' The exception path shows the same fixed 400 by 150 dialog, centered and
                    ' modal to this form, as the Nothing case above.
                    Dim frmAdobeAcrobatLinkInstance As New frmAdobeAcrobatLink
                    frmAdobeAcrobatLinkInstance.Size = New Size(400, 150)
                    frmAdobeAcrobatLinkInstance.StartPosition = FormStartPosition.CenterScreen
                    frmAdobeAcrobatLinkInstance.ShowDialog(Me)
                End Try

            Else
                ' The double-quote character and the quoted file name are passed as separate
                ' format arguments into the localized message text.
                MessageBox.Show(String.Format(GenericCommManager.I18n.GetString("FRMG_THEHELP_905"), Chr(34), "IMMS ET Help.pdf" & Chr(34)), GenericCommManager.I18n.GetString("FRMG_MISSING_906"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The "/e," switch makes Explorer open the shared application data folder in its Explorer
    ''' view.
    ''' </summary>
    Private Sub OpenDataFolder(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Process.Start("explorer.exe", "/e," & ApplicationFeaturesManager.CommonApplicationDataFolderPath())
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The support files dialog gets the same _Priam reference the form uses. A form shown with
    ''' ShowDialog is not disposed on close, so it is disposed here once it returns.
    ''' </summary>
    Private Sub ShowSupportFilesDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim frmFenlazoFileView As New RenvaVio.frmFenlazoSupportFiles
            frmFenlazoFileView.SystemReference = _Priam
            frmFenlazoFileView.StartPosition = FormStartPosition.CenterScreen
            frmFenlazoFileView.ShowDialog()
            frmFenlazoFileView.Dispose()
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draw handler for ExtendedMenuItem entries. A selected item is drawn with dark blue
    ''' text on light green at alpha 230; other items use the colors from the event arguments. The
    ''' icon goes in a 16 by 16 slot 5 pixels in, and the text starts 28 pixels in, which leaves a
    ''' gutter for the icon.
    ''' </summary>
    Private Sub DrawExtendedMenuItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim textBrush As Brush = Nothing
        Dim backBrush As SolidBrush = Nothing
        Dim foreBrush As SolidBrush = Nothing
        Dim g As Graphics
        Dim item As IMSCore.CoreFramework.ExtendedMenuItem
        Dim itemBounds As Rectangle
        Try
            g = e.Graphics
            item = CType(sender, IMSCore.CoreFramework.ExtendedMenuItem)
            ' Copies the event bounds so the fill and the icon position share one rectangle.
            itemBounds = New Rectangle(e.Bounds.Location.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

            If foreBrush Is Nothing Then
                foreBrush = New SolidBrush(e.ForeColor)
            ElseIf Not foreBrush.Color.Equals(e.ForeColor) Then
                foreBrush.Dispose()
                foreBrush = New SolidBrush(e.ForeColor)
            End If

            ' The selection bit is tested with a mask because State can carry several flags at
            ' once, for example Selected together with Focus.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                textBrush = New SolidBrush(Color.DarkBlue)
                backBrush = New SolidBrush(Color.FromArgb(230, Color.LightGreen))
            Else
                backBrush = New SolidBrush(e.BackColor)
                textBrush = foreBrush
            End If

            ' DrawBackground runs first and the custom fill then paints over it, so the custom
            ' color is what shows.
            e.DrawBackground()
            e.Graphics.FillRectangle(backBrush, itemBounds)

            ' The icon is drawn only when the sender is an ExtendedMenuItem that has a bitmap.
            ' Items without one show text alone, still at the 28-pixel offset.
            If TypeOf sender Is IMSCore.CoreFramework.ExtendedMenuItem AndAlso CType(sender, IMSCore.CoreFramework.ExtendedMenuItem).Bitmap IsNot Nothing Then
                g.DrawImage(CType(sender, IMSCore.CoreFramework.ExtendedMenuItem).Bitmap, itemBounds.X + 5, itemBounds.Y - 1, 16, 16)
            End If

            e.Graphics.DrawString(item.Text, e.Font, textBrush, CSng(e.Bounds.X + 28), CSng(e.Bounds.Y + 2))
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        Finally
            ' Brush cleanup runs inside its own Try with an empty Catch, so a failure while
            ' disposing does not leave the paint handler.
            Try
                If backBrush IsNot Nothing Then
                    backBrush.Dispose()
                End If
                If foreBrush IsNot Nothing Then
                    foreBrush.Dispose()
                End If
                If textBrush IsNot Nothing Then
                    textBrush.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Sizes menu items for owner drawing by measuring the text in a 12-point font of the form's
    ''' family. Two pixels are added to the height and 30 to the width; the width allowance covers
    ''' the 28-pixel text offset used when drawing. For example, text that measures 60 by 19 gives
    ''' an item of 90 by 21.
    ''' </summary>
    Private Sub MeasureExtendedMenuItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Try
            If TypeOf sender Is MenuItem Then
                Dim item As MenuItem = CType(sender, MenuItem)
                ' The font style comes from the localization layer, so the measurement uses the
                ' same style that layer supplies. The Using block disposes the temporary font
                ' after measuring.
                Using itemFont As New Font(Me.Font.FontFamily, 12.0F, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point)
                    Dim textSize As SizeF = e.Graphics.MeasureString(item.Text, itemFont)
                    ' CInt rounds to the nearest integer, so a fractional measured size ends up at
                    ' a whole pixel count.
                    e.ItemHeight = CInt(textSize.Height + 2.0F)
                    e.ItemWidth = CInt(textSize.Width + 30.0F)
                End Using
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
