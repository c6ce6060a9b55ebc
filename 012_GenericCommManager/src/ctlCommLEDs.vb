' Draws a two-lamp communication indicator. The left panel shows a transmit image and the right
' panel shows a receive image, and each falls back to an idle image otherwise. Setting LEDStatus
' stores the state and invalidates the control and its children, so both panel Paint handlers
' rerun and pick their bitmap from that state. The constructor builds the three bitmaps once from
' embedded icons, and they are released when the control is disposed.
Imports L337Toolkit

Public Class ctlCommLEDs
    Private _ex As New UnexpectedExceptionHandler("ctlCommLEDs")
    Private _transmitbmp As System.Drawing.Bitmap
    Private _receivebmp As System.Drawing.Bitmap
    Private _idlebmp As System.Drawing.Bitmap
    ''' <summary>
    ''' Starts as Idle, so both panels show the idle image until LEDStatus is first set.
    ''' </summary>
    Private _ledStatus As LEDCommStatus_e = LEDCommStatus_e.Idle
    Public Sub New()
        ' The style bits are set before the designer builds the child panels; double buffering
        ' with all painting in WM_PAINT avoids flicker on each repaint.
        EnableDoubleBuffering()
        InitializeComponent()
        Try
            Dim oBmp As Object
            oBmp = GetEmbeddedImageResource("Ready", ImageResType_e.Icon)
            ' If the resource is missing or is not an Icon, the field stays Nothing, and the
            ' matching panel is then only cleared.
            If (Not oBmp Is Nothing) AndAlso TypeOf (oBmp) Is System.Drawing.Icon Then
                _transmitbmp = CType(oBmp, System.Drawing.Icon).ToBitmap
            End If
            oBmp = GetEmbeddedImageResource("RedDot", ImageResType_e.Icon)
            If (Not oBmp Is Nothing) AndAlso TypeOf (oBmp) Is System.Drawing.Icon Then
                _receivebmp = CType(oBmp, System.Drawing.Icon).ToBitmap
            End If
            oBmp = GetEmbeddedImageResource("Idle", ImageResType_e.Icon)
            If (Not oBmp Is Nothing) AndAlso TypeOf (oBmp) Is System.Drawing.Icon Then
                _idlebmp = CType(oBmp, System.Drawing.Icon).ToBitmap
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property LEDStatus() As mdlShared.LEDCommStatus_e
        Get
            Return _ledStatus
        End Get
        Set(ByVal Value As mdlShared.LEDCommStatus_e)
            _ledStatus = Value
            ' Passing True also invalidates the child controls, which is what makes pnlLeft and
            ' pnlRight repaint.
            Me.Invalidate(True)
        End Set
    End Property

    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
           ControlStyles.UserPaint Or _
           ControlStyles.AllPaintingInWmPaint, _
           True)
        Me.UpdateStyles()
    End Sub
    Private Sub pnlLeft_Paint(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLeft.Paint
        Try
            Dim bmp As System.Drawing.Bitmap
            Dim rect As System.Drawing.Rectangle = pnlLeft.ClientRectangle
            e.Graphics.Clear(Me.BackColor)
            ' Receiving shows the idle image here, so only Transmitting lights this panel. A
            ' status outside the three cases leaves bmp Nothing, and nothing is drawn.
            Select Case Me.LEDStatus
                Case LEDCommStatus_e.Idle
                    bmp = _idlebmp
                Case LEDCommStatus_e.Receiving
                    bmp = _idlebmp
                Case LEDCommStatus_e.Transmitting
                    bmp = _transmitbmp
            End Select
            If bmp IsNot Nothing Then
                ' The image is centred in the panel's client area and always drawn at 16x16. With a
                ' 72x32 panel and a 16x16 bitmap it lands at (28, 8).
                e.Graphics.DrawImage(bmp, (rect.Width - bmp.Width) \ 2, (rect.Height - bmp.Height) \ 2, 16, 16)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub pnlRight_Paint(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlRight.Paint
        Try
            Dim bmp As System.Drawing.Bitmap
            Dim rect As System.Drawing.Rectangle = pnlRight.ClientRectangle
            e.Graphics.Clear(Me.BackColor)
            ' This mirrors the left panel: only Receiving lights this one, and Transmitting shows
            ' the idle image.
            Select Case Me.LEDStatus
                Case LEDCommStatus_e.Idle
                    bmp = _idlebmp
                Case LEDCommStatus_e.Receiving
                    bmp = _receivebmp
                Case LEDCommStatus_e.Transmitting
                    bmp = _idlebmp
            End Select
            If bmp IsNot Nothing Then
                e.Graphics.DrawImage(bmp, (rect.Width - bmp.Width) \ 2, (rect.Height - bmp.Height) \ 2, 16, 16)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ctlCommLEDs_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' The Double quotient is converted to Integer with round-half-to-even, so a parent
            ' width of 73 gives 36.5 and each panel becomes 36 wide.
            pnlLeft.Width = pnlLeft.Parent.Width / 2
            pnlRight.Width = pnlRight.Parent.Width / 2
            Me.Invalidate(True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ctlCommLEDs_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' These bitmaps came from Icon.ToBitmap and belong to this control, so they are freed
        ' here.
        If _transmitbmp IsNot Nothing Then _transmitbmp.Dispose()
        If _receivebmp IsNot Nothing Then _receivebmp.Dispose()
        If _idlebmp IsNot Nothing Then _idlebmp.Dispose()
    End Sub
End Class
