' Stands in for SplashLib, the outside splash-screen library that IMMS shows at start-up:
' a borderless window that shows the image, lets a customizer draw on it, and hides once the
' main form is up and the minimum time has passed.

Public Delegate Sub SplashScreenCustomizerEventHandler(ByVal surface As SplashScreenSurface)

''' <summary>What a customizer draws on: the splash image's graphics and bounds.</summary>
Public Class SplashScreenSurface
    Public Sub New(ByVal graphics As Graphics, ByVal bounds As Rectangle)
        Me.Graphics = graphics
        Me.Bounds = bounds
    End Sub

    Public ReadOnly Property Graphics As Graphics
    Public ReadOnly Property Bounds As Rectangle
End Class

Public Class SplashWindow
    Private Shared _current As SplashWindow
    Private _form As Form
    Private _customizer As SplashScreenCustomizerEventHandler
    Private _shownAt As DateTime

    Public Shared ReadOnly Property Current As SplashWindow
        Get
            If _current Is Nothing Then _current = New SplashWindow()
            Return _current
        End Get
    End Property

    Public Property Image As Image
    Public Property ShowShadow As Boolean
    ''' <summary>Milliseconds the splash stays up at least.</summary>
    Public Property MinimumDuration As Integer

    Public Sub SetCustomizer(ByVal customizer As SplashScreenCustomizerEventHandler)
        _customizer = customizer
    End Sub

    Public Sub Show()
        If Image Is Nothing Then Return
        Dim picture As New Bitmap(Image)
        If _customizer IsNot Nothing Then
            Using g As Graphics = Graphics.FromImage(picture)
                _customizer(New SplashScreenSurface(g, New Rectangle(Point.Empty, picture.Size)))
            End Using
        End If
        _form = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen,
                               .ShowInTaskbar = False, .TopMost = True, .ClientSize = picture.Size,
                               .BackgroundImage = picture}
        _form.Show()
        _form.Refresh()
        _shownAt = DateTime.Now
    End Sub

    ''' <summary>Closes the splash once MinimumDuration has passed since Show, and brings the owner forward.</summary>
    Public Sub Hide(ByVal owner As Form)
        If _form Is Nothing Then Return
        Dim left As Integer = MinimumDuration - CInt((DateTime.Now - _shownAt).TotalMilliseconds)
        If left > 0 Then Threading.Thread.Sleep(left)
        _form.Close()
        _form = Nothing
        If owner IsNot Nothing Then owner.Activate()
    End Sub
End Class
