' Shows a status image beside a text label. Text and Image pass through to the two labels. The
' Paint handler redraws the image at a fixed position and size, and Resize keeps the image label
' as wide as the control is tall. A 200 ms timer is created disabled in the constructor.
Imports L337Toolkit
Imports GenericCommManager

Partial Public Class ctlStatusAndProgress

    Private _uue As UnexpectedExceptionHandler

    Private mdParentWidth As Double


    Public Sub New()
        MyBase.New()

        _uue = New UnexpectedExceptionHandler("ctlStatusAndProgress")


        ' The timer is created before InitializeComponent, then left disabled with a 200 ms
        ' interval.
        _timer = New Timer

        InitializeComponent()
        _timer.Enabled = False
        _timer.Interval = 200
        ' A failure to set the border is ignored and is not sent to _uue.
        Try
            Me.lblStatus.BorderStyle = BorderStyle.FixedSingle
        Catch ex As Exception
        End Try

    End Sub

    Public Overrides Property Text() As String
        Get
            Return Me.lblText.Text
        End Get
        Set(ByVal Value As String)
            Me.lblText.Text = Value
        End Set
    End Property

    Public Property Image() As System.Drawing.Image
        Get
            Return Me.lblStatus.Image
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Me.lblStatus.Image = Value
        End Set
    End Property

    Public Sub SetImageWidth()
        Try
            ' Keeps the status label square; a control 24 pixels high gives a label 24 pixels
            ' wide.
            Me.lblStatus.Width = Me.Height
        Catch ex As Exception
            _uue.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblStatus_Paint(ByVal a As Object, ByVal b As System.Windows.Forms.PaintEventArgs) Handles lblStatus.Paint
        Try
            b.Graphics.Clear(Me.lblStatus.BackColor)

            ' The one-pixel upward shift combines with top = 2, so the image is drawn at (1, 1) in
            ' label coordinates at 18 by 18 pixels, whatever the label's size.
            b.Graphics.TranslateTransform(0, -1)

            If Not (Me.lblStatus.Image Is Nothing) Then
                Dim left As Single = 1
                Dim top As Single = 2
                Dim width As Single = 19
                Dim height As Single = 19
                b.Graphics.DrawImage(Me.lblStatus.Image, left, top, width - 1, height - 1)
            End If
        Catch ex As Exception
            _uue.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ctlStatusAndProgress_Resize(ByVal a As Object, ByVal b As System.EventArgs) Handles Me.Resize
        Try
            Me.SetImageWidth()
        Catch ex As Exception
            _uue.HandleException(ex, True)
        End Try
    End Sub

End Class
