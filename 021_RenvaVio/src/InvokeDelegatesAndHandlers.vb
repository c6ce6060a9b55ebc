' The small members the screens call and no piece holds: the delegate types they marshal calls to the
' UI thread with (Invoke), constants, trace output.

Partial Class ctlACCFlowSummaryReport
    Private Delegate Sub UpdateFlowUnitLabelCallback()
    Private Delegate Sub ChangeSystemCallback()
    Private Delegate Sub UpdateUICtl()
End Class

Partial Class ctlControllerSettings
    Private Delegate Sub UpdateThresholdsDelegate()
    Private Delegate Sub ForceFocusLostDelegate()
End Class

Partial Class ctlETSettings
    Private Delegate Sub PopulateDelegate()
    Private Delegate Sub WorkingOnItDelegate()
End Class

Partial Class ctlETandRainValues
    Private Delegate Sub OnWaterApplicationDelegate(ByVal e As System.ComponentModel.DoWorkEventArgs)
End Class

Partial Class ctlOverviewCalendar
    Private Delegate Sub ShowProgDelegate()
    Private Delegate Sub SelectTopNodeDelegate()
    Private Delegate Sub SelectAndCheckRelatedNodeDelegate(ByVal selNode As IMSCore.CoreFramework.CommanderTreenode)
    Private Delegate Sub UpdateInvokeDelegate()
End Class

Partial Class ctlStationSettings
    Private Delegate Sub OnControllerChangedDelegate(ByVal Value As IMSCore.CoreFramework.ControllerBase)
    Private Delegate Sub PopulateDelegate()
End Class

Partial Class ctlStationDelayInput
    Private Const SECONDS_IN_MINUTE As Integer = 60
    Private Const SECONDS_IN_HOUR As Integer = 3600
End Class

Partial Class ctlLeftTreeview
    ''' <summary>Traces the tree's selection steps to the debug output.</summary>
    Private Sub DebugOutput(ByVal message As String)
        Debug.WriteLine(message)
    End Sub
End Class

Partial Class ctlHomeScreen
    ''' <summary>
    ''' A right click on a site or controller row selects it and asks the host for that item's menu
    ''' at the pointer; on the row's alarm count (fourth column) for its alarm menu.
    ''' </summary>
    Private Sub lstItems_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button <> MouseButtons.Right Then Exit Sub
            Dim item As ListViewItem = lstItems.GetItemAt(e.X, e.Y)
            If item Is Nothing OrElse Not TypeOf item.Tag Is ControllerEmulation.SharedLib.IIMMSCommander Then Exit Sub
            item.Selected = True
            Dim cmd As New IMSCore.CoreFramework.CommanderTreenode(CType(item.Tag, ControllerEmulation.SharedLib.IIMMSCommander))
            cmd.IMMSItem = CType(item.Tag, ControllerEmulation.SharedLib.IIMMSCommander)
            Dim type As IMSCore.IMMSEnums.IMMSCommandType_e = If(TypeOf item.Tag Is IMSCore.CoreFramework.ControllerBase, _
                IMSCore.IMMSEnums.IMMSCommandType_e.ControllerType, IMSCore.IMMSEnums.IMMSCommandType_e.SiteType)
            Dim cell As ListViewItem.ListViewSubItem = item.GetSubItemAt(e.X, e.Y)
            Dim menu As IMSCore.IMMSEnums.MenuType_e = If(cell IsNot Nothing AndAlso item.SubItems.IndexOf(cell) = 3 AndAlso cell.Text <> "", _
                IMSCore.IMMSEnums.MenuType_e.SiteOrControllerAlarm, IMSCore.IMMSEnums.MenuType_e.standard)
            RaiseEvent GeneratePopMenu(type, cmd, lstItems.PointToScreen(e.Location), menu)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub
End Class

Partial Class ctlSingleDayView
    ''' <summary>Keeps the point pressed, which the double click reads to find the icon hit.</summary>
    Private Sub pnlDisplay_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        m_ptCurrentPoint = e.Location
    End Sub
End Class

Partial Class ctlRuntimes
    ''' <summary>
    ''' The run time cells are edited through ctlMMHHSS and ctlCycleSoakEditor laid over the grid,
    ''' so the grid's own columns carry no spin buttons to format.
    ''' </summary>
    Private Sub FormatUltraGridSpinners(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid)
    End Sub
End Class

Partial Class ctlSystemInformation
    ''' <summary>
    ''' Tests the ACC hardwire port: opens and closes it and says whether it is there and free.
    ''' </summary>
    Private Sub btnACCHardwireTest_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim port As Integer = CInt(SystemData.ACCHardwirePort)
        Try
            Me.Cursor = Cursors.WaitCursor
            Using sp As New System.IO.Ports.SerialPort("COM" & port)
                sp.Open()
            End Using
            MessageBox.Show(String.Format("COM{0}: OK", port), btnACCHardwireTest.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(String.Format(GenericCommManager.I18n.GetString("MDLS_COM0UNA_1170"), port), btnACCHardwireTest.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class

Partial Class ctlETandRainValues
    Private Sub LaunchETSourcesForm()
        ShowETSources()
    End Sub

    Private Sub LoadETReports()
        ShowETReports()
    End Sub

    Private Sub ShowStationActivity()
        ShowStationLog()
    End Sub

    Private Sub DoGetETandRain()
        RetrieveETAndRain()
    End Sub

    ''' <summary>Fills the ET and rain figures from the background worker.</summary>
    Private Sub DownLoadET(ByVal e As System.ComponentModel.DoWorkEventArgs)
        PopulateET(e)
    End Sub

    ''' <summary>Shows the controller's run times (ctlRuntimes) in a window of their own.</summary>
    Private Sub LoadRuntimeReports()
        Try
            If Controller Is Nothing Then Return
            Using frm As New Form
                Dim runtimes As New ctlRuntimes
                runtimes.Dock = DockStyle.Fill
                frm.Controls.Add(runtimes)
                frm.Text = Controller.FullName
                frm.Size = New Size(1024, 600)
                frm.StartPosition = FormStartPosition.CenterScreen
                runtimes.SetControllerRef(Controller)
                runtimes.Populate()
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
