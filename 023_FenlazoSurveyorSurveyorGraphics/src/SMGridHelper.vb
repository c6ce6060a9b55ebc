Imports System.Windows.Forms

Namespace Global.SMGridHelper

    ''' <summary>
    ''' Sizes the columns of a grid's table style to shares of the grid's width, each at least
    ''' its minimum width.
    ''' </summary>
    Public Class GridLayoutHelper

        Private m_grid As DataGrid
        Private m_style As DataGridTableStyle
        Private m_ratios() As Decimal
        Private m_minWidths() As Integer

        Public Sub New(ByVal grid As DataGrid, ByVal style As DataGridTableStyle, ByVal ratios() As Decimal, ByVal minWidths() As Integer)
            m_grid = grid
            m_style = style
            m_ratios = ratios
            m_minWidths = minWidths
        End Sub

        Public Sub SizeTheGrid()
            Dim avail As Integer = m_grid.ClientSize.Width - If(m_style.RowHeadersVisible, m_style.RowHeaderWidth, 0) - 4
            For i As Integer = 0 To Math.Min(m_ratios.Length, m_style.GridColumnStyles.Count) - 1
                Dim w As Integer = CInt(avail * m_ratios(i))
                If i < m_minWidths.Length Then w = Math.Max(w, m_minWidths(i))
                m_style.GridColumnStyles(i).Width = w
            Next
        End Sub

    End Class

End Namespace
