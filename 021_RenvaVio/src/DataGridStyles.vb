''' <summary>
''' Holds the space between a grid cell's edge and the hosted control. The four-value arguments run
''' top, right, bottom, left.
''' </summary>
Public Class DataGridColumnStylePadding

    Private m_left As Integer

    Private m_right As Integer

    Private m_top As Integer

    Private m_bottom As Integer


    Public Property Left() As Integer
        Get
            Return Me.m_left
        End Get
        Set(ByVal value As Integer)
            Me.m_left = value
        End Set
    End Property


    Public Property Right() As Integer
        Get
            Return Me.m_right
        End Get
        Set(ByVal value As Integer)
            Me.m_right = value
        End Set
    End Property


    Public Property Top() As Integer
        Get
            Return Me.m_top
        End Get
        Set(ByVal value As Integer)
            Me.m_top = value
        End Set
    End Property


    Public Property Bottom() As Integer
        Get
            Return Me.m_bottom
        End Get
        Set(ByVal value As Integer)
            Me.m_bottom = value
        End Set
    End Property

    Overloads Sub SetPadding(ByVal padValue As Integer)
        Me.m_left = padValue
        Me.m_right = padValue
        Me.m_top = padValue
        Me.m_bottom = padValue
    End Sub

    Overloads Sub SetPadding(ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByVal left As Integer)
        SetPadding4(top, right, bottom, left)
    End Sub


    Sub New(ByVal padValue As Integer)
        Me.SetPadding(padValue)
    End Sub


    ''' <summary>
    ''' Argument order is top, right, bottom, left, so (4, 8, 4, 8) gives 4 above and below and 8 on
    ''' each side.
    ''' </summary>
    Sub New(ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByVal left As Integer)
        SetPadding4(top, right, bottom, left)
    End Sub

    Private Sub SetPadding4(ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByVal left As Integer)
        Me.m_top = top
        Me.m_right = right
        Me.m_bottom = bottom
        Me.m_left = left
    End Sub
End Class

''' <summary>
''' A single ctlStartTimeEntry is shared by every row. It stays hidden until Edit moves it over the
''' current cell and is hidden again on Commit or Abort.
''' </summary>
Public Class DataGridStartTimeEntryColumn
    Inherits System.Windows.Forms.DataGridColumnStyle

    Private m_ctlStartTimeEntryColumn As ctlStartTimeEntry
    Private m_currentRow As Integer
    Private m_padding As DataGridColumnStylePadding

    Sub New()
        m_ctlStartTimeEntryColumn = New ctlStartTimeEntry()
        m_ctlStartTimeEntryColumn.Visible = False
        AddHandler m_ctlStartTimeEntryColumn.SizeChanged, AddressOf m_ctlStartTimeEntryColumn_SizeChanged
        ' Assigning the control its own size raises no SizeChanged, so the handler, which reads
        ' Padding, does not run before m_padding is set below.
        Me.ControlSize = m_ctlStartTimeEntryColumn.Size
        'initialize m_padding
        Me.m_padding = New DataGridColumnStylePadding(4, 8, 4, 8)
        ' Width is the control width plus left 8 and right 8, so a 100-pixel control gives a
        ' 116-pixel column.
        Me.Width = GetPreferredSize(Nothing, Nothing).Width
    End Sub

    Public ReadOnly Property ctlStartTimeEntry() As ctlStartTimeEntry
        Get
            Return m_ctlStartTimeEntryColumn
        End Get
    End Property

    Public Property Padding() As DataGridColumnStylePadding
        Get
            Return Me.m_padding
        End Get
        Set(ByVal value As DataGridColumnStylePadding)
            Me.m_padding = value
        End Set
    End Property

    Public Property ControlSize() As System.Drawing.Size
        Get
            Return Me.m_ctlStartTimeEntryColumn.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            Me.m_ctlStartTimeEntryColumn.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Hiding without writing leaves the row's data unchanged.
    ''' </summary>
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        m_ctlStartTimeEntryColumn.Visible = False
    End Sub

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        ' The control is placed at the padded offset inside the cell, and m_currentRow records
        ' which row Commit may write back.
        Dim r As Rectangle = GetControlBounds(bounds)
        m_ctlStartTimeEntryColumn.StartTime = Convert.ToString(Me.GetColumnValueAtRow(source, rowNum))
        m_ctlStartTimeEntryColumn.Location = New Point(r.X, r.Y)
        m_ctlStartTimeEntryColumn.Visible = True
        m_currentRow = rowNum
        ' The End of the 'Host' DataGrid cell editing can be done here
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Boolean
        Dim selecteditem As String
        ' Only the row last opened by Edit receives the control's value. The control is hidden and
        ' True is returned in every case.
        If m_currentRow = rowNum Then
            selecteditem = Me.m_ctlStartTimeEntryColumn.StartTime
            Me.SetColumnValueAtRow(dataSource, rowNum, selecteditem)
        End If
        Me.m_ctlStartTimeEntryColumn.Visible = False
        ' Set the selected value from the ctlStartTimeEntry control to the
        ' underlying data (at rowNum) and hide the control
        Return True
    End Function

    Protected Overrides Sub SetDataGridInColumn(ByVal value As System.Windows.Forms.DataGrid)
        MyBase.SetDataGridInColumn(value)
        ' The same column style can be attached to a grid again, so this check keeps the shared
        ' control from being added twice.
        If (Not (value.Controls.Contains(Me.m_ctlStartTimeEntryColumn))) Then
            value.Controls.Add(Me.m_ctlStartTimeEntryColumn)
        End If
        ' Check to see if the datagrid has already contained this control
        ' if not, add it to the controls collection
    End Sub

    ' Paint a cell with values from the underlying data (underlying data displayed
    ' as string)
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        ' The background is always white, whatever backBrush is passed.
        g.FillRectangle(Brushes.White, bounds)
        Dim cellStringFormat As New StringFormat()
        cellStringFormat.Alignment = StringAlignment.Near
        cellStringFormat.LineAlignment = StringAlignment.Center
        Dim cellBounds As Rectangle = GetControlBounds(bounds)
        Dim strText As String = Convert.ToString(Me.GetColumnValueAtRow(source, rowNum))
        Dim f As Font = Me.m_ctlStartTimeEntryColumn.Font
        ' Text starts 1 pixel right and 4 down inside the control bounds and is 3 narrower, so it
        ' stays clear of the sunken border.
        Dim r As New RectangleF(cellBounds.X + 1, cellBounds.Y + 4, cellBounds.Width - 3, CInt(g.MeasureString(strText, f).Height))
        g.DrawString(strText, f, foreBrush, r)
        ' Draw out the bounds and a drop-down-list button.
        ' We will draw our own bound with all horizontal and vertical lines drawn
        ' under the current hosting DataGrid
        ControlPaint.DrawBorder3D(g, cellBounds, Border3DStyle.Sunken)
        ' using ControlPaint class to draw a borderless drop-down-list button
        ' within the painted Bounds
        Dim buttonBounds As Rectangle = cellBounds
        buttonBounds.Inflate(-2, -2)
        ' With cellBounds X 8 and width 100, the inflated X is 10, so the 16-wide button spans 90
        ' to 106, 2 pixels inside the border at 108.
        ControlPaint.DrawComboButton(g, buttonBounds.X + (cellBounds.Width - 20), buttonBounds.Y, 16, 17, ButtonState.Normal)
        cellStringFormat.Dispose()
    End Sub

    ' an event handler method to the ctlStartTimeEntry SizeChanged event that sets
    ' the column style control size and invalidates the displayed graphics
    Private Sub m_ctlStartTimeEntryColumn_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Reassigning the unchanged size raises no further SizeChanged, so this does not recurse.
        ' The width is then recomputed to include padding.
        Me.ControlSize = Me.m_ctlStartTimeEntryColumn.Size
        Me.Width = Me.GetPreferredSize(Nothing, Nothing).Width
        Me.Invalidate()
    End Sub

    ' A helper function that determines the bounds of the edited or
    ' painted control based on the specified
    ' padding and column style control size
    Private Function GetControlBounds(ByVal b As Rectangle) As Rectangle
        ' Only Left and Top padding place the control, and the cell's own width and height are
        ' ignored. Bounds at (0,0) with left 8 and top 4 give (8, 4, ControlSize).
        Dim r As New Rectangle(b.X + Me.Padding.Left, b.Y + Me.Padding.Top, Me.ControlSize.Width, Me.ControlSize.Height)
        ' set the correct bounds here, with respect to the Padding and ControlSize
        Return r
    End Function

    ' GetMinimumHeight, GetPreferredHeight, and GetPreferredSize methods
    ' are overridden to incorporate the padding settings into the metrics
    ' returned to the DataGrid
    Protected Overrides Function GetMinimumHeight() As Integer
        ' GetPreferredHeight does not use its Graphics argument, so passing Nothing is valid here.
        Return Me.GetPreferredHeight(Nothing, Nothing)
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Integer
        ' A 21-pixel control with top and bottom padding of 4 gives a 29-pixel row.
        Return Me.ControlSize.Height + Me.Padding.Top + Me.Padding.Bottom
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Size
        Return New Size(Me.ControlSize.Width + Me.Padding.Left + Me.Padding.Right, ControlSize.Height + Me.Padding.Top + Me.Padding.Bottom)
    End Function

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer)
        ' Both shorter overloads end in the full Paint with a black foreground and alignToRight
        ' False.
        Paint(g, bounds, source, rowNum, False)
    End Sub

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
        Paint(g, bounds, source, rowNum, Brushes.White, Brushes.Black, False)
    End Sub
End Class
