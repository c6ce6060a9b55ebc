' Holds one station's scheduled event as a value type whose CompareTo orders events by start time,
' then by station number, so arrays of them can be sorted.
Namespace AccCoreFramework

    Public Structure phxStructEventInfo
        Implements IComparable

        Public StationNo As Integer
        Public StartTime As Integer
        Public Runtime As Integer

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' CType throws InvalidCastException if obj is some other type. Runtime is never
            ' compared, so two events with the same start and station compare equal.
            Dim other As phxStructEventInfo = CType(obj, phxStructEventInfo)
            If StartTime < other.StartTime Then
                Return -1
            End If
            If StartTime > other.StartTime Then
                Return 1
            End If
            If StationNo < other.StationNo Then
                Return -1
            End If
            If StationNo > other.StationNo Then
                Return 1
            End If
            Return 0
        End Function

    End Structure

End Namespace
