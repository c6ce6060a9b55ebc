' Stands in for CrystalDecisions.Windows.Forms.CrystalReportViewer, the Crystal Reports viewer control
' (a report renderer that can't be had here): a plain panel that shows the report's data as a grid.

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _grid As New System.Windows.Forms.DataGridView() With {
            .Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private _reportSource As Object

        Public Sub New()
            Controls.Add(_grid)
        End Sub

        Public Property ActiveViewIndex As Integer
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""
        Public Property ZoomLevel As Integer = 100

        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(value As Object)
                _reportSource = value
                Dim r = TryCast(value, CrystalDecisions.CrystalReports.Engine.ReportDocument)
                Dim ds = If(r Is Nothing, Nothing, TryCast(r.DataSource, System.Data.DataSet))
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    _grid.DataSource = ds.Tables(0)
                ElseIf r IsNot Nothing Then
                    _grid.DataSource = r.DataSource
                Else
                    _grid.DataSource = Nothing
                End If
            End Set
        End Property

        Public Sub Zoom(ByVal percent As Integer)
            ZoomLevel = percent
        End Sub
    End Class

End Namespace
