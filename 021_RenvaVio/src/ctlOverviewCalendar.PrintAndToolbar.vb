' Handles the print button and the filter toolbar of the overview calendar. A print click only
' raises PrintRaised. A tool click copies one state button's checked value into the matching flag
' of Filters and hands Filters to the single-day view. Unless _bDontPassFilters is set, it then
' raises FiltersChanged, rebuilds the overview and report as the current mode needs, and
' refreshes. Option Compare Text makes the key matches below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports TreeNode = Infragistics.Win.UltraWinTree.UltraTreeNode
Imports IMSCore.CoreFramework
Imports ControllerEmulation

Partial Public Class ctlOverviewCalendar
       Inherits System.Windows.Forms.UserControl

       Private _exHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlOverviewCalendar")
       ''' <summary>
       ''' When True, tool clicks still update Filters and the single-day view, but no event is
       ''' raised and nothing is redrawn.
       ''' </summary>
       Private _bDontPassFilters As Boolean

       Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
           Try


               ' Any exception thrown by a PrintRaised handler is caught here and passed to _exHandler.
               RaiseEvent PrintRaised(Me)

           Catch ex As Exception
               _exHandler.HandleException(ex, True)
           End Try
       End Sub

       '********************************************************************************************************************************
       'Filter Support
       '********************************************************************************************************************************
       Private Sub UltraToolbarsManager1_BeforeDisplayCustomizeDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeDisplayCustomizeDialogEventArgs) Handles UltraToolbarsManager1.BeforeDisplayCustomizeDialog
           ' Stops the toolbar's customize dialog from ever showing.
           e.Cancel = True
       End Sub

       Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
           Try
               'UPDATE THE FILTER MEMBER
               Select Case e.Tool.Key
                   ' A key not listed here leaves Filters unchanged but still passes it on below;
                   ' a listed tool that is not a StateButtonTool makes the cast throw, which is
                   ' caught at the end.
                   Case "Alarms"
                       Filters.AlarmFilter = CType(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                   Case "Irrigation"
                       Filters.WaterFilter = CType(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                   Case "NonWaterWindows"
                       Filters.NonWaterWindowFilter = CType(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked 'NOTEALARMS REMOVED - NOT LOOKED AT IN ANY SPEC SO FAR (THROUGH V3.7x)
                   Case "Notes"
                       Filters.NotesFilter = CType(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
               End Select

               'Pass the filters to the single day control, where they are used
               ctlSingleDayView.Filters = Filters

               'RAISE THE EVENT - B/C THE SCHEDULER ALSO USES THE TOOLBAR
               If Not _bDontPassFilters Then
                   ' Listeners get the updated filters before this control recomputes its own
                   ' display.
                   RaiseEvent FiltersChanged(Me, Filters)
                   ' The overview is rebuilt only while AnalysisRun is False; the report is
                   ' redrawn only when IsReport is True, and both can happen on one click.
                   If (Not (AnalysisRun)) Then
                       UpdateOverview()
                   End If
                   If (IsReport) Then
                       DisplayReport()
                   End If
                   Me.Refresh()
               End If
           Catch ex As Exception
               _exHandler.HandleException(ex, True)
           End Try

       End Sub

       Private Delegate Sub FillTreeWithStationsDelegate(ByVal ctlr As ControllerBase, ByVal emuOpt As EmulationOptions_e)
       Private Delegate Sub AddStationsToTreeDelegate()
       Private Delegate Sub UpdateTreesDelegate()
       Private Delegate Sub TurnOffCurrentNodeAtControllerTreeDelegate(ByVal selNode As CommanderTreenode)
       Private Delegate Sub SetVarietySoilComboDelegate()
       Private Delegate Sub PrintReportsDelegate()

       ''' <summary>
       ''' FiltersChanged hands listeners the same Filters object this control keeps using.
       ''' </summary>
       Public Delegate Sub FiltersChangedEventHandler(ByVal sender As Object, ByVal filts As IMSCore.OverviewFilters)
       Public Delegate Sub PrintRaisedEventHandler(ByVal sender As Object)
       Public Delegate Sub StatusChangedEventHandler(ByVal sender As Object, ByVal emuStatus As ControllerEmulation.EmulatorStatus_e)

   End Class 'end class
