Imports IMSCore.CoreFramework

' The members of ctlETSettings that its pieces call and none of them holds; most hand on to the
' piece that does the work under another name.
Partial Public Class ctlETSettings

    ''' <summary>
    ''' Starts the in-cell editors hidden (the grid takes them in Populate) and reads which columns
    ''' the settings show.
    ''' </summary>
    Private Sub InitializeEditors()
        PopulateETSettingsColumnVisibility()
        For Each editor As Control In New Control() {_soilType, _sunType, _maturityType, _plantType, _sprinklerType, _ETProg, _
                _nudDeficit, _nudPrecip, _nudETPct, _nudEfficy, _cycleSoakEditor, _nudSlopePct, _cboCSMode}
            editor.Visible = False
        Next
    End Sub

    ''' <summary>Makes the first cell of the active row the active cell when none is selected.</summary>
    Private Sub grdETSettingsInitializeActiveCellRow()
        If grdETSettings.ActiveCell Is Nothing AndAlso grdETSettings.ActiveRow IsNot Nothing Then
            grdETSettings.ActiveCell = grdETSettings.ActiveRow.Cells(0)
        End If
    End Sub

    ''' <summary>A right click applies the editor's value to every selected cell.</summary>
    Private Sub SetMassiveCellValue(ByVal value As String)
        UpdateAllSelectedCells(value)
    End Sub

    Private Sub SetMassiveCellValue(ByVal value As Decimal)
        UpdateAllSelectedCells(value)
    End Sub

    Private Sub RightClickOnControl(ByVal value As String)
        UpdateAllSelectedCells(value)
    End Sub

    ''' <summary>The rainfall dialog's amounts, which AddRain zeroes on the controller before its adjusted refresh.</summary>
    Private _dialogETAmount, _dialogRainfall As Double

    ''' <summary>
    ''' Refills the grid and the ET values from the controller. A refresh outside a rainfall adjust
    ''' notes the controller's ET and rain (the dialog's amounts); the adjusted refresh
    ''' (_showETAndRainValues) first moves each station's and group's own deficit by them.
    ''' </summary>
    Private Sub Repopulate()
        If _controller IsNot Nothing AndAlso Not _showETAndRainValues Then
            _dialogETAmount = _controller.ETAmount
            _dialogRainfall = _controller.Rainfall
        ElseIf _controller IsNot Nothing Then
            For Each station As Station In _controller.StationList
                station.Deficit = AdjustedDeficit(station.Deficit, station.Soil, station.Plant, station.PctETAdjustment)
            Next
            If TypeOf _controller Is ACCController Then
                For Each ssg As SSG In CType(_controller, ACCController).SSGList
                    ssg.Deficit = AdjustedDeficit(ssg.Deficit, ssg.Soil, ssg.Plant, ssg.PctETAdjustment)
                Next
            End If
        End If
        RefreshETSettingsGrid()
    End Sub

    ''' <summary>
    ''' A deficit moved by the dialog's amounts through the screen's calculator, which holds it
    ''' between 0 and the TAW of the given soil and plant (as CalculateDeficit sets them).
    ''' </summary>
    Private Function AdjustedDeficit(ByVal deficit As Double, ByVal soil As ETCalc.ETCalc.eSoilType, ByVal plant As Plant, ByVal pctETAdjustment As Integer) As Double
        _etcalc.SoilType = soil
        _etcalc.PlantType = plant.Type
        _etcalc.CustomRootDepth = CType(plant.RootDepth, Single)
        _etcalc.ScalingFactor = CType(pctETAdjustment / 100, Single)
        _etcalc.WaterDeficit = deficit
        _etcalc.ETAmount = _dialogETAmount
        _etcalc.Rainfall = _dialogRainfall
        _etcalc.AdjustDeficit()
        Return System.Math.Round(_etcalc.WaterDeficit, 2)
    End Function

    Private Sub UpdateGrid()
        RefreshETSettingsGrid()
    End Sub

    Private Sub GridDataErrors()
        RefreshETSettingsGrid()
    End Sub

    Private Sub RefreshDeficitRowColors()
        RefreshETSettingsGrid()
    End Sub

    ''' <summary>The index of the program a combo text names (0 for "not assigned").</summary>
    Private Function GetProgramIndex(ByVal name As String) As Integer
        Return FromETProgString(name)
    End Function

    ''' <summary>The program with the given index.</summary>
    Private Function GetProgramIndex(ByVal index As Integer) As ProgramBase
        Return GetProgramByIndex(index)
    End Function

    ''' <summary>The plant of the controller's system that the plant combo's text names.</summary>
    Private Function GetPlantByUserString(ByVal name As String) As Plant
        mPlants = _controller.Site.System.PlantsObj
        Return GetPlant(name)
    End Function

    Private Function GetPlantByIDDescription(ByVal name As String) As Plant
        Return GetPlantByUserString(name)
    End Function

End Class
