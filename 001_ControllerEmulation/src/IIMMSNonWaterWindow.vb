' Adds to INonWaterWindow a check for activity between two dates.
Imports SharedLib

#Region " stuff from cmet stuff "
Public Interface IIMMSNonWaterWindow
  Inherits INonWaterWindow
  Function IsActiveAtTime(ByVal dt1 As Date, ByVal dt2 As Date) As Boolean
End Interface

#End Region
