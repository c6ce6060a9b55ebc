Imports IMSCore.CoreFramework

' The members of ctlETSettings that its pieces call and none of them holds; most hand on to the
' piece that does the work under another name.
Partial Public Class ctlETSettings

    ''' <summary>Hosts the in-cell editors on the grid (once the grid exists) before each fill.</summary>
    Private Sub apo()
        h()
    End Sub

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

    ''' <summary>
    ''' Refills the grid and the ET values from the controller. After a rainfall adjust
    ''' (_showETAndRainValues) each station and group first takes the adjusted deficit.
    ''' </summary>
    Private Sub Repopulate()
        If _showETAndRainValues AndAlso _controller IsNot Nothing Then
            For Each station As Station In _controller.StationList
                station.Deficit = _waterDeficit
            Next
            If TypeOf _controller Is ACCController Then
                For Each ssg As SSG In CType(_controller, ACCController).SSGList
                    ssg.Deficit = _waterDeficit
                Next
            End If
        End If
        RefreshETSettingsGrid()
    End Sub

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
        Return aok(name)
    End Function

    ''' <summary>The program with the given index.</summary>
    Private Function GetProgramIndex(ByVal index As Integer) As ProgramBase
        Return aok(index)
    End Function

    Private Function FromETProgString(ByVal name As String) As Integer
        Return aok(name)
    End Function

    Private Function GetProgramByIndex(ByVal index As Integer) As ProgramBase
        Return aok(index)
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
