Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports ETCalc.ETCalc
Imports IMSCore.CoreFramework
Imports GenericCommManager

''' <summary>
''' Plant type and variety picker. The visible cboType and cboVariety are filled on Load, while
''' _plantType and _varietyType are filled each time Controller is set.
''' </summary>
Public Class ctlPlantPopup
    Private _exHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlPlantPopup")

    WithEvents _plantType As New Windows.Forms.ComboBox
    WithEvents _varietyType As New Windows.Forms.ComboBox
    Private _ETEnumStringConversion As New ETEnumStringConversion

#Region "Properties"
    Private WithEvents _controller As ControllerBase
    Public Property Controller() As ControllerBase
        Get
            Return _controller
        End Get
        Set(value As ControllerBase)
            ' Every assignment refills the internal combos. Assigning Nothing leaves their
            ' previous contents in place.
            _controller = value
            Call SetupControllerAttributes()
        End Set
    End Property
#End Region

    Private Sub SetupControllerAttributes()
        Try
            'KLUDGE
            'disable this routine if there is no controller
            If _controller Is Nothing Then
                Exit Sub
            End If

            'Populate the plant and variety combos based on the values in the ETCalc.ETCalc class
            _plantType.Items.Clear()
            ' Enum.GetValues returns values sorted by their underlying number, so list order
            ' follows that and not declaration order.
            Dim oPlntTypes() As ePlantType = System.Enum.GetValues(GetType(ePlantType))
            Dim PlantTypeText As String
            For Each oPlnt As ePlantType In oPlntTypes
                PlantTypeText = _ETEnumStringConversion.GetPlantTypeString(oPlnt)
                _plantType.Items.Add(PlantTypeText)
            Next
            ' If ePlantType has no values this throws, the handler runs, and the variety list is
            ' not filled.
            _plantType.SelectedIndex = 0

            'split the varieties at enum value 100 into two lists
            Dim PlantPos As Integer = 0
            Dim GrassPos As Integer = 0
            Dim PlantChoices() As eVariety
            Dim GrassChoices() As eVariety

            _varietyType.Items.Clear()

            Dim oVarieties() As eVariety = System.Enum.GetValues(GetType(eVariety))
            For Each oVar As eVariety In oVarieties
                ' Values below 100 go to GrassChoices and the rest to PlantChoices. Both positions
                ' advance on every value, so each array grows to the index of its last entry. For
                ' example, values 1, 2 and 100 give GrassChoices length 2 and PlantChoices length 3,
                ' with slots 0 and 1 of PlantChoices at the default value.
                If oVar < 100 Then
                    ReDim Preserve GrassChoices(GrassPos)
                    GrassChoices(GrassPos) = oVar
                Else
                    ReDim Preserve PlantChoices(PlantPos)
                    PlantChoices(PlantPos) = oVar
                End If
                PlantPos = PlantPos + 1
                GrassPos = GrassPos + 1
            Next

            Dim PlantVarietyText As String
            Dim GrassVarietyText As String
            For Each oVar As eVariety In oVarieties
                ' Only varieties below 100 enter _varietyType. Values of 100 and above are
                ' converted to text but not added.
                If oVar < 100 Then
                    GrassVarietyText = _ETEnumStringConversion.GetVarietyTypeString(oVar)
                    _varietyType.Items.Add(GrassVarietyText)
                Else
                    PlantVarietyText = _ETEnumStringConversion.GetVarietyTypeString(oVar)
                End If
            Next
            _varietyType.SelectedIndex = 0

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub _plantType_SelectedValueChanged(a As Object, b As System.EventArgs) Handles _plantType.SelectedValueChanged
        If _controller Is Nothing Then 'If the controller base object is nothing this is a radio, so we don't set its properties
            Exit Sub
        End If

    End Sub

    Private Sub _varietyType_SelectedValueChanged(a As Object, b As System.EventArgs) Handles _varietyType.SelectedValueChanged

    End Sub

    Private Sub ctlPlantPopup_Load(a As Object, b As System.EventArgs) Handles MyBase.Load
        'Load the plant and variety controls with the proper values
        Try
            cboType.Items.Clear()
            Dim oPlntTypes() As ePlantType = System.Enum.GetValues(GetType(ePlantType))
            Dim PlantTypeText As String
            For Each oPlnt As ePlantType In oPlntTypes
                PlantTypeText = _ETEnumStringConversion.GetPlantTypeString(oPlnt)
                cboType.Items.Add(PlantTypeText)
            Next
            ' The count check keeps SelectedIndex from being set on an empty list.
            If cboType.Items.Count > 0 Then
                cboType.SelectedIndex = 0
            End If
            '**************************************************************************************************
            cboVariety.Items.Clear()
            Dim oVarieties() As eVariety = System.Enum.GetValues(GetType(eVariety))

            Dim GrassVarietyText As String
            For Each oVar As eVariety In oVarieties
                ' Load lists only varieties below 100, the same range used for _varietyType.
                If oVar < 100 Then
                    GrassVarietyText = _ETEnumStringConversion.GetVarietyTypeString(oVar)
                    cboVariety.Items.Add(GrassVarietyText)
                End If
            Next
            If cboVariety.Items.Count > 0 Then
                cboVariety.SelectedIndex = 0
            End If

        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
