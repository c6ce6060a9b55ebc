Option Compare Text

''' <summary>
''' Borderless, always-on-top form kept out of the taskbar.
''' </summary>
Public Class frmDockableVerticalStrip
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
