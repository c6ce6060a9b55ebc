' The station reports frmStationEventsReport shows, one for each controller family. Each is a report
' of its own over the report renderer's ReportClass; the renderer draws from the data set given to
' SetDataSource, narrowed by the report's RecordSelectionFormula.

''' <summary>Station events of the MCC controllers (table StationEvents).</summary>
Public Class crStationEvents
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName As String = "crStationEvents.rpt"
End Class

''' <summary>Stations of the PC controllers (view vw_ProcStations).</summary>
Public Class crProcStations
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName As String = "crProcStations.rpt"
End Class

''' <summary>Stations of the ICC controllers (view vw_ICCStations).</summary>
Public Class crICCStations
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName As String = "crICCStations.rpt"
End Class

''' <summary>Stations of the SRC controllers (view vw_SRCStations).</summary>
Public Class crSRCStations
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName As String = "crSRCStations.rpt"
End Class
