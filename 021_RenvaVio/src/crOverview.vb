''' <summary>
''' The overview report (frmOverviewReport): the rows of vw_Overview in dsOverview, shown through the
''' Crystal report stand-in.
''' </summary>
Public Class crOverview
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "crOverview.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

End Class
