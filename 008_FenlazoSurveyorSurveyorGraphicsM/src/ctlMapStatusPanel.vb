Option Compare Text

Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports System.Reflection
Imports System.IO

Partial Public Class ctlMapStatusPanel
    Implements IConfigureToolbars
    Implements IMapTranslation


    ''' <summary>
    ''' Source of the controller, location group and subgroup collections and of translated text.
    ''' While it is Nothing, SetPropsAndLinkStatus only empties the combos and TranslateMapItem
    ''' returns each key unchanged.
    ''' </summary>
    Private m_ClientDB As IFenlazoCentralDatabase
    ''' <summary>
    ''' Supplies the drawing units used in tooltips, the current selection set that combo choices
    ''' are attached to, and the background visibility that picks the toggle button's image.
    ''' </summary>
    Private m_GraphicsDB As SMDB
    Private m_sEncryptedGraphicTypes() As String
    ''Icons
    Private m_EditIcon As Icon
    ''' <summary>
    ''' Filled by LoadIcons when a matching resource exists, otherwise left Nothing;
    ''' SetControlsForEditType checks for Nothing before putting either icon on the edit button.
    ''' </summary>
    Private m_SelIcon As Icon

    ''' <summary>
    ''' The GraphicsDB setter puts one of these two icons on the toggle button, depending on whether
    ''' the map background is visible.
    ''' </summary>
    Private m_showBackGroundIcon As Icon
    Private m_HideBackGroundIcon As Icon
    ''' <summary>
    ''' Drawn beside head items in the owner-drawn station combo, but only when it was loaded.
    ''' </summary>
    Private m_StationHeadIcon As Icon
    'Privates
    Private m_unEXP As New UnexpectedExceptionHandler("ctlMapStatusPanel")
    Private m_BlockIcon As Bitmap
    ''' <summary>
    ''' The graphic last passed to SetPropsAndLinkStatus. btnClearLink_Click unlinks it, and it is
    ''' set to Nothing when there is no selection or no client database.
    ''' </summary>
    Private m_OEnt As SMGraphicObject
    ''' <summary>
    ''' Right-click menu for the panel. The constructor gives it one translated item, and the
    ''' ConfigureToolbarsMenu property exposes it.
    ''' </summary>
    Private m_cmMapTb As New ContextMenu
    ''' <summary>
    ''' Each flag is set True only around a line where code assigns combo text. The LG, SG and
    ''' controller flags make their own handlers skip work. The controller flag also makes the
    ''' station handler skip work. The STA flag makes the controller handler skip attaching and
    ''' raising its event.
    ''' </summary>
    Private busySettingFilterLGCombo As Boolean
    Private busySettingFilterSGCombo As Boolean
    Private busySettingFilterCTLRCombo As Boolean
    Private busySettingFilterSTACombo As Boolean
    Private m_bUserChangedStationCombo As Boolean
    Private m_bUserChangedHeadCombo As Boolean
    ''' <summary>
    ''' Defaults to Standard. Advanced replaces the mode-based layout with the fixed layout in
    ''' SetControlsForAdvancedMapping.
    ''' </summary>
    Private m_sMapStatusPanelType As MapStatusPanelType_e = MapStatusPanelType_e.Standard

#Region " Events "

    ''' <summary>
    ''' Raised with this panel as sender when the toggle-background button is clicked.
    ''' </summary>
    Public Event ToggleBackground(ByVal sender As Object)
    ''' <summary>
    ''' Mode changes are published through this manager. Its PublishMapEditMode event is the path by
    ''' which EditMode changes in response to the edit button.
    ''' </summary>
    Private WithEvents m_MapEditMode As New MapEditModeMGR
    Public Event SetMapBackGround()
    Public Event ScaleMapBackGround()
    Public Event SetMapOptions()
    Public Event TakeMapSnapShot()
    Public Event ClearLink()
    ''' <summary>
    ''' Raised after EditMode has been updated, so the panel's own layout already matches the new
    ''' mode when the host hears about it.
    ''' </summary>
    Public Event ChangeEditMode(ByVal eHAM As eMapHostApplicationMode)
    ''' <summary>
    ''' Carries the chosen object's key, the object itself and its link type. The link type is
    ''' eLocationGroup, eHCA, eSubGroup, eLSTA or eVegetationIrrigationHead, depending on which
    ''' combo raised the event.
    ''' </summary>
    Public Event UpdateSelSetClientKey(ByVal clientKey As String, ByVal objRef As Object, ByVal objType As eGraphicsLinkObjectType)
    Public Event ConfigureMaps(ByVal sender As Object)

#End Region

    ''' <summary>
    ''' InitializeComponent must run first so that the buttons and menus exist. LoadIcons must run
    ''' before SetControlsForEditType so the edit button can get its icon. ClientDB is still Nothing
    ''' at this point, so the menu item text is the raw translation key.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        Try
            LoadIcons()
            ' Clearing first leaves the context menu with exactly the one item added next.
            Me.ConfigureToolbarsMenu.MenuItems.Clear()
            ConfigureToolbarsMenu.MenuItems.Add(New MenuItem(TranslateMapItem("TBARS_CONFTBARS_56"), AddressOf cmConfigureToolbars_Click))
            ' None of the layout methods below set this button visible again.
            btnCreateSnapShot.Visible = False
            ' Starts in select view, matching the default of m_eEditMode.
            Me.SetControlsForEditType(eMapHostApplicationMode.eSelectView)
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Fixed layout for the Advanced panel type. It hides the edit and toggle buttons and the
    ''' middle and right panels, shows the three map configuration buttons, and narrows the left
    ''' panel to fit the buttons that remain.
    ''' </summary>
    Private Sub SetControlsForAdvancedMapping()
        Try
            Me.btnEdit.Visible = False
            Me.btnToggleBackGround.Visible = False
            Me.btnMapOptions.Visible = True
            Me.btnScaleBackGround.Visible = True
            Me.btnCreateSnapShot.Visible = False
            Me.btnSetMapBackground.Visible = True
            Me.panelFarRight.Visible = False
            Me.panelMiddle.Visible = False
            Me.panFarLeft.Width = 69
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' The setter only applies a layout when the value is Advanced. Switching back to Standard
    ''' leaves the Advanced layout on screen until EditMode is next assigned, because that
    ''' assignment runs SetControlsForEditType.
    ''' </summary>
    Public Property MapStatusPanelType() As MapStatusPanelType_e
        Get
            Return Me.m_sMapStatusPanelType
        End Get
        Set(ByVal Value As MapStatusPanelType_e)
            m_sMapStatusPanelType = Value

            Try
                If Value = MapStatusPanelType_e.Advanced Then
                    Me.SetControlsForAdvancedMapping()
                End If
            Catch ex As Exception
                m_unEXP.HandleException(ex, True)
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Handler for the single context-menu item added in the constructor. It passes the request on
    ''' through the IConfigureToolbars event.
    ''' </summary>
    Protected Sub cmConfigureToolbars_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent ConfigureToolbars()
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Replacing the menu through this setter means right-clicks show the new menu, which does not
    ''' contain the item the constructor added.
    ''' </summary>
    Public Property ConfigureToolbarsMenu() As ContextMenu
        Get
            Return Me.m_cmMapTb
        End Get
        Set(ByVal Value As ContextMenu)
            Me.m_cmMapTb = Value
        End Set
    End Property


    ''' <summary>
    ''' Scans every manifest resource name in this assembly and loads an icon for each suffix
    ''' pattern. When several names match one pattern, the last match wins. Because of Option
    ''' Compare Text, Like ignores case here, so "App.EDIT.ICO" also matches "*.Edit.ico".
    ''' </summary>
    Protected Sub LoadIcons()
        Try
            Dim sEncryptedGraphicTypes() As String
            Dim execAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Dim appName As String = execAssembly.GetName.Name.ToString
            sEncryptedGraphicTypes = execAssembly.GetManifestResourceNames
            Dim s As Integer
            ' With no resources at all, GetUpperBound(0) is -1, the loop body never runs, and
            ' every icon field stays Nothing.
            For s = 0 To sEncryptedGraphicTypes.GetUpperBound(0)
                ' The pattern needs a dot before the name, so "Res.Edit.ico" matches but
                ' "ResEdit.ico" does not.
                If sEncryptedGraphicTypes(s) Like "*.Edit.ico" Then
                    Dim stream As Stream = execAssembly.GetManifestResourceStream(sEncryptedGraphicTypes(s))
                    Dim ic As Icon = New System.Drawing.Icon(stream)
                    m_EditIcon = ic

                ElseIf sEncryptedGraphicTypes(s) Like "*.SelectAndView.ico" Then
                    Dim stream As Stream = execAssembly.GetManifestResourceStream(sEncryptedGraphicTypes(s))
                    Dim ic As Icon = New System.Drawing.Icon(stream)
                    m_SelIcon = ic
                ElseIf sEncryptedGraphicTypes(s) Like "*.Showbackground.ico" Then
                    Dim stream As Stream = execAssembly.GetManifestResourceStream(sEncryptedGraphicTypes(s))
                    Dim ic As Icon = New System.Drawing.Icon(stream)
                    m_showBackGroundIcon = ic
                ElseIf sEncryptedGraphicTypes(s) Like "*.Hidebackground.ico" Then
                    Dim stream As Stream = execAssembly.GetManifestResourceStream(sEncryptedGraphicTypes(s))
                    Dim ic As Icon = New System.Drawing.Icon(stream)
                    m_HideBackGroundIcon = ic
                ElseIf sEncryptedGraphicTypes(s) Like "*.stationhead_16.ico" Then
                    Dim stream As Stream = execAssembly.GetManifestResourceStream(sEncryptedGraphicTypes(s))
                    Dim ic As Icon = New System.Drawing.Icon(stream)
                    m_StationHeadIcon = ic
                End If
            Next

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first matching resource as a Bitmap for eBITMAP, or as an Icon for eICON and for
    ''' any other type. When nothing matches, it returns a blank 32x32 bitmap, so callers must
    ''' handle either type through Object. For example, sFN "Edit" with eICON searches for
    ''' "*.Edit.ico".
    ''' </summary>
    Private Function GetButtonImage(ByVal sFN As String, ByVal eRT As eResourceType) As Object
        Try
            Dim myAssembly As [Assembly] = [Assembly].GetExecutingAssembly
            Dim appName As String = myAssembly.GetName.Name.ToString
            Dim fullResources() As String = myAssembly.GetManifestResourceNames
            If eRT = eResourceType.eBITMAP Then
                Dim iCount As Integer
                For iCount = 0 To fullResources.GetUpperBound(0)
                    ' sFN is placed inside a Like pattern, so any *, ?, # or [ characters in it
                    ' act as wildcards rather than literal characters.
                    If fullResources(iCount) Like "*." & sFN & ".bmp" Then
                        Dim stream As Stream = myAssembly.GetManifestResourceStream(fullResources(iCount))
                        Dim bm As New Bitmap(stream)
                        Return bm
                    End If
                Next
            ElseIf eRT = eResourceType.eICON Then
                Dim iCount As Integer
                For iCount = 0 To fullResources.GetUpperBound(0)
                    If fullResources(iCount) Like "*." & sFN & ".ico" Then
                        Dim stream As Stream = myAssembly.GetManifestResourceStream(fullResources(iCount))
                        Dim ic As Icon = New System.Drawing.Icon(stream)
                        Return ic
                    End If
                Next
            Else
                Dim iCount As Integer
                For iCount = 0 To fullResources.GetUpperBound(0)
                    If fullResources(iCount) Like "*." & sFN & ".ico" Then
                        Dim stream As Stream = myAssembly.GetManifestResourceStream(fullResources(iCount))
                        Dim ic As Icon = New System.Drawing.Icon(stream)
                        Return ic
                    End If
                Next
            End If
            ' Fallback when the scan finds no match, so callers never receive Nothing.
            Return New Bitmap(32, 32)
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
            Return New Bitmap(32, 32)
        End Try
    End Function

    ''' <summary>
    ''' Enables all four combos only outside select view. Asking to enable them in select view
    ''' recurses once with False, which disables them instead.
    ''' </summary>
    Private Sub SetSelectFilterCombos(ByVal bSet As Boolean)
        Try
            If bSet = True Then
                If EditMode <> eMapHostApplicationMode.eSelectView Then
                    Me.cboFilterCTLRs.Enabled = True
                    Me.cboFilteredSGs.Enabled = True
                    Me.cboFilteredStations.Enabled = True
                    Me.cboFilterLGs.Enabled = True
                Else
                    Me.SetSelectFilterCombos(False)
                End If
            Else
                Me.cboFilterCTLRs.Enabled = False
                Me.cboFilteredSGs.Enabled = False
                Me.cboFilteredStations.Enabled = False
                Me.cboFilterLGs.Enabled = False
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    Private m_eEditMode As eMapHostApplicationMode = eMapHostApplicationMode.eSelectView
    ''' <summary>
    ''' Every assignment lays the controls out again, even when the new value equals the old one.
    ''' </summary>
    Public Property EditMode() As eMapHostApplicationMode
        Get
            Return m_eEditMode
        End Get
        Set(ByVal Value As eMapHostApplicationMode)
            m_eEditMode = Value
            SetControlsForEditType(Value)
        End Set
    End Property
    ''' <summary>
    ''' The Advanced panel type overrides every mode. Edit view shows all buttons, widens the left
    ''' panel to 156 and enables the combos. Select view hides the configuration buttons, narrows
    ''' the panel to 62 and disables Clear Link and the combos. Any other mode only changes the
    ''' icon, Clear Link and the combos, and leaves button visibility as it was.
    ''' </summary>
    Private Sub SetControlsForEditType(ByVal eHAM As eMapHostApplicationMode)
        Try
            If Me.MapStatusPanelType = MapStatusPanelType_e.Advanced Then
                SetControlsForAdvancedMapping()
                Exit Sub
            End If

            ' All three panels are shown for every non-Advanced mode before the mode-specific
            ' changes are applied.
            Me.panFarLeft.Visible = True
            Me.panelFarRight.Visible = True
            Me.panelMiddle.Visible = True

            Select Case eHAM
                Case eMapHostApplicationMode.eEditView
                    ' If the icon did not load, the button keeps whatever image it already had.
                    If m_EditIcon IsNot Nothing Then Me.btnEdit.Image = m_EditIcon.ToBitmap
                    Me.btnEdit.Visible = True
                    Me.btnToggleBackGround.Visible = True
                    Me.btnMapOptions.Visible = True
                    Me.btnScaleBackGround.Visible = True
                    Me.btnSetMapBackground.Visible = True
                    Me.panFarLeft.Width = 156
                    Me.SetSelectFilterCombos(True)
                Case eMapHostApplicationMode.eSelectView
                    If m_SelIcon IsNot Nothing Then Me.btnEdit.Image = m_SelIcon.ToBitmap
                    ' SetPropsAndLinkStatus enables this button again whenever a linked graphic is
                    ' selected, even in select view. The click handler then raises ClearLink but
                    ' unlinks nothing outside edit view.
                    Me.btnClearLink.Enabled = False
                    Me.btnEdit.Visible = True
                    Me.btnToggleBackGround.Visible = True
                    Me.btnMapOptions.Visible = False
                    Me.btnScaleBackGround.Visible = False
                    Me.btnSetMapBackground.Visible = False
                    Me.panFarLeft.Width = 62
                    Me.SetSelectFilterCombos(False)

                Case Else
                    If m_SelIcon IsNot Nothing Then Me.btnEdit.Image = m_SelIcon.ToBitmap
                    Me.btnClearLink.Enabled = False
                    Me.SetSelectFilterCombos(False)

            End Select
        Catch ex As Exception

        End Try
    End Sub


    Public Sub ClearPropertiesGrid()
        Try
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a link type to a display label. HAC, HCA and location group labels come from ClientDB,
    ''' so without a database the call fails and the catch returns "". Pipe and MainLine share one
    ''' label, and any unlisted type gives "".
    ''' </summary>
    Private Function GetStringForEnum(ByVal eEnum As eGraphicsLinkObjectType) As String
        Try
            Select Case eEnum

                Case eGraphicsLinkObjectType.eFlowMeter
                    Return "Flow Meter"
                Case eGraphicsLinkObjectType.eGenericSystemBlock
                    Return "System"
                Case eGraphicsLinkObjectType.eHAC
                    Return Me.ClientDB.TranslateMapItemUsingMainBin("CTLL_CONTROL_272")
                Case eGraphicsLinkObjectType.eHCA
                    Return Me.ClientDB.TranslateMapItemUsingMainBin("CTLL_CONTROL_272")
                Case eGraphicsLinkObjectType.eHandControl
                    Return "DRU"
                Case eGraphicsLinkObjectType.eLSTA
                    Return "Station"
                Case eGraphicsLinkObjectType.eLocation
                    Return "Location"
                Case eGraphicsLinkObjectType.eLocationGroup
                    Return Me.ClientDB.TranslateMapItem("LINK_LG_177")
                Case eGraphicsLinkObjectType.eLogicalSprinkler
                    Return "Sprinkler"
                Case eGraphicsLinkObjectType.eMainLine
                    Return "Pipe"
                Case eGraphicsLinkObjectType.ePipe
                    Return "Pipe"
                Case eGraphicsLinkObjectType.eRCV
                    Return "RCV"
                Case eGraphicsLinkObjectType.eSubGroup
                    Return "Sub Group"
                Case eGraphicsLinkObjectType.eUser
                    Return "Type: User Defined"
                Case eGraphicsLinkObjectType.eVegetationIrrigationHead
                    Return "VIH"
                Case eGraphicsLinkObjectType.eWaterSource
                    Return "Water Source"
                Case eGraphicsLinkObjectType.eWeatherStation
                    Return "Weather Station"
                Case Else
                    Return ""

            End Select
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds tooltip lines in this order: an object line, a layer line when a layer exists, a link
    ''' line, and then measurement or detail lines chosen by graphic type. Because the layer line is
    ''' optional, the position of every later line shifts by one.
    ''' </summary>
    Public Function BuildToolTip(ByVal oent As SMGraphicObject) As List(Of String)
        Try
            Dim dblArea As Double
            Dim dblDistance As Double
            Dim distanceText As String
            Dim dtext As String
            Dim oCTLR As ILinkableControllerObject
            Dim oLG As ILinkableLocationGroupObject
            Dim oSG As ILinkableSubGroupObject
            Dim oSTA As ILinkableStationObject
            Dim oHead As ILinkableHeadObject

            Dim toolTipEntList As New List(Of String)
            toolTipEntList.Clear()


            If TypeOf oent Is SMBlockReference Then
                ' Block references show their block definition name. Every other graphic falls
                ' back to ToString.
                dtext = " Object: " & CType(oent, SMBlockReference).BlockDef.BlockName & ControlChars.Cr
                toolTipEntList.Add(dtext)
            ElseIf TypeOf oent Is SMPipeGraphic Then
                dtext = " Object: " & oent.ToString & ControlChars.Cr
                toolTipEntList.Add(dtext)
                dtext = " Pipe Diameter: " & Math.Round(CType(oent, SMPipeGraphic).Diameter, 2).ToString & ControlChars.Cr
                toolTipEntList.Add(dtext)
            ElseIf TypeOf oent Is SMBoundaryGraphic Then
                dtext = " Object: " & oent.ToString & ControlChars.Cr
                toolTipEntList.Add(dtext)
            Else
                dtext = " Object: " & oent.ToString & ControlChars.Cr
                toolTipEntList.Add(dtext)
            End If

            If oent.GraphicProperties.Layer IsNot Nothing Then
                dtext = " Layer: " & oent.GraphicProperties.Layer.Name & ControlChars.Cr
                toolTipEntList.Add(dtext)
            End If

            'Link stuff
            If oent.ClientObjectRef IsNot Nothing Then
                ' The interface tests only choose the branch, and every branch reads the same
                ' GetMapText. A reference that implements none of the five interfaces reads "<Not
                ' Linked>", just as a missing reference does.
                If TypeOf oent.ClientObjectRef Is ILinkableControllerObject Then
                    oCTLR = CType(oent.ClientObjectRef, ILinkableControllerObject)
                    dtext = " Link: " & CType(oCTLR, ILinkableClientObject).GetMapText & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                ElseIf TypeOf oent.ClientObjectRef Is ILinkableLocationGroupObject Then
                    oLG = CType(oent.ClientObjectRef, ILinkableLocationGroupObject)
                    dtext = " Link: " & CType(oLG, ILinkableClientObject).GetMapText & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                ElseIf TypeOf oent.ClientObjectRef Is ILinkableSubGroupObject Then
                    oSG = CType(oent.ClientObjectRef, ILinkableSubGroupObject)
                    dtext = " Link: " & CType(oSG, ILinkableClientObject).GetMapText & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                ElseIf TypeOf oent.ClientObjectRef Is ILinkableStationObject Then
                    oSTA = CType(oent.ClientObjectRef, ILinkableStationObject)
                    dtext = " Link: " & CType(oSTA, ILinkableClientObject).GetMapText & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                ElseIf TypeOf oent.ClientObjectRef Is ILinkableHeadObject Then
                    oHead = CType(oent.ClientObjectRef, ILinkableHeadObject)
                    dtext = " Link: " & CType(oHead, ILinkableClientObject).GetMapText & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                Else
                    dtext = " Link: <Not Linked>" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                End If
            Else
                dtext = " Link: <Not Linked>" & ControlChars.Cr
                toolTipEntList.Add(dtext)
            End If

            'Length/Perimeter/Area
            If TypeOf oent Is SMBoundaryGraphic Then
                ' Boundaries and regular polygons are tested before the general path branch, so
                ' they always get a "Perimeter" label whatever IsClosed says.
                dblDistance = CType(oent, SMPathGraphic).Length
                ' Reading Units needs GraphicsDB. If GraphicsDB is Nothing, the exception is
                ' caught and the caller gets an empty list.
                If GraphicsDB.Units = eMapDrawingUnits.eMetric Then
                    'meters
                    dblDistance = Utilities.ConvertDistanceUnits(dblDistance, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    ' The length is rounded to two places before "N" adds group separators. For
                    ' example, 1234.567 becomes 1234.57 and is shown as "1,234.57" in an en-US
                    ' culture. Area values are not rounded first; "N" alone limits the digits
                    ' shown.
                    dtext = " Perimeter: " & Format(Math.Round(dblDistance, 2), "N") & " m" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dblArea = Utilities.ConvertAreaUnits(CType(oent, SMPathGraphic).Area, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = " Area: " & Format(dblArea, "N") & " sq meters" & ControlChars.Cr
                Else
                    dtext = " Perimeter: " & Format(Math.Round(dblDistance, 2), "N") & " ft" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dtext = " Area: " & Format((CType(oent, SMPathGraphic).Area), "N") & " sq ft" & ControlChars.Cr
                End If
                toolTipEntList.Add(dtext)
            ElseIf TypeOf oent Is SMRegularPolygon Then
                dblDistance = CType(oent, SMPathGraphic).Length
                If GraphicsDB.Units = eMapDrawingUnits.eMetric Then
                    'meters
                    dblDistance = Utilities.ConvertDistanceUnits(dblDistance, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = " Perimeter: " & Format(Math.Round(dblDistance, 2), "N") & " m" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dblArea = Utilities.ConvertAreaUnits(CType(oent, SMPathGraphic).Area, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = " Area: " & Format(dblArea, "N") & " sq meters" & ControlChars.Cr
                Else
                    dtext = " Perimeter: " & Format(Math.Round(dblDistance, 2), "N") & " ft" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dtext = " Area: " & Format((CType(oent, SMPathGraphic).Area), "N") & " sq ft" & ControlChars.Cr
                End If
                toolTipEntList.Add(dtext)
            ElseIf TypeOf oent Is SMPathGraphic Then
                dblDistance = CType(oent, SMPathGraphic).Length
                ' An open path is labelled Length and a closed one Perimeter. The same value is
                ' used for both labels.
                If CType(oent, SMPathGraphic).IsClosed Then
                    distanceText = " Perimeter: "
                Else
                    distanceText = " Length: "
                End If
                If GraphicsDB.Units = eMapDrawingUnits.eMetric Then
                    'meters
                    dblDistance = Utilities.ConvertDistanceUnits(dblDistance, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = distanceText & Format(Math.Round(dblDistance, 2), "N") & " m" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dblArea = Utilities.ConvertAreaUnits(CType(oent, SMPathGraphic).Area, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = " Area: " & Format(dblArea, "N") & " sq meters" & ControlChars.Cr
                Else
                    dtext = distanceText & Format(Math.Round(dblDistance, 2), "N") & " ft" & ControlChars.Cr
                    toolTipEntList.Add(dtext)
                    dtext = " Area: " & Format((CType(oent, SMPathGraphic).Area), "N") & " sq ft" & ControlChars.Cr
                End If

                ' Pipes get two blank lines in place of the area line. Other paths get the area
                ' line followed by one blank line.
                If TypeOf oent Is SMPipeGraphic Then
                    toolTipEntList.Add("")
                    toolTipEntList.Add("")
                Else
                    toolTipEntList.Add(dtext)
                    toolTipEntList.Add("")
                End If

            ElseIf TypeOf oent Is SMShapeGraphic Then
                ' This test is the reverse of the others: any unit other than English takes the
                ' metric branch here.
                If GraphicsDB.Units = eMapDrawingUnits.eEnglish Then
                    dtext = " Area: " & Format((CType(oent, SMShapeGraphic).Area), "N") & " sq ft" & ControlChars.Cr
                Else
                    dblArea = Utilities.ConvertAreaUnits(CType(oent, SMShapeGraphic).Area, eMapDrawingUnitsMetricDistanceChoices.eMeters)
                    dtext = " Area: " & Format(dblArea, "N") & " sq meters" & ControlChars.Cr
                End If
                toolTipEntList.Add(dtext)
                toolTipEntList.Add("")
            ElseIf TypeOf oent Is SMBlockReference Then
                ' A station link adds model, flow and a blank line. A head link adds model, flow
                ' in gpm and radius in ft. Any other ILinkableClientObject link adds nothing, a
                ' reference of another kind adds three blanks, and an unlinked block adds nothing.
                If oent.ClientObjectRef IsNot Nothing Then
                    If TypeOf oent.ClientObjectRef Is ILinkableClientObject Then
                        If TypeOf oent.ClientObjectRef Is ILinkableStationObject Then
                            toolTipEntList.Add("Head Model: " & CType(oent.ClientObjectRef, ILinkableStationObject).GetSprinklerType)
                            toolTipEntList.Add("Station Flow: " & CStr(CType(oent.ClientObjectRef, ILinkableStationObject).GetStationFlow))
                            toolTipEntList.Add("")
                        ElseIf TypeOf oent.ClientObjectRef Is ILinkableHeadObject Then
                            toolTipEntList.Add("Head Model: " & CType(oent.ClientObjectRef, ILinkableHeadObject).GetHeadTypeModel)
                            toolTipEntList.Add("Head Flow: " & CStr(CType(oent.ClientObjectRef, ILinkableHeadObject).GetFlow) & " gpm")
                            toolTipEntList.Add("Radius: " & CStr(CType(oent.ClientObjectRef, ILinkableHeadObject).GetRadius) & " ft")
                        End If
                    Else
                        toolTipEntList.Add("")
                        toolTipEntList.Add("")
                        toolTipEntList.Add("")
                    End If
                End If
            Else
                ' Graphics of any other type get three blank lines.
                toolTipEntList.Add("")
                toolTipEntList.Add("")
                toolTipEntList.Add("")
            End If
            Return toolTipEntList
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
            Return New List(Of String)
        End Try
    End Function

    Private Function BuildToolTipOrEmpty(ByVal e As SMGraphicObject) As List(Of String)
        Try
            ' A Nothing graphic gets an empty list without going through BuildToolTip.
            If e Is Nothing Then
                Return New List(Of String)
            Else
                Return BuildToolTip(e)
            End If
        Catch ex As Exception
            Dim uex As New UnexpectedExceptionHandler("SMTools")
            uex.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Handles three boundary kinds. A location boundary loads all location groups and shows the
    ''' linked name. A controller boundary loads all controllers and empties the station combo. A
    ''' subgroup boundary loads all location groups and all subgroups, and shows the linked subgroup
    ''' and its group. Any other boundary type leaves the combos as they were.
    ''' </summary>
    Private Sub ProcessBoundaryGraphic(ByRef oent As SMGraphicObject, ByVal sText As String, ByVal oss As ILinkableSubGroupObject)
        Try
            Dim oILDB As IFenlazoCentralDatabase = Me.ClientDB
            If TypeOf oent Is SMLocationBoundaryGraphic Then
                Me.cboFilterLGs.BeginUpdate()
                Me.cboFilterLGs.Items.Clear()
                Dim mbMainSysLG As ILinkableLocationGroupObject
                ' Items are the database objects themselves, so each one appears in the list as
                ' its own display text, and selection handlers get the object back.
                Dim oLGColl As ArrayList = oILDB.GetLocationGroupsColl
                For Each mbMainSysLG In oLGColl
                    Me.cboFilterLGs.Items.Add(mbMainSysLG)
                Next
                Me.cboFilterLGs.Text = sText
                Me.cboFilterLGs.EndUpdate()
                SetFilterHigh(eHighFilterType.LG)
                Me.SetFilterLow(eLowFilterType.NONE)
                Exit Sub
            ElseIf TypeOf oent Is SMControllerBoundaryGraphic Then
                Me.cboFilterCTLRs.BeginUpdate()
                Me.cboFilterCTLRs.Items.Clear()
                Dim sysctlrMBInfo As ILinkableClientObject
                Dim oCTLRColl As ArrayList = oILDB.GetControllersColl
                For Each sysctlrMBInfo In oCTLRColl
                    Me.cboFilterCTLRs.Items.Add(sysctlrMBInfo)
                Next
                ' Setting Text can select the item whose text matches, so the flag is raised first
                ' to keep the station handler from acting on this change.
                busySettingFilterCTLRCombo = True
                Me.cboFilterCTLRs.Text = sText
                busySettingFilterCTLRCombo = False
                Me.cboFilterCTLRs.EndUpdate()
                Me.cboFilteredStations.Items.Clear()
                Me.cboFilteredStations.Text = ""
                ' Refresh repaints the now empty station combo straight away.
                Me.cboFilteredStations.Refresh()
                SetFilterHigh(eHighFilterType.CTLR)
                Me.SetFilterLow(eLowFilterType.NONE)
                Exit Sub
            ElseIf TypeOf oent Is SMSubGroupBoundaryGraphic Then
                Me.cboFilterLGs.BeginUpdate()
                Me.cboFilterLGs.Items.Clear()
                Dim mbMainSysLG As ILinkableLocationGroupObject
                Dim oLGColl As ArrayList = oILDB.GetLocationGroupsColl
                For Each mbMainSysLG In oLGColl
                    Me.cboFilterLGs.Items.Add(mbMainSysLG)
                Next
                Dim sText1 As String
                Dim sText2 As String
                ' The location group combo shows the group that owns the linked subgroup. With no
                ' linked subgroup, its text is left unchanged and the subgroup text becomes empty.
                If oss IsNot Nothing Then
                    sText1 = CType(oss.GetLocationGroup, ILinkableClientObject).GetName
                    busySettingFilterLGCombo = True
                    Me.cboFilterLGs.Text = sText1
                    busySettingFilterLGCombo = False
                    sText2 = CType(oss, ILinkableClientObject).GetName
                Else
                    sText = ""
                    sText2 = ""
                End If
                Me.cboFilterLGs.EndUpdate()

                Me.cboFilteredSGs.BeginUpdate()
                Me.cboFilteredSGs.Items.Clear()
                Dim mbMainSysSG As ILinkableSubGroupObject
                ' The subgroup list is not narrowed to the shown location group here. Narrowing
                ' happens only when the user commits a location group, through
                ' FilterSubsByLocGroup.
                Dim oSGColl As ArrayList = oILDB.GetSubGroupsColl
                For Each mbMainSysSG In oSGColl
                    Me.cboFilteredSGs.Items.Add(mbMainSysSG)
                Next
                busySettingFilterSGCombo = True
                Me.cboFilteredSGs.Text = sText2
                busySettingFilterSGCombo = False
                Me.cboFilteredSGs.EndUpdate()
                SetFilterHigh(eHighFilterType.LG)
                SetFilterLow(eLowFilterType.SG)
                Exit Sub
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' A block reference lists the controllers, showing the one the block is linked to, with the
    ''' station filter below it, as a controller boundary does.
    ''' </summary>
    Private Sub ProcessBlockGraphic(ByRef oent As SMGraphicObject, ByVal sText As String)
        Try
            ' Fills the combos the same way as a controller boundary does, except that the low
            ' filter is ST, so the empty station combo stays visible. The controller boundary uses
            ' NONE.
            Me.cboFilterCTLRs.BeginUpdate()
            Me.cboFilterCTLRs.Items.Clear()
            Dim sysctlrMBInfo As ILinkableClientObject
            Dim oCTLRColl As ArrayList = Me.ClientDB.GetControllersColl
            For Each sysctlrMBInfo In oCTLRColl
                Me.cboFilterCTLRs.Items.Add(sysctlrMBInfo)
            Next
            busySettingFilterCTLRCombo = True
            Me.cboFilterCTLRs.Text = sText
            busySettingFilterCTLRCombo = False
            Me.cboFilterCTLRs.EndUpdate()
            Me.cboFilteredStations.Items.Clear()
            Me.cboFilteredStations.Text = ""
            SetFilterHigh(eHighFilterType.CTLR)
            Me.SetFilterLow(eLowFilterType.ST)
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A published edit mode, from this panel's edit button or any other map control, becomes
    ''' the panel's EditMode and is passed on to the host.
    ''' </summary>
    Private Sub m_MapEditMode_PublishMapEditMode(ByVal eHAM As eMapHostApplicationMode) Handles m_MapEditMode.PublishMapEditMode
        ' EditMode is set before ChangeEditMode is raised, so the layout is already updated when
        ' the host reacts.
        Me.EditMode = eHAM
        RaiseEvent ChangeEditMode(eHAM)
    End Sub

    ''' <summary>
    ''' Empties the same four combos, items and text, as ClearSelectionFilterCombos. This is the
    ''' public entry point for the host.
    ''' </summary>
    Public Sub ClearSelectionCombos()
        Try
            Me.cboFilteredStations.Items.Clear()
            Me.cboFilterLGs.Items.Clear()
            Me.cboFilterCTLRs.Items.Clear()
            Me.cboFilteredSGs.Items.Clear()
            Me.cboFilterCTLRs.Text = ""
            Me.cboFilteredStations.Text = ""
            Me.cboFilterLGs.Text = ""
            Me.cboFilteredSGs.Text = ""
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for each newly selected graphic. It records the graphic, takes display text from
    ''' its linked object, enables Clear Link whenever any link exists, and then sets up the filter
    ''' combos according to the graphic's type.
    ''' </summary>
    Public Sub SetPropsAndLinkStatus(ByRef oEnt As SMGraphicObject)
        Try

            ClearPropertiesGrid()

            Dim sText As String = ""
            ' With no graphic or no database, the combos are emptied, but the filter labels, combo
            ' visibility and the Clear Link button are left as they were.
            If oEnt Is Nothing OrElse Me.ClientDB Is Nothing Then
                m_OEnt = Nothing
                ClearSelectionFilterCombos()
            Else
                m_OEnt = oEnt
                Dim oILDB As IFenlazoCentralDatabase = Me.ClientDB
                Dim oCTLRinfo As ILinkableControllerObject
                Dim oHead As ILinkableHeadObject
                Dim sInUse As ILinkableLocationGroupObject
                Dim oSTAinfo As ILinkableStationObject
                Dim oss As ILinkableSubGroupObject = Nothing

                If oEnt.ClientObjectRef IsNot Nothing Then
                    If TypeOf oEnt.ClientObjectRef Is ILinkableLocationGroupObject Then
                        sInUse = oEnt.ClientObjectRef
                        sText = CType(sInUse, ILinkableClientObject).GetName
                    ElseIf TypeOf oEnt.ClientObjectRef Is ILinkableControllerObject Then
                        oCTLRinfo = oEnt.ClientObjectRef
                        ' Controllers are shown by site plus controller name. Location groups,
                        ' subgroups and stations use GetName. A linked head leaves the text empty.
                        sText = oCTLRinfo.SitePlusControllerName
                    ElseIf TypeOf oEnt.ClientObjectRef Is ILinkableSubGroupObject Then
                        oss = oEnt.ClientObjectRef
                        sText = CType(oss, ILinkableClientObject).GetName
                    ElseIf TypeOf oEnt.ClientObjectRef Is ILinkableStationObject Then
                        oSTAinfo = oEnt.ClientObjectRef
                        sText = CType(oSTAinfo, ILinkableClientObject).GetName
                    ElseIf TypeOf oEnt.ClientObjectRef Is ILinkableHeadObject Then
                        oHead = oEnt.ClientObjectRef
                    End If
                    btnClearLink.Enabled = True
                Else
                    btnClearLink.Enabled = False
                End If

                ' Boundaries are tested first, and block references only after them. Every other
                ' graphic clears the combos and blanks both filter labels.
                If TypeOf oEnt Is SMBoundaryGraphic Then
                    ProcessBoundaryGraphic(oEnt, sText, oss)
                ElseIf TypeOf oEnt Is SMBlockReference Then
                    ProcessBlockGraphic(oEnt, sText)
                Else
                    ClearSelectionFilterCombos()
                    SetFilterHigh(eHighFilterType.NONE)
                    SetFilterLow(eLowFilterType.NONE)
                End If
            End If

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Chooses which control fills the lower filter slot.
    ''' </summary>
    Private Enum eLowFilterType
        ST = 0
        SG = 1
        NONE = 2
    End Enum

    ''' <summary>
    ''' ST shows the station combo and hides the subgroup combo, SG does the reverse, and NONE
    ''' blanks the label and leaves the station combo visible but disabled. The shown combo is
    ''' enabled only outside select view.
    ''' </summary>
    Private Sub SetFilterLow(ByVal eLFT As eLowFilterType)
        Try
            If eLFT = eLowFilterType.ST Then
                'A combo for selecting stations belonging to the
                'selected sub group
                Me.lblLowFilter.Text = "  STA: "
                If Not Me.EditMode = eMapHostApplicationMode.eSelectView Then
                    Me.cboFilteredStations.Enabled = True
                Else
                    Me.cboFilteredStations.Enabled = False
                End If
                Me.cboFilteredStations.Visible = True
                Me.cboFilteredSGs.Enabled = False
                Me.cboFilteredSGs.Visible = False
            ElseIf eLFT = eLowFilterType.SG Then
                Me.lblLowFilter.Text = "  SG: "
                Me.cboFilteredStations.Enabled = False
                Me.cboFilteredStations.Visible = False
                If Not Me.EditMode = eMapHostApplicationMode.eSelectView Then
                    Me.cboFilteredSGs.Enabled = True
                Else
                    Me.cboFilteredSGs.Enabled = False
                End If
                Me.cboFilteredSGs.Visible = True
            Else
                Me.lblLowFilter.Text = "   "
                Me.cboFilteredStations.Enabled = False
                Me.cboFilteredStations.Visible = True
                Me.cboFilteredSGs.Enabled = False
                Me.cboFilteredSGs.Visible = False
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    Private Sub ClearSelectionFilterCombos()
        Try
            Me.cboFilterCTLRs.Items.Clear()
            Me.cboFilteredSGs.Items.Clear()
            Me.cboFilteredStations.Items.Clear()
            Me.cboFilterLGs.Items.Clear()
            Me.cboFilterCTLRs.Text = ""
            Me.cboFilteredSGs.Text = ""
            Me.cboFilteredStations.Text = ""
            Me.cboFilterLGs.Text = ""
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which control fills the upper filter slot.
    ''' </summary>
    Private Enum eHighFilterType
        CTLR = 0
        LG = 1
        NONE = 2
    End Enum
    ''' <summary>
    ''' CTLR shows the controller combo, LG shows the location group combo, and NONE blanks the
    ''' label and leaves the controller combo visible but disabled. The shown combo is enabled only
    ''' outside select view.
    ''' </summary>
    Private Sub SetFilterHigh(ByVal eHFT As eHighFilterType)
        Try
            If eHFT = eHighFilterType.CTLR Then
                Me.lblHighFilter.Text = "  CTLR: "
                If Me.EditMode <> eMapHostApplicationMode.eSelectView Then
                    Me.cboFilterCTLRs.Enabled = True
                Else
                    Me.cboFilterCTLRs.Enabled = False
                End If
                Me.cboFilterCTLRs.Visible = True
                Me.cboFilterLGs.Enabled = False
                Me.cboFilterLGs.Visible = False
            ElseIf eHFT = eHighFilterType.LG Then
                Me.lblHighFilter.Text = "  LG: "

                Me.cboFilterCTLRs.Enabled = False
                Me.cboFilterCTLRs.Visible = False
                If Me.EditMode <> eMapHostApplicationMode.eSelectView Then
                    Me.cboFilterLGs.Enabled = True
                Else
                    Me.cboFilterLGs.Enabled = False
                End If
                Me.cboFilterLGs.Visible = True
            ElseIf eHFT = eHighFilterType.NONE Then
                Me.lblHighFilter.Text = "   "
                Me.cboFilterCTLRs.Enabled = False
                Me.cboFilterCTLRs.Visible = True
                Me.cboFilterLGs.Enabled = False
                Me.cboFilterLGs.Visible = False
            End If

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Edit view switches to select view, and every other mode switches to edit view. The mode is
    ''' only published here; EditMode changes in the PublishMapEditMode handler.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim eNewHAM As eMapHostApplicationMode
        If Me.EditMode = eMapHostApplicationMode.eEditView Then
            eNewHAM = eMapHostApplicationMode.eSelectView
        Else
            eNewHAM = eMapHostApplicationMode.eEditView
        End If
        Me.m_MapEditMode.PublishGlobalMapEditMode(Me, eNewHAM)
    End Sub

    Private Sub btnCreateSnapShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateSnapShot.Click
        RaiseEvent TakeMapSnapShot()
    End Sub

    Private Sub btnSetMapBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMapBackground.Click
        RaiseEvent SetMapBackGround()
    End Sub

    Private Sub btnScaleBackGround_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScaleBackGround.Click
        RaiseEvent ScaleMapBackGround()
    End Sub

    Private Sub btnMapOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMapOptions.Click
        RaiseEvent SetMapOptions()
    End Sub

    Private Sub btnClearLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLink.Click
        ' ClearLink reaches the host in every mode. The local unlinking below runs only in edit
        ' view.
        RaiseEvent ClearLink()
        Try
            If Me.EditMode <> eMapHostApplicationMode.eEditView Then
                Exit Sub
            End If

            ' With no selected graphic, or one with no link, nothing happens and no message is
            ' shown.
            If m_OEnt IsNot Nothing Then
                If m_OEnt.ClientObjectRef IsNot Nothing Then
                    If TypeOf m_OEnt.ClientObjectRef Is ILinkableClientObject Then
                        ' Only m_OEnt is dropped from the client object's GraphicObjectRefs list;
                        ' the other graphics linked to it stay there.
                        CType(m_OEnt.ClientObjectRef, ILinkableClientObject).GraphicObjectRefs.Remove(m_OEnt.Key)
                    End If
                    ' ClientKey is cleared together with the reference, so no stale key stays on
                    ' the graphic.
                    m_OEnt.ClientObjectRef = Nothing
                    m_OEnt.ClientKey = ""
                    ClearSelectionFilterCombos()
                    MessageBox.Show("Link cleared for graphic object", "Graphics Object Link Status")
                End If
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the subgroup combo with subgroups whose location group equals oLG. When oMG is
    ''' given, their management group must also equal it. Equality is decided by each subgroup's
    ''' group object's Equals. With no database, the combo is left unchanged.
    ''' </summary>
    Private Sub FilterSubsByLocGroup(ByVal oILDB As IFenlazoCentralDatabase, ByVal oLG As ILinkableLocationGroupObject, ByVal oMG As ILinkableManagementGroupObject)
        Try
            If oILDB IsNot Nothing Then
                ' The location group commit handler passes Nothing for oMG, so this branch is the
                ' one it uses.
                If oMG Is Nothing Then
                    Me.cboFilteredSGs.BeginUpdate()
                    Me.cboFilteredSGs.Items.Clear()
                    Dim mbSG As ILinkableSubGroupObject
                    Dim oSGColl As ArrayList = oILDB.GetSubGroupsColl
                    For Each mbSG In oSGColl
                        Dim oLGRef As ILinkableLocationGroupObject = mbSG.GetLocationGroup
                        If oLGRef.Equals(oLG) Then
                            Me.cboFilteredSGs.Items.Add(mbSG)
                        End If
                    Next
                    Me.cboFilteredSGs.EndUpdate()
                Else
                    Me.cboFilteredSGs.BeginUpdate()
                    Me.cboFilteredSGs.Items.Clear()
                    Dim mbSG As ILinkableSubGroupObject
                    Dim oSGColl As ArrayList = oILDB.GetSubGroupsColl
                    For Each mbSG In oSGColl
                        Dim oMGRef As ILinkableManagementGroupObject = mbSG.GetManagementGroup
                        If oMGRef.Equals(oMG) Then
                            'the sub has the same sup
                            Dim oLGRef As ILinkableLocationGroupObject = mbSG.GetLocationGroup
                            'if the subs LOC GRP is the same as the selected LOC GRP
                            If oLGRef.Equals(oLG) Then
                                'then add the sub to the filtered subgroup combo
                                Me.cboFilteredSGs.Items.Add(mbSG)
                            End If
                        End If
                    Next
                    Me.cboFilteredSGs.EndUpdate()
                End If
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SetMyColorTheme()
        Try
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lists only stations whose IsInUse is True. For example, a controller with three stations,
    ''' two of them in use, yields two items.
    ''' </summary>
    Private Sub FilterStationsByCTLR(ByVal oCtlr As ILinkableControllerObject)
        Try
            Me.cboFilteredStations.BeginUpdate()
            Me.cboFilteredStations.Items.Clear()
            Dim oLSTAinfo As ILinkableStationObject
            Dim arrayCTLRsColl As ArrayList = oCtlr.GetStationsColl
            For Each oLSTAinfo In arrayCTLRsColl
                If oLSTAinfo.IsInUse = True Then
                    Me.cboFilteredStations.Items.Add(oLSTAinfo)
                End If
            Next
            Me.cboFilteredStations.EndUpdate()
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A commit with no item shows a message, and an item that is not a location group is ignored.
    ''' Otherwise the group is attached to the selection set, the host is told, and the subgroup
    ''' combo is narrowed to that group with its text cleared.
    ''' </summary>
    Private Sub cboFilterLGs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterLGs.SelectionChangeCommitted
        Dim clientkey As String
        Try
            If Me.cboFilterLGs.SelectedItem Is Nothing Then
                MsgBox("No selected item is in the combo box!")
                Exit Sub
            End If

            If TypeOf Me.cboFilterLGs.SelectedItem Is ILinkableLocationGroupObject = False Then Exit Sub

            clientkey = CType(Me.cboFilterLGs.SelectedItem, ILinkableLocationGroupObject).Key

            If busySettingFilterLGCombo = False Then
                AttachClientObjectRefForSelectionSet(CType(Me.cboFilterLGs.SelectedItem, ILinkableClientObject), Me.GraphicsDB.CurrentSelectionSet)
                RaiseEvent UpdateSelSetClientKey(clientkey, Me.cboFilterLGs.SelectedItem, eGraphicsLinkObjectType.eLocationGroup)

                If busySettingFilterLGCombo = False Then FilterSubsByLocGroup(Me.ClientDB, CType(Me.cboFilterLGs.SelectedItem, ILinkableLocationGroupObject), Nothing)
                ' filter subgroups for current sub group filter combo
                Me.cboFilteredSGs.Text = ""
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Sets ClientObjectRef on each graphic in the collection whose kind accepts the given object;
    ''' every other graphic is left untouched. Only the reference changes here. ClientKey is not
    ''' set, and the key reaches the host through UpdateSelSetClientKey instead.
    ''' </summary>
    Private Sub AttachClientObjectRefForSelectionSet(ByRef ilco As ILinkableClientObject, ByVal oColl As ICollection)
        Try
            If ilco Is Nothing Then Exit Sub
            For Each oEnt As SMGraphicObject In oColl
                ' A controller boundary accepts only a controller.
                If TypeOf oEnt Is SMControllerBoundaryGraphic Then
                    If TypeOf ilco Is ILinkableControllerObject Then
                        oEnt.ClientObjectRef = ilco
                    End If
                ElseIf TypeOf oEnt Is SMBlockReference Then

                    ' For block references, the block's category decides. Stations, controllers,
                    ' sensors, valves, mainlines and uncategorised blocks accept a station,
                    ' controller or location group. Sprinkler blocks are left unchanged.
                    Select Case SMDeclarations.GetBlockCategoryType(CType(oEnt, SMBlockReference).BlockDef.BlockCategory)
                        Case eGraphicsSystemBlockCategories.eNONE, eGraphicsSystemBlockCategories.eSTATIONS, eGraphicsSystemBlockCategories.eCONTROLLERS, eGraphicsSystemBlockCategories.eSENSORS
                            If TypeOf ilco Is ILinkableStationObject Or TypeOf ilco Is ILinkableControllerObject Or TypeOf ilco Is ILinkableLocationGroupObject Then
                                oEnt.ClientObjectRef = ilco
                            End If
                        Case eGraphicsSystemBlockCategories.eVALVES_AND_INSTRUMENTS, eGraphicsSystemBlockCategories.eMAINLINES
                            If TypeOf ilco Is ILinkableStationObject Or TypeOf ilco Is ILinkableControllerObject Or TypeOf ilco Is ILinkableLocationGroupObject Then
                                oEnt.ClientObjectRef = ilco
                            End If
                        Case eGraphicsSystemBlockCategories.eSPRINKLER 'filter for a head id
                    End Select

                ElseIf TypeOf oEnt Is SMLocationBoundaryGraphic Then
                    If TypeOf ilco Is ILinkableLocationGroupObject Then
                        oEnt.ClientObjectRef = ilco
                    End If
                ElseIf TypeOf oEnt Is SMManagementGroupGraphic Then
                    If TypeOf ilco Is ILinkableSubGroupObject Then
                        oEnt.ClientObjectRef = ilco
                    End If
                End If
            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Attaching and raising the event (as eHCA) are skipped while the STA flag is set, and
    ''' refilling the station list is skipped while the controller flag is set. The station text is
    ''' cleared in every case.
    ''' </summary>
    Private Sub cboFilterCTLRs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilterCTLRs.SelectionChangeCommitted
        Dim clientkey As String
        Try
            If Me.cboFilterCTLRs.SelectedItem Is Nothing Then
                MsgBox("No selected item is in the combo box!")
                Exit Sub
            End If

            If TypeOf Me.cboFilterCTLRs.SelectedItem Is ILinkableControllerObject = False Then Exit Sub

            clientkey = CType(Me.cboFilterCTLRs.SelectedItem, ILinkableControllerObject).Key

            If busySettingFilterSTACombo = False Then
                AttachClientObjectRefForSelectionSet(CType(Me.cboFilterCTLRs.SelectedItem, ILinkableClientObject), Me.GraphicsDB.CurrentSelectionSet)

                RaiseEvent UpdateSelSetClientKey(clientkey, Me.cboFilterCTLRs.SelectedItem, eGraphicsLinkObjectType.eHCA)
            End If

            If busySettingFilterCTLRCombo = False Then FilterStationsByCTLR(CType(Me.cboFilterCTLRs.SelectedItem, ILinkableControllerObject))

            Me.cboFilteredStations.Text = ""
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every index change, not only on user commits. It raises the subgroup event, but
    ''' unlike the other combos it attaches nothing to the selection set.
    ''' </summary>
    Private Sub cboFilteredSGs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilteredSGs.SelectedIndexChanged
        Dim clientkey As String
        Try
            If Me.cboFilteredSGs.SelectedItem Is Nothing Then
                MsgBox("No selected item is in the combo box!")
                Exit Sub
            End If

            If TypeOf Me.cboFilteredSGs.SelectedItem Is ILinkableSubGroupObject = False Then Exit Sub

            clientkey = CType(Me.cboFilteredSGs.SelectedItem, ILinkableSubGroupObject).Key

            If busySettingFilterSGCombo = False Then
                RaiseEvent UpdateSelSetClientKey(clientkey, Me.cboFilteredSGs.SelectedItem, eGraphicsLinkObjectType.eSubGroup)
            End If

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' A station item is attached to the selection set and reported as eLSTA. A head item is only
    ''' reported, as eVegetationIrrigationHead. Both are skipped while the controller combo is being
    ''' set by code.
    ''' </summary>
    Private Sub cboFilteredStations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFilteredStations.SelectedIndexChanged
        Dim clientkey As String
        Try
            If Me.cboFilteredStations.SelectedItem Is Nothing Then
                MsgBox("No selected item is in the combo box!")
                Exit Sub
            End If
            If TypeOf Me.cboFilteredStations.SelectedItem Is ILinkableStationObject Then
                If busySettingFilterCTLRCombo = True Then
                    Exit Sub
                End If

                clientkey = CType(Me.cboFilteredStations.SelectedItem, ILinkableStationObject).Key

                AttachClientObjectRefForSelectionSet(CType(Me.cboFilteredStations.SelectedItem, ILinkableClientObject), Me.GraphicsDB.CurrentSelectionSet)
                RaiseEvent UpdateSelSetClientKey(clientkey, Me.cboFilteredStations.SelectedItem, eGraphicsLinkObjectType.eLSTA)

            ElseIf TypeOf Me.cboFilteredStations.SelectedItem Is ILinkableHeadObject Then
                If busySettingFilterCTLRCombo = True Then
                    Exit Sub
                End If

                clientkey = CType(Me.cboFilteredStations.SelectedItem, ILinkableHeadObject).Key
                RaiseEvent UpdateSelSetClientKey(clientkey, Me.cboFilteredStations.SelectedItem, eGraphicsLinkObjectType.eVegetationIrrigationHead)
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the context-menu item, which satisfies IConfigureToolbars.
    ''' </summary>
    Public Event ConfigureToolbars() Implements IConfigureToolbars.ConfigureToolbars

    ''' <summary>
    ''' Shows the panel's context menu at the cursor, after converting the screen position to this
    ''' control's coordinates.
    ''' </summary>
    Private Sub ctlMapStatusPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = MouseButtons.Right Then
                Dim clickPoint As System.Drawing.Point = Me.PointToClient(Cursor.Position)
                Me.ConfigureToolbarsMenu.Show(Me, clickPoint)
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    Private Sub btnToggleBackGround_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleBackGround.Click
        Try
            RaiseEvent ToggleBackground(Me)

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Caps the panel height at 70 and keeps the splitter at half the width. For example, a width
    ''' of 401 gives 200.5, which CInt rounds to even, giving 200. The inner Try keeps the height
    ''' cap even if setting the splitter fails.
    ''' </summary>
    Private Sub ctlMapStatusPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.Height > 70 Then Me.Height = 70
            Try
                Me.SplitContainer1.SplitterDistance = CInt(Me.SplitContainer1.Width / 2)
            Catch ex As Exception
                m_unEXP.HandleException(ex, True)
            End Try

        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Measures the font's own name as sample text. Station rows add 3 to the height and head rows
    ''' add 1, and both add 2 to the width. For example, a measured height of 13.8 becomes 16.8,
    ''' which is stored as 17.
    ''' </summary>
    Private Sub cboFilteredStations_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles cboFilteredStations.MeasureItem
        Try
            Dim fOne As Font = cboFilteredStations.Font
            Dim sizeOne As SizeF = e.Graphics.MeasureString(fOne.Name, fOne)
            If TypeOf cboFilteredStations.Items.Item(e.Index) Is ILinkableStationObject Then
                e.ItemHeight = sizeOne.Height + 3
                e.ItemWidth = sizeOne.Width + 2
            ElseIf TypeOf cboFilteredStations.Items.Item(e.Index) Is ILinkableHeadObject Then
                e.ItemHeight = sizeOne.Height + 1
                e.ItemWidth = sizeOne.Width + 2
            End If
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draws each item. Index -1 (the edit area with no item) draws only the background. Item
    ''' rectangles are inset 2 pixels on every side, so bounds of (0,0,120,20) give (2,2,116,16).
    ''' Selected rows get a blue fill and highlight text, and other rows a white fill and the fore
    ''' color.
    ''' </summary>
    Private Sub cboFilteredStations_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboFilteredStations.DrawItem
        Try

            'The DrawItemState enumeration provides the state of 
            ' the item being drawn. This will be used to determine 
            ' if we need to draw the background highlighted if 
            'selected.

            Dim g As Graphics = e.Graphics
            Dim oAbstractLinkableStationObject As ILinkableStationObject
            If e.Index < 0 Then
                e.DrawBackground()
                Exit Sub
            End If
            oAbstractLinkableStationObject = CType(cboFilteredStations.Items(e.Index), ILinkableStationObject)

            Dim itemBounds As Rectangle = New Rectangle( _
                e.Bounds.Location.X + 2, _
                e.Bounds.Y + 2, _
                e.Bounds.Width - 4, _
                e.Bounds.Height - 4)

            ' Store the brush to be used in its own variable for disposal.
            Dim bboth As Brush
            Dim bBackGround As SolidBrush = Nothing

            If bBackGround Is Nothing Then
                bBackGround = New SolidBrush(e.ForeColor)
            Else
                If bBackGround.Color.Equals(e.ForeColor) = False Then
                    bBackGround.Dispose()
                    bBackGround = New SolidBrush(e.ForeColor)
                End If
            End If

            'Determine if the item is selected or not. If selected,
            ' use the SystemBrushes.HighlightText brush to draw the
            ' text.

            Dim fbrush As SolidBrush

            ' DrawItemState is a flag set, so the Selected bit is masked out and tested on its
            ' own.
            If (e.State And DrawItemState.Selected) = _
                DrawItemState.Selected Then
                bboth = SystemBrushes.HighlightText
                If TypeOf oAbstractLinkableStationObject Is ILinkableStationObject = True Then
                    fbrush = New SolidBrush(Drawing.Color.LightSteelBlue)
                Else
                    fbrush = New SolidBrush(Drawing.Color.LightSkyBlue)
                End If
            Else
                fbrush = New SolidBrush(Drawing.Color.White)
                bboth = bBackGround
            End If

            ' Draw the background of the ListBox control for each item.
            e.DrawBackground()

            ' Fill the item rectangle.
            e.Graphics.FillRectangle(fbrush, itemBounds)

            'Draw the text for each entry in the combobox
            Dim strDisplayText As String
            If TypeOf oAbstractLinkableStationObject Is ILinkableStationObject Then
                ' Station rows read as name followed by the station address in brackets, drawn 5
                ' pixels in from the left.
                strDisplayText = ((oAbstractLinkableStationObject).GetStationName & " [" & (oAbstractLinkableStationObject).StationAddress_Readonly & "]")
                e.Graphics.DrawString(strDisplayText, Me.Font, bboth, e.Bounds.X + 5, e.Bounds.Y + 2)
            ElseIf TypeOf oAbstractLinkableStationObject Is ILinkableHeadObject Then

                ' Head rows place a 16x16 icon at the left and start the text at 22 pixels so it
                ' clears the icon.
                If Me.m_StationHeadIcon IsNot Nothing Then
                    Dim ir As New Rectangle(itemBounds.X + 5, itemBounds.Y - 1, 16, 16)
                    g.DrawIcon(Me.m_StationHeadIcon, ir)
                End If

                strDisplayText = DirectCast(oAbstractLinkableStationObject, ILinkableHeadObject).GetHeadTypeModel
                e.Graphics.DrawString(strDisplayText, Me.Font, bboth, e.Bounds.X + 22, e.Bounds.Y + 2)
            End If


            ' Draw the focus rectangle around the selected item.
            e.DrawFocusRectangle()
            ' Only the brushes created in this method are disposed. The SystemBrushes brush that
            ' bboth may hold is shared and must not be disposed.
            fbrush.Dispose()
            bBackGround.Dispose()
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Assigning a database sets the translated tooltips. Assigning Nothing leaves the existing
    ''' tooltips in place.
    ''' </summary>
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return Me.m_ClientDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            Me.m_ClientDB = Value
            If Value IsNot Nothing Then
                SetFontsForControls()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The toggle button image is chosen only when this property is set; later changes in
    ''' background visibility are not picked up here.
    ''' </summary>
    Public Property GraphicsDB() As SMDB
        Get
            Return Me.m_GraphicsDB
        End Get
        Set(ByVal Value As SMDB)
            Me.m_GraphicsDB = Value
            If Value IsNot Nothing Then
                If Value.BackGroundInfo.IsVisible Then
                    Me.btnToggleBackGround.Image = m_showBackGroundIcon.ToBitmap
                Else
                    Me.btnToggleBackGround.Image = Me.m_HideBackGroundIcon.ToBitmap
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigns EditMode, which lays out the controls, and reports any exception.
    ''' </summary>
    Private Sub SetEditMode(ByVal eHAM As eMapHostApplicationMode)
        Try
            EditMode = eHAM
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises ConfigureMaps with this panel as the sender.
    ''' </summary>
    Private Sub btnConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent ConfigureMaps(Me)
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Assigns tooltip text to the controls. The station and location group combos get an empty
    ''' tooltip, and the buttons get text translated from their keys.
    ''' </summary>
    Private Sub SetFontsForControls()
        Try
            Me.toolTips.SetToolTip(Me.cboFilteredStations, "")
            toolTips.SetToolTip(Me.btnClearLink, TranslateMapItem("TBARS_CLRLINK_101"))
            toolTips.SetToolTip(Me.cboFilterLGs, "")
            toolTips.SetToolTip(Me.btnCreateSnapShot, TranslateMapItem("TBARS_MAPSNPSHT_13"))
            toolTips.SetToolTip(Me.btnSetMapBackground, TranslateMapItem("TBARS_SETBGIMG_12"))
            toolTips.SetToolTip(Me.btnScaleBackGround, TranslateMapItem("TBARS_SCABGIMG_14"))
            toolTips.SetToolTip(Me.btnMapOptions, TranslateMapItem("TBARS_MAPOPTS_15"))
            toolTips.SetToolTip(Me.btnToggleBackGround, TranslateMapItem("TBARS_TGLBGIMG_11"))
            toolTips.SetToolTip(Me.btnEdit, TranslateMapItem("TBARS_CHEDMODE_10"))
        Catch ex As Exception
            m_unEXP.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Without a database, the key itself is returned, which is why the constructor's menu item
    ''' shows a raw key. A failure during translation returns "" and is not reported.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Me.ClientDB IsNot Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
