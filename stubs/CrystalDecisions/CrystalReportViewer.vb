' Stands in for CrystalDecisions.Windows.Forms.CrystalReportViewer, the Crystal Reports viewer control
' (a report renderer that can't be had here): a plain panel that shows the report's data as a grid,
' narrowed by the report's record selection formula, with the viewer's Print (a print preview of the
' rows) and Export (the rows as a .csv file) buttons.

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _grid As New System.Windows.Forms.DataGridView() With {
            .Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private _reportSource As Object

        Private ReadOnly _bar As New System.Windows.Forms.ToolStrip() With {.Dock = System.Windows.Forms.DockStyle.Top}

        Public Sub New()
            Controls.Add(_grid)
            Controls.Add(_bar)
            _bar.Items.Add("Print", Nothing, Sub() PrintReport())
            _bar.Items.Add("Export", Nothing, Sub() ExportReport())
        End Sub

        ' The grid's rows as lines of text, the column names first.
        Private Function Lines(ByVal sep As String) As List(Of String)
            Dim all As New List(Of String) From {String.Join(sep, _grid.Columns.Cast(Of System.Windows.Forms.DataGridViewColumn).Select(Function(c) c.HeaderText))}
            For Each r As System.Windows.Forms.DataGridViewRow In _grid.Rows
                all.Add(String.Join(sep, r.Cells.Cast(Of System.Windows.Forms.DataGridViewCell).Select(Function(c) Convert.ToString(c.Value))))
            Next
            Return all
        End Function

        Public Sub PrintReport()
            Dim all As List(Of String) = Lines("   "), at As Integer = 0
            Using doc As New System.Drawing.Printing.PrintDocument(), dlg As New System.Windows.Forms.PrintPreviewDialog() With {.Document = doc}
                AddHandler doc.BeginPrint, Sub() at = 0
                AddHandler doc.PrintPage, Sub(o, e)
                                              Dim y As Single = e.MarginBounds.Top
                                              While at < all.Count AndAlso y < e.MarginBounds.Bottom
                                                  e.Graphics.DrawString(all(at), Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, y)
                                                  y += Font.GetHeight(e.Graphics)
                                                  at += 1
                                              End While
                                              e.HasMorePages = at < all.Count
                                          End Sub
                dlg.ShowDialog(Me)
            End Using
        End Sub

        Public Sub ExportReport()
            Using dlg As New System.Windows.Forms.SaveFileDialog() With {.Filter = "CSV (*.csv)|*.csv", .DefaultExt = "csv"}
                If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then System.IO.File.WriteAllLines(dlg.FileName, Lines(","))
            End Using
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
                    ' The report's selection formula ("{Table.Field} = value") narrows the rows, as a row filter on Field.
                    _grid.DataSource = New System.Data.DataView(ds.Tables(0)) With {.RowFilter = System.Text.RegularExpressions.Regex.Replace(r.DataDefinition.RecordSelectionFormula, "\{\w+\.(\w+)\}", "[$1]")}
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
