' A WinForms user control for editing one program. Setting Program pushes the program into the
' child editors: start times, schedule and starts, and effective-time (ET) adjust. For an
' ACCProgram it also feeds the ACC-only editors: stack overlap, season adjust and station delay.
' Child-control changes come back out as this control's own events, and season-adjust or
' station-delay edits also rerun the controller's emulator. Methods that touch controls re-invoke
' themselves on the UI thread when called from another thread, and exceptions go to one shared
' handler instead of propagating.
Imports RenvaVio.ctlACCStackOverlapMode
Imports IMSCore.CoreFramework

Public Class ctlProgramSlot

#Region "Events I generate"
    Public Event SeasonAdjustChanged(ByVal sender As Object)
    Public Event SeasonAdjustModeChanged(ByVal sender As Object)
    Public Event RunProgram(ByVal prog As ProgramBase, ByVal pt As Point)
    Public Event ETModeChanged(ByVal sender As Object)
    Public Event StartTimesChanged(ByVal sender As Object)

#End Region

#Region "Constants"
    Private Const DefaultColumnCount As Integer = 20
#End Region


    ''' <summary>
    ''' Every Catch in this control reports through this one handler, tagged with the control's
    ''' name, so exceptions are handled here rather than reaching callers.
    ''' </summary>
    Private ControlExceptions As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlProgramSlot")

    Public Sub EnableDoubleBuffering()
        ' UserPaint and AllPaintingInWmPaint are required with DoubleBuffer for double buffering
        ' to take effect, and UpdateStyles applies the new styles at once; the constructor calls
        ' this.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        Me.UpdateStyles()
    End Sub

#Region "Program property"
    Private MyProgram As ProgramBase
    Private Delegate Sub ApplyPropertyChangeDelegate()

    ''' <summary>
    ''' Order matters. ShowOrHideEffectiveTimeAssignmentControl may first move pnlACCItems.
    ''' ShowOrHideACCSpecificControls runs last and can replace the season-adjust program set below
    ''' with Nothing for an ET program.
    ''' </summary>
    Private Sub ApplyPropertyChange()
        Try
            If Me.InvokeRequired Then
                Dim d As New ApplyPropertyChangeDelegate(AddressOf ApplyPropertyChange)
                ' Invoke blocks until the UI thread has run the same method, so the caller sees
                ' the controls updated when Program's setter returns.
                Me.Invoke(d)
            Else
                Try
                    ShowOrHideEffectiveTimeAssignmentControl()
                    Me.ctlProgramStartTimes.Program = MyProgram
                    Me.CtlProgramScheduleAndStarts1.Program = MyProgram
                    ' The ACC-only editors are assigned only for an ACCProgram; for other types
                    ' their panel is hidden by the call that follows.
                    If TypeOf MyProgram Is ACCProgram Then
                        Me.CtlACCStackOverlapMode1.Program = MyProgram
                        Me.CtlProgramSeasonAdj.Program = MyProgram
                        Me.CtlStationDelayInput1.Controller = MyProgram.Controller
                        Me.CtlStationDelayInput1.Program = MyProgram
                    End If

                    ShowOrHideACCSpecificControls()

                Catch ex As Exception
                    ControlExceptions.HandleException(ex, True)
                Finally
                End Try
            End If
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Public Property Program() As ProgramBase
        Get
            Return MyProgram
        End Get
        Set(ByVal Value As ProgramBase)
            ' Nothing is accepted: the child editors receive Nothing, and the ACC panel keeps
            ' whatever visibility it had before.
            MyProgram = Value

            ApplyPropertyChange()
        End Set
    End Property
#End Region

    Private Delegate Sub ReactToSeasonAdjustChangeDelegate()

    ''' <summary>
    ''' A season-adjust change only alters the computed starts, so the response is to rebuild the
    ''' start-time list.
    ''' </summary>
    Public Sub ReactToSeasonAdjustChange()
        Try
            If Me.InvokeRequired Then
                Dim d As New ReactToSeasonAdjustChangeDelegate(AddressOf ReactToSeasonAdjustChange)
                Me.Invoke(d)
            Else
                Me.UpdateProgramAndScheduleStarts()
            End If
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub UpdateProgramAndScheduleStartsDelegate()

    Public Sub UpdateProgramAndScheduleStarts()
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateProgramAndScheduleStartsDelegate(AddressOf UpdateProgramAndScheduleStarts)
                Me.Invoke(d)
            Else
                Me.ctlProgramStartTimes.Populate()
            End If
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub


#Region "ACC specific"
    Private Delegate Sub ShowOrHideACCSpecificControlsDelegate()
    Private Sub ShowOrHideACCSpecificControls()
        Try
            If Me.InvokeRequired Then
                Dim m As New ShowOrHideACCSpecificControlsDelegate(AddressOf ShowOrHideACCSpecificControls)
                Me.Invoke(m)
            Else
                Try


                    ' With no program, neither branch runs and pnlACCItems keeps its previous
                    ' visibility.
                    If Program Is Nothing = False Then

                        If TypeOf Program Is ACCProgram Then
                            pnlACCItems.Visible = True

                            ' An ET program only counts as ET here if the ET feature is enabled.
                            ' In that case the season-adjust editor is detached and lblNonET is
                            ' brought in front of it in light gray.
                            If Program.IsETProgram AndAlso GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True Then
                                Me.CtlProgramSeasonAdj.lblNonET.Visible = True
                                Me.CtlProgramSeasonAdj.lblNonET.BringToFront()
                                Me.CtlProgramSeasonAdj.lblNonET.BackColor = Color.LightGray
                                Me.CtlProgramSeasonAdj.Program = Nothing
                            Else
                                Me.CtlProgramSeasonAdj.lblNonET.Visible = False
                                Me.CtlProgramSeasonAdj.lblUseGlobal.BackColor = Color.White

                                ' In every other ACC case the label is hidden and the editor is
                                ' bound to the program as an ACCProgram.
                                Me.CtlProgramSeasonAdj.Program = CType(Program, ACCProgram)
                            End If
                        Else
                            pnlACCItems.Visible = False
                        End If

                    End If
                Catch ex As Exception
                    ControlExceptions.HandleException(ex, True)
                Finally
                End Try
            End If
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        Finally
        End Try

    End Sub
#End Region

    Private Sub ShowOrHideEffectiveTimeAssignmentControl()
        Try

            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled Then
                Me.CtlETAdjust1.Visible = True
                Me.CtlETAdjust1.Program = MyProgram
            Else
                Me.CtlETAdjust1.Visible = False
                ' With ET disabled, the panel is moved up into the gap left by the hidden ET
                ' control. For example, start times at Top 10 with Height 200 put the panel at Top
                ' 210. When ET is enabled, the panel is not moved here.
                Me.pnlACCItems.Top = Me.ctlProgramStartTimes.Top + Me.ctlProgramStartTimes.Height
            End If


        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        Try
            ' The event is attached through the ProgramBase type, so a refresh from any program
            ' reaches this control, possibly from another thread; DoRefreshGui marshals for that
            ' reason.
            AddHandler ProgramBase.RefreshGui, AddressOf DoRefreshGui
            AddHandler Me.CtlProgramSeasonAdj.SeasonAdjustChanged, AddressOf CWE_SeasonAdjustChanged
            AddHandler Me.CtlProgramSeasonAdj.ModeChange, AddressOf CWE_SeasonAdjustModeChanged
            AddHandler Me.CtlStationDelayInput1.ValueChanged, AddressOf CtlStationDelayInput1_ValueChanged
            Me.EnableDoubleBuffering()

        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        Finally
        End Try
    End Sub

    Private Sub ctlProgramStartTimes_UpdateUsedStarts(ByVal sender As Object, ByVal program As ProgramBase) Handles ctlProgramStartTimes.UpdateUsedStarts
        Try
            ' When the start-time list reports a change in used starts, the schedule control
            ' recomputes its starts; it is passed Nothing rather than the reporting program.
            Me.CtlProgramScheduleAndStarts1.UpdateStarts(Nothing)
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CWE_SeasonAdjustChanged(ByVal sender As Object)
        Try
            RaiseEvent SeasonAdjustChanged(sender)
            ' Listeners are told first, then the emulator is rerun. A missing Program throws here,
            ' and the handler catches it.
            Program.Controller.RunEmulator(True)
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CWE_SeasonAdjustModeChanged(ByVal sender As Object)
        Try
            RaiseEvent SeasonAdjustModeChanged(sender)
            Program.Controller.RunEmulator(True)
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlProgramScheduleAndStarts1_StartTimesChanged(ByVal sender As Object) Handles CtlProgramScheduleAndStarts1.StartTimesChanged
        ' This handler has no Try, so an exception from Populate is not routed to the control's
        ' handler.
        Me.ctlProgramStartTimes.Populate()
    End Sub

    Private Sub CtlStationDelayInput1_ValueChanged()
        If (Program Is Nothing = False) AndAlso (TypeOf Program Is ACCProgram) Then
            ' The TimeSpan is stored as whole seconds; CInt rounds, so 1 min 30.4 s becomes 90.
            ' The change is ignored for a missing or non-ACC program.
            CType(Program, ACCProgram).StationDelay = CInt(CtlStationDelayInput1.Value.TotalSeconds())
            Program.Controller.RunEmulator(True)
        End If
    End Sub
#Region "Right-Click Menu Option"

    Private Sub CtlProgramScheduleAndStarts1_RunProgram(ByVal prog As IMSCore.CoreFramework.ProgramBase, ByVal pt As System.Drawing.Point) Handles CtlProgramScheduleAndStarts1.RunProgram
        Try
            ' The schedule control's right-click request is passed on unchanged, with the same
            ' program and point.
            RaiseEvent RunProgram(prog, pt)
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)

        End Try

    End Sub

#End Region

    Private Delegate Sub DoRefreshGuiDelegate()

    Private Sub DoRefreshGui()
        Try
            If Me.InvokeRequired Then
                Dim m As New DoRefreshGuiDelegate(AddressOf DoRefreshGui)
                Me.Invoke(m)
            Else

                If Program Is Nothing Then Exit Sub

                If TypeOf Program Is ACCProgram Then
                    ' Re-assigning the same program makes the stack-overlap editor pick up values
                    ' changed elsewhere; non-ACC programs need no refresh here.
                    Me.CtlACCStackOverlapMode1.Program = CType(Program, ACCProgram)
                End If
            End If
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        Finally
        End Try
    End Sub

    Private Sub CtlETAdjust1_ETModeChanged(ByVal sender As Object) Handles CtlETAdjust1.ETModeChanged
        Try
            ' Visibility is recomputed first, since the season-adjust binding depends on
            ' IsETProgram. Then listeners are notified, and the schedule control is re-bound so it
            ' reflects the new mode.
            Me.ShowOrHideACCSpecificControls()
            RaiseEvent ETModeChanged(Me)
            Me.CtlProgramScheduleAndStarts1.Program = Me.MyProgram
        Catch ex As Exception
            ControlExceptions.HandleException(ex, True)
        End Try
    End Sub

End Class
