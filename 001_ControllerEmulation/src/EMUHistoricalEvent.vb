''' <summary>
''' Holds one recorded emulation event: the controller and program it belongs to, its start time and
''' date, its duration, and its water flow with the unit that flow is measured in. The constructor
''' sets the controller and program links. IsValid is true only when both links are non-null.
''' ControllerID and ProgramID read through to the linked objects and return -1 when a link is
''' Nothing, so callers can read the IDs without checking for null first. Every other property is a
''' plain stored value with no validation or conversion.
''' </summary>
Public Class EMUHistoricalEvent
    Private m_ID As Integer
    Private m_Controller As IController
    Private m_Program As IProgram
    Private m_StartTime As Date
    Private m_EventDate As Date
    Private m_Duration As Integer
    Private m_WaterFlow As Single
    Private m_Unit As WaterFlowSetting_e

    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me.Controller IsNot Nothing AndAlso Me.Program IsNot Nothing Then Return True

            Return False
        End Get
    End Property
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property
    Public Property Controller() As IController
        Get
            Return m_Controller
        End Get
        Set(ByVal value As IController)
            m_Controller = value
        End Set
    End Property
    Public Property Program() As IProgram
        Get
            Return m_Program
        End Get
        Set(ByVal value As IProgram)
            m_Program = value
        End Set
    End Property
    Public ReadOnly Property ControllerID() As Integer
        Get
            If Me.Controller IsNot Nothing Then Return Me.Controller.ControllerID
            Return -1
        End Get
    End Property
    Public ReadOnly Property ProgramID() As Integer
        Get
            If Me.Program IsNot Nothing Then Return Me.Program.ProgramID
            Return -1
        End Get
    End Property
    Public Property StartTime() As Date
        Get
            Return m_StartTime
        End Get
        Set(ByVal value As Date)
            m_StartTime = value
        End Set
    End Property
    Public Property EventDate() As Date
        Get
            Return m_EventDate
        End Get
        Set(ByVal value As Date)
            m_EventDate = value
        End Set
    End Property
    Public Property Duration() As Integer
        Get
            Return m_Duration
        End Get
        Set(ByVal value As Integer)
            m_Duration = value
        End Set
    End Property
    Public Property WaterFlow() As Single
        Get
            Return m_WaterFlow
        End Get
        Set(ByVal value As Single)
            m_WaterFlow = value
        End Set
    End Property
    Public Property Unit() As WaterFlowSetting_e
        Get
            Return m_Unit
        End Get
        Set(ByVal value As WaterFlowSetting_e)
            m_Unit = value
        End Set
    End Property

    Public Sub New(ByVal ctlr As IController, ByVal prog As IProgram)
        Me.Controller = ctlr
        Me.Program = prog
    End Sub
End Class
