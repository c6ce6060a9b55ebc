#Region " Namescpace "

#End Region

Public Class ETCalc

#Region " Enumerations "

    ' Sprinkler types
    Public Enum eSprinklerType As Integer
        ''' <summary>
        ''' Values index mdblSPR and mdblSPE, so order and numbering must match those tables.
        ''' </summary>
        ROTOR = 0
        MP_ROTATOR = 1
        SPRAY = 2
        DRIP = 3
        BUBBLER = 4
        CUSTOM = 5
    End Enum

    ' Soil types
    Public Enum eSoilType As Integer
        ''' <summary>
        ''' Values index mdblWHC, mdblPR and the rows of mdblAR_Slope.
        ''' </summary>
        SOIL_SAND = 0
        SOIL_LOAMSAND = 1
        SOIL_SANDLOAM = 2
        SOIL_LOAM = 3
        SOIL_CLAYLOAM = 4
        SOIL_SILT = 5
        SOIL_SILTCLAY = 6
        SOIL_CLAY = 7
    End Enum

    ' Mature or new?
    Public Enum eMaturity As Integer
        NEW_PLANT = 0
        ESTABLISHED_PLANT = 1
    End Enum

    ' Plant types
    Public Enum ePlantType As Integer
        ''' <summary>
        ''' Values index mdblRD and mbytDAP.
        ''' </summary>
        GRASS = 0
        SHRUB = 1
        GROUNDCOVER = 2
        VINE = 3
        TREE = 4
        PERENNIAL = 5
        DESERT = 6
    End Enum

    ' Water usage grass classifications
    Public Enum eVariety As Integer
        ''' <summary>
        ''' Crop_Factor gives grass values above 8 the higher factor and subtracts 100 from
        ''' PLANT_ values to index mdblMaintenance, so both numberings carry meaning.
        ''' </summary>
        GRASS_BERMUDA = 0
        GRASS_STAUGUSTINE = 1
        GRASS_ZOYSIA = 2
        GRASS_BAHIA = 3
        GRASS_CENTIPEDE = 4
        GRASS_BUFFALO = 5
        GRASS_CARPET = 6
        GRASS_KIKUYU = 7
        GRASS_FESCUE = 8
        GRASS_RYE = 9
        GRASS_BLUE = 10
        GRASS_BENT = 11
        GRASS_CUSTOM = 12

        ' Water usage plant classifications
        PLANT_VLOW = 100
        PLANT_LOW = 101
        PLANT_MED = 102
        PLANT_HIGH = 103

        PLANT_CUSTOM = 104
    End Enum

    ' Sun exposure options
    Public Enum eSunExposure As Integer
        ''' <summary>
        ''' Values index mdblSE.
        ''' </summary>
        SUN_FULL = 0
        SUN_PART = 1
        SHADE_PART = 2
        SHADE_FULL = 3
    End Enum

    ' Slopes
    Public Enum eSlope As Integer
        ''' <summary>
        ''' Values index the columns of mdblAR_Slope.
        ''' </summary>
        SLOPE_FLAT = 0
        SLOPE_LOW = 1
        SLOPE_MEDIUM = 2
        SLOPE_STEEP = 3
    End Enum

#End Region

#Region " Constants "

    'Constants represent preset values and placeholders if accessing from external location

    ' Standard deficit management allowable depletion values
    Private Const MAD_BERMUDA = 0.5
    Private Const MAD_GRASS = 0.9
    Private Const MAD_KIKUYU = 0.85
    Private Const MAD_LOMED = 0.65
    Private Const MAD_HIGH = 0.55
    Private Const MAD_CUSTOM = 1.0

    Private Const RATIO_PRECIPUNIFORMITY = 0.3      'Ratio of precip and uniformity for efficiency computation

#End Region

#Region " Data Arrays and Tables "

    Private udtHandleException As New L337Toolkit.UnexpectedExceptionHandler("ETCalc")

    'Default water holding capacity values for soil type (inches per foot)
    Private mdblWHC() As Double = {0.85, 1.1, _
                                   1.3, 1.55, _
                                   1.8, 2, _
                                   1.6, 1.7}

    'Default root zone depth values in feet for plant types
    Private mdblRD() As Double = {0.6, 0.9, _
                                  0.55, 0.6, _
                                  1.4, 0.6, _
                                  0.6}

    'Typical days after planting (or growing season for perennials) by plant type to reach full account
    Private mbytDAP() As Integer = {42, 90, _
                                    42, 42, _
                                    210, 30, _
                                    30}

    'Precipitation rates for soil types
    Private mdblPR() As Double = {0.6, 0.5, _
                                  0.4, 0.35, _
                                  0.2, 0.16, _
                                  0.15, 0.1}

    'Sun exposure multiplier
    Private mdblSE() As Double = {1.0, 0.75, _
                                  0.5, 0.25}

    'Typical sprinkler precipitation rates in inches
    Private mdblSPR() As Double = {0.5, 0.45, _
                                   1.6, 0.33, _
                                   1.16, 0.0}

    'Typical sprinkler efficiencies
    Private mdblSPE() As Double = {0.9, 0.8, _
                                   0.8, 0.65, _
                                   0.98, 0.9}

    'Crop factors for the plant water usage classifications
    Private mdblMaintenance() As Double = {0.1, 0.3, _
                                           0.6, 0.85}

    'Application Rates for soil slopes
    Private mdblAR_Slope(,) As Double

#End Region

#Region " Member Variables "

    'ET settings      
    Private meSprinklerType As eSprinklerType = eSprinklerType.ROTOR
    Private meSoilType As eSoilType = eSoilType.SOIL_SAND
    Private meSunExposure As eSunExposure = eSunExposure.SUN_FULL
    Private meVariety As eVariety = eVariety.GRASS_FESCUE
    Private meMaturity As eMaturity = eMaturity.ESTABLISHED_PLANT
    Private mdtMaturityStartDate As Date
    Private mePlantType As ePlantType = ePlantType.GRASS

    'ETo variables
    Private mdblEToAmount As Double = 0
    Private mdblRainfall As Double = 0

    'Scheduler constants
    Private mdblCustomPrecipRate As Double = 0.5
    Private mdblCustomEfficiency As Double = 1
    Private mdblCustomKc As Double = 1

    'Scheduler variables

    'Runtime minutes to be printed
    Private mintPrintMinutes As Integer

    'Time in minutes to soak before next cycle
    Private mintMinSoakTime As Integer = 0

    'Run time in minutes to replace deficit
    Private mintRunTime As Integer = 0

    'Maximum cycle time in minutes
    Private mintMaxTime As Integer = 99

    'Water deficit in inches
    Private mdblWaterDeficit As Double = 0

    'Soil slope
    Private meSlope As eSlope = eSlope.SLOPE_FLAT

    'Water Holding Capacity in decimals from scheduler
    Private mfltWaterHoldingCapacity As Single = 1

    'Water Holding Capacity in percent of TAW from scheduler
    Private mstrCapacityPercentage As String

    'Scaling factor applied to the ETo amount
    Private mfltScalingFactor As Single = 1

    'Custom root depth, used when greater than zero
    Private mfltCustomRootDepth As Single = 0

#End Region

#Region " Constructors "

    ' Default constructor
    Public Sub New()

        'Set default soil intake rate for all soil types and slopes
        Try
            ' Rows are eSoilType (0-7) and columns are eSlope (0-3), read as (soil, slope) in
            ' Maximum_Runtime_Minutes. Allowances fall as soil gets heavier and slope steeper.
            ReDim mdblAR_Slope(7, 3)
            mdblAR_Slope(7, 0) = 0.2
            mdblAR_Slope(7, 1) = 0.15
            mdblAR_Slope(7, 2) = 0.1
            mdblAR_Slope(7, 3) = 0.1


            mdblAR_Slope(6, 0) = 0.23
            mdblAR_Slope(6, 1) = 0.19
            mdblAR_Slope(6, 2) = 0.16
            mdblAR_Slope(6, 3) = 0.13

            mdblAR_Slope(5, 0) = 0.24
            mdblAR_Slope(5, 1) = 0.2
            mdblAR_Slope(5, 2) = 0.17
            mdblAR_Slope(5, 3) = 0.14

            mdblAR_Slope(4, 0) = 0.26
            mdblAR_Slope(4, 1) = 0.22
            mdblAR_Slope(4, 2) = 0.18
            mdblAR_Slope(4, 3) = 0.15

            mdblAR_Slope(3, 0) = 0.3
            mdblAR_Slope(3, 1) = 0.25
            mdblAR_Slope(3, 2) = 0.21
            mdblAR_Slope(3, 3) = 0.17

            mdblAR_Slope(2, 0) = 0.33
            mdblAR_Slope(2, 1) = 0.29
            mdblAR_Slope(2, 2) = 0.24
            mdblAR_Slope(2, 3) = 0.2

            mdblAR_Slope(1, 0) = 0.36
            mdblAR_Slope(1, 1) = 0.3
            mdblAR_Slope(1, 2) = 0.26
            mdblAR_Slope(1, 3) = 0.22

            mdblAR_Slope(0, 0) = 0.4
            mdblAR_Slope(0, 1) = 0.35
            mdblAR_Slope(0, 2) = 0.3
            mdblAR_Slope(0, 3) = 0.25

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Public Properties "

    'ETSettings for the sprinkler type
    Public WriteOnly Property SprinklerType() As eSprinklerType
        Set(ByVal Value As eSprinklerType)
            meSprinklerType = Value
        End Set
    End Property

    'ETSettings for the soil type in the root zone
    Public WriteOnly Property SoilType() As eSoilType
        Set(ByVal Value As eSoilType)
            meSoilType = Value
        End Set
    End Property

    'ETSettings for the amount of sun the plants receive
    Public WriteOnly Property SunExposure() As eSunExposure
        Set(ByVal Value As eSunExposure)
            meSunExposure = Value
        End Set
    End Property

    'ETSettings for the plant variety
    Public WriteOnly Property Variety() As eVariety
        Set(ByVal Value As eVariety)
            meVariety = Value
        End Set
    End Property

    'ETSettings to determine whether the plant is new or not
    Public WriteOnly Property Maturity() As eMaturity
        Set(ByVal Value As eMaturity)
            meMaturity = Value
        End Set
    End Property

    'ETSettings for when the plant was planted
    Public Property MaturityStartDate() As Date
        Get
            Return mdtMaturityStartDate
        End Get
        Set(ByVal Value As Date)
            mdtMaturityStartDate = Value
        End Set
    End Property

    'ETSettings for the type of plants
    Public WriteOnly Property PlantType() As ePlantType
        Set(ByVal Value As ePlantType)
            mePlantType = Value
        End Set
    End Property

    'ETo in inches
    Public Property ETAmount() As Double
        Get
            Return mdblEToAmount
        End Get
        Set(ByVal Value As Double)
            mdblEToAmount = Value
        End Set
    End Property

    'Rainfall in inches
    Public WriteOnly Property Rainfall() As Double
        Set(ByVal Value As Double)
            mdblRainfall = Value
        End Set
    End Property

    'Custom precipitation rate
    Public WriteOnly Property CustomPrecipRate() As Double
        Set(ByVal Value As Double)
            mdblCustomPrecipRate = Value
        End Set
    End Property

    'Runtime in minutes
    Public Property Runtime() As Integer
        Get
            ' Reading Runtime also refreshes CapacityPercentage and may re-cap the deficit.
            Return Runtime_Minutes()
        End Get
        Set(ByVal Value As Integer)
            mintRunTime = Value
        End Set
    End Property

    'Maximum run time in minutes
    Public ReadOnly Property MaxCycleTime() As Double
        Get
            ' The value is rounded to whole minutes even though the property is Double.
            Return CInt(Maximum_Runtime_Minutes())
        End Get
    End Property

    'Minimum soak time after a complete cycle time in minutes
    Public ReadOnly Property MinSoakTime() As Integer
        Get
            ' Recomputed on every read so it follows the current soil, slope and sprinkler
            ' settings.
            Calc_MinSoakTime()
            Return mintMinSoakTime
        End Get
    End Property

    'Water Deficit
    Public Property WaterDeficit() As Double
        Get
            Return mdblWaterDeficit
        End Get
        Set(ByVal Value As Double)

            ' The deficit is kept between 0 and TAW, and the cap uses TAW from the current
            ' soil, plant type and root depth.
            If (Value > Total_Available_Water) Then
                'Cap water deficit at Total Available Water
                mdblWaterDeficit = Total_Available_Water()
            Else
                mdblWaterDeficit = Value
            End If

            ' This runs after the cap, so a negative result, such as rain exceeding ET, ends
            ' at 0.
            If (mdblWaterDeficit < 0) Then
                mdblWaterDeficit = 0
            End If

        End Set
    End Property

    'Custom precipitation rate percentage
    Public WriteOnly Property CustomEfficiency() As Double
        Set(ByVal Value As Double)
            mdblCustomEfficiency = Value
        End Set
    End Property

    'Soil slope
    Public WriteOnly Property Slope() As eSlope
        Set(ByVal Value As eSlope)
            meSlope = Value
        End Set
    End Property

    'Custom crop factor
    Public Property CustomKc() As Double
        Get
            Return mdblCustomKc
        End Get
        Set(ByVal Value As Double)
            mdblCustomKc = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ' Water Holding Capacity in inches per foot for selected soil type
    Public ReadOnly Property WaterHoldingCapacity() As Single
        Get
            Return mfltWaterHoldingCapacity
        End Get
    End Property

    ' Water Holding Capacity percentage
    Public ReadOnly Property CapacityPercentage() As String
        Get
            Return mstrCapacityPercentage
        End Get
    End Property

    ' Amount of minutes delivered for the current zone, converted to inches
    Public WriteOnly Property ReturnMinutes() As Integer
        Set(ByVal Value As Integer)

            ' Save the number of minutes delivered by the watering cycle
            mintPrintMinutes = Value

            Dim inchLost As Single

            ' This is the inverse of the runtime formula: minutes * PR * efficiency / (60 *
            ' Kc). Example: 36 minutes of rotor with Kc 0.5375 gives 36 * 0.45 / 32.25 = 0.50
            ' inches.
            inchLost = CSng(mintPrintMinutes * Sprinkler_Precip_Rate() * Sprinkler_Efficiency() / (60 * Crop_Factor()))

            ' Apply the delivered amount to the deficit
            WaterDeficit = WaterDeficit - inchLost

        End Set
    End Property

    'Takes a time value in minutes with decimal values. Converts to decimal value in inches. Returns value as a number in inches.
    Public Function ConvertMinutesToDepth(ByVal minIn As Single) As Single

        Dim returnVal As Single

        Try

            ' Number of inches delivered by the sprinkler
            returnVal = CSng(minIn * Sprinkler_Precip_Rate() * Sprinkler_Efficiency() / (60 * Crop_Factor()))

            Return returnVal

        Catch ex As Exception
        End Try

    End Function

    ' Amount and percentage of replacement for the run time
    Public Property ScalingFactor() As Single
        Get
            Return mfltScalingFactor
        End Get
        Set(ByVal Value As Single)
            mfltScalingFactor = Value
        End Set
    End Property

    ' Custom Root Depth
    Public Property CustomRootDepth() As Single
        Get
            Return mfltCustomRootDepth
        End Get
        Set(ByVal Value As Single)
            mfltCustomRootDepth = Value
        End Set
    End Property

    ' Crop factor
    Public ReadOnly Property Kc() As Double
        Get
            Return Crop_Factor()
        End Get
    End Property

    ' Root zone depth, either overridden by user specified value or plant type table
    Public ReadOnly Property RootZoneDepth() As Double
        Get
            ' A custom depth of zero or less falls back to the plant-type table, and
            ' Total_Available_Water uses the same rule.
            If mfltCustomRootDepth > 0 Then
                Return mfltCustomRootDepth
            Else
                Return mdblRD(mePlantType)
            End If
        End Get
    End Property

    ' Add the ETo (scaled) and subtract the effective rainfall from the deficit
    Public Sub AdjustDeficit()

        ' Only 80% of rain counts as effective. ETo and rain are cleared afterwards so a
        ' second call does not count them again, and the setter keeps the result between 0 and
        ' TAW. Example: ETo 0.2, scale 1, rain 0.5 gives a change of 0.2 - 0.4 = -0.2.
        WaterDeficit = WaterDeficit + (mdblEToAmount * mfltScalingFactor - mdblRainfall * 0.8)
        mdblEToAmount = 0
        mdblRainfall = 0

    End Sub

#End Region

#Region " Private Methods "

    ' Fucntion accepting ETo, Precipitation Rate, Efficiency, and Ki to 
    ' calculate runtime for watering during the month.
    Private Function Runtime_Minutes() As Integer

        Try

            ' Check if the ET calculation resulted in a dry condition
            If Me.WaterDeficit > Total_Available_Water() Then

                ' This assignment goes through the WaterDeficit setter, which caps it at the
                ' current TAW, so the deficit ends equal to TAW. It can exceed TAW here only
                ' if soil, plant type or root depth changed after it was set.
                Me.WaterDeficit = Total_Available_Water() + 0.01

            End If

            ' Capture the capacity percentage from the water deficit
            mstrCapacityPercentage = Format(((Total_Available_Water() - WaterDeficit) / Total_Available_Water()), " ##%")

            ' Inches become minutes as 60 * deficit * Kc / (PR * efficiency), and the
            ' result is rounded once after dividing. Example: deficit 0.5, Kc 0.5375,
            ' rotor (0.5, 0.9): 16.125 / 0.45 = 35.8, so 36 minutes.
            Return CInt((60 * WaterDeficit * Crop_Factor()) / (Sprinkler_Precip_Rate() * Sprinkler_Efficiency()))

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Capacity Percent Providing User Specified Threshold
    ' Calculate and Return Water Deficit as Percentage of Total Available Water (TAW)
    Public Function WaterDeficitAsPercentageOfTAW() As Double

        Dim SoilIntakeRate As Double
        Dim WaterDeficitPercentOfTAWAsDouble As Double

        Try

            SoilIntakeRate = Total_Available_Water()

            ' Example: a deficit of 0.255 on a TAW of 0.51 returns 50.
            WaterDeficitPercentOfTAWAsDouble = (WaterDeficit / SoilIntakeRate) * 100.0

            Return WaterDeficitPercentOfTAWAsDouble

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Takes allowable depletion percentage from the scheduler (value derived from slope) 
    ' and returns the Total Available Water trigger point
    Public Function TriggerPointInches(ByVal allowableDepletionPercentage As Single) As Double

        Dim triggerPoint As Double   ' Actual number of inches needed to trigger a watering cycle
        Dim TAW As Double

        Try

            TAW = Total_Available_Water()

            'Amount of deficit in inches to trigger cycling
            triggerPoint = TAW * (allowableDepletionPercentage / 100)

            Return triggerPoint

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Capacity Percent
    Public Function Calc_CapacityPercentage() As Single

        Try

            ' Check if the ET calculation resulted in a dry condition
            If Me.WaterDeficit > Total_Available_Water() Then
                Me.WaterDeficit = Total_Available_Water() + 0.01
            End If

            ' Current percent of the capacity
            Return CSng(((Total_Available_Water() - WaterDeficit) / Total_Available_Water()) * 100)

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

#End Region

#Region " Intermediate Calculation Functions "

    ' Determine the amount of time until the next watering cycle
    Private Sub Calc_MinSoakTime()

        Try

            ' Soak lasts long enough for the soil to take in what one maximum cycle applied.
            ' With the spray-on-clay example, 1.6 * 7 / 0.1 = 112 minutes. When no cycling is
            ' needed the max time is 99, so soak is PR * 99 / intake.
            mintMinSoakTime = CInt(Sprinkler_Precip_Rate() * Maximum_Runtime_Minutes() / Sprinkler_Intake())

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Sub

    ' Determines the days remaining until the plant is established
    Private Function Maturity_Days_Old() As Integer

        Try

            Dim tempNew As Integer

            ' Days left are establishment days minus days since MaturityStartDate. An unset
            ' start date, the Date default, gives a large negative value, so the plant counts
            ' as established at once.
            tempNew = (Maturity_Frequency() - DateDiff(DateInterval.Day, MaturityStartDate, Now))

            If tempNew > 0 Then

                Maturity_Days_Old = tempNew

            Else

                ' Setting Maturity here makes the plant established for good, so later
                ' Crop_Factor calls skip the new-plant multiplier.
                Maturity = eMaturity.ESTABLISHED_PLANT
                Maturity_Days_Old = 0

            End If

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Typical number of days for the plant type to become established
    Private Function Maturity_Frequency() As Byte

        Try

            ' The result is a Byte, so every mbytDAP entry must stay at 255 or below.
            Return CByte(mbytDAP(mePlantType))

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

#End Region

#Region " Calculations Requiring Only Constants "

    ' Calculate the maximum cycle time
    Private Function Maximum_Runtime_Minutes() As Double

        Try

            ' If the soil takes in water faster than the sprinkler applies it, do not calculate the time
            If Sprinkler_Intake() > Sprinkler_Precip_Rate() Then

                ' Prevent cycles
                mintMaxTime = 99
                Return mintMaxTime

            End If

            ' Maximum cycle time before the down times is calculated here.
            mintMaxTime = CInt((60 * mdblAR_Slope(meSoilType, meSlope) / ((Sprinkler_Precip_Rate() - Sprinkler_Intake()) * 1.1)))

            If mintMaxTime > 99 Then
                mintMaxTime = 99
            End If

            Return mintMaxTime

        Catch ex As System.OverflowException

            mintMaxTime = 99
            Return mintMaxTime

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Portion of the total available water, rounded to whole inches
    Private Function Readily_Available_Water() As Integer

        Try

            ' CInt rounds to whole inches, so small TAW values give 0; e.g. 0.51 * 0.3 = 0.153
            ' returns 0.
            Return CInt(Total_Available_Water() * 0.3)

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

#End Region

#Region " Calculations Requiring Constants And A User Selected Value "

    ' Precipitation rate in inches per hour
    Private Function Sprinkler_Precip_Rate() As Double

        Dim Precip_Rate As Double = 1.0

        Try

            ' CUSTOM always takes the custom rate, so index 5 of mdblSPR is never read.
            If meSprinklerType = eSprinklerType.CUSTOM Then
                Precip_Rate = mdblCustomPrecipRate                      ' Custom precipitation rate
            Else
                Precip_Rate = mdblSPR(meSprinklerType)
            End If

            Return Precip_Rate

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Efficiency of watering understanding precipitation and water loss
    Private Function Sprinkler_Efficiency() As Double

        Dim Efficiency As Double = 0.55

        Try

            ' CUSTOM always takes the custom efficiency, so index 5 of mdblSPE is never read.
            If meSprinklerType = eSprinklerType.CUSTOM Then
                Efficiency = mdblCustomEfficiency                             ' Custom efficiency
            Else
                Efficiency = mdblSPE(meSprinklerType)
            End If

            Return Efficiency

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Determine the overall correct amount of water to be applied
    Private Function Total_Available_Water() As Double

        Try

            If (mfltCustomRootDepth > 0) Then
                ' TAW in inches is holding capacity (in/ft) times root depth (ft); e.g. sand
                ' 0.85 * grass 0.6 = 0.51. The product is stored, so WaterHoldingCapacity
                ' returns the last TAW computed, not the per-foot table value.
                mfltWaterHoldingCapacity = CSng(mdblWHC(meSoilType) * mfltCustomRootDepth)
            Else
                mfltWaterHoldingCapacity = CSng(mdblWHC(meSoilType) * mdblRD(mePlantType))
            End If

            Return mfltWaterHoldingCapacity

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

    ' Determine the crop factor for the plant variety, sun exposure and maturity
    Private Function Crop_Factor() As Double

        Try

            Dim DW_Kc As Double

            ' The custom check must come first, because GRASS_CUSTOM is 12 and would otherwise
            ' fall into the grass branch's above-8 case.
            If (meVariety = eVariety.GRASS_CUSTOM Or meVariety = eVariety.PLANT_CUSTOM) Then
                DW_Kc = CustomKc
            ElseIf (mePlantType = ePlantType.GRASS) Then
                ' Varieties numbered above 8 (rye, blue, bent) use 0.85; Bermuda through
                ' fescue use 0.65.
                If (meVariety > 8) Then
                    DW_Kc = 0.85
                Else
                    DW_Kc = 0.65
                End If
            Else
                ' PLANT_ varieties are offset by 100, so PLANT_MED (102) reads index 2, which
                ' is 0.6. A grass variety with a non-grass plant type gives a negative index,
                ' which throws, and the function returns 1.
                DW_Kc = mdblMaintenance(meVariety - 100)
            End If

            ' Sun exposure scales the base factor, and 0.05 is added afterwards. Example:
            ' fescue 0.65 at part sun 0.75 gives 0.65 * 0.75 + 0.05 = 0.5375.
            DW_Kc = (DW_Kc * mdblSE(meSunExposure) + 0.05)

            If meMaturity = eMaturity.NEW_PLANT Then
                Dim tempMaturity As Integer  'Percent of establishment achieved
                Dim percentEstablished As Integer

                ' New plants start at twice the crop factor and fall linearly to 1x when
                ' establishment ends. Example: grass takes 42 days; 21 days after planting, 21
                ' remain, so 50% is established, tempMaturity is 150 and Kc is multiplied by
                ' 1.5.
                percentEstablished = ((Maturity_Frequency() - Maturity_Days_Old()) * 100 / Maturity_Frequency())
                tempMaturity = 200 - percentEstablished

                If tempMaturity < 100 Then
                    tempMaturity = 100
                End If
                DW_Kc = DW_Kc * (tempMaturity / 100)
            End If

            Return DW_Kc

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
            ' Any failure in the steps above yields a crop factor of 1.
            Return 1
        End Try

    End Function

    ' Amount intake per hour for the sprinkler based on the soil type
    Private Function Sprinkler_Intake() As Double

        Try

            Return CDbl(mdblPR(meSoilType))

        Catch ex As Exception
            udtHandleException.HandleException(ex, True)
        End Try

    End Function

#End Region

End Class
