Imports IMSCore.CoreFramework
Imports Infragistics.Win.UltraWinGrid

' The members of ctlStationSettings that its pieces call and none of them holds; most hand on to
' the piece that does the work under another name.
Partial Class ctlStationSettings

    ''' <summary>The commands sendDeviceCommand sends to the devices of an ACC controller.</summary>
    Private Enum DeviceCommands_e
        SendUnitID
    End Enum

    ''' <summary>Whether a value may be applied to several selected cells at once.</summary>
    Private AllowMultiCellOperations As Boolean

    ''' <summary>Asks the ACC controller for its station groups.</summary>
    Private Sub DoWork()
        RequestLoadSSG()
    End Sub

    Private Function GetSSG() As SSG
        Return ActiveSSG()
    End Function

    Private Function getSSGFromGrid() As SSG
        Return ActiveSSG()
    End Function

    ''' <summary>Shows the members of the group stations were just added to.</summary>
    Private Sub m_lvwSSGMembers_ItemDrop(ByVal group As SSG)
        grdSSGs_AfterSelectChange(group)
    End Sub

    Private Sub populateSSGMembersFromDeviceId(ByVal group As SSG)
        grdSSGs_AfterSelectChange(group)
    End Sub

    Private Sub RemoveSelectedSSGMembers()
        RemoveStation()
    End Sub

    Private Sub RemoveSelectedItemsFromSSGMemberListView()
        RemoveStation()
    End Sub

    Private Sub RemoveSelectedSSGs()
        m_SelectedSSG = ActiveSSG()
        DeleteSSG()
    End Sub

    Private Sub OnStationMembersModified()
        RaiseEvent ValueChanged(Me)
    End Sub

    ''' <summary>Pushes the open overlay editor's value into the cell before it is left.</summary>
    Private Sub CellDataPropagation()
        SaveFlowEditor()
    End Sub

    Private Sub ResetMultipleCellsEditor()
        ResetActiveEditControl()
    End Sub

    Private Sub BatchUpdate(ByVal timeValue As Integer, ByVal isSSGCell As Boolean)
        UpdateCells(timeValue, isSSGCell)
    End Sub

    Private Sub BatchUpdate(ByVal value As Decimal)
        gridStations_AfterCellUpdate(value)
    End Sub

    Private Sub SaveUnitMulticellSettings(ByVal unitText As String)
        UpdateCell(unitText)
    End Sub

    Private Sub gridStations_InitializeEditorValue(ByVal button As MouseButtons, ByVal fromActiveCell As Boolean)
        gridStations_AfterCellUpdate(button, fromActiveCell)
    End Sub

    ''' <summary>Writes a row's flow designation text into its station.</summary>
    Private Sub gridStations_AfterCellUpdate(ByVal row As UltraGridRow)
        If TypeOf row.Tag Is StationACC Then
            CType(row.Tag, StationACC).FlowDesignation = CvtFlowDesignationNameToEnum(row.Cells("FlowDesignation").Text)
        End If
        UpdateRowFlowCells(row)
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Function getIntFlowUnits(ByVal unitText As String) As ControllerEmulation.WaterFlowSetting_e
        Return CvtFlowUnitNameToEnum(unitText)
    End Function

    ''' <summary>Refills both grids from the controller.</summary>
    Private Sub FullRefreshGrid()
        Populate()
    End Sub

    Private Sub UpdateGridManager()
        Populate()
    End Sub

    ''' <summary>Re-reads the flow values after a change of unit.</summary>
    Private Sub setCheckTheCorrectFlowValueBasedOnUnit(ByVal afterMultipleCells As Integer)
        Populate()
    End Sub

    Private Sub UpdateFlowCapacity()
        UpdateFlowRelatedColumns()
    End Sub

    Private Sub UpdateSSGCycleSoak()
        BindSSGGrid()
    End Sub

    ''' <summary>Shows the controller's flow unit in the flow column's header.</summary>
    Private Sub UpdateUnitInColumnHeader()
        If Controller Is Nothing OrElse gridStations.DisplayLayout.Bands.Count = 0 Then Exit Sub
        If Not gridStations.DisplayLayout.Bands(0).Columns.Exists("Flow") Then Exit Sub
        gridStations.DisplayLayout.Bands(0).Columns("Flow").Header.Caption = _
            GenericCommManager.I18n.GetString("FRMD_FLOW_332") & " (" & CvtFlowUnitEnumToName(Controller.WaterFlowUnits) & ")"
    End Sub

    ''' <summary>Master valves and flow are set on stations; group rows keep theirs.</summary>
    Private Function SetMVAttributes(ByVal device As ControllerEmulation.IStationDevice, ByVal rowId As Integer) As Boolean
        Return TypeOf device Is Station
    End Function

    ''' <summary>
    ''' A station name may stand once in a controller: a second station given the same name gets
    ''' its old name back.
    ''' </summary>
    Private Sub CheckDupStnOnNameChange()
        If Controller Is Nothing OrElse gridStations.ActiveRow Is Nothing Then Exit Sub
        Dim edited As Station = TryCast(gridStations.ActiveRow.Tag, Station)
        If edited Is Nothing Then Exit Sub
        Dim newName As String = gridStations.ActiveRow.Cells("Name").Text
        If Len(Trim(newName)) = 0 Then Exit Sub
        For Each other As Station In Controller.StationList
            If other IsNot edited AndAlso String.Compare(other.Name, newName, True) = 0 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("FRMN_DUPLICA_1940"))
                gridStations.ActiveRow.Cells("Name").Value = edited.Name
                Exit Sub
            End If
        Next
        edited.Name = newName
    End Sub

    ''' <summary>Only cycle and soak cells of groups can be edited together.</summary>
    Private Function ValidateSelectedSSGCells(ByRef ssgName As String, ByVal alert As Boolean) As Boolean
        For Each cell As UltraGridCell In grdSSGs.Selected.Cells
            If cell.Column.Key <> "Cycle" AndAlso cell.Column.Key <> "Soak" Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Marks the controller changed, so that the device setting goes out with its next send.
    ''' </summary>
    Private Sub CommitDeviceNumericSetting(ByVal level As Byte)
        Controller.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT)
    End Sub

    Private Sub sendDeviceCommand(ByVal command As DeviceCommands_e, ByVal value As Integer)
        Controller.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT)
    End Sub

End Class
