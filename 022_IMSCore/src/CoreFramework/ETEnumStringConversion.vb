' Converts between the ETCalc and ControllerEmulation.SharedLib enumeration values and the
' localized display text returned by GenericCommManager.I18n.GetString. The methods come in pairs:
' one maps a value to text by resource key, and its partner maps text back by comparing the input
' against the current translations of the same keys. Both sides of a pair must use identical keys,
' or text produced by one side will not convert back through the other. Every method traps
' exceptions in the shared mUEH handler. If that handler returns, the method ends with no Return,
' so the caller gets Nothing or the enum's zero value. Some keys (low, medium, custom) are reused
' across pairs, so the caller's choice of method, not the text, decides which enum is meant.
Namespace CoreFramework
''' <summary>
''' Instances can be part of a serialized object graph. mUEH is the only field and is excluded, so a
''' serialized instance carries no state.
''' </summary>
<Serializable()> _
Public Class ETEnumStringConversion
    ''' <summary>
    ''' NonSerialized keeps this handler out of the serialized form. Deserialization does not rerun
    ''' field initializers, so RestoreHandler recreates it on a deserialized instance.
    ''' </summary>
    <NonSerialized()> Private mUEH As New L337Toolkit.UnexpectedExceptionHandler("ETEnumStringConversion")

    ''' <summary>
    ''' The formatter calls this after an instance has been fully deserialized. The StreamingContext
    ''' argument is not used.
    ''' </summary>
    <System.Runtime.Serialization.OnDeserialized()> _
    Private Sub RestoreHandler(ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The Nothing check keeps any handler that is already present instead of replacing it.
        If mUEH Is Nothing Then
            mUEH = New L337Toolkit.UnexpectedExceptionHandler("ETEnumStringConversion")
        End If
    End Sub

    ''' <summary>
    ''' There is no setup beyond the mUEH field initializer, which runs as part of construction.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Cycle Soak Mode -> String and vice versa"
    ''' <summary>
    ''' The text is fetched on every call, so it follows whichever translation GetString currently
    ''' serves. A mode other than Manual or Auto matches no Case, and the function returns Nothing.
    ''' </summary>
    Public Function GetCycleSoakString(ByVal csmode As ControllerEmulation.SharedLib.CycleSoakMode) As String
        Try
            Select Case csmode
                Case ControllerEmulation.SharedLib.CycleSoakMode.Manual
                    Return GenericCommManager.I18n.GetString("CTLS_MANUAL_1661")
                Case ControllerEmulation.SharedLib.CycleSoakMode.Auto
                    Return GenericCommManager.I18n.GetString("IMMS_AUTO_2063")
            End Select
        Catch ex As Exception
            ' If HandleException returns, control leaves the Try with no Return executed, so the
            ' caller gets Nothing instead of an exception.
            mUEH.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' This is the reverse of GetCycleSoakString. The input is compared with each key's current
    ''' translation in Case order, using VB string equality under the project's Option Compare
    ''' setting. Text captured under another language, or with extra spacing, matches nothing.
    ''' </summary>
    Public Function GetSelectedCycleSoakMode(ByVal strMode As String) As ControllerEmulation.SharedLib.CycleSoakMode
        ' The variable is left unassigned, so unmatched text returns the enum's zero value.
        ' Callers cannot tell that result apart from a member that happens to have the value zero.
        Dim selMode As ControllerEmulation.SharedLib.CycleSoakMode

        Try
            Select Case strMode

                ' Each Case expression calls GetString again when it is reached. Evaluation stops
                ' at the first match, so Manual is tested before Auto.
                Case GenericCommManager.I18n.GetString("CTLS_MANUAL_1661")
                    selMode = ControllerEmulation.SharedLib.CycleSoakMode.Manual
                Case GenericCommManager.I18n.GetString("IMMS_AUTO_2063")
                    selMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto
            End Select

            ' Return sits inside the Try. The Catch path has none and yields the zero value if the
            ' handler returns.
            Return selMode
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Plant Type -> String"
    ''' <summary>
    ''' Seven plant types map to seven distinct keys. Any other ePlantType value falls through the
    ''' Select and returns Nothing.
    ''' </summary>
    Public Function GetPlantTypeString(ByVal plantT As ETCalc.ETCalc.ePlantType) As String
        Try
            Select Case plantT
                Case ETCalc.ETCalc.ePlantType.Grass
                    Return GenericCommManager.I18n.GetString("TEST_GRASS_189")
                Case ETCalc.ETCalc.ePlantType.GroundCover
                    Return GenericCommManager.I18n.GetString("TEST_GROUNDC_191")
                Case ETCalc.ETCalc.ePlantType.Desert
                    Return GenericCommManager.I18n.GetString("TEST_DESERT_195")
                Case ETCalc.ETCalc.ePlantType.PERENNIAL
                    Return GenericCommManager.I18n.GetString("TEST_PERENNI_194")
                Case ETCalc.ETCalc.ePlantType.SHRUB
                    Return GenericCommManager.I18n.GetString("TEST_SHRUB_190")
                Case ETCalc.ETCalc.ePlantType.TREE
                    Return GenericCommManager.I18n.GetString("TEST_TREE_193")
                Case ETCalc.ETCalc.ePlantType.VINE
                    Return GenericCommManager.I18n.GetString("TEST_VINE_192")
            End Select
        Catch ex As Exception
            ' This is the same handler pattern as the other converters: a failed GetString lookup
            ' ends here and the function returns Nothing.
            mUEH.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' The Case order matches GetPlantTypeString. Because Select Case stops at the first match, the
    ''' earlier plant type wins if two keys ever translate to the same text. For example, text equal
    ''' to the TEST_SHRUB_190 translation fails four comparisons and sets SHRUB on the fifth.
    ''' </summary>
    Public Function GetSelectedPlantType(ByVal selValue As String) As ETCalc.ETCalc.ePlantType
        Dim selType As ETCalc.ETCalc.ePlantType

        Try
            Select Case selValue

                Case GenericCommManager.I18n.GetString("TEST_GRASS_189")
                    selType = ETCalc.ETCalc.ePlantType.Grass
                Case GenericCommManager.I18n.GetString("TEST_GROUNDC_191")
                    selType = ETCalc.ETCalc.ePlantType.GroundCover
                Case GenericCommManager.I18n.GetString("TEST_DESERT_195")
                    selType = ETCalc.ETCalc.ePlantType.Desert
                Case GenericCommManager.I18n.GetString("TEST_PERENNI_194")
                    selType = ETCalc.ETCalc.ePlantType.PERENNIAL
                Case GenericCommManager.I18n.GetString("TEST_SHRUB_190")
                    selType = ETCalc.ETCalc.ePlantType.SHRUB
                Case GenericCommManager.I18n.GetString("TEST_TREE_193")
                    selType = ETCalc.ETCalc.ePlantType.TREE
                Case GenericCommManager.I18n.GetString("TEST_VINE_192")
                    selType = ETCalc.ETCalc.ePlantType.VINE
            End Select

            ' Unmatched text reaches here with selType still at ePlantType's zero value.
            Return selType
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Object Type -> String with non verity values"
    ''' <summary>
    ''' This covers only the four PLANT_ ratings, so PLANT_CUSTOM and every GRASS_ value return
    ''' Nothing here, although GetVarietyTypeString maps them. PLANT_LOW and PLANT_MED use the same
    ''' keys as SLOPE_LOW and SLOPE_MEDIUM in GetSlopeTypeString, so their text is identical.
    ''' </summary>
    Public Function GetNonTurfVarietyTypeString(ByVal var As ETCalc.ETCalc.eVariety) As String
        Try
            Select Case var
                Case ETCalc.ETCalc.eVariety.PLANT_HIGH
                    Return GenericCommManager.I18n.GetString("TEST_HIGH_239")
                Case ETCalc.ETCalc.eVariety.PLANT_LOW
                    Return GenericCommManager.I18n.GetString("TEST_LOW_198")
                Case ETCalc.ETCalc.eVariety.PLANT_MED
                    Return GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                Case ETCalc.ETCalc.eVariety.PLANT_VLOW
                    Return GenericCommManager.I18n.GetString("IMMS_MINIMUM_2064")

            End Select
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' This is the inverse of GetNonTurfVarietyTypeString over the same four keys. Grass text or
    ''' custom text returns eVariety's zero value rather than the variety it names.
    ''' </summary>
    Public Function GetSelectedNonTurfVarietyType(ByVal selValue As String) As ETCalc.ETCalc.eVariety
        Dim var As ETCalc.ETCalc.eVariety

        Try
            Select Case selValue

                Case GenericCommManager.I18n.GetString("TEST_HIGH_239")
                    var = ETCalc.ETCalc.eVariety.PLANT_HIGH
                Case GenericCommManager.I18n.GetString("TEST_LOW_198")
                    var = ETCalc.ETCalc.eVariety.PLANT_LOW
                Case GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                    var = ETCalc.ETCalc.eVariety.PLANT_MED
                Case GenericCommManager.I18n.GetString("IMMS_MINIMUM_2064")
                    var = ETCalc.ETCalc.eVariety.PLANT_VLOW
            End Select

            ' This returns eVariety's zero value when none of the four keys matched.
            Return var
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Object Types"
    ''' <summary>
    ''' This is a superset of GetNonTurfVarietyTypeString: thirteen GRASS_ values plus five PLANT_
    ''' values, each with its own key. Any eVariety value outside these eighteen Cases returns
    ''' Nothing.
    ''' </summary>
    Public Function GetVarietyTypeString(ByVal var As ETCalc.ETCalc.eVariety) As String
        Try
            Select Case var
                Case ETCalc.ETCalc.eVariety.GRASS_BAHIA
                    Return GenericCommManager.I18n.GetString("TEST_BAHIA_205")
                Case ETCalc.ETCalc.eVariety.GRASS_BENT
                    Return GenericCommManager.I18n.GetString("IMMS_BENTGRA_2065")
                Case ETCalc.ETCalc.eVariety.GRASS_BERMUDA
                    Return GenericCommManager.I18n.GetString("TEST_BERMUDA_202")
                Case ETCalc.ETCalc.eVariety.GRASS_BLUE
                    Return GenericCommManager.I18n.GetString("IMMS_BLUEGRA_2066")
                Case ETCalc.ETCalc.eVariety.GRASS_BUFFALO
                    Return GenericCommManager.I18n.GetString("TEST_BUFFALO_207")
                Case ETCalc.ETCalc.eVariety.GRASS_CARPET
                    Return GenericCommManager.I18n.GetString("TEST_CARPET_208")
                Case ETCalc.ETCalc.eVariety.GRASS_CENTIPEDE
                    Return GenericCommManager.I18n.GetString("TEST_CENTIPE_206")
                Case ETCalc.ETCalc.eVariety.GRASS_FESCUE
                    Return GenericCommManager.I18n.GetString("TEST_FESCUE_210")
                Case ETCalc.ETCalc.eVariety.GRASS_KIKUYU
                    Return GenericCommManager.I18n.GetString("TEST_KIKUYU_209")
                Case ETCalc.ETCalc.eVariety.GRASS_RYE
                    Return GenericCommManager.I18n.GetString("TEST_RYE_211")
                Case ETCalc.ETCalc.eVariety.GRASS_STAUGUSTINE
                    Return GenericCommManager.I18n.GetString("TEST_STAUGUS_203")
                Case ETCalc.ETCalc.eVariety.GRASS_ZOYSIA
                    Return GenericCommManager.I18n.GetString("TEST_ZOYSIA_204")
                Case ETCalc.ETCalc.eVariety.GRASS_CUSTOM
                    Return GenericCommManager.I18n.GetString("IMMS_CUSTOMG_2067")

                    'non turf values
                Case ETCalc.ETCalc.eVariety.PLANT_HIGH
                    ' These are the same four keys the non-turf pair uses, so both methods give
                    ' identical text for these ratings. That text converts back through either
                    ' GetSelectedVarietyType or GetSelectedNonTurfVarietyType.
                    Return GenericCommManager.I18n.GetString("TEST_HIGH_239")
                Case ETCalc.ETCalc.eVariety.PLANT_LOW
                    Return GenericCommManager.I18n.GetString("TEST_LOW_198")
                Case ETCalc.ETCalc.eVariety.PLANT_MED
                    Return GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                Case ETCalc.ETCalc.eVariety.PLANT_VLOW
                    Return GenericCommManager.I18n.GetString("IMMS_MINIMUM_2064")

                'Custom Non Turf Variety duplicate value
                Case ETCalc.ETCalc.eVariety.PLANT_CUSTOM
                    ' PLANT_CUSTOM reuses the key of eSprinklerType.Custom, so a custom variety
                    ' and a custom sprinkler display the same text.
                    Return GenericCommManager.I18n.GetString("TEST_CUSTOM_172")

            End Select


        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' The thirteen grass keys are checked before the five non-turf keys, so a grass variety is
    ''' returned if a grass key and a non-turf key ever translate to the same text. Up to eighteen
    ''' GetString lookups run per call when the text matches late or not at all.
    ''' </summary>
    Public Function GetSelectedVarietyType(ByVal selValue As String) As ETCalc.ETCalc.eVariety
        Dim var As ETCalc.ETCalc.eVariety

        Try
            Select Case selValue

                Case GenericCommManager.I18n.GetString("TEST_BAHIA_205")
                    var = ETCalc.ETCalc.eVariety.GRASS_BAHIA
                Case GenericCommManager.I18n.GetString("IMMS_BENTGRA_2065")
                    var = ETCalc.ETCalc.eVariety.GRASS_BENT
                Case GenericCommManager.I18n.GetString("TEST_BERMUDA_202")
                    var = ETCalc.ETCalc.eVariety.GRASS_BERMUDA
                Case GenericCommManager.I18n.GetString("IMMS_BLUEGRA_2066")
                    var = ETCalc.ETCalc.eVariety.GRASS_BLUE
                Case GenericCommManager.I18n.GetString("TEST_BUFFALO_207")
                    var = ETCalc.ETCalc.eVariety.GRASS_BUFFALO
                Case GenericCommManager.I18n.GetString("TEST_CARPET_208")
                    var = ETCalc.ETCalc.eVariety.GRASS_CARPET
                Case GenericCommManager.I18n.GetString("TEST_CENTIPE_206")
                    var = ETCalc.ETCalc.eVariety.GRASS_CENTIPEDE
                Case GenericCommManager.I18n.GetString("TEST_FESCUE_210")
                    var = ETCalc.ETCalc.eVariety.GRASS_FESCUE
                Case GenericCommManager.I18n.GetString("TEST_KIKUYU_209")
                    var = ETCalc.ETCalc.eVariety.GRASS_KIKUYU
                Case GenericCommManager.I18n.GetString("TEST_RYE_211")
                    var = ETCalc.ETCalc.eVariety.GRASS_RYE
                Case GenericCommManager.I18n.GetString("TEST_STAUGUS_203")
                    var = ETCalc.ETCalc.eVariety.GRASS_STAUGUSTINE
                Case GenericCommManager.I18n.GetString("TEST_ZOYSIA_204")
                    var = ETCalc.ETCalc.eVariety.GRASS_ZOYSIA
                Case GenericCommManager.I18n.GetString("IMMS_CUSTOMG_2067")
                    var = ETCalc.ETCalc.eVariety.GRASS_CUSTOM

                    'non turf values
                Case GenericCommManager.I18n.GetString("TEST_HIGH_239")
                    var = ETCalc.ETCalc.eVariety.PLANT_HIGH
                Case GenericCommManager.I18n.GetString("TEST_LOW_198")
                    var = ETCalc.ETCalc.eVariety.PLANT_LOW
                Case GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                    var = ETCalc.ETCalc.eVariety.PLANT_MED
                Case GenericCommManager.I18n.GetString("IMMS_MINIMUM_2064")
                    var = ETCalc.ETCalc.eVariety.PLANT_VLOW
                ' Custom Non Turf Duplicate From String
                Case GenericCommManager.I18n.GetString("TEST_CUSTOM_172")
                    var = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
            End Select

            ' Unmatched text returns eVariety's zero value, which may coincide with one of the
            ' members above.
            Return var
        Catch ex As Exception
            ' If HandleException returns, the function ends without Return, so the result is
            ' eVariety's default, not whatever var held.
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Slope Types"
    ''' <summary>
    ''' There are four slope levels. SLOPE_LOW and SLOPE_MEDIUM share keys with PLANT_LOW and
    ''' PLANT_MED, so their displayed text matches those variety ratings.
    ''' </summary>
    Public Function GetSlopeTypeString(ByVal slopeT As ETCalc.ETCalc.eSlope) As String
        Try
            Select Case slopeT
                Case ETCalc.ETCalc.eSlope.SLOPE_FLAT
                    Return GenericCommManager.I18n.GetString("TEST_FLAT_197")
                Case ETCalc.ETCalc.eSlope.SLOPE_LOW
                    Return GenericCommManager.I18n.GetString("TEST_LOW_198")
                Case ETCalc.ETCalc.eSlope.SLOPE_MEDIUM
                    Return GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                Case ETCalc.ETCalc.eSlope.SLOPE_STEEP
                    Return GenericCommManager.I18n.GetString("TEST_STEEP_200")
            End Select

        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' This follows the same first-match, zero-on-miss rules as the other converters. It also
    ''' accepts the non-turf low and medium text, returning the slope value for it.
    ''' </summary>
    Public Function GetSelectedSlopeType(ByVal selValue As String) As ETCalc.ETCalc.eSlope
        Dim slopeT As ETCalc.ETCalc.eSlope

        Try
            Select Case selValue

                Case GenericCommManager.I18n.GetString("TEST_FLAT_197")
                    slopeT = ETCalc.ETCalc.eSlope.SLOPE_FLAT
                Case GenericCommManager.I18n.GetString("TEST_LOW_198")
                    slopeT = ETCalc.ETCalc.eSlope.SLOPE_LOW
                Case GenericCommManager.I18n.GetString("TEST_MEDIUM_199")
                    slopeT = ETCalc.ETCalc.eSlope.SLOPE_MEDIUM
                Case GenericCommManager.I18n.GetString("TEST_STEEP_200")
                    slopeT = ETCalc.ETCalc.eSlope.SLOPE_STEEP
            End Select

            Return slopeT
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

#End Region

#Region "Sprinkler Types"
    ''' <summary>
    ''' Six sprinkler types map to six keys. Any eSprinklerType value outside these Cases returns
    ''' Nothing.
    ''' </summary>
    Public Function GetSprinklerString(ByVal spr As ETCalc.ETCalc.eSprinklerType) As String
        Try
            Select Case spr
                Case ETCalc.ETCalc.eSprinklerType.Bubbler
                    Return GenericCommManager.I18n.GetString("TEST_BUBBLER_171")
                Case ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
                    Return GenericCommManager.I18n.GetString("TEST_MPROTAT_168")
                Case ETCalc.ETCalc.eSprinklerType.Custom
                    Return GenericCommManager.I18n.GetString("TEST_CUSTOM_172")
                Case ETCalc.ETCalc.eSprinklerType.DRIP
                    Return GenericCommManager.I18n.GetString("TEST_DRIP_170")
                Case ETCalc.ETCalc.eSprinklerType.Rotor
                    Return GenericCommManager.I18n.GetString("TEST_ROTOR_167")
                Case ETCalc.ETCalc.eSprinklerType.Spray
                    Return GenericCommManager.I18n.GetString("TEST_SPRAY_169")
            End Select

        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Custom shares its text with eVariety.PLANT_CUSTOM. Text that matches no key returns
    ''' eSprinklerType's zero value.
    ''' </summary>
    Public Function GetSelectedSprinklerType(ByVal selVal As String) As ETCalc.ETCalc.eSprinklerType
        Dim spr As ETCalc.ETCalc.eSprinklerType

        Try
            ' The Case order is Bubbler, MP_ROTATOR, Custom, DRIP, Rotor, Spray, the same as
            ' GetSprinklerString. Text equal to the TEST_DRIP_170 translation is therefore found
            ' on the fourth comparison.
            Select Case selVal

                Case GenericCommManager.I18n.GetString("TEST_BUBBLER_171")
                    spr = ETCalc.ETCalc.eSprinklerType.Bubbler
                Case GenericCommManager.I18n.GetString("TEST_MPROTAT_168")
                    spr = ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
                Case GenericCommManager.I18n.GetString("TEST_CUSTOM_172")
                    spr = ETCalc.ETCalc.eSprinklerType.Custom
                Case GenericCommManager.I18n.GetString("TEST_DRIP_170")
                    spr = ETCalc.ETCalc.eSprinklerType.DRIP
                Case GenericCommManager.I18n.GetString("TEST_ROTOR_167")
                    spr = ETCalc.ETCalc.eSprinklerType.Rotor
                Case GenericCommManager.I18n.GetString("TEST_SPRAY_169")
                    spr = ETCalc.ETCalc.eSprinklerType.Spray
            End Select

            Return spr
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Soil Types"
    ''' <summary>
    ''' Eight soil types map to eight distinct keys, listed from sand through the loams to clay. Any
    ''' other eSoilType value returns Nothing.
    ''' </summary>
    Public Function GetSoilTypeString(ByVal soilT As ETCalc.ETCalc.eSoilType) As String
        Try
            Select Case soilT
                Case ETCalc.ETCalc.eSoilType.SOIL_SAND
                    Return GenericCommManager.I18n.GetString("TEST_SAND_174")
                Case ETCalc.ETCalc.eSoilType.SOIL_LOAMSAND
                    Return GenericCommManager.I18n.GetString("TEST_LOAMSAN_175")
                Case ETCalc.ETCalc.eSoilType.SOIL_SANDLOAM
                    Return GenericCommManager.I18n.GetString("TEST_SANDLOA_176")
                Case ETCalc.ETCalc.eSoilType.SOIL_LOAM
                    Return GenericCommManager.I18n.GetString("TEST_LOAM_177")
                Case ETCalc.ETCalc.eSoilType.SOIL_CLAYLOAM
                    Return GenericCommManager.I18n.GetString("TEST_CLAYLOA_178")
                Case ETCalc.ETCalc.eSoilType.SOIL_SILT
                    Return GenericCommManager.I18n.GetString("TEST_SILT_179")
                Case ETCalc.ETCalc.eSoilType.SOIL_SILTCLAY
                    Return GenericCommManager.I18n.GetString("TEST_SILTCLA_180")
                Case ETCalc.ETCalc.eSoilType.SOIL_CLAY
                    Return GenericCommManager.I18n.GetString("TEST_CLAY_181")
            End Select

        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' This compares against the same eight keys, in the same order, as GetSoilTypeString. The
    ''' input is not trimmed here, so only text equal to a current translation under Option Compare
    ''' matches.
    ''' </summary>
    Public Function GetSelectedSoilType(ByVal SelValue As String) As ETCalc.ETCalc.eSoilType
        Dim soilT As ETCalc.ETCalc.eSoilType

        Try
            Select Case SelValue
                Case GenericCommManager.I18n.GetString("TEST_SAND_174")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_SAND
                Case GenericCommManager.I18n.GetString("TEST_LOAMSAN_175")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_LOAMSAND
                Case GenericCommManager.I18n.GetString("TEST_SANDLOA_176")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_SANDLOAM
                Case GenericCommManager.I18n.GetString("TEST_LOAM_177")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_LOAM
                Case GenericCommManager.I18n.GetString("TEST_CLAYLOA_178")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_CLAYLOAM
                Case GenericCommManager.I18n.GetString("TEST_SILT_179")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_SILT
                Case GenericCommManager.I18n.GetString("TEST_SILTCLA_180")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_SILTCLAY
                Case GenericCommManager.I18n.GetString("TEST_CLAY_181")
                    soilT = ETCalc.ETCalc.eSoilType.SOIL_CLAY
            End Select

            ' Unmatched text returns eSoilType's zero value, which may coincide with one of the
            ' members above.
            Return soilT
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Sun Exposure"
    ''' <summary>
    ''' Four sun exposure values map to four keys. Any other eSunExposure value returns Nothing.
    ''' </summary>
    Public Function GetSunTypeString(ByVal sunT As ETCalc.ETCalc.eSunExposure) As String
        Try
            Select Case sunT
                Case ETCalc.ETCalc.eSunExposure.SHADE_FULL
                    Return GenericCommManager.I18n.GetString("TEST_FULLSHA_187")
                Case ETCalc.ETCalc.eSunExposure.SHADE_PART
                    Return GenericCommManager.I18n.GetString("IMMS_PARTSHA_2068")
                Case ETCalc.ETCalc.eSunExposure.SUN_FULL
                    Return GenericCommManager.I18n.GetString("TEST_FULLSUN_184")
                Case ETCalc.ETCalc.eSunExposure.SUN_PART
                    Return GenericCommManager.I18n.GetString("IMMS_PARTSUN_2069")
            End Select

        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' This is the inverse of GetSunTypeString with the same keys in the same order. The first
    ''' matching translation decides the result, and a miss returns eSunExposure's zero value.
    ''' </summary>
    Public Function GetSelectedSunType(ByVal selValue As String) As ETCalc.ETCalc.eSunExposure
        Dim sunT As ETCalc.ETCalc.eSunExposure

        Try
            Select Case selValue
                Case GenericCommManager.I18n.GetString("TEST_FULLSHA_187")
                    sunT = ETCalc.ETCalc.eSunExposure.SHADE_FULL
                Case GenericCommManager.I18n.GetString("IMMS_PARTSHA_2068")
                    sunT = ETCalc.ETCalc.eSunExposure.SHADE_PART
                Case GenericCommManager.I18n.GetString("TEST_FULLSUN_184")
                    sunT = ETCalc.ETCalc.eSunExposure.SUN_FULL
                Case GenericCommManager.I18n.GetString("IMMS_PARTSUN_2069")
                    sunT = ETCalc.ETCalc.eSunExposure.SUN_PART
            End Select

            Return sunT
        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Maturity Type"
    ''' <summary>
    ''' Two maturity values map to two keys, and any other eMaturity value returns Nothing.
    ''' GetSelectedMaturityType converts the text back.
    ''' </summary>
    Public Function GetMaturiyTypeString(ByVal mat As ETCalc.ETCalc.eMaturity) As String
        Try
            Select Case mat
                Case ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
                    Return GenericCommManager.I18n.GetString("TEST_ESTABLI_225")
                Case ETCalc.ETCalc.eMaturity.NEW_PLANT
                    Return GenericCommManager.I18n.GetString("TEST_NEW_224")
            End Select

        Catch ex As Exception
            mUEH.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The established key is tested before the new key. Text matching neither returns eMaturity's
    ''' zero value, which may coincide with one of the two members.
    ''' </summary>
    Public Function GetSelectedMaturityType(ByVal selValue As String) As ETCalc.ETCalc.eMaturity
        Dim mat As ETCalc.ETCalc.eMaturity

        Try
            Select Case selValue
                Case GenericCommManager.I18n.GetString("TEST_ESTABLI_225")
                    mat = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
                Case GenericCommManager.I18n.GetString("TEST_NEW_224")
                    mat = ETCalc.ETCalc.eMaturity.NEW_PLANT
            End Select

            Return mat
        Catch ex As Exception
            ' If the handler returns, the function ends without Return and yields eMaturity's
            ' default value.
            mUEH.HandleException(ex, True)
        End Try
    End Function

#End Region
End Class
End Namespace
