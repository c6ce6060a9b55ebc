' A user control that shows one custom manual: its label, name, number of events with a nonzero
' runtime and total runtime. It passes send, start and send-and-start clicks to the host as
' events, and opens a shared dialog for editing. Retrieval builds a copy of the manual and runs a
' DeviceUpload command through the communication manager. When CommFinished fires, UpdateStatus
' moves to the UI thread and OnRetrievedCustomManualEvent fills the copy from the uploaded data.
' It then shows the copy for review and writes accepted events back as Revised. The _hasSend flag
' and the Controller.CustomManualRetrieved flag gate that path.
Option Compare Text
Option Strict Off
Option Explicit On

Imports GenericCommManager.mdlDeclarations
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports AccServerCore.AccCoreFramework

Public Class ctlCustomManual
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Nothing until the first retrieve click assigns the system's manager; from then on,
    ''' WithEvents routes its CommFinished into this control.
    ''' </summary>
    Private WithEvents _comMGR As CommunicationManager
    Private _handler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlCustomManual")
    Private m_customManualStatus As DataStatus_e
    Private _customManual As CustomManual
    ''' <summary>
    ''' Set by every action button and cleared in UpdateStatus; a finished upload opens the review
    ''' dialog only while it is True.
    ''' </summary>
    Private _hasSend As Boolean
    ''' <summary>
    ''' A new review dialog for each finished retrieve, disposed after use; it is separate from the
    ''' shared edit dialog.
    ''' </summary>
    Private WithEvents frmCMs As frmEditCustomManual

    Private Delegate Sub UpdateDelegate()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            Try
                ' Double buffering with user painting; a failure here is ignored so that theming
                ' still runs.
                [SetStyle](ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
                UpdateStyles()
            Catch e As Exception

            End Try

            Dim ctl As Control
            ' Only the direct child controls are passed to the theme helper.
            For Each ctl In Controls
                IMMSControlsSupport.ApplyControlTheme(ctl)
            Next ctl
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A single edit dialog created with the control, reused for every Edit click and disposed when
    ''' the control is disposed.
    ''' </summary>
    Private WithEvents _frmCustomManual As frmEditCustomManual = New frmEditCustomManual

    Private Sub ctlCustomManual_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        _frmCustomManual.Dispose()
    End Sub

    ''' <summary>
    ''' These hand the current manual to the host; this control does no communication for send,
    ''' start or run itself.
    ''' </summary>
    Public Event StartCustomManual(ByVal cm As CustomManual)
    Public Event SendCustomManual(ByVal cm As CustomManual)
    Public Event RunCustomManual(ByVal cm As CustomManual)
    Public Event IndexChange(ByVal idx As Integer)

    ''' <summary>
    ''' Used by the retrieve path for the CustomManualRetrieved flag and for station and SSG
    ''' lookups. This is separate from CustomManual.Controller, which supplies the communication
    ''' manager.
    ''' </summary>
    Public Property Controller As ACCController

    Public Property CustomManual As CustomManual
        Get
            Return _customManual
        End Get
        Set(ByVal value As CustomManual)
            _customManual = value
            ' Setting Nothing leaves the labels as they were, because Update_CM_UI returns at
            ' once.
            Update_CM_UI()
        End Set
    End Property

    Private Sub Update_CM_UI()
        Try
            Dim eventCount As Integer = 0
            Dim runtime As Integer
            If CustomManual Is Nothing Then Return

            ' The display name is offset by the 1-based LocalID; if the next index is 5 and
            ' LocalID is 3, SafeName becomes "MANUAL 7".
            _customManual.SafeName = "MANUAL " & CStr(I18n.GetNextCusomManualIndex() + (_customManual.LocalID - 1))
            lblManual.Text = String.Format(I18n.GetString("CTLC_MANUAL0_1358"), _customManual.LocalID)

            txtCM.Text = [Trim](_customManual.Name)
            txtCM.TextAlign = HorizontalAlignment.Center
            Dim cEvent As CustomManualEvent
            ' Runtime sums every event, but the event count only includes events whose runtime is
            ' above zero.
            For Each cEvent In CustomManual.CustomManualEvents
                runtime = runtime + cEvent.Runtime
                If cEvent.Runtime > 0 Then
                    eventCount = eventCount + 1
                End If
            Next cEvent
            lblEvents.Text = String.Format(I18n.GetString("CTLC_0EVENTS_1359"), eventCount)
            Dim t As TimeSpan = TimeSpan.FromSeconds(runtime)
            ' Runtime is in seconds and whole days are counted as hours. For example, 90061 s shows as
            ' 25:01:01.
            lblRuntime.Text = Format(t.Days * 24 + t.Hours, "0") & ":" & Format(t.Minutes, "00") & ":" & Format(t.Seconds, "00")

        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        _frmCustomManual.ShowDialog(_customManual)
        ' Refreshes the labels from _customManual once the modal dialog has closed.
        Update_CM_UI()
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            _hasSend = True
            RaiseEvent SendCustomManual(CustomManual)
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnSendAndStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendAndStart.Click
        Try
            _hasSend = True
            RaiseEvent RunCustomManual(CustomManual)
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub txtCM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCM.Validated
        Try
            ' Strings.Left returns the whole string when it is shorter, so the stored name is the
            ' trimmed text capped at 12 characters.
            CustomManual.Name = Strings.Left([Trim](txtCM.Text), 12)
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtCM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCM.KeyPress
        Try
            Dim lx As Integer
            lx = txtCM.Text.Length
            ' KeyPress fires before the typed character is inserted, so lx is the length before
            ' this key. Over 12 the text is cut back and the key is swallowed.
            If lx > 12 Then
                MessageBox.Show(I18n.GetString("CTLC_ACUSTOM_1360"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtCM.Text = Strings.Left([Trim](txtCM.Text), 12)
                e.Handled = True
            ElseIf lx = 12 And e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then
                txtCM.Text.Remove(lx - 1, 1)
            Else
                ' The name stored here lacks the key being pressed; Validated later stores the
                ' complete, trimmed value.
                CustomManual.Name = txtCM.Text
            End If
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            _hasSend = True
            RaiseEvent StartCustomManual(CustomManual)
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    Private _customManualRetrieve As CustomManual
    Private Sub btnRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetrieve.Click
        Try
            _hasSend = True
            Me.Cursor = Cursors.WaitCursor
            Dim comManagerActiveCommand As New CommAction()
            comManagerActiveCommand.SwitchToHomeScreen = False
            comManagerActiveCommand.Action = CommActionType_e.DeviceUpload
            comManagerActiveCommand.DevType = DeviceType_e.CustomManual
            _customManualRetrieve = New CustomManual()
            ' The copy gets the same controller and fresh event and result containers, so the
            ' upload fills it without touching the shown manual.
            _customManualRetrieve.Controller = CustomManual.Controller
            _customManualRetrieve.CustomManualEvents.Clear()
            _customManualRetrieve.RetrievedCustomManual = New structCustomManual()
            ' Cleared before the command runs; OnRetrievedCustomManualEvent goes ahead only if it
            ' is True when the command finishes.
            Controller.CustomManualRetrieved = False
            ' Assigning the WithEvents field here is what connects CommFinished to this control.
            _comMGR = CustomManual.Controller.Site.System.ComMgr
            ' Received and Revised both map to Revised and LocalZeroUsed stays as it is; any other
            ' status leaves the field unchanged.
            Select Case CustomManual.DataStatus
                Case DataStatus_e.LocalZeroUsed
                    m_customManualStatus = DataStatus_e.LocalZeroUsed
                Case DataStatus_e.Received
                    m_customManualStatus = DataStatus_e.Revised
                Case DataStatus_e.Revised
                    m_customManualStatus = DataStatus_e.Revised
            End Select
            Dim c0 As CustomManualEvent
            ' Every event is cloned in order, so the copy has the same count that the accept loop
            ' later relies on. The back reference still points to the original until
            ' UpdateClassFromRetrieve re-points it.
            For Each c0 In CustomManual.CustomManualEvents
                Dim newBlock As New CustomManualEvent()
                newBlock.StationDevice = c0.StationDevice
                newBlock.Runtime = c0.Runtime
                newBlock.LocalID = c0.LocalID
                newBlock.EventID = c0.EventID
                newBlock.CustomManual = CustomManual
                _customManualRetrieve.CustomManualEvents.Add(newBlock)
            Next
            _customManualRetrieve.LocalID = CustomManual.LocalID
            _customManualRetrieve.Name = CustomManual.Name
            _customManualRetrieve.ID = CustomManual.ID
            comManagerActiveCommand.DevRef = _customManualRetrieve
            CustomManual.Controller.Site.System.ComMgr.ActiveCommand = comManagerActiveCommand
            Dim caRes As CommActionResult_e = CustomManual.Controller.Site.System.ComMgr.ExecuteCommCommand()

        Catch exc As Exception
            _handler.HandleException(exc, True)
        Finally
        End Try
    End Sub

    Private Sub UpdateClassFromRetrieve(ByVal accController As ACCController, ByRef target As CustomManual, ByVal results As structCustomManual)
        Try
            Dim retrEvCount As Integer

            For Each ev As EventData In results.EventData

                If target IsNot Nothing Then
                    ' Event LocalIDs are 1-based, so LocalID 1 selects list item 0.
                    Dim customManualEvent0 As CustomManualEvent = target.CustomManualEvents.Item(ev.LocalID - 1)
                    If customManualEvent0 IsNot Nothing Then
                        customManualEvent0.CustomManual = target
                        retrEvCount += 1
                        ' Events are renumbered 1, 2, 3… in the order the upload returned them.
                        customManualEvent0.LocalID = retrEvCount
                        customManualEvent0.Runtime = ev.RunTime
                        If (ev.IsSSG) Then
                            ' SSG station numbers come after the first 512 stations; StationNo 515
                            ' gives SSG index 2.
                            Dim ssgIdx As Int16 = CType(ev.StationNo - 1 - 512, Int16)
                            customManualEvent0.StationDevice = accController.SSGList(ssgIdx)
                        ElseIf ev.IsDelay Then
                            customManualEvent0.StationDevice = Nothing
                        Else
                            ' Normal stations use StationNo - 1; StationNo 1 is StationList(0).
                            customManualEvent0.StationDevice = CType(accController.StationList(ev.StationNo - 1), IStationDevice)
                        End If
                    End If
                End If
            Next
            target.UseStationCycleAndSoak = results.UseCycleSoak
        Catch exc As Exception
            _handler.HandleException(exc, True)
        End Try
    End Sub

    Private Sub OnRetrievedCustomManualEvent()
        Try
            If InvokeRequired Then
                ' CommFinished may arrive on another thread; Invoke reruns this method on the UI
                ' thread before any form is shown.
                Me.Invoke(New UpdateDelegate(AddressOf OnRetrievedCustomManualEvent))
            Else
                ' Ignores commands other than an upload, and uploads the controller did not flag
                ' as retrieved.
                If _comMGR.ActiveCommand.Action <> CommActionType_e.DeviceUpload Then Return
                If Not Controller.CustomManualRetrieved Then Return
                frmCMs = New frmEditCustomManual
                UpdateClassFromRetrieve(Controller, _customManualRetrieve, _customManualRetrieve.RetrievedCustomManual)
                frmCMs.ForRetrieve = True
                frmCMs.CustomManual = _customManualRetrieve
                frmCMs.TopMost = True
                ' Modal and owned by this control, so acceptance is checked only after the user
                ' closes it.
                frmCMs.ShowDialog(Me)
                If frmCMs.RetrieveAccepted = True Then
                    ' Copies by index over the shown manual's event count. The events are
                    ' re-pointed to _customManual and marked Revised, so the host sees them as
                    ' changed.
                    For idx As Integer = 0 To Me.CustomManual.CustomManualEvents.Count - 1 Step 1
                        _customManual.CustomManualEvents.Item(idx) = frmCMs.CustomManual.CustomManualEvents.Item(idx)
                        _customManual.CustomManualEvents.Item(idx).CustomManual = _customManual
                        _customManual.CustomManualEvents.Item(idx).SetDataStatus(DataStatus_e.Revised)
                    Next idx
                    CustomManual.UseStationCycleAndSoak = frmCMs.CustomManual.UseStationCycleAndSoak
                    CustomManual.SetDataStatus(DataStatus_e.Revised)
                    ' The controller is also marked Revised, so the accepted upload counts as a
                    ' pending change for the whole controller.
                    CustomManual.Controller.DataStatus = DataStatus_e.Revised
                    Update_CM_UI()
                End If
                If frmCMs IsNot Nothing Then
                    frmCMs.Dispose()
                End If

            End If
        Catch exc As Exception
            _handler.HandleException(exc, True)
        End Try
    End Sub

    Private Sub UpdateStatus()
        Try
            If InvokeRequired Then
                ' Marshals to the UI thread, because cursor and form changes must run there.
                Me.Invoke(New DraraRen.GlobalUtility.ParameterlessDelegate(AddressOf UpdateStatus))
            Else
                If Not _comMGR Is Nothing Then
                    ' For other commands it returns before the flag is cleared and the cursor is
                    ' reset.
                    If (Not _comMGR.ActiveCommand.Action = CommActionType_e.DeviceUpload) Then Return
                    If _hasSend Then
                        OnRetrievedCustomManualEvent()
                    End If
                End If
                ' Cleared after each handled finish, so a later upload shows no review unless a
                ' button is clicked again.
                _hasSend = False
                Me.Cursor = Cursors.Default
            End If
        Catch exc As Exception
            _handler.HandleException(exc, True)
        End Try
    End Sub

    Private Sub _comMGR_CommFinished(ByVal obj As Object) Handles _comMGR.CommFinished
        Try
            ' Exceptions are caught here as well, so a failure in the update path does not escape
            ' back into the manager's event.
            UpdateStatus()
        Catch exc As Exception
            _handler.HandleException(exc, True)
        End Try
    End Sub

End Class
