Namespace Tools

    Public Enum eMapDrawingUnitsMetricDistanceChoices
        eMeters = 0
        eCentimeters = 1
        eKilometers = 2
    End Enum

    ''' <summary>Conversions of map measures, which are kept in feet, to metric units.</summary>
    Public NotInheritable Class Utilities

        Private Const MetersPerFoot As Double = 0.3048

        Private Shared Function MetersPer(ByVal choice As eMapDrawingUnitsMetricDistanceChoices) As Double
            Select Case choice
                Case eMapDrawingUnitsMetricDistanceChoices.eCentimeters
                    Return 0.01
                Case eMapDrawingUnitsMetricDistanceChoices.eKilometers
                    Return 1000
            End Select
            Return 1
        End Function

        ''' <summary>A length in feet in the chosen metric unit.</summary>
        Public Shared Function ConvertDistanceUnits(ByVal feet As Double, ByVal choice As eMapDrawingUnitsMetricDistanceChoices) As Double
            Return feet * MetersPerFoot / MetersPer(choice)
        End Function

        ''' <summary>An area in square feet in the chosen metric unit squared.</summary>
        Public Shared Function ConvertAreaUnits(ByVal squareFeet As Double, ByVal choice As eMapDrawingUnitsMetricDistanceChoices) As Double
            Return squareFeet * (MetersPerFoot / MetersPer(choice)) ^ 2
        End Function

    End Class

End Namespace
