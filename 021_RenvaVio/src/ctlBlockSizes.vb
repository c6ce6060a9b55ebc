Option Compare Text

''' <summary>
''' Holds no child controls or logic. The designer sets only its name and size.
''' </summary>
Public Class ctlBlockSizes

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
