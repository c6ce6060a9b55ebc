' Stands in for Infragistics.Win.UltraWinGrid.ExcelExport and DocumentExport (Infragistics NetAdvantage WinForms, not
' to be had here). The Excel exporter hands the grid's visible columns and rows on to NPOI, which writes an .xls
' workbook; the document exporter puts the same rows into a report section (Infragistics.Documents.Report).
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Win.UltraWinGrid

Namespace Infragistics.Win.UltraWinGrid.ExcelExport
    ''' <summary>
    ''' Exports a grid's visible columns and non-hidden top-level rows. The Excel exporter raises
    ''' InitializeColumn once per column before it writes any row, and it returns an NPOI
    ''' HSSFWorkbook, whereas the Infragistics exporter returns its own Infragistics Workbook.
    ''' </summary>
    Public Class InitializeColumnEventArgs
        Inherits EventArgs
        Public Sub New(column As UltraGridColumn)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As UltraGridColumn
        ''' <summary>The Excel number format of the column's cells.</summary>
        Public Property ExcelFormatStr As String
    End Class

    ''' <summary>Writes a grid's visible columns and rows to an Excel (.xls) file.</summary>
    Public Class UltraGridExcelExporter
        Inherits Component
        Public Event InitializeColumn As EventHandler(Of InitializeColumnEventArgs)
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Function Export(grid As UltraGrid, fileName As String) As Object
            Dim cols As List(Of UltraGridColumn) = GridText.VisibleColumns(grid)
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim sheet As NPOI.SS.UserModel.ISheet = wb.CreateSheet("Sheet1")
            Dim header As NPOI.SS.UserModel.IRow = sheet.CreateRow(0)
            Dim styles As New List(Of NPOI.SS.UserModel.ICellStyle)
            For i As Integer = 0 To cols.Count - 1
                header.CreateCell(i).SetCellValue(cols(i).Header.Caption)
                Dim a As New InitializeColumnEventArgs(cols(i))
                ' Only InitializeColumn is raised here, whereas the Infragistics exporter also
                ' raises row and cell events such as InitializeRow and CellExporting.
                RaiseEvent InitializeColumn(Me, a)
                Dim st As NPOI.SS.UserModel.ICellStyle = Nothing
                If Not String.IsNullOrEmpty(a.ExcelFormatStr) Then
                    st = wb.CreateCellStyle()
                    st.DataFormat = wb.CreateDataFormat().GetFormat(a.ExcelFormatStr)
                End If
                styles.Add(st)
            Next
            Dim r As Integer = 1
            For Each row As UltraGridRow In grid.Rows
                If row.Hidden Then Continue For
                Dim xr As NPOI.SS.UserModel.IRow = sheet.CreateRow(r)
                For i As Integer = 0 To cols.Count - 1
                    Dim cell As NPOI.SS.UserModel.ICell = xr.CreateCell(i)
                    Dim v As Object = row.Cells(cols(i)).Value
                    If TypeOf v Is Date Then
                        cell.SetCellValue(CDate(v))
                        If styles(i) Is Nothing Then
                            styles(i) = wb.CreateCellStyle()
                            styles(i).DataFormat = wb.CreateDataFormat().GetFormat("m/d/yy h:mm")
                        End If
                    ElseIf TypeOf v Is Boolean Then
                        cell.SetCellValue(CBool(v))
                    ElseIf v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso Not TypeOf v Is String AndAlso IsNumeric(v) AndAlso cols(i).ValueList Is Nothing Then
                        cell.SetCellValue(CDbl(v))
                    Else
                        cell.SetCellValue(row.Cells(cols(i)).Text)
                    End If
                    If styles(i) IsNot Nothing Then cell.CellStyle = styles(i)
                Next
                r += 1
            Next
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                wb.Write(fs)
            End Using
            Return wb
        End Function
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinGrid.DocumentExport
    ''' <summary>Puts a grid's visible columns and rows into a report section, as a grid of texts.</summary>
    Public Class UltraGridDocumentExporter
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Sub Export(grid As UltraGrid, section As Infragistics.Documents.Report.Section.ISection)
            Dim cols As List(Of UltraGridColumn) = GridText.VisibleColumns(grid)
            Dim target As Infragistics.Documents.Report.Grid.IGrid = section.AddBand().AddGrid()
            For Each c As UltraGridColumn In cols
                target.AddColumn()
                target.Header.AddCell().AddText().AddContent(c.Header.Caption)
            Next
            For Each r As UltraGridRow In grid.Rows
                If r.Hidden Then Continue For
                Dim row As Infragistics.Documents.Report.Grid.IGridRow = target.AddRow()
                For Each c As UltraGridColumn In cols
                    row.AddCell().AddText().AddContent(r.Cells(c).Text)
                Next
            Next
        End Sub
    End Class
End Namespace
