''' <summary>
''' One day cell of ctlMonthView. The month view holds 42 of them; each shows ZeroDate plus its
''' IndexNumber in days. ZeroDate, ControlDate and the selected cell are shared by every cell, and
''' UpdateAll / ClearHasDataFlag on any one cell act on all of them.
''' </summary>
Public Class ctlSingleDay
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised by SimumlateClick on the clicked cell only, after the shared selection has changed
    ''' and every cell has been asked to repaint.
    ''' </summary>
    Public Event CellClicked(ByVal sender As Object)
    ''' <summary>
    ''' A Shared event has one invocation list for the whole class, so RaiseEvent from any cell
    ''' calls the handler of every cell that was constructed.
    ''' </summary>
    Private Shared Event UpdateCells()
    Private Shared Event ClearCells()

    Private Shared m_dtmZeroDate As Date
    Private Shared m_dtmControlDate As Date
    ''' <summary>
    ''' A value of -1 matches no cell with an IndexNumber of 0 or more, so no cell is painted gold
    ''' until one is clicked.
    ''' </summary>
    Private Shared m_intSelectedIndex As Integer = -1
    Private Shared m_ParentMonthView As ctlMonthView

    Private m_intIndexNumber As Integer
    Private m_dtmDisplayDay As Date
    Private m_flgHasData As Boolean
    Private m_DataObject As SharedLib.ACCFlowDataPoints

    Public Sub New()
        ' With UserPaint, AllPaintingInWmPaint and DoubleBuffer, OnPaint draws the whole cell into
        ' one buffer without a separate background erase. ResizeRedraw repaints the cell whenever
        ' it is resized.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.ResizeRedraw, True)
        ' Each instance adds its own handlers, so UpdateAll and ClearHasDataFlag on one cell reach
        ' every cell built so far.
        AddHandler UpdateCells, AddressOf SetDisplayDate
        AddHandler ClearCells, AddressOf ClearOwnFlag
    End Sub

    Public Shared Property ParentMonthView() As ctlMonthView
        Get
            Return m_ParentMonthView
        End Get
        Set(ByVal Value As ctlMonthView)
            m_ParentMonthView = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this moves no cell by itself. UpdateAll must be called afterwards for DisplayDate to
    ''' follow.
    ''' </summary>
    Public Shared Property ZeroDate() As Date
        Get
            Return m_dtmZeroDate
        End Get
        Set(ByVal Value As Date)
            m_dtmZeroDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Only its Month is compared in OnPaint, and nothing is invalidated here, so the grey shading
    ''' changes on the next repaint.
    ''' </summary>
    Public Shared Property ControlDate() As Date
        Get
            Return m_dtmControlDate
        End Get
        Set(ByVal Value As Date)
            m_dtmControlDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing the index does not recompute DisplayDate. That happens only when UpdateCells is
    ''' raised.
    ''' </summary>
    Public Property IndexNumber() As Integer
        Get
            Return m_intIndexNumber
        End Get
        Set(ByVal Value As Integer)
            m_intIndexNumber = Value
        End Set
    End Property

    Public ReadOnly Property DisplayDate() As Date
        Get
            Return m_dtmDisplayDay
        End Get
    End Property

    Public Property HasData() As Boolean
        Get
            Return m_flgHasData
        End Get
        Set(ByVal Value As Boolean)
            m_flgHasData = Value
            ' Invalidate makes the bold blue day number appear or disappear at once.
            Me.Invalidate()
        End Set
    End Property

    Public Property DataObject() As SharedLib.ACCFlowDataPoints
        Get
            Return m_DataObject
        End Get
        Set(ByVal Value As SharedLib.ACCFlowDataPoints)
            m_DataObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes the date of every cell from the shared ZeroDate.
    ''' </summary>
    Public Sub UpdateAll()
        RaiseEvent UpdateCells()
    End Sub

    ''' <summary>
    ''' Clears HasData and DataObject on every cell.
    ''' </summary>
    Public Sub ClearHasDataFlag()
        RaiseEvent ClearCells()
    End Sub

    Public Sub SimumlateClick()
        ' The selection is stored before the repaint is requested, so the old gold cell turns back
        ' and this one turns gold in the same pass.
        m_intSelectedIndex = m_intIndexNumber
        RaiseEvent UpdateCells()
        RaiseEvent CellClicked(Me)
    End Sub

    Private Sub SetDisplayDate()
        ' IndexNumber 5 gives ZeroDate plus five days, and AddDays carries across month and year
        ' ends.
        m_dtmDisplayDay = m_dtmZeroDate.AddDays(m_intIndexNumber)
        Me.Invalidate()
    End Sub

    Private Sub ClearOwnFlag()
        m_DataObject = Nothing
        ' Going through HasData rather than the field also invalidates the cell.
        Me.HasData = False
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        SimumlateClick()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim back As Color = Color.White
        ' Later checks win: gold for the selected cell overrides grey for another month, which
        ' overrides white.
        If m_dtmDisplayDay.Month <> m_dtmControlDate.Month Then back = Color.LightGray
        If m_intSelectedIndex = m_intIndexNumber Then back = Color.Gold
        e.Graphics.Clear(back)
        ' The Font is created on every paint and disposed below. IIf returns Object, which is
        ' converted to FontStyle here.
        Dim fnt As New Font(Me.Font, IIf(m_flgHasData, FontStyle.Bold, FontStyle.Regular))
        ' The Brushes members are shared system brushes, so they are not disposed.
        Dim br As Brush = IIf(m_flgHasData, Brushes.Blue, Brushes.Black)
        e.Graphics.DrawString(m_dtmDisplayDay.Day.ToString, fnt, br, 1, 1)
        fnt.Dispose()
        ' Subtracting 1 keeps the right and bottom edges of the border inside the client area.
        e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Me.Width - 1, Me.Height - 1)
    End Sub
End Class
