Imports System.Drawing.Drawing2D
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects

Namespace Tools

    ''' <summary>A displacement from a start point to an end point.</summary>
    Public Class SMVector

        Private m_start As PointF
        Private m_end As PointF
        Private m_dx As Single
        Private m_dy As Single

        Public Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
            m_start = pt1
            m_end = pt2
            UpdateVector()
        End Sub

        Public Property DX() As Single
            Get
                Return m_dx
            End Get
            Set(ByVal value As Single)
                m_dx = value
            End Set
        End Property

        Public Property DY() As Single
            Get
                Return m_dy
            End Get
            Set(ByVal value As Single)
                m_dy = value
            End Set
        End Property

        ''' <summary>Works DX and DY out again from the two points.</summary>
        Public Function UpdateVector() As Boolean
            m_dx = m_end.X - m_start.X
            m_dy = m_end.Y - m_start.Y
            Return True
        End Function

        ''' <summary>Moves the map object by the vector.</summary>
        Public Sub DisplaceGraphicObject(ByVal oent As SMGraphicObject)
            oent.Move(m_dx, m_dy)
            oent.LastPosition = oent.Rectangle.Location
        End Sub

    End Class

End Namespace
