' A dialog that asks for two day counts, ACC days off and rain-off days, and hands them back as a
' RainOffDays object when OK is pressed. Assigning CommandObject picks which input panels are
' visible and sets the form height, so it should be set before the dialog is shown. Each up-down
' control is guarded twice. Its ValueChanged handler warns the user and clamps the value to the
' nearest bound, and its Validating handler cancels leaving the control while the value is out of
' range. Unexpected exceptions go to the form's shared handler.
Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager

Public Class frmRainOffDays

    ''' <summary>
    ''' Stays Nothing unless a caller assigns it or OK is clicked; Cancel leaves it unchanged.
    ''' </summary>
    Private m_oResult As RainOffDays
    Private m_oCommandObject As ISystemDevice
    Private m_oExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmRainOffDays")

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property RainOffDays() As RainOffDays
        Get
            Return m_oResult
        End Get
        Set(ByVal Value As RainOffDays)
            m_oResult = Value
        End Set
    End Property

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The ACC value is passed first and the rain-off value second; CInt turns the Decimal
        ' control values into integers.
        RainOffDays = New RainOffDays(CInt(udACCDaysOff.Value), CInt(udRainOffDays.Value))
        Me.Close()
    End Sub
    Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Property CommandObject() As ISystemDevice
        Get
            Return m_oCommandObject
        End Get
        Set(ByVal Value As ISystemDevice)
            ' The setter re-runs ConfigureDisplay on every assignment, so the panels always match
            ' the latest device type.
            m_oCommandObject = Value
            ConfigureDisplay()
        End Set
    End Property

    Public Sub ConfigureDisplay()
        Try
            ' If CommandObject is Nothing, 208 is kept and the panels keep their designer
            ' visibility.
            Dim nHeight As Integer = 208

            If Not CommandObject Is Nothing Then
                ' The first matching TypeOf branch wins, so the order of these checks decides the
                ' layout for any object that matches more than one type. For example, SiteACC
                ' shows only the ACC panel at height 160, while IMMSSystem shows both panels at
                ' 208.
                If TypeOf CommandObject Is SiteACC Then
                    Me.pnlACC.Visible = True
                    Me.pnlSICI.Visible = False
                    nHeight = 160
                ElseIf TypeOf CommandObject Is SiteConventional Then
                    Me.pnlACC.Visible = False
                    Me.pnlSICI.Visible = True
                    nHeight = 160
                ElseIf TypeOf CommandObject Is ACCController Then
                    Me.pnlACC.Visible = True
                    Me.pnlSICI.Visible = False
                    nHeight = 160
                ElseIf TypeOf CommandObject Is BController Then
                    Me.pnlACC.Visible = False
                    Me.pnlSICI.Visible = True
                    nHeight = 160
                ElseIf TypeOf CommandObject Is IMMSSystem Then
                    Me.pnlACC.Visible = True
                    Me.pnlSICI.Visible = True
                    nHeight = 208
                Else
                    Me.pnlACC.Visible = True
                    Me.pnlSICI.Visible = True
                End If
            End If
            Me.Height = nHeight

        Catch ex As Exception
            m_oExceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    Private Sub udRainOffDays_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udRainOffDays.Validating
        Try
            Const nMaxValue As Integer = 7

            ' Rain-off days must stay within 1 to 7. Setting e.Cancel keeps focus on the control
            ' until the value is in range.
            If udRainOffDays.Value > nMaxValue Then
                e.Cancel = True
                Exit Sub
            End If

            Const nMinValue As Integer = 1
            If udRainOffDays.Value < nMinValue Then
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            m_oExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udRainOffDays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udRainOffDays.ValueChanged
        Try
            Dim nMaxValue As Integer = 7
            Dim nMinValue As Integer = 1

            'if greater than 7, set them to 7
            If udRainOffDays.Value > nMaxValue Then
                ' The same message and caption keys serve both controls; the minimum and maximum
                ' are filled into the message's placeholders.
                MessageBox.Show(String.Format(I18n.GetString("FRMA_INVALID_849"), nMinValue, nMaxValue), _
                                I18n.GetString("FRMA_RAINOFF_850"), _
                                MessageBoxButtons.OK)
                ' Assigning Value raises ValueChanged again, and that second pass finds the value
                ' in range. For example, 9 shows the message, is set to 7, and the re-entry does
                ' nothing.
                udRainOffDays.Value = nMaxValue
                ' Leaving here skips the lower-bound check, which cannot fail once the value is
                ' clamped to the maximum.
                Exit Sub
            End If

            If udRainOffDays.Value < nMinValue Then
                MessageBox.Show(String.Format(I18n.GetString("FRMA_INVALID_849"), nMinValue, nMaxValue), _
                                I18n.GetString("FRMA_RAINOFF_850"), _
                                MessageBoxButtons.OK)
                udRainOffDays.Value = nMinValue
            End If

        Catch ex As Exception

            m_oExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udACCDaysOff_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udACCDaysOff.Validating
        Try
            ' ACC days off are limited to 0 through 31, unlike the 1 to 7 range used for rain-off
            ' days.
            Const nMaxValue As Integer = 31

            If udACCDaysOff.Value > nMaxValue Then
                e.Cancel = True
                Exit Sub
            End If

            Const nMinValue As Integer = 0
            If udACCDaysOff.Value < nMinValue Then
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            m_oExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udACCDaysOff_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udACCDaysOff.ValueChanged
        Try
            Dim nMaxValue As Integer = 31
            Dim nMinValue As Integer = 0
            If udACCDaysOff.Value > nMaxValue Then
                MessageBox.Show(String.Format(I18n.GetString("FRMA_INVALID_849"), nMinValue, nMaxValue), _
                                I18n.GetString("FRMA_RAINOFF_850"), _
                                MessageBoxButtons.OK)
                ' Clamping re-raises this handler, which then returns without a message. For
                ' example, 40 becomes 31.
                udACCDaysOff.Value = nMaxValue
                Exit Sub
            End If

            If udACCDaysOff.Value < nMinValue Then
                MessageBox.Show(String.Format(I18n.GetString("FRMA_INVALID_849"), nMinValue, nMaxValue), _
                                I18n.GetString("FRMA_RAINOFF_850"), _
                                MessageBoxButtons.OK)
                udACCDaysOff.Value = nMinValue
            End If

        Catch ex As Exception

            m_oExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

 End Class
