' Holds the graphic object collection for one view, together with a zoom factor and a scroll
' offset, and forwards drawing and hit testing to that collection. DrawObjects passes its scales
' straight through, and no member here applies ZoomDecimal or Transform; they are only stored and
' returned.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class EmuGraphicObjectsDB
#Region "Public Properties/Extended Functions"
    'Contains brivanix objects
    Private m_grObs As New BrivanixGraphicObjects

    Private m_zoomValue As Single 'If zooming
    Private m_transform As PointF 'If scrolling positions

    Public Property ZoomDecimal() As Single
        Get
            Return m_zoomValue
        End Get
        Set(ByVal Value As Single)
            m_zoomValue = Value
        End Set
    End Property

    Public Property Transform() As PointF
        Get
            Return m_transform
        End Get
        Set(ByVal Value As PointF)
            m_transform = Value
        End Set
    End Property

    Public Sub DrawObjects( _
          ByVal g As Graphics, _
          ByVal xscale As Single, _
          ByVal yscale As Single, _
          ByVal rect As RectangleF)
        GraphicObjects.DrawObjects(g, xscale, yscale, rect)
    End Sub

    Public Property GraphicObjects() As BrivanixGraphicObjects
        Get
            Return m_grObs
        End Get
        Set(ByVal Value As BrivanixGraphicObjects)
            m_grObs = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first object the collection reports at the point, or Nothing when no collection
    ''' is set or nothing is hit.
    ''' </summary>
    Public Function FindObject(ByVal pt As PointF) As BrivanixGraphicObject
        If Not m_grObs Is Nothing Then
            Return m_grObs.FindObjectAtPoint(pt)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests every object of the Values snapshot with its rectangle hit test and returns the first
    ''' match in hashtable order, or Nothing if no object overlaps.
    ''' </summary>
    Public Function FindObject(ByVal rect As RectangleF) As BrivanixGraphicObject
        If Not m_grObs Is Nothing Then
            For Each go As BrivanixGraphicObject In m_grObs.Values
                If go.HitTest(rect) = True Then Return go
            Next
        End If
        Return Nothing
    End Function

#End Region


End Class
