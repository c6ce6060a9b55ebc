' Keeps a typed list of pump/master valve entries, each holding two free-text strings. Alongside
' it, a small record pairs an ACC controller with a correction action and reports the controller's
' station counts. The counts are read from the controller on each access, and they fall back to 0
' when that read throws.
Imports IMSCore.CoreFramework

Public Class PumpMasterValveMatrix : Inherits System.Collections.CollectionBase
    Default Public Property item(ByVal index As Integer) As PumpMasterValve
        Get
            ' The cast fails if anything other than a PumpMasterValve was put into the inner list,
            ' and an index outside 0 to Count-1 throws from the list itself.
            Return DirectCast(InnerList(index), PumpMasterValve)
        End Get
        Set(ByVal value As PumpMasterValve)
            InnerList(index) = value
        End Set
    End Property

    Public Sub Add(ByRef val As PumpMasterValve)
        InnerList.Add(val)
    End Sub

    Public Sub Remove(ByRef obj As PumpMasterValve)
        ' PumpMasterValve does not override Equals, so this removes the first entry that is the
        ' same instance, and an entry that is not in the list is ignored.
        InnerList.Remove(obj)
    End Sub
End Class

Public Class PumpMasterValve
    Private m_PMV As String
    Private m_SettingType As String

    Public Property P_MV() As String
        Get
            Return m_PMV
        End Get
        Set(ByVal value As String)
            m_PMV = value
        End Set
    End Property

    Public Property SettingType() As String
        Get
            Return m_SettingType
        End Get
        Set(ByVal value As String)
            m_SettingType = value
        End Set
    End Property


End Class

Public Class ControllerCommCheckInfo

    Private _ctlr As ACCController
    Private _action As ControllerCorrectionAction = ControllerCorrectionAction.NONE

    Public Property CorrectionAction() As ControllerCorrectionAction
        Get
            Return _action
        End Get
        Set(ByVal value As ControllerCorrectionAction)
            _action = value
        End Set
    End Property

    Public Property Controller() As ACCController
        Get
            Return _ctlr
        End Get
        Set(ByVal value As ACCController)
            _ctlr = value
        End Set
    End Property

    Public ReadOnly Property TrueStationCount() As Integer
        Get
            Try
                Return CInt(_ctlr.TrueStationSize)
            Catch ex As Exception
                ' Nothing converts to 0 for an Integer, so a missing controller or a failed
                ' conversion reads as zero stations; the same holds for SoftwareStationCount.
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property SoftwareStationCount() As Integer
        Get
            Try
                Return _ctlr.StationList.Count
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Sub New(ByVal ctlr As ACCController)
        Controller = ctlr
    End Sub
End Class
