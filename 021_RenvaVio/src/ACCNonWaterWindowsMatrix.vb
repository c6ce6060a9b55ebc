''' <summary>
''' The rows of ctlACCNonWaterWindows' grid, one per program: its name and its non-water window's
''' start, end and notes as shown.
''' </summary>
Public Class ACCNonWaterWindowsMatrix
    Inherits System.Collections.Generic.List(Of ACCNonWaterWindowsItems)
End Class

Public Class ACCNonWaterWindowsItems
    Public Property Name As String
    Public Property StartTime As String
    Public Property EndTime As String
    Public Property Notes As String
End Class
