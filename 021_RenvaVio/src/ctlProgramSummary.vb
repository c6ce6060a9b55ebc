Imports IMSCore.CoreFramework

''' <summary>
''' The summary row under the program slots of ctlProgramming: for each program of the controller,
''' its total run time per start and per program, in columns as wide as the slots above.
''' </summary>
Public Class ctlProgramSummary
    Inherits System.Windows.Forms.UserControl

    Private m_Controller As ControllerBase
    Private m_ColumnOneWidth As Integer = 107
    Private m_GeneralColumnWidth As Integer = 91

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property Controller() As ControllerBase
        Get
            Return m_Controller
        End Get
        Set(ByVal value As ControllerBase)
            m_Controller = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Width of the caption column, lined up with the slots' left panel.</summary>
    Public Property ColumnOneWidth() As Integer
        Get
            Return m_ColumnOneWidth
        End Get
        Set(ByVal value As Integer)
            m_ColumnOneWidth = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>Width of each program's column, the program slot width.</summary>
    Public Property GeneralColumnWidth() As Integer
        Get
            Return m_GeneralColumnWidth
        End Get
        Set(ByVal value As Integer)
            m_GeneralColumnWidth = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rowHeight As Integer = Me.ClientSize.Height \ 2
        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
        TextRenderer.DrawText(e.Graphics, "Run time / start", Me.Font, New Rectangle(0, 0, m_ColumnOneWidth, rowHeight), Me.ForeColor, flags)
        TextRenderer.DrawText(e.Graphics, "Run time / program", Me.Font, New Rectangle(0, rowHeight, m_ColumnOneWidth, rowHeight), Me.ForeColor, flags)
        If m_Controller Is Nothing OrElse m_Controller.ProgramsList Is Nothing Then Exit Sub
        Dim x As Integer = m_ColumnOneWidth
        flags = flags Or TextFormatFlags.HorizontalCenter
        For Each prog As ProgramBase In m_Controller.ProgramsList
            TextRenderer.DrawText(e.Graphics, prog.TotalProgramRuntimePerStartFormatted, Me.Font, New Rectangle(x, 0, m_GeneralColumnWidth, rowHeight), Me.ForeColor, flags)
            TextRenderer.DrawText(e.Graphics, prog.TotalProgramRuntimePerProgramFormatted, Me.Font, New Rectangle(x, rowHeight, m_GeneralColumnWidth, rowHeight), Me.ForeColor, flags)
            x += m_GeneralColumnWidth
        Next
    End Sub

End Class
