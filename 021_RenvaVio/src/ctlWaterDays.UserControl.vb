Public Class ctlWaterDays

#Region "Generated Trace Handler"
    Private trace As New L337Toolkit.UnexpectedExceptionHandler("ctlWaterDays")
#End Region

    Private mcolActiveColor As System.Drawing.Color = System.Drawing.Color.LightGreen
    Private mcolInactiveColor As System.Drawing.Color = System.Drawing.SystemColors.Control
    Private marrDays As ArrayList
    Private _program As IMSCore.CoreFramework.ProgramBase
    Private strNextWaterDate As String
    Public Event SetNextWaterDate(ByVal strDate As String)

    ''' <summary>
    ''' Order must match the schedule's dayOfWeek indexes: 0 is Sunday through 6 is Saturday, since
    ''' SetDays colors marrDays.Item(n) from dayOfWeek(n).
    ''' </summary>
    Private Sub InitArrray()

        Try

            marrDays = New ArrayList

            marrDays.Add(lblSunday)
            marrDays.Add(lblMonday)
            marrDays.Add(lblTuesday)
            marrDays.Add(lblWednesday)
            marrDays.Add(lblThursday)
            marrDays.Add(lblFriday)
            marrDays.Add(lblSaturday)

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try

    End Sub

    ''' <summary>
    ''' Only Normal mode shows the day panel; other modes leave it to the two methods below.
    ''' </summary>
    Private Sub SetDays()

        'sets the days of a weekly schedule
        Try
            If _program Is Nothing Then
                Exit Sub
            End If


            If _program.ProgramSchedule.SchedMode <> IMSCore.IMMSEnums.ScheduleMode.Normal Then
                Exit Sub
            End If

            lblWaterType.Visible = False
            panDays.Visible = True

            Dim n As Integer
            ' dayOfWeek must not go past index 6; a higher index has no label and throws into the
            ' handler.
            For n = 0 To _program.ProgramSchedule.dayOfWeek.GetUpperBound(0)
                If _program.ProgramSchedule.dayOfWeek(n) Then
                    ' Items come back as Object, so BackColor is resolved late bound.
                    marrDays.Item(n).BackColor = mcolActiveColor
                Else
                    marrDays.Item(n).BackColor = mcolInactiveColor
                End If
            Next

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try

    End Sub

    ''' <summary>
    ''' Only Odd and Even modes are handled here; each mode method exits for the others, so one of
    ''' them sets the display.
    ''' </summary>
    Private Sub SetIntervalText()

        'since this schedule isn't quite supported, a label just states the schedule mode

        Try

            If _program Is Nothing Then Exit Sub

            If (_program.ProgramSchedule.SchedMode <> IMSCore.IMMSEnums.ScheduleMode.Even) And _
             (_program.ProgramSchedule.SchedMode <> IMSCore.IMMSEnums.ScheduleMode.Odd) Then

                Exit Sub

            End If

            'show the schedule mode text instead of the days
            panDays.Visible = False

            If _program.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Odd Then
                lblWaterType.Text = GenericCommManager.I18n.GetString("FORM_ODD_75")

            ElseIf _program.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Even Then
                lblWaterType.Text = GenericCommManager.I18n.GetString("FORM_EVEN_74")

            End If

            lblWaterType.Dock = DockStyle.Fill

            lblWaterType.Visible = True

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try

    End Sub

    Private Sub SetWaterInterval()

        Try

            If _program Is Nothing Then Exit Sub

            If _program.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.WaterInterval Then

                'show the interval text instead of the days
                panDays.Visible = False
                lblWaterType.Dock = DockStyle.Fill

                lblWaterType.Text = String.Format(GenericCommManager.I18n.GetString("CTLW_INT_2150"), _program.ProgramSchedule.IntervalLength)

                lblWaterType.Visible = True

            End If

            'now set the next water date
            strNextWaterDate = _program.NextWaterDate("1/1/1900")

            RaiseEvent SetNextWaterDate(strNextWaterDate)

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try


    End Sub

    Public Property Program() As IMSCore.CoreFramework.ProgramBase
        Get
            Return _program
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ProgramBase)

            _program = Value

            Try

                'modify the state of the control based on the program
                'set the days of the week
                'set the text for the interval water programs
                Me.SuspendLayout()

                AutoSizeWaterDaysPanel()

                ' SetDays, SetIntervalText and SetWaterInterval handle separate modes, so their
                ' order does not change the result.
                SetDays()
                SetIntervalText()
                SetWaterInterval()

                Me.ResumeLayout()

            Catch exc As Exception
                trace.HandleException(exc, True)
            End Try

        End Set
    End Property


    Public Sub New()

        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        Try

            ' Must run after InitializeComponent, which creates the day labels.
            InitArrray()

            'for each of the labels, set the on-click event
            Dim lblClick As Label
            ' A click on a child label does not raise the control's own Click, so each label is
            ' wired to opensched as well.
            For Each lblClick In marrDays
                AddHandler lblClick.Click, AddressOf opensched
            Next

            AddHandler Click, AddressOf opensched
            lblWaterType.BorderStyle = BorderStyle.None
            AddHandler lblWaterType.Click, AddressOf opensched

        Catch
        End Try

    End Sub

    Private Sub opensched(ByVal sender As Object, _
     ByVal e As System.EventArgs)

        Try

            Using frm As New frmWaterdaySchedule
                frm.ShowDialog(_program)
            End Using

            'reset the display
            SetDays()
            SetIntervalText()
            SetWaterInterval()

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try

    End Sub

    Private Sub AutoSizeWaterDaysPanel()

        Try

            Dim intTop As Integer
            Dim intLeft As Integer

            'auto center the water days panel in the control
            intTop = CInt(Me.Height / 2 - panDays.Height / 2)
            intLeft = CInt(Me.Width / 2 - panDays.Width / 2)

            If panDays.Visible Then
                panDays.Location = New Point(intLeft, intTop)
            Else
                'if the panel days isn't visible then 
                'resize the label so that it takes up the entire control

                lblWaterType.Dock = DockStyle.Fill
                lblWaterType.Visible = True
            End If

        Catch

            'no big deal if things go wrong here...just whatever happens, 
            'default to it works in design-time

        End Try


    End Sub

    ''' <summary>
    ''' Re-centers the day panel whenever the control is resized.
    ''' </summary>
    Private Sub ctlWaterDays_Resize(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Resize

        Try

            AutoSizeWaterDaysPanel()

        Catch exc As Exception

            trace.HandleException(exc, True)

        End Try

    End Sub

End Class
