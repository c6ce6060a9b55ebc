' Keeps a serializable list of StartTimeProgramBand tied to an emulation date held as text. Sort
' delegates to the bands' CompareTo, so OFF bands come first and the rest follow by desired start
' time. PrintList writes each band that has a parent program to debug output. Exceptions in
' PrintList, Sort and GetParentStartTimeByID are routed to the exception handler instead of
' propagating.
Imports L337Toolkit
Imports System.Runtime.Serialization

<Serializable()> _
Public Class StartTimeProgramBands
    Inherits CollectionBase

    ''' <summary>
    ''' Field initializers don't run when a serialized instance is read back, so it is
    ''' recreated after deserialization.
    ''' </summary>
    <NonSerialized()> _
    Private m_ExceptionHandler As New UnexpectedExceptionHandler("IMMSSystem")

    ''' <summary>
    ''' Captured at construction in the current culture's short date format. A deserialized instance
    ''' keeps its stored value instead.
    ''' </summary>
    Private m_EmulationDate As String = Now.ToShortDateString

    <OnDeserialized()> _
    Private Sub RestoreExceptionHandler(ByVal context As StreamingContext)
        m_ExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
    End Sub

    Public Sub New()
        MyBase.new()
    End Sub
    Public Property EmulationDate() As String
        Get
            Return m_EmulationDate
        End Get
        Set(ByVal Value As String)
            m_EmulationDate = Value
        End Set
    End Property

    Public Sub PrintList()
        Try
            Dim stpBand As StartTimeProgramBand
            Dim str As String
            For Each stpBand In Me.InnerList
                If (stpBand.ParentStartTime IsNot Nothing AndAlso stpBand.ParentStartTime.ParentProgram IsNot Nothing) Then
                    str = stpBand.ParentStartTime.ParentProgram.ControllerName & ",Prog Index : " & stpBand.ParentStartTime.ParentProgram.ProgramIndex.ToString & _
                        ",Start Time Index : " & stpBand.ParentStartTime.LocalID.ToString & ", StartTime = " & stpBand.StartTimeDesired.ToString & _
                        ",StartTime Emulated = " & stpBand.StartTimeEmulated.ToShortTimeString & _
                        ", ProgramStartTimeEvent Duration : " & (TimeSpan.FromSeconds(stpBand.Duration)).ToString
                    System.Diagnostics.Debug.WriteLine(str)
                End If
            Next
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Public Sub Sort()
        Try
            Me.InnerList.Sort()
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first band whose parent start time has the given ID, skipping bands with no
    ''' parent. It returns Nothing when no band matches, and also after a handled exception, because
    ''' the function then ends without a Return.
    ''' </summary>
    Public Function GetParentStartTimeByID(ByVal id As Integer) As StartTimeProgramBand
        Try
            For Each stpb As StartTimeProgramBand In Me.InnerList
                If (stpb.ParentStartTime IsNot Nothing _
                    AndAlso stpb.ParentStartTime.ID = id) Then
                    Return stpb
                End If
            Next
            Return Nothing
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, False)
        End Try
    End Function

    Default Public Property Item(ByVal iIndex As Integer) As StartTimeProgramBand
        Get
            Return CType(Me.InnerList.Item(iIndex), StartTimeProgramBand)
        End Get
        Set(ByVal Value As StartTimeProgramBand)
            Me.InnerList.Item(iIndex) = Value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean from the inner list comes back boxed and typed as Object.
    ''' </summary>
    Public Function Contains(ByVal stProgEve As StartTimeProgramBand) As Object
        Return Me.InnerList.Contains(stProgEve)
    End Function

    Public Sub Add(ByVal stProgEve As StartTimeProgramBand)
        Me.InnerList.Add(stProgEve)
    End Sub
    ''' <summary>
    ''' Items that are not StartTimeProgramBand are dropped silently. The rest go straight into
    ''' InnerList and bypass Add.
    ''' </summary>
    Public Sub AddRange(ByVal icol As ICollection)
        Dim o As Object
        For Each o In icol
            If TypeOf o Is StartTimeProgramBand Then
                Me.InnerList.Add(o)
            End If
        Next
    End Sub

    Public Sub Remove(ByVal stProgEve As StartTimeProgramBand)
        Me.InnerList.Remove(stProgEve)
    End Sub

End Class
