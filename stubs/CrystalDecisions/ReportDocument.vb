' Stands in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine), the outside
' report renderer IMMS uses. It can't be had here: a report keeps its data source, selection formula
' and paper orientation, and renders nothing of its own.

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class DataDefinition
        Public Property RecordSelectionFormula As String = ""
    End Class

    Public Class PrintOptions
        Public Property PaperOrientation As CrystalDecisions.Shared.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.DefaultPaperOrientation
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Public ReadOnly Property DataDefinition As New DataDefinition()
        Public ReadOnly Property PrintOptions As New PrintOptions()
        ''' <summary>The data set (or table) the report shows.</summary>
        Public ReadOnly Property DataSource As Object

        Public Sub SetDataSource(ByVal dataSet As Object)
            _DataSource = dataSet
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _DataSource = Nothing
        End Sub
    End Class

    ''' <summary>Base of the reports a program compiles in (crOverview, crStationEvents ...).</summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
    End Class

End Namespace
