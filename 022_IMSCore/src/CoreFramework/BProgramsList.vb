' Pairs a flag with an array of BProgram objects that starts as four empty slots, indexes 0 to 3;
' Programs returns or replaces that same array, not a copy.
Namespace CoreFramework
Public Class BProgramsList
    Private _icc As Boolean
    Private _programs(3) As BProgram

    Public Property ICC() As Boolean
        Get
            Return _icc
        End Get
        Set(ByVal Value As Boolean)
            _icc = Value
        End Set
    End Property

    Public Property Programs() As BProgram()
        Get
            Return _programs
        End Get
        Set(ByVal Value As BProgram())
            _programs = Value
        End Set
    End Property


End Class
End Namespace
