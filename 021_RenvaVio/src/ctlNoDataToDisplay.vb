' Shows a single message in a label and lets callers set its text, background colour and font, all
' of which pass straight through to that label. The constructor sets default colours once the
' designer has built the label.
Option Explicit On 
Option Strict On

Imports L337Toolkit

Partial Public Class ctlNoDataToDisplay : Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Private le_eh As New UnexpectedExceptionHandler("ctlNoDataToDisplay")

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' These run after InitializeComponent because lblMessage only exists once the designer
            ' code has created it.
            MessageBackColor = Color.LightSlateGray
            lblMessage.ForeColor = Color.Navy

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Text and Message read and write the same label text, so a value set through either one is
    ''' returned by both.
    ''' </summary>
    Public Property Text() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
            Refresh()
        End Set
    End Property

    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
            Refresh()
        End Set
    End Property

    Public Property MessageBackColor() As Color
        Get
            Return lblMessage.BackColor
        End Get
        Set(ByVal value As Color)
            lblMessage.BackColor = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Overriding Font sends the font to the label instead of the control itself; unlike the other
    ''' setters, it does not call Refresh.
    ''' </summary>
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return lblMessage.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            lblMessage.Font = value
        End Set
    End Property

#End Region
End Class
