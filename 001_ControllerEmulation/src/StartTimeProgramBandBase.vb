''' <summary>
''' Provides three subclasses of StartTimeProgramBand, each adding a link to a parent program.
''' ACCStartTimeEvent stores that link in an overridable property. ACCETStartTimeEvent builds on it
''' with IsETProgramEvent, which is true only when the parent implements IETProgram and reports
''' IsEnabledForET; a Nothing or non-ET parent gives false. BControllerStartTimeEvent keeps its own
''' parent link plus an NWWScaleFactor that starts at 1.0.
''' </summary>
Public Class ACCStartTimeEvent
    Inherits StartTimeProgramBand
    Private m_ParentProgram As IProgram

    Public Overridable Property ParentProgram() As IProgram
        Get
            Return m_ParentProgram
        End Get
        Set(ByVal Value As IProgram)
            m_ParentProgram = Value
        End Set
    End Property
End Class

Public Class ACCETStartTimeEvent
    Inherits ACCStartTimeEvent
    Public ReadOnly Property IsETProgramEvent() As Boolean
        Get
            If TypeOf MyBase.ParentProgram Is IETProgram Then
                If CType(MyBase.ParentProgram, IETProgram).IsEnabledForET Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property
End Class

Public Class BControllerStartTimeEvent
    Inherits StartTimeProgramBand
    Private m_ParentProgram As IProgram
    Private m_NWWScaleFactor As Double = 1.0

    Public Property ParentProgram() As IProgram
        Get
            Return m_ParentProgram
        End Get
        Set(ByVal Value As IProgram)
            m_ParentProgram = Value
        End Set
    End Property
    Public Property NWWScaleFactor() As Double
        Get
            Return m_NWWScaleFactor
        End Get
        Set(ByVal Value As Double)
            m_NWWScaleFactor = Value
        End Set
    End Property
End Class
