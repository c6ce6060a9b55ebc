' Displays a numeric cell as text with drawn spin buttons and, for editing, moves one hidden
' NumericUpDown over the cell being edited. Edit loads the row's value into the spinner, places
' it, shows it and records the row. Commit writes the spinner's value back only for that recorded
' row and hides it, while Abort just hides it. Column width and row height come from the spinner's
' size plus padding, and are recomputed when the spinner resizes. The spinner can only appear once
' SetDataGridInColumn has added it to the grid's controls.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing

Public Class DataGridNumericUDColumn
    Inherits DataGridColumnStyle
    ''' <summary>
    ''' One spinner is shared by every row and stays hidden except while a cell is edited.
    ''' </summary>
    Private _numericUD As New NumericUpDown
    ''' <summary>
    ''' Holds the row the spinner was opened for, so Commit writes only to the row actually edited.
    ''' </summary>
    Private _currentRow As Integer
    Private _padding As DataGridColumnStylePadding

    Sub New()
        _numericUD.Visible = False

        ' Keeps the column width in step if the spinner is resized later.
        AddHandler _numericUD.SizeChanged, AddressOf Me.NumericUD_SizeChanged

        ControlSize = _numericUD.Size
        Padding = New DataGridColumnStylePadding(4, 8, 4, 8)
        ' Width is computed last because GetPreferredSize reads both ControlSize and Padding.
        Me.Width = GetPreferredSize(Nothing, Nothing).Width
    End Sub

    Public ReadOnly Property NumericUD() As NumericUpDown
        Get
            Return _numericUD
        End Get
    End Property

    Public Property Padding() As DataGridColumnStylePadding
        Get
            Return _padding
        End Get
        Set(ByVal value As DataGridColumnStylePadding)
            _padding = value
        End Set
    End Property
    Public Property ControlSize() As Size
        Get
            Return _numericUD.Size
        End Get
        Set(ByVal size As Size)
            _numericUD.Size = size
        End Set
    End Property
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        ' Hiding without writing discards the spinner's value, so the row keeps its stored value.
        _numericUD.Visible = False
    End Sub
    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        If [readOnly] Then
            ' -1 never equals a row number, so the Commit that follows stores nothing.
            _currentRow = -1
            Return
        End If
        Dim cellValue As Object = GetColumnValueAtRow(source, rowNum)
        ' Value throws outside Minimum..Maximum, so a stored number is brought into the spinner's range.
        If Not IsDBNull(cellValue) Then _numericUD.Value = Math.Min(_numericUD.Maximum, Math.Max(_numericUD.Minimum, Convert.ToDecimal(cellValue)))
        Dim mouse As Point = Me.DataGridTableStyle.DataGrid.PointToClient(Cursor.Position)
        Dim MyBounds As Rectangle = MyControlBounds(bounds)
        Dim CellRect As New Rectangle(mouse.X, mouse.Y, 1, 1)

        Dim mPoint As Point = New Point(MyBounds.X, MyBounds.Y)
        ' Uses the same padded rectangle Paint draws into, so the real spinner covers the drawn
        ' one.
        _numericUD.Location = mPoint

        _numericUD.Visible = True

        Dim _Handled As Boolean = CellRect.IntersectsWith(MyBounds)

        _currentRow = rowNum

    End Sub
    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        If _currentRow = rowNum Then
            ' Commit returns True whether or not it stored a value.
            SetColumnValueAtRow(dataSource, rowNum, _numericUD.Value)
        End If
        _numericUD.Visible = False

        Return True
    End Function
    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)

        ' The check stops the same spinner being added twice if the column is attached again.
        If Not value.Controls.Contains(_numericUD) Then value.Controls.Add(_numericUD)
    End Sub
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        Using whiteBrush As New SolidBrush(Color.White)
            ' The whole cell is filled white, and the backBrush argument is not used.
            g.FillRectangle(whiteBrush, bounds)
        End Using


        Dim textFormat As New StringFormat
        textFormat.Alignment = StringAlignment.Near
        textFormat.LineAlignment = StringAlignment.Center


        ' Make enough room for the up-down control.

        Dim CellBounds As Rectangle = MyControlBounds(bounds)

        ' Convert.ToString turns DBNull into an empty string, so empty cells draw no text.
        Dim szText As String = Convert.ToString(GetColumnValueAtRow(source, rowNum))
        Dim TextRect As New RectangleF(CellBounds.X + 1, CellBounds.Y + 4, CellBounds.Width - 3, CInt(g.MeasureString(szText, _numericUD.Font).Height))
        g.DrawString(szText, _numericUD.Font, foreBrush, TextRect)

        ControlPaint.DrawBorder3D(g, CellBounds, Border3DStyle.Sunken)
        Dim buttonRect As Rectangle = CellBounds
        buttonRect.Inflate(-2, -2)

        ' Draw the up button.
        Dim upButtonRect As Rectangle
        ' The buttons sit 16 pixels wide against the right edge, 1 pixel in.
        Dim x As Integer = CellBounds.Right - 16 - 1
        Dim y As Integer = CellBounds.Top - 1
        Dim cx As Integer = 16
        Dim cy As Integer = CellBounds.Height - 2

        ' For a 20-pixel-high control, cy starts at 18 and halves to 9, so the up button starts at
        ' Top-1 and the down button at Top+8.
        cy = cy / 2
        upButtonRect = New Rectangle(x, y, cx, cy)

        ControlPaint.DrawScrollButton(g, upButtonRect, ScrollButton.Up, ButtonState.Normal)

        ' Draw the down button.
        y = CellBounds.Top + (cy - 1)
        upButtonRect = New Rectangle(x, y, cx, cy)

        ControlPaint.DrawScrollButton(g, upButtonRect, ScrollButton.Down, ButtonState.Normal)

        textFormat.Dispose()
    End Sub
    ''' <summary>
    ''' Width is recomputed and the column repainted so the grid follows the spinner's new size.
    ''' </summary>
    Private Sub NumericUD_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ControlSize = _numericUD.Size
        Me.Width = GetPreferredSize(Nothing, Nothing).Width
        Invalidate()

    End Sub
    Private Function MyControlBounds(ByVal bounds As Rectangle) As Rectangle
        ' The rectangle always has the spinner's size, whatever the cell size, offset only by the
        ' left and top padding.
        Dim CellBounds As New Rectangle(bounds.X + Padding.Left, bounds.Y + Padding.Top, ControlSize.Width, ControlSize.Height)
        Return CellBounds
    End Function
    Protected Overrides Function GetMinimumHeight() As Integer
        ' Minimum equals preferred height, so rows cannot shrink below the spinner plus its
        ' vertical padding.
        Return GetPreferredHeight(Nothing, Nothing)
    End Function
    Protected Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Integer
        Return ControlSize.Height + Padding.Top + Padding.Bottom
    End Function
    Protected Overrides Function GetPreferredSize(ByVal g As System.Drawing.Graphics, ByVal value As Object) As System.Drawing.Size
        Dim cx, cy As Integer
        ' For example, a 120x20 spinner with left and right padding of 4 and top and bottom
        ' padding of 8 gives a size of 128x36.
        cx = CInt(ControlSize.Width) + Padding.Left + Padding.Right
        cy = CInt(ControlSize.Height) + Padding.Top + Padding.Bottom

        GetPreferredSize = New Size(cx, cy)
    End Function
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer)
        ' Forwards to the next overload, which does not right-align.
        Paint(g, bounds, source, rowNum, False)
    End Sub
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
        ' Forwards to the full Paint with black text on a white brush.
        Paint(g, bounds, source, rowNum, Brushes.White, Brushes.Black, False)
    End Sub
End Class
