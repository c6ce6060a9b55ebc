''' <summary>
''' Orders events by a text key of start date, emulated start time and station. For example,
''' station 7 at 06:05:00 gives "yyyy-MM-dd-06-05-00-007". Exceptions are logged, not shown, and
''' the pair then compares as 0.
''' </summary>
Public Class SortEmuByStartThenStation
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Each comparer instance creates its own handler tagged "Emulator". Make and Compare both pass
    ''' exceptions to it rather than letting them reach the sort.
    ''' </summary>
    Private myexhand As New L337Toolkit.UnexpectedExceptionHandler("Emulator")

    ''' <summary>
    ''' Takes the date from StartDate and the time of day from StartTimeEmulated, so the event's
    ''' band must be set. Returns Nothing for a Nothing event or after a handled exception.
    ''' </summary>
    Private Function Make(ByVal x As EMUSubEvent) As String
        Try
            Dim arr As String()
            Dim text As String
            ' A Nothing event skips the block and makes the function return Nothing.
            If x Is Nothing = False Then
                Dim month, day, year, hour, minute, second As String
                month = Format(x.StartDate.Month, "00")
                day = Format(x.StartDate.Day, "00")
                ' "00" pads to at least two digits, so a four-digit year stays whole and keeps the
                ' same width as other ordinary years.
                year = Format(x.StartDate.Year, "00")
                hour = Format(x.StartTimeEmulated.Hour, "00")
                minute = Format(x.StartTimeEmulated.Minute, "00")
                second = Format(x.StartTimeEmulated.Second, "00")
                arr = New String() {year, month, day, hour, minute, second}
                text = String.Join("-", arr)
                Return text
            End If
        Catch ee As Exception
            myexhand.HandleException(ee, False)
        End Try
    End Function

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Try
            Dim xtext, ytext As String
            Dim xevent As EMUSubEvent = CType(x, EMUSubEvent)
            Dim yevent As EMUSubEvent = CType(y, EMUSubEvent)
            ' The station LocalID is padded to three digits so text order matches numeric order
            ' for IDs 0 to 999. For example, 7 becomes "007" and sorts before "012", whereas
            ' unpadded "7" would sort after "12".
            xtext = (Make(xevent)) & "-" & Format(xevent.ParentRuntTime.StationDevice.LocalID, "000")
            ytext = (Make(yevent)) & "-" & Format(yevent.ParentRuntTime.StationDevice.LocalID, "000")
            ' Plain string comparison is enough because every field has a fixed width for these
            ' ranges. Earlier date and time sort first, and station settles ties.
            If xtext > ytext Then
                Return 1
            ElseIf xtext = ytext Then
                Return 0
            Else
                Return -1
            End If
        Catch ee As Exception
            myexhand.HandleException(ee, False)
        End Try

    End Function
End Class

''' <summary>
''' Compares only the padded station LocalID, so events at the same station compare as 0. Their
''' relative order is then left to the sort, and Array.Sort and ArrayList.Sort are not stable.
''' </summary>
Public Class SortByByStationThenStart
    Implements System.Collections.IComparer

    Private myexhand As New L337Toolkit.UnexpectedExceptionHandler("Emulator")


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' If either argument is not an EMUSubEvent or has no runtime, the exception goes to the
        ' handler and the function returns 0.
        Try
            Dim xtext, ytext As String
            Dim xevent As EMUSubEvent = CType(x, EMUSubEvent)
            Dim yevent As EMUSubEvent = CType(y, EMUSubEvent)
            xtext = Format(xevent.ParentRuntTime.StationDevice.LocalID, "000")
            ytext = Format(yevent.ParentRuntTime.StationDevice.LocalID, "000")
            If xtext > ytext Then
                Return 1
            ElseIf xtext = ytext Then
                Return 0
            Else
                Return -1
            End If
        Catch ee As Exception
            myexhand.HandleException(ee, False)
        End Try
    End Function
End Class
