' Holds the shared state of a serial exchange with a hub: an ordered queue of communication
' actions, an index into it, completion and success flags, the current context and a packet buffer
' index. clsBufferMGR owns the action list, which callers fill through AddCommAction and empty
' through ResetControllerBuffers. Each SiCiCommAction pairs a payload with a type, a context and
' an expected response byte. SiCiCommCommand groups a context with its own action list, and
' SiCiPacket wraps one raw byte array, collected in SiCiPackets.
Imports System.threading
Imports IMMSCore
Imports System.IO.Ports
Public Class clsBufferMGR
    Private _currentContext As SiCiCommContext = SiCiCommContext.Idle

    Private _currentAction As SiCiCommAction = New SiCiCommAction
    Private _siteInterface As clsHub
    Public WithEvents _commPort As SerialPort
    Private _currentProgramPacketBufferIndex As Integer

    Private _bCommandCompleted As Boolean
    Private _bCommandSucceeded As Boolean

    Private _iCurrentCAIndex As Integer


    ''' <summary>
    ''' Position in CommActions of the action being worked on; nothing here checks it against the
    ''' list's count, so callers must keep it between 0 and Count - 1.
    ''' </summary>
    Property CurrentCAIndex() As Integer
        Get
            Return _iCurrentCAIndex
        End Get
        Set(ByVal value As Integer)
            _iCurrentCAIndex = value
        End Set
    End Property

    Private _lCommActions As List(Of SiCiCommAction)
    Property CommActions() As List(Of SiCiCommAction)
        Get
            Return _lCommActions
        End Get
        Set(ByVal value As List(Of SiCiCommAction))
            _lCommActions = value
        End Set
    End Property
    ''' <summary>
    ''' Appends to the end, so actions keep the order they were added in; throws if CommActions was
    ''' replaced with Nothing, since this call has no handler.
    ''' </summary>
    Sub AddCommAction(ByVal ca As SiCiCommAction)

        _lCommActions.Add(ca)
    End Sub

    Property SiteInterface() As clsHub
        Get
            Return _siteInterface
        End Get
        Set(ByVal value As clsHub)
            _siteInterface = value
        End Set
    End Property
    Property CommandCompleted() As Boolean
        Get
            Return _bCommandCompleted
        End Get
        Set(ByVal value As Boolean)
            _bCommandCompleted = value
        End Set
    End Property
    Property CommandSucceeded() As Boolean
        Get
            Return _bCommandSucceeded
        End Get
        Set(ByVal value As Boolean)
            _bCommandSucceeded = value
        End Set
    End Property

    Property CurrentContext() As SiCiCommContext
        Get
            Return _currentContext
        End Get
        Set(ByVal value As SiCiCommContext)
            _currentContext = value
        End Set
    End Property
    Property CurrentProgramPacketBufferIndex() As Integer
        Get
            Return _currentProgramPacketBufferIndex
        End Get
        Set(ByVal value As Integer)
            _currentProgramPacketBufferIndex = value
        End Set
    End Property


    ''' <summary>
    ''' Creates the action list up front so AddCommAction and ResetControllerBuffers work straight
    ''' after construction; the private current action starts in the InitializeHub context with ACK
    ''' as its expected response.
    ''' </summary>
    Public Sub New()
        _currentAction.Context = SiCiCommContext.InitializeHub
        _currentAction.ExpectedSIResponse = SIResponse.ACK
        _lCommActions = New List(Of SiCiCommAction)
    End Sub

    ''' <summary>
    ''' Empties the queue but leaves CurrentCAIndex, the flags and the context as they were; any
    ''' exception, such as from a list set to Nothing, is caught and dropped, so the call then does
    ''' nothing.
    ''' </summary>
    Sub ResetControllerBuffers()
        Try
            CommActions.Clear()
        Catch ex As Exception

        End Try
    End Sub

End Class
Public Class SiCiCommCommand
    Private _context As SiCiCommContext
    Private _commList As SiCiCommList = New SiCiCommList
    Property Context() As SiCiCommContext
        Get
            Return _context
        End Get
        Set(ByVal value As SiCiCommContext)
            _context = value
        End Set
    End Property
    Property CommandList() As SiCiCommList
        Get
            Return _commList
        End Get
        Set(ByVal value As SiCiCommList)
            _commList = value
        End Set
    End Property

End Class
Public Class SiCiCommList
    Inherits List(Of SiCiCommAction)
End Class


Public Class SiCiPackets
    Inherits List(Of SiCiPacket)

End Class

Public Class SiCiPacket
    Private _data As Byte()
    ''' <summary>
    ''' Arrays are reference types, so the caller and this packet share one array and changes made
    ''' through either are seen by both.
    ''' </summary>
    Property Bytes() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
        End Set
    End Property
End Class

Public Class SiCiCommAction

    Private _data As Object
    Private _commActionType As SiCiCommActionType
    ''' <summary>
    ''' A new action is in the HailHub context until a caller assigns another.
    ''' </summary>
    Private _context As SiCiCommContext = SiCiCommContext.HailHub
    Private _expectedSIResponse As Byte


    Property Data() As Object
        Get
            Return _data
        End Get
        Set(ByVal value As Object)
            _data = value
        End Set
    End Property

    Property Type() As SiCiCommActionType
        Get
            Return _commActionType
        End Get
        Set(ByVal value As SiCiCommActionType)
            _commActionType = value
        End Set
    End Property

    Property Context() As SiCiCommContext
        Get
            Return _context
        End Get
        Set(ByVal value As SiCiCommContext)
            _context = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as one byte, so any response value assigned here must fit in 0 to 255.
    ''' </summary>
    Property ExpectedSIResponse() As Byte
        Get
            Return _expectedSIResponse
        End Get
        Set(ByVal value As Byte)
            _expectedSIResponse = value
        End Set
    End Property

End Class
