Imports IMSCore.CoreFramework

''' <summary>
''' The summary box of the ET report: total and average ET and rain and the high and low
''' temperature of the controller's ETSummary (set by ctlETReporting for a one-row report). Blank
''' when there is no summary.
''' </summary>
Public Class ctlETSummaryReport
    Inherits System.Windows.Forms.UserControl

    Private m_Controller As ACCController
    Private ReadOnly m_Values As New Label
    Private ReadOnly m_Captions As New Label

    Public Sub New()
        MyBase.New()
        m_Captions.Dock = DockStyle.Left
        m_Captions.Width = 140
        m_Captions.Text = "Total ET" & vbCrLf & "Average ET rate" & vbCrLf & "Total rain" & vbCrLf & _
            "Average rain rate" & vbCrLf & "High temperature" & vbCrLf & "Low temperature"
        m_Values.Dock = DockStyle.Fill
        Me.Controls.Add(m_Values)
        Me.Controls.Add(m_Captions)
    End Sub

    Public Property Controller() As ACCController
        Get
            Return m_Controller
        End Get
        Set(ByVal value As ACCController)
            m_Controller = value
        End Set
    End Property

    Public Sub Populate()
        Dim s As AccServerCore.AccCoreFramework.ETSummaryData = Nothing
        If m_Controller IsNot Nothing Then s = m_Controller.ETSummary
        If s Is Nothing Then
            m_Values.Text = ""
        Else
            m_Values.Text = s.TotalET.ToString("0.00") & vbCrLf & s.AverageETRate.ToString("0.00") & vbCrLf & _
                s.TotalRain.ToString("0.00") & vbCrLf & s.AverageRainRate.ToString("0.00") & vbCrLf & _
                s.HighTemp.ToString("0.0") & vbCrLf & s.LowTemp.ToString("0.0")
        End If
    End Sub

End Class
