' Carries the summary figures of one ET report: total and average ET and rain, and the high and
' low temperature, tagged with the report type they belong to. Each property is a plain field
' behind a getter and setter, with no checks or derived values, so callers fill the figures in and
' read them back in any order.
Namespace AccCoreFramework
Public Class ETSummaryData
    Private _totalET As Double
    Private _totalRain As Double
    Private _avgETRate As Double
    Private _avgRainRate As Double
    Private _highTemp As Double
    Private _lowTemp As Double
    ''' <summary>
    ''' The initializer is overwritten at once by the only constructor, so this default never
    ''' survives construction.
    ''' </summary>
    Private _reportType As ETReportType = ETReportType.HourlyDetailData

    Public Property ReportType() As ETReportType
        Get
            Return _reportType
        End Get
        Set(ByVal Value As ETReportType)
            _reportType = Value
        End Set
    End Property

    Public Property HighTemp() As Double
        Get
            Return _highTemp
        End Get
        Set(ByVal value As Double)
            _highTemp = value
        End Set
    End Property

    Public Property LowTemp() As Double
        Get
            Return _lowTemp
        End Get
        Set(ByVal value As Double)
            _lowTemp = value
        End Set
    End Property

    Public Property TotalET() As Double
        Get
            Return _totalET
        End Get
        Set(ByVal value As Double)
            _totalET = value
        End Set
    End Property
    Public Property TotalRain() As Double
        Get
            Return _totalRain
        End Get
        Set(ByVal value As Double)
            _totalRain = value
        End Set
    End Property
    Public Property AverageETRate() As Double
        Get
            Return _avgETRate
        End Get
        Set(ByVal value As Double)
            _avgETRate = value
        End Set
    End Property
    Public Property AverageRainRate() As Double
        Get
            Return _avgRainRate
        End Get
        Set(ByVal value As Double)
            _avgRainRate = value
        End Set
    End Property

    ''' <summary>
    ''' As the sole constructor, it makes every instance start with an explicit report type.
    ''' </summary>
    Public Sub New(ByVal repType As ETReportType)
        _reportType = repType
    End Sub

End Class
End Namespace
