' Stands in for CrystalDecisions.Shared, the Crystal Reports shared types (a report renderer that
' can't be had here): the paper orientation a report prints in.

Namespace CrystalDecisions.Shared

    Public Enum PaperOrientation
        DefaultPaperOrientation = 0
        Portrait = 1
        Landscape = 2
    End Enum

End Namespace

' Stands in for CrystalDecisions.ReportSource, the Crystal Reports report-source namespace: what a
' viewer can show.
Namespace CrystalDecisions.ReportSource

    Public Interface IReportSource
    End Interface

End Namespace
