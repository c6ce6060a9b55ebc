Imports Xunit
Imports ETCalc

Public Class ETCalcTests
    ''' <summary>
    ''' Builds a fresh calculator with the same soil, plant, variety, sun, maturity and rotor
    ''' settings each time, so every test starts from Kc 0.5375 and the 0.5 * 0.9 rate used in the
    ''' runtime arithmetic.
    ''' </summary>
    Private Shared Function EstablishedFescueOnSand() As ETCalc.ETCalc
        Dim calc As New ETCalc.ETCalc()
        calc.SoilType = ETCalc.ETCalc.eSoilType.SOIL_SAND
        calc.PlantType = ETCalc.ETCalc.ePlantType.GRASS
        calc.Variety = ETCalc.ETCalc.eVariety.GRASS_FESCUE
        calc.SunExposure = ETCalc.ETCalc.eSunExposure.SUN_PART
        calc.Maturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
        calc.SprinklerType = ETCalc.ETCalc.eSprinklerType.ROTOR
        Return calc
    End Function

    <Fact>
    Public Sub RuntimeReplacesTheDeficitAtTheRotorRate()
        Dim calc = EstablishedFescueOnSand()
        calc.WaterDeficit = 0.5
        ' Kc is a floating-point product of the chosen settings, so it is compared to six decimal
        ' places rather than exactly.
        Assert.Equal(0.5375, calc.Kc, 6)
        ' 60 * 0.5 * 0.5375 / (0.5 * 0.9) = 35.8 -> 36 minutes
        Assert.Equal(36, calc.Runtime)
    End Sub

    <Fact>
    Public Sub RuntimeIsRoundedOnceAfterDividing()
        Dim calc = EstablishedFescueOnSand()
        ' 60 * 0.01 * 0.5375 / (0.5 * 0.9) = 0.72 -> 1 minute, not 0
        calc.WaterDeficit = 0.01
        Assert.Equal(1, calc.Runtime)
        ' 60 * 0.2 * 0.5375 / 0.45 = 14.3 -> 14 minutes
        calc.WaterDeficit = 0.2
        Assert.Equal(14, calc.Runtime)
    End Sub

    <Fact>
    Public Sub DeficitIsClampedBetweenZeroAndTotalAvailableWater()
        Dim calc = EstablishedFescueOnSand()
        ' A deficit of 5 lies above the upper bound, so the setter keeps 0.85 * 0.6 = 0.51
        ' instead; the check allows five decimal places.
        calc.WaterDeficit = 5
        Assert.Equal(0.85 * 0.6, calc.WaterDeficit, 5)
        calc.ETAmount = 0.2
        calc.ScalingFactor = 1
        calc.Rainfall = 2
        ' Rainfall of 2 is far above the 0.51 deficit plus 0.2 of ET at scaling 1, so the test
        ' expects AdjustDeficit to stop at the lower bound of 0.0 rather than go negative.
        calc.AdjustDeficit()
        Assert.Equal(0.0, calc.WaterDeficit)
    End Sub
End Class
