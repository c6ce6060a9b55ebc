' A user control that shows a program's stack-or-overlap setting and lets the user toggle it.
' Assigning Program, or the program raising its RefreshGui event, runs RefreshGui. RefreshGui
' chooses the label text, font style, background and enabled state from the controller mode, the
' program index and the smartstack mode. The panel's Paint handler draws short bars whose
' placement shows the current setting. A double-click flips the setting, repaints, raises
' StackOverlapSettingChanged and then runs the controller emulator.
Option Compare Text
Imports System.Windows.Forms
Imports System.ComponentModel
Imports ControllerEmulation
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports L337Toolkit

Public Class ctlACCStackOverlapMode

    ''' <summary>
    ''' Declared WithEvents so that _program_RefreshGui follows whichever program is currently
    ''' assigned. Reassigning the field moves the handler to the new object.
    ''' </summary>
    Private WithEvents _program As ACCProgram
    ''' <summary>
    ''' All three pens are 3 pixels wide: green for the stack bar, red for the upper bar and grey
    ''' for the bars drawn when no program is set.
    ''' </summary>
    Private stackVertPen As New System.Drawing.Pen(Color.Green, 3.0!)
    Private overVertPen As New System.Drawing.Pen(Color.Red, 3.0!)
    Private inactivePen As New System.Drawing.Pen(Color.DarkGray, 3.0!)
    Private Const stackHorzLineHeight As Integer = 3
    Private Const horzWidth As Integer = 25
    Private _maximumHeight As Integer = 40
    ''' <summary>
    ''' Every handler in this control reports caught exceptions through this object, which is tagged
    ''' with the control's name.
    ''' </summary>
    Private m_Handler As L337Toolkit.UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlACCStackOverlapMode")
    Private _labelFont As System.Drawing.Font

#Region "Events"
    ''' <summary>
    ''' Raised only after a double-click has already written the new setting to the program, and
    ''' before the emulator is run.
    ''' </summary>
    Public Event StackOverlapSettingChanged(pgm As ACCProgram, newSetting As ProgramStackOverlapSetting)
#End Region

    ''' <summary>
    ''' Lets RefreshGui re-invoke itself on the UI thread.
    ''' </summary>
    Private Delegate Sub RefreshGuiDelegate()

    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
         ControlStyles.UserPaint Or _
         ControlStyles.AllPaintingInWmPaint, _
         True)

        Me.UpdateStyles()
    End Sub

    Public Sub New()
        MyBase.New()

        Me.EnableDoubleBuffering()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Only the parameterless constructor sets this tooltip.
        Me.StackOverlapToolTip.SetToolTip(Me.panStackOverlap, I18n.GetString("CTLA_DOUBLEC_1239"))
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(pgm As ACCProgram)
        MyBase.New()
        Me.EnableDoubleBuffering()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Assigned through the property after InitializeComponent, because the setter calls
        ' RefreshGui, which needs the label to exist.
        Program = pgm
    End Sub

#Region "Methods and Properties"

    Public Property MaximumHeight() As Integer
        Get
            Return _maximumHeight
        End Get
        Set(ByVal Value As Integer)
            _maximumHeight = Value
        End Set
    End Property

    Public Property Program() As ACCProgram
        Get
            Return _program
        End Get
        Set(ByVal Value As ACCProgram)
            _program = Value
            ' Refreshes at once, so the label and enabled state match the new program straight
            ' away.
            RefreshGui()

        End Set



    End Property

    ''' <summary>
    ''' When no program is set, or the mode is not Dwell, MMU or TS2Type2, bEnable stays False and
    ''' the Finally block disables the control. A disabled control receives no double-clicks, so it
    ''' cannot be toggled.
    ''' </summary>
    Private Sub RefreshGui()
        Dim bEnable As Boolean

        Try
            If Not _program Is Nothing Then
                ' When called from another thread, the call re-enters on the UI thread. The
                ' background call then skips both the Refresh and the Enabled assignment, because
                ' InvokeRequired is still true there.
                If Me.InvokeRequired = True Then
                    Me.Invoke(New RefreshGuiDelegate(AddressOf RefreshGui))
                Else
                    Dim oCurrentMode As ControllerMode_e = _program.Controller.ControllerMode
                    Select Case oCurrentMode
                        Case ControllerMode_e.Dwell
                            bEnable = True
                            SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                            ' A setting that is neither Overlap nor Stack leaves the label text as
                            ' it was, but the control is still enabled.
                            Select Case _program.ProgramStackOverlapSetting
                                Case ProgramStackOverlapSetting.Overlap
                                    lblStackOverlapMode.Text = I18n.GetString("FORM_OVERLAP_73")
                                    Me.lblStackOverlapMode.BackColor = Color.White
                                Case ProgramStackOverlapSetting.Stack
                                    lblStackOverlapMode.Text = I18n.GetString("CTLA_STACK_1240")
                                    Me.lblStackOverlapMode.BackColor = Color.White
                                Case Else
                            End Select
                        Case ControllerMode_e.MMU, _
                             ControllerMode_e.TS2Type2

                            'MMU/TS2 is only allowed in preempts 1-6
                            If _program.ProgramIndex < 6 Then
                                bEnable = False
                                lblStackOverlapMode.Text = I18n.GetString("SYNC_SMARTST_674")
                                SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_ITALIC"))
                                lblStackOverlapMode.BackColor = System.Drawing.SystemColors.ControlLight
                            Else
                                If oCurrentMode = ControllerMode_e.MMU Then
                                    Select Case _program.ProgramStackOverlapSetting
                                        Case ProgramStackOverlapSetting.Overlap
                                            SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                            lblStackOverlapMode.Text = I18n.GetString("FORM_OVERLAP_73")
                                            Me.lblStackOverlapMode.BackColor = Color.White
                                        Case ProgramStackOverlapSetting.Stack
                                            lblStackOverlapMode.Text = I18n.GetString("SYNC_SMARTST_674")
                                            SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_ITALIC"))
                                            Me.lblStackOverlapMode.BackColor = Color.White
                                    End Select
                                    bEnable = True
                                ElseIf _program.Controller.SmartstackSSGMode = ACCSmartstackSSGMode_e.AllStack Then
                                    Select Case _program.ProgramStackOverlapSetting
                                        Case ProgramStackOverlapSetting.Overlap
                                            SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                                            lblStackOverlapMode.Text = I18n.GetString("FORM_OVERLAP_73")
                                            Me.lblStackOverlapMode.BackColor = Color.White
                                        Case ProgramStackOverlapSetting.Stack
                                            lblStackOverlapMode.Text = I18n.GetString("SYNC_SMARTST_674")
                                            SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_ITALIC"))
                                            Me.lblStackOverlapMode.BackColor = Color.White
                                    End Select
                                    bEnable = True
                                Else
                                    bEnable = False
                                    lblStackOverlapMode.Text = I18n.GetString("SYNC_SMARTST_674")
                                    SetLabelFontStyle(I18n.GetFontStyle("FNT_STYLE_ITALIC"))
                                    lblStackOverlapMode.BackColor = System.Drawing.SystemColors.ControlLight
                                End If
                            End If
                            'End of MMU/TS2 case
                    End Select 'oCurrentMMode
                End If
                If Not Me.InvokeRequired Then Me.Refresh()
            End If 'If not nothing
        Catch ex As Exception
            m_Handler.HandleException(ex, True)
        Finally
            ' Runs in Finally, so an exception during the update leaves the control disabled,
            ' because bEnable keeps its default of False.
            If Not Me.InvokeRequired Then Me.Enabled = bEnable
        End Try


        


    End Sub

    ''' <summary>
    ''' The control owns _labelFont. Each call builds a new font from the label's current font and
    ''' disposes the one the previous call created. On the first call oldFont is Nothing, so the
    ''' label's initial font is never disposed.
    ''' </summary>
    Private Sub SetLabelFontStyle(ByVal style As System.Drawing.FontStyle)
        Dim oldFont As System.Drawing.Font = _labelFont
        _labelFont = New System.Drawing.Font(lblStackOverlapMode.Font, style)
        lblStackOverlapMode.Font = _labelFont
        If oldFont IsNot Nothing Then oldFont.Dispose()
    End Sub

    Private Sub StackOverlapControl_Paint _
    (ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles panStackOverlap.Paint

        Dim g As Graphics = e.Graphics

        'Translate the coordinate space by (-1, 0)
        g.TranslateTransform(-1.0F, 0)

        'Draw our graphic using our translated coordinate space
        Try
            Dim stackLineY, overlapLineY As Single
            Dim pointA1, pointA2, pointB1, pointB2 As Point
            Dim pointC1, pointC2 As Point
            ' Example: for a 40-pixel panel, overlapLineY = 40/4 - 1 = 9 and stackLineY = 3*10 - 3
            ' = 27. The values are converted to integers by the Point constructors.
            overlapLineY = panStackOverlap.Height / 4 - 1
            stackLineY = 3 * (panStackOverlap.Height / 4) - 3
            pointA1 = New Point(3, overlapLineY)
            ' The x positions use the control's width, not the panel's. For Width 100, the left
            ' bars run from x 3 to 47 and the right stack bar from 53 to 97.
            pointA2 = New Point((Me.Width / 2) - 3, overlapLineY)
            pointB1 = New Point(3, stackLineY)
            pointB2 = New Point((Me.Width / 2) - 3, stackLineY)
            pointC1 = New Point((Me.Width / 2) + 3, stackLineY)
            pointC2 = New Point(Me.Width - 3, stackLineY)
            If Not _program Is Nothing Then
                ' Stack puts the green bar lower right, Overlap puts it lower left, and the red
                ' upper-left bar appears in both cases. Any other setting clears and draws
                ' nothing.
                Select Case _program.ProgramStackOverlapSetting
                    Case ProgramStackOverlapSetting.Stack
                        g.Clear(Color.White)
                        g.DrawLine(Me.overVertPen, pointA1, pointA2)
                        g.DrawLine(Me.stackVertPen, pointC1, pointC2)
                    Case ProgramStackOverlapSetting.Overlap
                        g.Clear(Color.White)
                        g.DrawLine(Me.overVertPen, pointA1, pointA2)
                        g.DrawLine(Me.stackVertPen, pointB1, pointB2)
                    Case Else
                End Select
            Else
                g.Clear(System.Drawing.SystemColors.ControlLight)
                g.DrawLine(Me.inactivePen, pointA1, pointA2)
                g.DrawLine(Me.inactivePen, pointB1, pointB2)
            End If

        Catch ex As Exception
            m_Handler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing without a program. Refresh repaints the bars immediately, while the label text
    ''' changes only when RefreshGui runs again.
    ''' </summary>
    Private Sub SetStackOverlap _
    (ByVal newSetting As ProgramStackOverlapSetting)
        Try
            If Not _program Is Nothing Then
                _program.ProgramStackOverlapSetting = newSetting
                Me.Refresh()
            End If
        Catch ex As Exception
            m_Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub panStackOverlap_DoubleClick _
    (ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles panStackOverlap.DoubleClick, _
    lblStackOverlapMode.DoubleClick

        If Not _program Is Nothing Then
            ' Toggles only between Overlap and Stack. Any other value is left unchanged, although
            ' the emulator below still runs.
            If _program.ProgramStackOverlapSetting = _
             ProgramStackOverlapSetting.Overlap Then
                Call SetStackOverlap(ProgramStackOverlapSetting.Stack)
                'RaiseEvent
                RaiseEvent StackOverlapSettingChanged(Program, ProgramStackOverlapSetting.Stack)
            ElseIf _program.ProgramStackOverlapSetting = _
             ProgramStackOverlapSetting.Stack Then
                Call SetStackOverlap(ProgramStackOverlapSetting.Overlap)
                'RaiseEvent
                RaiseEvent StackOverlapSettingChanged(Program, ProgramStackOverlapSetting.Overlap)
            End If

            ' Runs after the event has been raised, so listeners see the change before the
            ' emulator reacts to it.
            _program.Controller.RunEmulator(True)

        End If

    End Sub

    ''' <summary>
    ''' The program may raise this event from a worker thread; RefreshGui handles moving the work
    ''' onto the UI thread.
    ''' </summary>
    Private Sub _program_RefreshGui() Handles _program.RefreshGui
        Try
            RefreshGui()
        Catch ex As Exception
            m_Handler.HandleException(ex, True)
        End Try
    End Sub

#End Region


End Class
