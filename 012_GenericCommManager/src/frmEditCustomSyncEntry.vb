' Edits one custom sync entry in a dialog. Assigning SelectedEntry fills the pickers and
' checkboxes, and OK writes them back onto that same object as strings, using the localized
' EMUL_OFF_148 text wherever a time is switched off. Reset only raises a flag that OK turns into
' an Incomplete status, and Cancel changes nothing. When no entry was assigned, OK closes the form
' without a result of OK.
Imports L337Toolkit
Public Class frmEditCustomSyncEntry
    'used to handle the unxpected errors
    Private _ex As New UnexpectedExceptionHandler("frmEditCustomSyncEntry")
    Private _selectedEntry As mdlDeclarations.CustomSynchMGRItem
    ''' <summary>
    ''' Set only by the Reset button and read only when OK is pressed; nothing clears it.
    ''' </summary>
    Private _reset As Boolean

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub


    Public Property SelectedEntry() As mdlDeclarations.CustomSynchMGRItem
        Get
            Return _selectedEntry
        End Get
        Set(ByVal value As mdlDeclarations.CustomSynchMGRItem)
            _selectedEntry = value
            Me.Populate()
        End Set
    End Property

    Private Sub Populate()
        Try
            If _selectedEntry IsNot Nothing Then
                ' StartTime is a string, so a value that is not a date, such as the off text,
                ' falls back to today at midnight in both pickers.
                If IsDate(_selectedEntry.StartTime) Then
                    Me.dtStartDate.Value = CDate(_selectedEntry.StartTime).Date
                    Me.dtStartTime.Value = CDate(_selectedEntry.StartTime)
                Else
                    Me.dtStartDate.Value = Now.Date
                    Me.dtStartTime.Value = Now.Date
                End If

                Me.chkEnabled.Checked = Not _selectedEntry.IsOFF

                ' A date here means an explicit controller time; otherwise sending the PC time is
                ' checked, which disables the manual time panel through its CheckedChanged
                ' handler.
                If IsDate(_selectedEntry.TimeOverride) Then
                    Me.dtControllerTime.Value = CDate(_selectedEntry.TimeOverride)
                    Me.dtControllerDate.Value = CDate(_selectedEntry.TimeOverride).Date
                    Me.chkSendPCTime.Checked = False
                Else
                    Me.dtControllerTime.Checked = False
                    Me.chkSendPCTime.Checked = True
                    Me.dtControllerTime.Value = Now
                    Me.dtControllerDate.Value = Now.Date
                End If

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally

        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Dim newTempDate As Date
            If _selectedEntry Is Nothing Then
                Exit Sub
            End If
            If chkEnabled.Checked Then
                ' Joins the day from one picker with the time of another, e.g. the picked day at
                ' midnight plus 870 minutes gives 14:30 on that day.
                newTempDate = Me.dtStartDate.Value.Date.AddMinutes(Me.dtStartTime.Value.TimeOfDay.TotalMinutes)
                _selectedEntry.StartTime = newTempDate.ToString
            Else
                ' A disabled entry stores the off text, which Populate later treats as not a date.
                _selectedEntry.StartTime = I18n.GetString("EMUL_OFF_148")
            End If
            If _reset = True Then
                _selectedEntry.Status = TaskStatus.Incomplete
            End If
            If Not chkSendPCTime.Checked Then
                Try
                    ' If building the controller time fails, the override falls back to the off
                    ' text instead of aborting OK.
                    _selectedEntry.TimeOverride = Me.dtControllerDate.Value.Date.AddMinutes(Me.dtControllerTime.Value.TimeOfDay.TotalMinutes).ToString
                Catch ex As Exception
                    _selectedEntry.TimeOverride = I18n.GetString("EMUL_OFF_148")
                End Try
            Else
                _selectedEntry.TimeOverride = I18n.GetString("EMUL_OFF_148")
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                ' Runs from Finally, so the form closes after this handler returns even on early
                ' exit or an error.
                Me.BeginInvoke(New CloseForm(AddressOf Me.Close))
            Catch ex As Exception
            End Try
        End Try
    End Sub
    'used to delegate the closing of the form
    Private Delegate Sub CloseForm()

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            _reset = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub chkSendPCTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSendPCTime.CheckedChanged
        Try
            If chkSendPCTime.Checked Then
                pnlControllerTime.Enabled = False
            Else
                pnlControllerTime.Enabled = True
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
End Class
