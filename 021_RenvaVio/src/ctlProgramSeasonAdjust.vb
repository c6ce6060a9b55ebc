' Shows and edits one program's season adjustment inside a control capped at 20 pixels high. When
' the program follows the global setting, the control shows a centered label. Otherwise it shows a
' whole-number spinner with a button that returns to the global setting. Assigning Program pushes
' the program's mode and value into the child controls while write-back is suppressed, and
' UpdateSeasonAdjustMode lays out the children each mode needs. User edits flow back through
' ValueChanged and Leave, mode clicks raise ModeChange, and every handler routes exceptions to one
' shared handler.
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Public Class ctlProgramSeasonAdjust

    Private _pgm As ACCProgram
    Public Event ModeChange(ByVal sender As Object)
    Public Event SeasonAdjustChanged(ByVal sender As Object)

    ''' <summary>
    ''' Set when the user presses a key or a mouse button in the spinner. ValueChanged writes to the
    ''' program only once this is set, so values placed in the spinner before any user input are not
    ''' written back.
    ''' </summary>
    Private _bMouseDown As Boolean
    ''' <summary>
    ''' True only while the Program setter loads values into the spinner, so the ValueChanged this
    ''' causes neither copies them back into the program nor raises SeasonAdjustChanged.
    ''' </summary>
    Private _bIgnoreProgramPropertyChanged As Boolean
    Private objExeptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlProgramSeasonAdjust")


    Private Sub ctlProgramSeasonAdjust_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            OnControlResize()
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only aligns the labels, so the spinner's range and double buffering stay as the designer
    ''' sets them, unlike the constructor that takes a program.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        lblUseGlobal.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
        lblUseGlobal.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
        lblNonET.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
        lblNonET.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle


    End Sub
    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
           ControlStyles.UserPaint Or _
           ControlStyles.AllPaintingInWmPaint, _
           True)

        Me.UpdateStyles()
    End Sub
    ''' <summary>
    ''' The range is set before Program is assigned, so the loaded value is clamped to 0 to 300.
    ''' </summary>
    Public Sub New(ByVal pgm As ACCProgram)
        MyBase.New()
        Try
            EnableDoubleBuffering()
            'This call is required by the Windows Form Designer.
            InitializeComponent()



            'Add any initialization after the InitializeComponent() call.
            ' Whole percentages from 0 to 300.
            udProgramSeasonAdjust.Minimum = 0
            udProgramSeasonAdjust.Maximum = 300
            udProgramSeasonAdjust.Increment = 1
            udProgramSeasonAdjust.DecimalPlaces = 0
            Program = pgm
            lblUseGlobal.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            lblUseGlobal.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle


        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)

        End Try


    End Sub
    ''' <summary>
    ''' Changes the program's mode only when it differs, but lays out the children again either way.
    ''' Does nothing when no program is assigned.
    ''' </summary>
    Public Sub SetSeasonAdjustMode(ByVal seaMode As IMMSEnums.ACCSeasonAdjustMode)
        If Not Program Is Nothing Then
            If Program.SeasonAdjustMode <> seaMode Then
                Program.SeasonAdjustMode = seaMode
            End If
            UpdateSeasonAdjustMode(seaMode)

        End If
    End Sub
    Public Sub SetSeasonAdjust(ByVal seaAdj As Integer)
        Try

            If Not Program Is Nothing Then
                ' Clamps to the spinner limits: with the 0 to 300 range, 350 shows as 300 and -5
                ' as 0. The clamped value reaches the program only through ValueChanged.
                If seaAdj < udProgramSeasonAdjust.Minimum Then
                    udProgramSeasonAdjust.Value = udProgramSeasonAdjust.Minimum
                ElseIf seaAdj > udProgramSeasonAdjust.Maximum Then
                    udProgramSeasonAdjust.Value = udProgramSeasonAdjust.Maximum
                Else
                    udProgramSeasonAdjust.Value = seaAdj
                End If

            End If
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)


        Finally


        End Try
    End Sub


    Public Property Program() As ACCProgram
        Get
            Return _pgm
        End Get
        Set(ByVal Value As ACCProgram)
            _pgm = Value
            ' The flag is raised before loading and cleared afterwards, even when loading throws,
            ' because the exception is caught inside.
            _bIgnoreProgramPropertyChanged = True

            If Not Value Is Nothing Then
                Try
                    Me.SetSeasonAdjustMode(_pgm.SeasonAdjustMode)
                    Me.SetSeasonAdjust(_pgm.SeasonAdjust)
                Catch ex As Exception
                    objExeptionHandler.HandleException(ex, True)


                End Try
            End If
            _bIgnoreProgramPropertyChanged = False
        End Set
    End Property
    Private Sub OnControlResize()
        Try
            If Not Program Is Nothing Then

                UpdateSeasonAdjustMode(Program.SeasonAdjustMode)

            Else
                UpdateSeasonAdjustMode(IMMSEnums.ACCSeasonAdjustMode.UseGlobal)
            End If
            ' Lowering the height raises Resize again. A resize to 30 lays out at 30, sets the
            ' height to 20, then lays out once more at 20, where the cap no longer applies.
            If Me.Height > 20 Then
                Me.Height = 20
            End If
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)

        End Try

    End Sub

    Private Sub UpdateSeasonAdjustMode(ByVal seaMode As IMMSEnums.ACCSeasonAdjustMode)
        ' Global mode shows only the label, filling the control with localized text. Clicking the
        ' label switches to local mode.
        If seaMode = IMMSEnums.ACCSeasonAdjustMode.UseGlobal Then
            udProgramSeasonAdjust.Visible = False
            btnUseGlobalValue.Visible = False
            lblUseGlobal.Visible = True
            lblUseGlobal.Location = New Point(0, 0)
            lblUseGlobal.Size = New Size(Me.Width, Me.Height)
            lblUseGlobal.Text = GenericCommManager.I18n.GetString("CTLP_GLOBAL_1597")
        ElseIf seaMode = IMMSEnums.ACCSeasonAdjustMode.UseLocalValue Then
            udProgramSeasonAdjust.Visible = True
            btnUseGlobalValue.Visible = True
            udProgramSeasonAdjust.Location = New Point(0, 0)
            udProgramSeasonAdjust.Size = New Size(Me.Width, Me.Height)
            udProgramSeasonAdjust.SendToBack()
            btnUseGlobalValue.Location = New Point(Me.Width - 20, 0)
            btnUseGlobalValue.BringToFront()
            lblUseGlobal.Visible = False
            udProgramSeasonAdjust.BackColor = Color.Yellow
        End If

        ' Resized in every mode, including modes that change nothing else.
        lblNonET.Size = New Size(Me.Width, Me.Height)

    End Sub

    Private Sub udProgramSeasonAdjust_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles udProgramSeasonAdjust.Enter
        Try
            ' On focus the spinner shrinks by the button's width and the button moves to its right
            ' edge. With width 100 and a 20-wide button, the spinner spans 0 to 80 and the button
            ' starts at 80.
            udProgramSeasonAdjust.Size = New Size(Me.Width - btnUseGlobalValue.Width, Me.Height)
            btnUseGlobalValue.BringToFront()
            btnUseGlobalValue.Visible = True
            btnUseGlobalValue.Location = New Point(udProgramSeasonAdjust.Width, 0)
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udProgramSeasonAdjust_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles udProgramSeasonAdjust.KeyPress
        _bMouseDown = True
    End Sub

    Private Sub udProgramSeasonAdjust_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles udProgramSeasonAdjust.MouseDown
        _bMouseDown = True
    End Sub

    Private Sub udProgramSeasonAdjust_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udProgramSeasonAdjust.ValueChanged
        Try
            If Not Program Is Nothing Then
                If _bMouseDown AndAlso Not _bIgnoreProgramPropertyChanged Then

                    ' The program is written, and SeasonAdjustChanged raised, only when the value
                    ' actually differs from the program's.
                    If Program.SeasonAdjust <> udProgramSeasonAdjust.Value Then

                        Program.SeasonAdjust = CInt(udProgramSeasonAdjust.Value)
                        RaiseEvent SeasonAdjustChanged(Me)
                    End If

                End If


            End If

        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub ctlProgramSeasonAdjust_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        Try

            If Not Program Is Nothing Then

                udProgramSeasonAdjust.ToString()
                ' On leaving the control, the spinner value is copied into the program without
                ' checking the flags and without raising SeasonAdjustChanged. The spinner then
                ' returns to full width after the narrowing done on Enter.
                Program.SeasonAdjust = CInt(udProgramSeasonAdjust.Value)
                udProgramSeasonAdjust.Size = New Size(Me.Width, Me.Height)

            End If

        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub lblUseGlobal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUseGlobal.Click
        Try
            Me.SetSeasonAdjustMode(IMMSEnums.ACCSeasonAdjustMode.UseLocalValue)
            ' Narrows the spinner for the button, because UpdateSeasonAdjustMode sized it to the
            ' full width.
            udProgramSeasonAdjust.Size = New Size(Me.Width - btnUseGlobalValue.Width, Me.Height)

            ' Raised after the program's mode is set, so listeners read the new mode.
            RaiseEvent ModeChange(Me) '19June2006
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub btnUseGlobalValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUseGlobalValue.Click
        Try
            ' Switching back hides the spinner and button and shows the global label again.
            Me.SetSeasonAdjustMode(IMMSEnums.ACCSeasonAdjustMode.UseGlobal)
            RaiseEvent ModeChange(Me) '1June 2006
        Catch ex As Exception
            objExeptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
