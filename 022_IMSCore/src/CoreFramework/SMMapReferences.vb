Imports ControllerEmulation.SharedLib

Namespace CoreFramework
''' <summary>
''' Represents a collection of smmapreference objects.
''' </summary>
''' <remarks>This class maintains a count of all items that might be considered root.  If .Add or .Remove is called to manipulate the list
''' the root candidate count is also incremented or decremented when appropriate.  Unless you want to bypass
''' the conditional and/or count incrementation, always use this class when manipulating the collection.</remarks>
Public Class SMMapReferences
    Inherits System.Collections.Generic.List(Of SMMapReference)

    ''' <summary>
    ''' Number of items that were root candidates when added. It is maintained only by the Add and
    ''' Remove below.
    ''' </summary>
    Private m_globalOrOverviewcount As Integer

    Public ReadOnly Property GlobalOrOverviewCount() As Integer
        Get
            Return m_globalOrOverviewcount
        End Get
    End Property
    ''' <summary>
    ''' Duplicates are ignored. Candidacy is read when adding and again when removing, so a
    ''' MapDesignation changed in between is not reflected in the count.
    ''' </summary>
    Public Overloads Sub Add(ByVal obj As SMMapReference)
        If (Not Me.Contains(obj)) Then
            If (obj.IsRootMapCandidate) Then
                m_globalOrOverviewcount += 1
            End If
            MyBase.Add(obj)
        End If
    End Sub
    Public Overloads Sub Remove(ByVal obj As SMMapReference)
        If (Me.Contains(obj)) Then
            If (obj.IsRootMapCandidate) Then
                m_globalOrOverviewcount -= 1
                ' Keeps the count from going below zero.
                If (m_globalOrOverviewcount < 0) Then
                    m_globalOrOverviewcount = 0
                End If
            End If
            MyBase.Remove(obj)
        End If
    End Sub

End Class
End Namespace
