' A user control that shows one controller's name, eight flow totals and its latest flow reading,
' scaled into the system's flow unit. Assigning Controller stores it and redraws at once. The
' constructor first maps the eight total labels into an array, so ShowControllerData can fill them
' by index. The OK button raises HideControl so the host can dismiss the control. Exceptions from
' setup and drawing go to exHandler.
Imports L337Toolkit
Imports ControllerEmulation

Public Class ctlCurrentFlow

    Private exHandler As New UnexpectedExceptionHandler("frmCheckCurrentFlow")
    Private _controller As IController

    Public Event HideControl(ByVal sender As Object)
    ''' <summary>
    ''' The slot order must match ShowControllerData: 0 to 3 hold the current periods and 4 to 7
    ''' hold the previous ones.
    ''' </summary>
    Private Sub Init()
        Try
            labels(0) = lblTodayVal
            labels(1) = lblWeekToDateVal
            labels(2) = lblmonthToDateVal
            labels(3) = lblYearToDateVal
            labels(4) = lblYesterdayVal
            labels(5) = lblLastWeekVal
            labels(6) = lblLastMonthVal
            labels(7) = lblLastYearVal
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property Controller() As ControllerEmulation.IController
        Get
            Return _controller
        End Get
        Set(ByVal value As ControllerEmulation.IController)
            ' Assigning Nothing leaves the old text on screen, because ShowControllerData returns
            ' early.
            _controller = value
            ShowControllerData()
        End Set
    End Property

    ''' <summary>
    ''' A VB bound of 7 gives eight slots, 0 to 7. The field initializer runs before the constructor
    ''' body, so the array exists when Init fills it.
    ''' </summary>
    Private labels(7) As Label
    Private Sub ShowControllerData()
        If (_controller Is Nothing) Then Return
        Try
            lblControllerName.Text = _controller.GetFullName()

            ' The multiplier stays 1 for any unit not listed, so the raw gallon totals are shown.
            ' For example, 100 gallons in Liters becomes 378.5.
            Dim Multiplier As Single = 1.0F
            ' The "N" format uses the thread's culture for group and decimal separators.
            Dim us As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

            Select Case (_controller.GetSystemWaterFlowUnit())
                Case FlowUnit_e.Gallons
                    Multiplier = 1.0F
                Case FlowUnit_e.Liters
                    Multiplier = 3.785F
                Case FlowUnit_e.CubicMeters
                    Multiplier = 0.003785F
            End Select
            ' The totals are volumes in gallons, the current flow a rate in GPM: cubic meters per
            ' hour take 60 times the volume factor for it.
            Dim RateMultiplier As Single = If(_controller.GetSystemWaterFlowUnit() = FlowUnit_e.CubicMeters, 0.2271247F, Multiplier)

            labels(0).Text = (_controller.GetTodayFlow * Multiplier).ToString("N", us)
            labels(1).Text = (_controller.GetThisWeekFlow * Multiplier).ToString("N", us)
            labels(2).Text = (_controller.GetThisMonthFlow * Multiplier).ToString("N", us)
            labels(3).Text = (_controller.GetThisYearFlow * Multiplier).ToString("N", us)
            labels(4).Text = (_controller.GetYesterdayFlow * Multiplier).ToString("N", us)
            labels(5).Text = (_controller.GetLastWeekFlow * Multiplier).ToString("N", us)
            labels(6).Text = (_controller.GetLastMonthFlow * Multiplier).ToString("N", us)
            labels(7).Text = (_controller.GetLastYearFlow * Multiplier).ToString("N", us)

            Dim szUnits As String
            ' The unit suffix comes from the controller's own setting, not the system unit. If the
            ' setting matches no case, lblCurrentVal keeps its previous text.
            Select Case (_controller.GetControllerWaterFlowSetting())
                Case WaterFlowSetting_e.GPM, WaterFlowSetting_e.GPH
                    szUnits = " " & UNITS_GPM
                    lblCurrentVal.Text = (_controller.LastCheckedFlow * RateMultiplier).ToString("N", us) & szUnits
                Case WaterFlowSetting_e.LPM
                    szUnits = " " & UNITS_LPM
                    lblCurrentVal.Text = (_controller.LastCheckedFlow * RateMultiplier).ToString("N", us) & szUnits
                Case WaterFlowSetting_e.M3PH
                    szUnits = " " & UNITS_M3PH
                    lblCurrentVal.Text = (_controller.LastCheckedFlow * RateMultiplier).ToString("N", us) & szUnits
            End Select
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Any exception thrown by a HideControl handler is discarded here and never reaches
            ' exHandler.
            RaiseEvent HideControl(Me)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Init runs after InitializeComponent because it reads the designer-created labels.
            Init()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
