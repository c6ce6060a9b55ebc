' Handles edits in the SSG grid of the station settings control. A change from the cycle/soak
' editor is converted to an integer and written as CycleTime or SoakTime into the controller's
' SSGList entry at SSGNumber, then the grid is refreshed and the same cell is put back into edit
' mode. A change in the CycleSoakMode column sets the mode on Spot. Deactivating a cell hides the
' controls hosted in the grid. SSGNumber, Spot and LastMouse must already be set when these events
' fire, and every handler passes exceptions to _uue.
Option Compare Text
#Region " Options/Includes"
Option Strict On
Option Explicit On

Imports ControllerEmulation
Imports IMSCore

#End Region '/Options/Includes

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

#Region " Event Delegates "

    Public Delegate Sub UpdateTextDelegate( _
          ByVal ctl As System.Windows.Forms.Control, _
          ByVal txtVal As String)

    Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object)

#End Region

#Region " Private Declarations "

    Private Delegate Sub dByControllerType(ByVal value As CoreFramework.ControllerBase)

    Private Delegate Sub dShowSSGGridLines()

    Private SSGDataEntry As Integer
    Private Spot As CoreFramework.SSG
    Private SSGNumber As Integer
    Private LastMouse As System.Windows.Forms.MouseButtons
    ''' <summary>
    ''' Every handler in this class reports caught exceptions here with True as the second argument.
    ''' </summary>
    Private _uue As New L337Toolkit.UnexpectedExceptionHandler("ctlStationSettings")

#End Region


#Region " Properties "

    Private Enum SSGViewMode
        ShowSSGs
        HideSSGs
    End Enum

#End Region

#Region " Grid Validators "

    Private Sub _cycleSoakEditorSSG_Change(ByVal sNewVal As String) Handles _cycleSoakEditorSSG.Change
        Try
            ' Ignore the calls if the controller is null
            If Me._Controller Is Nothing Then
                Exit Sub
            End If

            ' The converted value is stored before the active cell is checked, so SSGDataEntry
            ' holds the latest edit even when the method exits with no active cell.
            Me.SSGDataEntry = _cycleSoakEditorSSG.CvtTimeToInt(sNewVal)

            Dim strPriorCell As String
            Dim iPriorRow As Integer
            ' The column key and row index are saved so the same cell can be reactivated after
            ' UpdateSSGCycleSoak.
            If Not (Me.grdSSGs.ActiveCell Is Nothing) Then
                strPriorCell = Me.grdSSGs.ActiveCell.Column.Key
                iPriorRow = Me.grdSSGs.ActiveRow.Index
            Else
                Exit Sub
            End If

            ' Edits are committed only when the last button was Left or None; the Right branch is
            ' empty, so nothing is written.
            If LastMouse = Windows.Forms.MouseButtons.Left Or LastMouse = Windows.Forms.MouseButtons.None Then
                'Save add/update values
                If strPriorCell = "Cycle" Then
                    ' The cast requires _Controller to be an ACCController; any other type throws
                    ' InvalidCastException, which the Catch handles. Under Option Compare Text the
                    ' key match ignores case, and a column other than Cycle or Soak writes nothing
                    ' but still refreshes.
                    CType(Me._Controller, CoreFramework.ACCController).SSGList(SSGNumber).CycleTime = Me.SSGDataEntry
                ElseIf strPriorCell = "Soak" Then
                    CType(Me._Controller, CoreFramework.ACCController).SSGList(SSGNumber).SoakTime = Me.SSGDataEntry
                End If
                UpdateSSGCycleSoak()
                ' After the refresh, the cell is found again by row index and column key, and the
                ' grid re-enters edit mode so the user stays in that cell.
                Me.grdSSGs.ActiveCell = Me.grdSSGs.Rows(iPriorRow).Cells(strPriorCell)
                Me.grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            ElseIf LastMouse = Windows.Forms.MouseButtons.Right Then
            End If
        Catch ex As System.Exception
            Me._uue.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Grid Functions "

    Private Sub grdSSGs_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdSSGs.CellChange
        Try
            Select Case e.Cell.Column.Key
                Case "CycleSoakMode"
                    ' The displayed text is compared with the localized Manual string, ignoring
                    ' case. Any other text, including blank, selects Auto.
                    If e.Cell.Text = GenericCommManager.I18n.GetString("CTLS_MANUAL_1661") Then
                        Me.Spot.CycleSoadMode = SharedLib.CycleSoakMode.Manual
                    Else
                        Me.Spot.CycleSoadMode = SharedLib.CycleSoakMode.Auto
                    End If
            End Select
        Catch ex As System.Exception
            _uue.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ClearGrid()
        Try
            ' Make all grid controls invisible
            Dim c As System.Windows.Forms.Control
            ' Only the grid's direct child controls are hidden; they are not removed.
            For Each c In grdSSGs.Controls
                c.Visible = False
            Next
        Catch ex As System.Exception
            Me._uue.HandleException(ex, True)
        End Try
    End Sub

    Private Sub grdSSGs_BeforeCellDeactivate(ByVal sender As Object, _
      ByVal e As System.ComponentModel.CancelEventArgs) _
      Handles grdSSGs.BeforeCellDeactivate
        Try
            ' Hides embedded editors before the active cell changes, so they do not remain visible
            ' over the next cell.
            ClearGrid()
        Catch ex As System.Exception
            Me._uue.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
