Imports IMSCore.CoreFramework

''' <summary>
''' One station group row of ctlStationSettings' group grid: its name, cycle and soak (H:MM), cycle
''' and soak mode and flow.
''' </summary>
Public Class SSGRecord
    Public Sub New(ByVal group As SSG)
        Name = group.Name
        Dim ts As TimeSpan = TimeSpan.FromMinutes(group.CycleTime)
        Cycle = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
        ts = TimeSpan.FromMinutes(group.SoakTime)
        Soak = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
        CycleSoakMode = group.CycleSoadMode
        Flow = CStr(group.WaterFlow)
    End Sub

    Public Property Name As String
    Public Property Cycle As String
    Public Property Soak As String
    Public Property CycleSoakMode As ControllerEmulation.SharedLib.CycleSoakMode
    Public Property Flow As String
End Class

''' <summary>The rows of the group grid, in SSGList order.</summary>
Public Class SSGRecords
    Inherits System.Collections.ArrayList
End Class
