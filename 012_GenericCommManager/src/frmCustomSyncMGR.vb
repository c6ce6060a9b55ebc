' Edits a CustomSynchMGR list of database sync entries, plus a sync interval factor stored on a
' caller-supplied object. LoadData must run first: it stores both and binds the manager to the
' grid control. Until then, the button handlers hit Nothing and their errors go to the exception
' handler. Add, edit and remove each change the shared manager, then reassign it to the grid
' control's SyncMGR so the grid shows the change and a nearby row stays active.
Option Explicit On 

Imports L337Toolkit

Public Class frmCustomSyncMGR
    Private _csm As CustomSynchMGR
    Private _ex As New UnexpectedExceptionHandler("frmCustomSyncMGR")

    ''' <summary>
    ''' Late-bound, so SyncIntervalFactor is resolved at run time, and an object without that member
    ''' throws when it is read or written.
    ''' </summary>
    Private _sysObj As Object '<---To hold a refrence to something with a property called SYNCINTERVALFACTOR...


    Public Sub LoadData(ByRef csm As CustomSynchMGR, ByRef sysObj As Object)
        _csm = csm
        Try
            CtlCustomSynchMGR1.SyncMGR = _csm
            ' Set before the up-down is seeded, so any ValueChanged raised by seeding writes the
            ' value back to this object rather than being skipped.
            _sysObj = sysObj
            udSyncIntervalFactor.Value = CDec(sysObj.SyncIntervalFactor)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dr As DialogResult
        Try
            With New OpenFileDialog
                .InitialDirectory = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"
                .Filter = "SQL database files (*.mdf)|*.mdf|All files (*.*)|*.*"
                dr = .ShowDialog
                Select Case dr
                    ' Only OK or Yes adds an entry; any other result leaves the list untouched.
                    Case DialogResult.OK, DialogResult.Yes
                        Dim fn As String = .FileName
                        Dim csi As New CustomSynchMGRItem

                        ' For example, choosing ...\Data\Sales.mdf gives DBName "Sales", and the
                        ' new entry starts as Incomplete.
                        csi.DBName = System.IO.Path.GetFileNameWithoutExtension(fn)
                        csi.FilePath = fn
                        csi.Status = TaskStatus.Incomplete

                        _csm.Add(csi)
                        CtlCustomSynchMGR1.SyncMGR = _csm

                        Refresh()
                    Case Else

                End Select
            End With
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim csi As CustomSynchMGRItem
        Dim i As Integer

        Try
            csi = _csm.Item(CtlCustomSynchMGR1.ActiveRowIndex)
            If csi IsNot Nothing Then
                Using frm As New frmEditCustomSyncEntry
                With frm
                    .SelectedEntry = csi
                    .StartPosition = FormStartPosition.CenterScreen
                    .ShowDialog()
                    ' Rebinding below can move the active row, so its index is saved and
                    ' reselected; the list length is unchanged by editing.
                    i = CtlCustomSynchMGR1.ActiveRowIndex

                    CtlCustomSynchMGR1.SyncMGR = _csm
                    CtlCustomSynchMGR1.UltraGrid1.ActiveRow = CtlCustomSynchMGR1.UltraGrid1.Rows.Item(i)
                    CtlCustomSynchMGR1.UltraGrid1.ActiveRow.Activate()
                End With
                End Using
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim lngIndex As Integer
        Dim csi As CustomSynchMGRItem
        Try
            csi = _csm.Item(CtlCustomSynchMGR1.ActiveRowIndex)
            If csi IsNot Nothing Then
                lngIndex = _csm.IndexOf(csi)

                ' Selects the row before the removed one: removing row 3 selects row 2, while
                ' removing row 0 selects the new row 0, and the Count check skips selection once
                ' the list is empty.
                lngIndex = lngIndex - 1
                If lngIndex < 0 Then lngIndex = 0

                _csm.Remove(csi)
                CtlCustomSynchMGR1.SyncMGR = _csm

                If CtlCustomSynchMGR1.UltraGrid1.Rows.Count > lngIndex Then
                    CtlCustomSynchMGR1.UltraGrid1.ActiveRow = CtlCustomSynchMGR1.UltraGrid1.Rows.Item(lngIndex)
                    CtlCustomSynchMGR1.UltraGrid1.ActiveRow.Activate()
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udSyncIntervalFactor_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSyncIntervalFactor.ValueChanged
        Try
            ' Skipped until LoadData has supplied an object.
            If _sysObj IsNot Nothing Then _sysObj.SyncIntervalFactor = udSyncIntervalFactor.Value
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
End Class
