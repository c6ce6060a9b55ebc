' Defines one start-time band used in emulation. It extends BasicProgramEvent with emulation
' flags: a slot factor, a stacking rule that defaults to Stack_e, and an NWW-violation marker. It
' also carries its sub-events and an ordering used when band lists are sorted. CompareTo puts
' bands whose RunDate is "OFF" ahead of all timed bands. It then orders bands by desired start
' time, breaking ties by program index and then by the parent start time's LocalID.
Imports L337Toolkit
<Serializable()> _
Partial Public Class StartTimeProgramBand
  Inherits BasicProgramEvent
    Implements IComparable

    Private m_SlotFactor As Integer
    Public IsProgramF As Boolean
    Public IsICCProgramD As Boolean
    Public smartStackSSGSimultaneousMax As Integer
    Public HasSSG As Boolean

    Private m_StackingRule As ProgramStackOverlapSetting = ProgramStackOverlapSetting.Stack_e
    ''' <summary>
    ''' Starts as an empty collection, so SubEvents is not Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private m_SubEvents As New EMUSubEvents
    Private m_ViolatesNWW As Boolean

    ' True if the start time could not fit into a ET..., only used in the controller emulator, 
    ' will not get the SmartOverwriteEvent when set true...
    Public Property ViolatesNWW() As Boolean
        Get
            Return m_ViolatesNWW
        End Get
        Set(ByVal Value As Boolean)
            m_ViolatesNWW = Value
        End Set
    End Property

    Public Property SlotFactor() As Integer
        Get
            Return m_SlotFactor
        End Get
        Set(ByVal Value As Integer)
            m_SlotFactor = Value
        End Set
    End Property
    Public Property StackingRule() As ProgramStackOverlapSetting
        Get
            Return m_StackingRule
        End Get
        Set(ByVal Value As ProgramStackOverlapSetting)
            m_StackingRule = Value
        End Set
    End Property

    ''' <summary>
    ''' The answer comes from the parent start time. With no parent, a bare Exception is thrown
    ''' instead of returning a default.
    ''' </summary>
    Public Function IsOff() As Boolean
        If Me.ParentStartTime IsNot Nothing Then
            Return Me.ParentStartTime.IsOff
        Else
            Dim isoff1 As Boolean = True
            Throw New Exception
        End If
    End Function
    Public Property SubEvents() As EMUSubEvents

        Get
            Return m_SubEvents
        End Get
        Set(ByVal Value As EMUSubEvents)
            m_SubEvents = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-band argument, or any exception such as a missing parent, leaves the function without
    ''' a Return, so it yields 0 and the two bands count as equal. Example: two bands both desired
    ''' at 06:00, from programs with ProgramIndex 2 and 1, give holdcmp = 1 and return 1, so the
    ''' band from program 1 sorts first.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Try
            If TypeOf obj Is StartTimeProgramBand Then
                Dim st2, st1 As Date
                Dim stp As StartTimeProgramBand = CType(obj, StartTimeProgramBand)
                ' If both bands are OFF, the result is 0. If only this band is OFF, the result is
                ' -1, so OFF bands lead the sorted list.
                If Me.RunDate = "OFF" Then
                    If stp.RunDate = "OFF" Then
                        Return 0
                    Else
                        Return -1
                    End If
                End If
                If stp.RunDate = "OFF" Then Return 1
                st2 = stp.StartTimeDesired
                st1 = Me.StartTimeDesired
                If Me.ParentStartTime.ParentProgram.ProgramIndex = stp.ParentStartTime.ParentProgram.ProgramIndex Then
                    If st1 > st2 Then
                        Return 1
                    ElseIf st1 = st2 Then
                        ' Equal times within one program are ordered by the LocalID difference.
                        ' For example, LocalID 3 against LocalID 1 returns 2, so LocalID 1 comes
                        ' first.
                        Return Me.ParentStartTime.LocalID - stp.ParentStartTime.LocalID
                    Else
                        Return -1
                    End If
                Else
                    If st1 > st2 Then
                        Return 1
                    ElseIf st1 = st2 Then
                        Dim holdcmp As Integer
                        holdcmp = Me.ParentStartTime.ParentProgram.ProgramIndex - stp.ParentStartTime.ParentProgram.ProgramIndex
                        If holdcmp = 0 Then
                            Return Me.ParentStartTime.LocalID - stp.ParentStartTime.LocalID
                        ElseIf holdcmp > 0 Then
                            Return 1
                        Else
                            Return -1
                        End If
                    Else
                        Return -1
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Function
End Class
