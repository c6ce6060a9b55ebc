' Shows a header label beside a text label, exposing each label's text as a read/write property
' with no separate stored copy.
Option Compare Text

Imports System.ComponentModel
Imports IMSCore

Public Class ctlOffsetLabelControl
    Inherits System.Windows.Forms.UserControl

#Region "Properties"
    ''' <summary>
    ''' Reads and writes lblHeader.Text directly, so the value returned is whatever the label
    ''' currently shows.
    ''' </summary>
    Public Property TextHeader() As String
        Get
            Return lblHeader.Text
        End Get
        Set(ByVal Value As String)
            lblHeader.Text = Value
        End Set
    End Property
    Public Property TextDisplay() As String
        Get
            Return lblText.Text
        End Get
        Set(ByVal Value As String)
            lblText.Text = Value
        End Set
    End Property
#End Region
#Region "Constructors"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

End Class
