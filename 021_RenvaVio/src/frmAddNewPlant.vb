' Collects a name, plant type, variety, crop coefficient (Kc) and root depth for one new custom
' plant and appends it to the Plants collection given through PlantsObjs. Assigning PlantsObjs
' resets the form: it creates a fresh pending CustomPlant, fills the type combo from ePlantType
' and selects the first type. That selection cascades into the variety list and the default Kc and
' root depth. Every handler edits the same pending plant in m_oPlant, and mbInit lets the reset
' routines change the up-down controls without the change handlers reacting. OK validates the name
' against the collection before adding; Cancel just closes.
Option Compare Text
Imports ETCalc.ETCalc
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports L337Toolkit
Public Class frmAddNewPlant

    Private m_unexpectedExceptionHandler As New UnexpectedExceptionHandler("frmAddNewPlant")
    ''' <summary>
    ''' The combos hold display strings, so every enum shown is converted to text here and every
    ''' selection is converted back through this instance.
    ''' </summary>
    Private ETEnumStringConversion As New ETEnumStringConversion
    ''' <summary>
    ''' The collection the new plant is appended to and that duplicate names are checked against; it
    ''' is set only through PlantsObjs.
    ''' </summary>
    Private m_Plants As Plants
    ''' <summary>
    ''' While True, the up-down ValueChanged handlers return at once, so values set by ResetKc and
    ''' ResetRootDepth are neither copied back into the plant nor trigger a label refresh.
    ''' </summary>
    Private mbInit As Boolean
    Private m_oIMMSSystem As IMMSSystem
    ''' <summary>
    ''' The single pending plant that all handlers edit; only InitControls replaces it.
    ''' </summary>
    Private m_oPlant As CustomPlant


    Public Property SystemObj() As IMMSSystem
        Get
            Return m_oIMMSSystem
        End Get
        Set(ByVal value As IMMSSystem)
            m_oIMMSSystem = value
        End Set
    End Property

    Public Property PlantsObjs() As Plants
        Get
            Return m_Plants
        End Get
        Set(ByVal value As Plants)
            m_Plants = value
            ' Each assignment of the collection re-initialises the form and starts a new blank
            ' plant.
            InitControls()
        End Set
    End Property

    Private Sub InitControls()
        Try
            ' The plant must exist before the combo indexes are set below, because
            ' cboType_SelectedValueChanged and cboVariety_SelectedValueChanged exit while m_oPlant
            ' is Nothing.
            CreateNewPlantObject()
            txtPlantName.Text = ""
            PopulatePlantType()
            ' Selecting index 0 fires cboType_SelectedValueChanged, which reloads the varieties
            ' and resets Kc and root depth for that type; index 8 matches the grass default used
            ' in that handler.
            cboType.SelectedIndex = 0
            cboVariety.SelectedIndex = 8
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        Finally

        End Try


    End Sub

    Private Sub CreateNewPlantObject()
        Try
            m_oPlant = New CustomPlant()
            m_oPlant.IsNewPlant = True
            m_oPlant.Type = ePlantType.GRASS
            m_oPlant.Variety = eVariety.GRASS_FESCUE
            ' Kc and root depth start from whatever the up-down controls currently show; the
            ' selection handlers overwrite them afterwards.
            m_oPlant.CustomKc = udKc.Value
            m_oPlant.RootDepth = udRootDepth.Value
            If Not m_oIMMSSystem Is Nothing Then m_oPlant.SystemObj = m_oIMMSSystem
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the name passed ValidName and the plant was handed to m_Plants.Add;
    ''' the caller closes the form only on True.
    ''' </summary>
    Private Function AddPlant() As Boolean
        Try
            With m_oPlant
                .IsNewPlant = True
                If ValidName() = True Then
                    ' The name is stored trimmed, as it was compared trimmed.
                    .Name = txtPlantName.Text.Trim()
                Else
                    Return False
                End If

                ' Type and variety are read back from the combo text rather than taken from the
                ' values already stored on the plant.
                .Type = ETEnumStringConversion.GetSelectedPlantType(cboType.SelectedItem.ToString)
                .Variety = ETEnumStringConversion.GetSelectedVarietyType(cboVariety.SelectedItem.ToString)
                .CustomKc = udKc.Value
                .RootDepth = udRootDepth.Value
                If Not m_oIMMSSystem Is Nothing Then m_oPlant.SystemObj = m_oIMMSSystem
                m_Plants.Add(m_oPlant)
                Return True
            End With

        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
            Return False
        Finally
            ' This runs on every exit, whether validation fails or the add succeeds, so IsNewPlant
            ' is True only while this method runs; after a failed validation the same plant stays
            ' pending and OK can be pressed again.
            If Not m_oPlant Is Nothing Then m_oPlant.IsNewPlant = False
        End Try
    End Function

    Private Sub PopulatePlantType()

        Dim strTempString As String
        Dim pttypes As ePlantType()
        Dim ptStep As ePlantType

        Try
            cboType.Items.Clear()
            ' GetValues returns the members sorted by value, so the combo lists the types in
            ' enum-value order.
            pttypes = CType([Enum].GetValues(GetType(ePlantType)), ePlantType())
            For Each ptStep In pttypes
                strTempString = ETEnumStringConversion.GetPlantTypeString(ptStep)
                cboType.Items.Add(strTempString)
            Next
            ' The grass variety list is loaded by default; the index set next raises
            ' cboVariety_SelectedValueChanged, which fills Kc and root depth for it.
            LoadSupportedVarietyFromPlantType(ePlantType.GRASS)
            cboVariety.SelectedIndex = 8
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Splits every eVariety value into two lists by number and shows one: grass gets values below
    ''' 100, any other type gets 100 and above. For example, values 1, 2 and 101 yield two grass
    ''' names and one other.
    ''' </summary>
    Private Sub LoadSupportedVarietyFromPlantType(ByVal Planttype As ePlantType)
        Dim idx As Integer
        Dim jdx As Integer
        Dim resultVtPresidio() As String
        Dim resultVtFenlazo() As String
        Dim varietyName As String
        Dim eVarietyArr As eVariety()
        Dim eVarietyType As eVariety
        Try
            eVarietyArr = CType([Enum].GetValues(GetType(eVariety)), eVariety())

            ' Without this guard an empty enum would leave both arrays unallocated.
            If eVarietyArr.Length > 0 Then
                ReDim resultVtPresidio(eVarietyArr.Length - 1)
                ReDim resultVtFenlazo(eVarietyArr.Length - 1)
            End If
            For Each eVarietyType In eVarietyArr
                ' Enum values below 100 go to the Presidio list and 100 or above to the Fenlazo
                ' list. Both arrays are sized to the full enum count, then trimmed to the number
                ' actually filled.
                If eVarietyType < 100 Then
                    varietyName = ETEnumStringConversion.GetVarietyTypeString(eVarietyType)
                    resultVtPresidio(idx) = varietyName
                    idx = idx + 1
                Else
                    varietyName = ETEnumStringConversion.GetVarietyTypeString(eVarietyType)
                    resultVtFenlazo(jdx) = varietyName
                    jdx = jdx + 1
                End If
            Next
            ' idx and jdx count the filled slots; if one side has none, the upper bound of -1
            ' produces an empty array.
            ReDim Preserve resultVtPresidio(idx - 1)
            ReDim Preserve resultVtFenlazo(jdx - 1)
            If Planttype = ePlantType.GRASS Then
                cboVariety.Items.Clear()
                cboVariety.Items.AddRange(resultVtPresidio)
            Else
                cboVariety.Items.Clear()
                cboVariety.Items.AddRange(resultVtFenlazo)
            End If
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows an information box and returns False when the trimmed name is empty or already used by
    ''' a plant in m_Plants; otherwise it returns True.
    ''' </summary>
    Private Function ValidName() As Boolean
        Dim oPlant As Plant
        Try
            ' The length check and the duplicate check both trim the text, and the duplicate
            ' check ignores case. For example, " Rose" matches an existing "rose".
            If txtPlantName.Text.Trim().Length > 0 Then
                For Each oPlant In m_Plants
                    If String.Compare(oPlant.Name, txtPlantName.Text.Trim(), True) = 0 Then
                        MessageBox.Show(I18n.GetString("FRMA_THEPLAN_1749"), I18n.GetString("FRMA_INVALID_1750"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                Next
                Return True
            Else
                MessageBox.Show(I18n.GetString("FRMA_PLANTNA_1751"), I18n.GetString("FRMA_INVALID_1750"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim bIsOK As Boolean
        Try
            bIsOK = AddPlant()
            If bIsOK Then
                Me.Close()
            End If
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The status text joins one Kc string and one root-depth string, each chosen by whether the
    ''' plant reports a match. A matching value disables its reset button and clears its icon. A
    ''' non-matching one enables the reset button and shows the first ImageList image. The summary
    ''' label shows the icon if either value does not match.
    ''' </summary>
    Private Sub SetLabelStatus()
        Try
            Dim bIsMaching As Boolean
            Dim sStatus As String = ""
            bIsMaching = True

            If IsKcOvverride() = True Then
                sStatus = I18n.GetString("FRMA_KC_1752")
                btnResetKc.Enabled = False
                lblKc.Image = Nothing
            Else
                bIsMaching = False
                sStatus = I18n.GetString("FRMA_KC_1753")
                btnResetKc.Enabled = True
                lblKc.Image = ImageList1.Images(0)
            End If

            If IsRootDepthOverride() = True Then
                sStatus &= I18n.GetString("FRMA_RD_1754")
                btnResetRD.Enabled = False
                lblRootDepth.Image = Nothing
            Else
                sStatus &= I18n.GetString("FRMA_RD_1755")
                bIsMaching = False
                btnResetRD.Enabled = True
                lblRootDepth.Image = ImageList1.Images(0)
            End If
            If bIsMaching = False Then
                lblOverriden.Image = ImageList1.Images(0)
            Else
                lblOverriden.Image = Nothing
            End If
            lblOverriden.Text = sStatus
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the plant's KcMacthesWucols flag, or False when there is no plant.
    ''' </summary>
    Private Function IsKcOvverride() As Boolean
        If Not m_oPlant Is Nothing Then
            Return m_oPlant.KcMacthesWucols
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the plant's RootDepthMatchesWucols flag, or False when there is no plant.
    ''' </summary>
    Private Function IsRootDepthOverride() As Boolean
        If Not m_oPlant Is Nothing Then
            Return m_oPlant.RootDepthMatchesWucols
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Asks ETCalc for the default Kc of the plant's current type and variety and writes it to both
    ''' the up-down and the plant. mbInit keeps udKc_ValueChanged from running, so the callers
    ''' refresh the label once themselves.
    ''' </summary>
    Private Sub ResetKc()
        Try
            Dim oCalc As New ETCalc.ETCalc
            If Not m_oPlant Is Nothing Then
                oCalc.PlantType = m_oPlant.Type
                oCalc.Variety = m_oPlant.Variety
                mbInit = True
                udKc.Value = oCalc.Kc
                m_oPlant.CustomKc = oCalc.Kc
            End If
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        Finally
            ' The flag is cleared even if the calculation throws; otherwise the up-down handlers
            ' would stay silenced.
            mbInit = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ResetKc, using ETCalc's RootZoneDepth for the current type and variety.
    ''' </summary>
    Private Sub ResetRootDepth()
        Try
            Dim oCalc As New ETCalc.ETCalc
            If Not m_oPlant Is Nothing Then
                oCalc.PlantType = m_oPlant.Type
                oCalc.Variety = m_oPlant.Variety
                mbInit = True
                udRootDepth.Value = oCalc.RootZoneDepth
                m_oPlant.RootDepth = oCalc.RootZoneDepth
            End If
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        Finally
            mbInit = False
        End Try
    End Sub

    Private Sub btnResetRD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetRD.Click
        Try
            ResetRootDepth()
            SetLabelStatus()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnResetKc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetKc.Click
        Try
            ResetKc()
            SetLabelStatus()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udKc_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles udKc.ValueChanged
        Try
            ' Ignores changes the reset routines make while mbInit is set; only user edits reach
            ' the plant.
            If mbInit Then Exit Sub
            m_oPlant.CustomKc = udKc.Value
            SetLabelStatus()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors udKc_ValueChanged for root depth: user edits are copied into the plant and the
    ''' status label is refreshed.
    ''' </summary>
    Private Sub udRootDepth_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles udRootDepth.ValueChanged
        Try
            If mbInit Then Exit Sub
            m_oPlant.RootDepth = udRootDepth.Value
            SetLabelStatus()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub New()
        InitializeComponent()
        Try
            mbInit = True
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        Finally
            mbInit = False
        End Try
    End Sub

    Private Sub cboType_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboType.SelectedValueChanged
        Try
            If cboType.SelectedItem Is Nothing Then Exit Sub
            If m_oPlant Is Nothing Then Exit Sub
            cboVariety.Items.Clear()
            cboVariety.Text = ""
            ' The type is decoded twice from the same combo text: once to load its variety list
            ' and once to store it on the plant.
            LoadSupportedVarietyFromPlantType(ETEnumStringConversion.GetSelectedPlantType(cboType.SelectedItem.ToString))
            m_oPlant.Type = ETEnumStringConversion.GetSelectedPlantType(cboType.SelectedItem.ToString)
            ' The plant's type is updated before the variety index is set, so the variety handler
            ' and the resets below compute defaults for the new type.
            If m_oPlant.Type = ePlantType.GRASS Then
                ' The default variety is index 8 for grass and 2 for other types; a list shorter
                ' than that throws, and the exception is caught below.
                cboVariety.SelectedIndex = 8
            Else
                cboVariety.SelectedIndex = 2
            End If
            ' Runs both reset handlers so Kc and root depth are re-derived from the new type and
            ' variety.
            btnResetKc.PerformClick()
            btnResetRD.PerformClick()
            SetLabelStatus()
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the variety and loads its defaults into the up-downs without setting mbInit. The
    ''' up-down change handlers therefore also run, copying the values into the plant and refreshing
    ''' the label.
    ''' </summary>
    Private Sub cboVariety_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboVariety.SelectedValueChanged
        Try
            If cboVariety.SelectedItem Is Nothing Then Exit Sub
            If Not m_oPlant Is Nothing Then
                m_oPlant.Variety = ETEnumStringConversion.GetSelectedVarietyType(cboVariety.SelectedItem.ToString)
                Dim oCalc As New ETCalc.ETCalc
                oCalc.PlantType = m_oPlant.Type
                oCalc.Variety = m_oPlant.Variety
                udKc.Value = oCalc.Kc
                udRootDepth.Value = oCalc.RootZoneDepth
                SetLabelStatus()
            End If
        Catch ex As Exception
            m_unexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
