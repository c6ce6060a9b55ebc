Public Class ctlSeasonAdjust

#Region " properties "
    Public Property Percent() As Integer
        Get
            Return CInt(numPercent.Value)
        End Get
        Set(ByVal Value As Integer)
            Try
                ' Outside 10 to 300 this throws, keeping the previous value and turning the field
                ' red.
                numPercent.Value = Value
                numPercent.BackColor = Color.White
            Catch ex As Exception
                numPercent.BackColor = Color.Red
            End Try
        End Set
    End Property
#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Only this places the field in the base panel.
        numPercent.Parent = Me.pnlControl

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
