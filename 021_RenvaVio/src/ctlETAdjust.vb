' A two-state control shows whether the bound program runs in ET mode, with lblYes for ET on and
' lblNo for ET off. The user switches modes by clicking the visible label. Turning ET off detaches
' the program's stations and SSGs, and turning it on zeroes the program's positive runtime
' durations; each asks for confirmation first when anything would change. Both switches end by
' raising ETModeChanged so the host can react. Every exception is passed to unexpectedException
' instead of propagating.
Option Compare Text

Imports IMSCore.CoreFramework
Imports IMSCore.DataObjects
Imports IMSCore.IMMSEnums

Public Class ctlETAdjust

    Private unexpectedException As New L337Toolkit.UnexpectedExceptionHandler("ctlETAdjust")

    ''' <summary>
    ''' This stays Nothing until Program is set, and both click handlers exit early while it is
    ''' Nothing.
    ''' </summary>
    Private iProgram As ProgramBase

    Public Event ETModeChanged(ByVal sender As Object)

    Public Property Program() As ProgramBase
        Get
            Return iProgram
        End Get
        Set(ByVal value As ProgramBase)
            iProgram = value
            ' Only the labels are synchronized here, and IsETProgram itself is not changed.
            ' Assigning Nothing leaves the labels showing the previous program's state.
            If Not value Is Nothing Then Me.SetETFlag(iProgram.IsETProgram)
        End Set
    End Property

    Private Delegate Sub _SetETFlag(ByVal isET As Boolean)

    Private Sub SetETFlag(ByVal isET As Boolean)
        Try
            ' When called off the UI thread, the call re-enters itself through Invoke, so the
            ' label properties are only touched on the control's own thread.
            If Me.InvokeRequired Then
                Me.Invoke(New _SetETFlag(AddressOf SetETFlag), isET)
            Else
                If isET Then
                    lblYes.Visible = True
                    lblYes.BackColor = Color.LightGreen
                    lblNo.Visible = False
                Else
                    lblNo.Visible = True
                    lblYes.Visible = False
                End If
            End If
        Catch ex As Exception
            unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblYes.Click
        Try
            If iProgram Is Nothing Then Exit Sub

            ' Stations and SSGs count when their ProgramIndex equals this program's, meaning they
            ' would be detached by SetETOff.
            Dim stationCount As Integer, ssgCount As Integer
            For Each stn As Station In iProgram.Controller.StationList
                If stn.ProgramIndex = iProgram.ProgramIndex Then stationCount += 1
            Next
            ' SSGs are counted only for ACC and ACCDecoder controllers, which are cast to
            ' ACCController; other types keep ssgCount at 0.
            Select Case iProgram.Controller.ControllerType
                Case ControllerType_e.ACC, ControllerType_e.ACCDecoder
                    For Each ssgItem As SSG In CType(iProgram.Controller, ACCController).SSGList
                        If ssgItem.ProgramIndex = iProgram.ProgramIndex Then ssgCount += 1
                    Next
            End Select

            ' The prompt appears only when something would be detached. For example, 2 stations
            ' and 0 SSGs give 2, so the dialog shows, and any answer other than Yes leaves
            ' everything unchanged.
            If stationCount + ssgCount > 0 Then
                If MessageBox.Show(GenericCommManager.I18n.GetString("CTLE_ALLETST_1364"), GenericCommManager.I18n.GetString("CTLE_ETSTATI_1365"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If
            Me.SetETOff()
        Catch ex As Exception
            unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetETOff()
        Try
            ' iProgram.ProgramIndex itself is never modified, so the comparisons below keep
            ' matching the same items while they are reset to index 0.
            Me.iProgram.IsETProgram = False
            lblNo.Visible = True
            lblNo.BringToFront()
            For Each stn As Station In iProgram.Controller.StationList
                If stn.ProgramIndex = iProgram.ProgramIndex Then stn.ProgramIndex = 0
            Next
            Select Case iProgram.Controller.ControllerType
                Case ControllerType_e.ACC, ControllerType_e.ACCDecoder
                    For Each ssgItem As SSG In CType(iProgram.Controller, ACCController).SSGList
                        If ssgItem.ProgramIndex = iProgram.ProgramIndex Then ssgItem.ProgramIndex = 0
                    Next
            End Select
            RaiseEvent ETModeChanged(Me)
        Catch ex As Exception
            unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetETOn(ByVal stationCount As Integer, ByVal ssgCount As Integer)
        Try
            Me.iProgram.IsETProgram = True
            lblYes.Visible = True
            lblYes.BringToFront()
            lblYes.BackColor = Color.LightGreen

            ' The counts act only as flags here: runtimes are zeroed only if the click handler
            ' found at least one positive duration in that list.
            If stationCount > 0 Then
                For Each runtime As RuntimeBase In iProgram.Runtimes
                    If runtime.Duration > 0 Then runtime.Duration = 0
                Next
            End If
            ' The TypeOf test guards the cast, because RuntimesSSGs exists only on ACCProgram.
            If ssgCount > 0 AndAlso TypeOf iProgram Is IMSCore.CoreFramework.ACCProgram Then
                For Each runtime As RuntimeBase In CType(iProgram, IMSCore.CoreFramework.ACCProgram).RuntimesSSGs
                    If runtime.Duration > 0 Then runtime.Duration = 0
                Next
            End If
            RaiseEvent ETModeChanged(Me)
        Catch ex As Exception
            unexpectedException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNo.Click
        Try
            If iProgram Is Nothing Then Exit Sub
            ' A zero ETSourceID blocks enabling ET with a warning, and nothing is changed.
            If iProgram.Controller.ETSourceID = 0 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLE_NOETCON_1368"), GenericCommManager.I18n.GetString("CTLE_ETCONNE_1369"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim stationCount As Integer, ssgCount As Integer
            ' These counts are the runtimes SetETOn will zero. For example, durations 5, 0 and 3
            ' give stationCount 2.
            For Each stn As RuntimeBase In iProgram.Runtimes
                If stn.Duration > 0 Then stationCount += 1
            Next
            If TypeOf iProgram Is IMSCore.CoreFramework.ACCProgram Then
                For Each stn As RuntimeBase In CType(iProgram, IMSCore.CoreFramework.ACCProgram).RuntimesSSGs
                    If stn.Duration > 0 Then ssgCount += 1
                Next
            End If

            If stationCount + ssgCount > 0 Then
                If MessageBox.Show(GenericCommManager.I18n.GetString("CTLE_ALLRUNT_1366"), GenericCommManager.I18n.GetString("CTLE_ETSTATI_1367"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If
            Me.SetETOn(stationCount, ssgCount)
        Catch ex As Exception
            unexpectedException.HandleException(ex, True)
        End Try
    End Sub

End Class
