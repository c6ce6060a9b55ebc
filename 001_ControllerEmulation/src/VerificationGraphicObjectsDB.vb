' Holds a verification collection together with a zoom factor and a scroll offset, and answers
' point and rectangle hit tests against that collection. The collection starts as Nothing and must
' be assigned through GraphicObjects before a search can return an object; until then both
' FindObject overloads return Nothing. ZoomDecimal and Transform are stored and returned without
' being applied here.
#Region "Imports Statements"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

#End Region

#Region "VerificationGraphicObjectsDB Class"
Public Class VerificationGraphicObjectsDB


#Region "Members"

    'Publicly exposed DB Member properties

    Private m_grObs As VerificationGraphicItemBands

    Private m_zoomValue As Single 'If zooming

    Private m_transform As PointF 'If scrolling positions

#End Region

#Region "Publicly exposed Properties and functions"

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

    Public Property GraphicObjects() As VerificationGraphicItemBands
        Get
            Return m_grObs
        End Get
        Set(ByVal Value As VerificationGraphicItemBands)
            m_grObs = Value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the collection's first-hit point search, which follows dictionary order.
    ''' </summary>
    Public Function FindObject(ByVal pt As PointF) As BrivanixGraphicObject
        If Not m_grObs Is Nothing Then
            Return m_grObs.FindObjectAtPoint(pt)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks each object of the Values snapshot for overlap with the rectangle and returns the
    ''' first match; the order follows the hashtable, not insertion.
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

#End Region
