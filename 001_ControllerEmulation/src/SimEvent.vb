' Holds one simulated event and orders events by calendar date and then by start time, so that a
' list of events sorts chronologically.
#Region "Event Classes"
Public Class SimEvent
    Implements IComparable

    Public EventID_se As Long
    Public LocalID_se As Long 'ID used to separate valve on same virtual controller (elminated in the future)
    Public StationID_se As Long
    Public ControllerRef As IController
    Public SiteID_se As Long
    Public ProgramLocalID_se As Long
    Public EventDate_se As Date
    Public StartTime_se As Date
    Public Duration_se As Long
    Public WaterFlowFactor_se As Single
    Public EventStatus_se As SimEventStatus

    ''' <summary>
    ''' Returns 1 when the other event falls on an earlier day and -1 when it falls on a later day;
    ''' on the same day it returns the start-time difference in whole minutes, so 08:30 against
    ''' 08:00 gives 30.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        Try
            If DirectCast(obj, SimEvent).EventDate_se.Date < Me.EventDate_se.Date Then
                Return 1
            End If

            If DirectCast(obj, SimEvent).EventDate_se.Date = Me.EventDate_se.Date Then
                Return CInt((Me.StartTime_se - DirectCast(obj, SimEvent).StartTime_se).TotalMinutes)
            End If

            Return -1

        Catch excjs As Exception

        End Try

    End Function
End Class

#End Region
