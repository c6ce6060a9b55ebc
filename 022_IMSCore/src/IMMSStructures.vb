''' <summary>
''' Plain data holders for requests to add a site, a controller or stations. Each carries the type,
''' count, name or address to use, set through a constructor or directly, since every field is
''' public. Station counts arrive as Short and are stored as Integer. The parameterless constructors
''' leave the defaults.
''' </summary>
Public Module IMMSStructures

    Public Class SiteData_Add
        Public siteType As IMMSEnums.SiteType_e

        Public Sub New()

        End Sub

        Public Sub New(ByVal sType As IMMSEnums.SiteType_e)
            siteType = sType
        End Sub
    End Class

    Public Class ControllerData_Add
        Public ctlrType As IMMSEnums.ControllerType_e
        Public stationsToAdd As Integer
        Public Name As String
        Public ctlAddress As Integer

        Public Sub New()

        End Sub
        Public Sub New(ByVal ctType As IMMSEnums.ControllerType_e, ByVal numStations As Short, ByVal nameVal As String, ByVal address As Integer)
            ctlrType = ctType
            stationsToAdd = numStations
            Name = nameVal
            ctlAddress = address
        End Sub
    End Class

    Public Class StationData_Add
        Public stationsToAdd As Integer

        Public Sub New()

        End Sub
        Public Sub New(ByVal iVal As Short)
            stationsToAdd = iVal
        End Sub

    End Class


End Module
