' A user control that shows one map reference's properties (name, designation) with a toolbar, a
' coordinate-flip button and a reset button. Most user actions are not carried out here but raised
' as events for the host to handle. The host must give the control a system object, through Init
' or the SystemReference property, before translation or map lists work, and then call Populate to
' bind a map. Edit mode is shared through the edit-mode manager: the EditMode tool publishes a
' mode, and the manager's PublishMapEditMode event drives SetEditModeState, which enables or locks
' the controls. Option Compare Text makes VB string comparisons and Select Case on tool keys
' case-insensitive.
Option Compare Text

Imports RenvaVio.EventArgs
Imports Infragistics.Win.UltraWinToolbars
Imports FenlazoUtilities
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMSCore.CoreFramework
Imports GenericCommManager

''' <summary>
''' Implements IMapTranslation only through TranslateMapItem, which hands translation to the system
''' object when one is set.
''' </summary>
Public Class ctlMapPropertiesVert
    Implements IMapTranslation
    ''' <summary>
    ''' Source of the map list, the site list and translated text; Init assigns it without
    ''' translating, while the SystemReference setter also translates the toolbar.
    ''' </summary>
    Private WithEvents _systemReference As IMMSSystem
    ''' <summary>
    ''' Starts True and stays True until the first Populate finishes; Populate sets it again for the
    ''' duration of each call.
    ''' </summary>
    Private blnDataIsLoading As Boolean = True

    ''' <summary>
    ''' Carries edit mode in both directions: this control publishes through it, and Populate reads
    ''' its LastPublishedEditMode to choose the initial layout.
    ''' </summary>
    Private WithEvents _mapEditModeMGR As New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR
    ''' <summary>
    ''' These events are requests to the host; apart from the root-map reset, the control changes no
    ''' map data itself.
    ''' </summary>
    Public Event Event_NewMap(ByVal sender As Object)
    Public Event Event_AddMapToMapSet(ByVal sender As Object)
    Public Event Event_EditMapSet(ByVal sender As Object)
    Public Event Event_MakeAssignments(ByVal sender As Object)
    Public Event Event_DeleteMap(ByVal sender As Object, ByVal mr As SMMapReference)
    Public Event Event_ResetMap(ByVal sender As Object, ByVal mr As SMMapReference)
    Public Event Event_MapRenamed(ByVal sender As Object, ByVal mr As SMMapReference, ByVal oldPath As String)
    Public Event Event_RootMapSet(ByVal sender As Object, ByVal mr As SMMapReference)
    Public Event Event_FlipMapCoordinates(ByVal sender As Object, ByVal blnFlipUp As Boolean, ByVal blnSelected As Boolean)

    ''' <summary>
    ''' Turns a toolbar click into the matching event by tool key; a tool with no key or an unlisted
    ''' key does nothing.
    ''' </summary>
    Private Sub toolbarsManager_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            If e.Tool IsNot Nothing Then
                Dim toolkey As String = e.Tool.Key
                If Len(toolkey) > 0 Then
                    Select Case toolkey
                        'Each tool will have a unique key, use this to check for the appropriate
                        'action to take
                        Case "NewMap"
                            RaiseEvent Event_NewMap(Me)
                        Case "LoadMap"
                            RaiseEvent Event_AddMapToMapSet(Me)
                        Case "EditMapSet"
                            RaiseEvent Event_EditMapSet(Me)
                        Case "Assignments"
                            RaiseEvent Event_MakeAssignments(Me)
                        Case "DeleteMap"
                            ' Passes the currently populated reference, which is Nothing if
                            ' Populate last received Nothing.
                            RaiseEvent Event_DeleteMap(Me, Me._mapref)
                        Case "EditMode"
                            ' A checked EditMode tool means zoom/pan (view) mode and unchecked
                            ' means edit mode, the same mapping SetEditModeState uses when it sets
                            ' Checked; the cast throws, and the exception is handled, if that tool
                            ' is not a StateButtonTool.
                            If CType(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked Then
                                _mapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.ZoomPanMode)
                            Else
                                _mapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.EditMapMode)
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the SystemReference setter, this does not run TranslateToolbarMap, so labels and
    ''' tooltips keep their design-time text.
    ''' </summary>
    Public Sub Init(ByVal sysobj As IMMSSystem)
        Try
            Me._systemReference = sysobj
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    Private Sub tbs_newmapentry(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbs_LoadMap(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub tbs_deleteMap(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Raises the same event as the Assignments toolbar key.
    ''' </summary>
    Private Sub tbs_makeAssignments(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_MakeAssignments(Me)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    Private Sub tbs_magnifymode(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Wired to TextBox1.Validated, so it runs only after TextBox1_validating has accepted the
    ''' text. It fires even when the name is unchanged.
    ''' </summary>
    Private Sub ValidateMapName(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim originalPath As String

        Dim newMapName As String

        Try
            If Me._mapref Is Nothing Then Exit Sub

            newMapName = TextBox1.Text

            ' An empty box never reaches here with a blank name in practice, because Validating
            ' refills it with the current name first.
            If Len(newMapName) <= 0 Then Exit Sub
            'Store original map path
            originalPath = Me._mapref.MapURI

            'Update mapfilename
            SMMapReference.UpdateURIFromMapName(newMapName, Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType.General, Me._mapref)
            RaiseEvent Event_MapRenamed(sender, Me._mapref, originalPath)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order, and the first decisive one wins. Empty text restores the
    ''' current name and is accepted; text exactly equal to the current file name (case-sensitive)
    ''' is accepted; invalid characters are rejected; a name whose .smp file already exists is
    ''' rejected unless it matches this map's own name ignoring case. Example: current file North,
    ''' typed "north": the first comparison differs, the characters pass, and if the file exists the
    ''' case-insensitive comparison matches, so the text is accepted.
    ''' </summary>
    Private Sub TextBox1_validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            If Len(TextBox1.Text) = 0 Then
                If Me._mapref IsNot Nothing Then
                    TextBox1.Text = System.IO.Path.GetFileNameWithoutExtension(Me._mapref.MapURI)
                End If
                e.Cancel = False
                Exit Sub
            Else
                ' When no map is populated, reading MapURI throws; the exception is swallowed here
                ' so the character and uniqueness checks still run.
                Try
                    'handle case where mapset filename and map name are different
                    If String.Compare(System.IO.Path.GetFileNameWithoutExtension(Me._mapref.MapURI), TextBox1.Text) = 0 Then
                        e.Cancel = False
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try
            End If

            'Check for acceptable characters
            If mdlShared.IsValidFileNameOrPath(TextBox1.Text) Then
                e.Cancel = False
            Else
                'Display error message
                MessageBox.Show("Invalid file name entered!", "Map Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Cancelling keeps focus in the text box and suppresses Validated, so
                ' ValidateMapName does not rename anything.
                e.Cancel = True
                Exit Sub
            End If
            'Check for name uniqueness; the map's own file, named in another case, does not count
            If MapNameExists(TextBox1.Text) AndAlso (Me._mapref Is Nothing OrElse String.Compare(System.IO.Path.GetFileNameWithoutExtension(Me._mapref.MapURI), TextBox1.Text, True) <> 0) Then
                MessageBox.Show("Map name already exists. Please enter a new name.", "New Map Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Exit Sub
            Else
                e.Cancel = False
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns whether a map file with the given name exists in the active database's map folder.
    ''' Example: name North gives
    ''' &lt;CommonApplicationDataFolderPath&gt;\Data\Maps\&lt;ActiveDatabase&gt;\North.smp. On an
    ''' exception the handler runs and the function returns the default False.
    ''' </summary>
    Private Function MapNameExists(ByVal strNewMapName As String) As Boolean
        Try
            Dim strFilePath As String

            strFilePath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" + ApplicationFeaturesManager.ActiveDatabase + "\" + strNewMapName + ".smp"
            Return System.IO.File.Exists(strFilePath)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Assigning Nothing stores it but skips translation; any other value retranslates labels,
    ''' tooltips and the reset button.
    ''' </summary>
    Public Property SystemReference() As IMMSSystem
        Get
            Return _systemReference
        End Get
        Set(ByVal value As IMMSSystem)
            _systemReference = value
            If value Is Nothing Then Exit Property
            Me.TranslateToolbarMap()
        End Set
    End Property

    ''' <summary>
    ''' Binds a map reference to the control. Nothing clears the fields and disables the whole
    ''' control and the reset panel. Otherwise it shows the map name and applies the edit or view
    ''' layout according to the last published mode. The Finally block clears the loading flag even
    ''' on the early Exit Sub.
    ''' </summary>
    Public Sub Populate(ByVal mr As IMSCore.CoreFramework.SMMapReference)
        Try
            Me.blnDataIsLoading = True
            _mapref = mr
            If mr Is Nothing Then
                Me.TextBox1.Clear()
                Me.UltraComboEditorMapDesignation.Clear()
                Me.Enabled = False
                Me.pnlResetMap.Enabled = False

                Exit Sub
            End If

            Me.Enabled = True
            ' The name shown is the URI's file name without its extension; for example,
            ' ...\Maps\db\North.smp shows North.
            Me.TextBox1.Text = System.IO.Path.GetFileNameWithoutExtension(mr.MapURI)
            If Me._mapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.EditMapMode Then
                Me.ResetToolBarMapEditMode()
            Else
                Me.ResetToolBarMapViewMode()
            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        Finally
            Me.blnDataIsLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the designation list from every MapDesignation value, sometimes leaving out Submap,
    ''' then selects the current map's designation. Submap is left out when there is exactly one
    ''' map, or when at most one map is global or overview and the current map is a root candidate.
    ''' Example: three maps, one global, current map a root candidate: Submap is left out. Three
    ''' maps with two global or overview maps: every value is offered. Requires SystemReference to
    ''' be set; otherwise the exception is handled.
    ''' </summary>
    Private Sub UpdateMapDesignationComboBox()
        Try
            Dim md() As MapDesignation = CType([Enum].GetValues(GetType(MapDesignation)), MapDesignation())

            Me.UltraComboEditorMapDesignation.Items.Clear()

            Dim mdList As New List(Of MapDesignationWrapper)

            If Me.SystemReference.Maps.Count = 1 Then
                For Each d As MapDesignation In md
                    If d <> MapDesignation.Submap Then
                        Dim nMD As New MapDesignationWrapper(d)
                        mdList.Add(nMD)
                    End If
                Next

            ElseIf Me.SystemReference.Maps.GlobalOrOverviewCount <= 1 Then
                'multiple maps added
                'if more than one mapset in load assignments, once one
                'map it is designated an overview or global map.

                If Me._mapref IsNot Nothing Then
                    If Me._mapref.IsRootMapCandidate Then
                        For Each d As MapDesignation In md
                            If d <> MapDesignation.Submap Then

                                Dim nMD As New MapDesignationWrapper(d)
                                mdList.Add(nMD)
                            End If
                        Next
                    Else
                        For Each d As MapDesignation In md
                            Dim nMD As New MapDesignationWrapper(d)
                            mdList.Add(nMD)
                        Next
                    End If
                Else
                    For Each d As MapDesignation In md
                        Dim nMD As New MapDesignationWrapper(d)
                        mdList.Add(nMD)
                    Next
                End If

            Else
                'Allow access to submap designation
                For Each d As MapDesignation In md
                    Dim nMD As New MapDesignationWrapper(d)
                    mdList.Add(nMD)
                Next
            End If

            ' Binding replaces the items; each ValueListItem's ListObject is the wrapper, which
            ' the selection loops below test.
            Me.UltraComboEditorMapDesignation.DataSource = mdList

            If Me._mapref IsNot Nothing Then
                ' Each branch scans for the wrapper with the matching value and selects it;
                ' nothing is selected for a designation not listed here.
                Select Case Me._mapref.MapDesignation
                    Case MapDesignation.[Global]
                        For Each vli As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If CType(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.[Global] Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next
                    Case MapDesignation.Overview
                        For Each vli As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If CType(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.Overview Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next
                    Case Fenlazo.Surveyor.SurveyorGraphics.Tools.MapDesignation.Submap
                        For Each vli As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If CType(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.Submap Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next
                        ' Sets the text even when Submap was left out of the list and the scan
                        ' found nothing; the DropDown style set in the constructor accepts such
                        ' free text.
                        Me.UltraComboEditorMapDesignation.Text = "Submap"
                End Select

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Raised when user selects a map designation option
    ''' </summary>
    Private Sub mapDesignationChangeHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Edit-mode layout: every tool except EditMode is disabled so the user can still leave edit
    ''' mode, and the name, designation, flip and reset controls are locked.
    ''' </summary>
    Private Sub ResetToolBarMapEditMode()
        Dim tl As ToolBase

        Try

            For Each tl In Me.UltraToolbarsManager1.Tools
                If Not tl.Key = "EditMode" Then
                    tl.SharedProps.Enabled = False
                Else
                    tl.SharedProps.Enabled = True
                End If
            Next
            Me.UltraToolbarsManager1.Enabled = True

            'Turn off following controls
            Me.TextBox1.Enabled = False
            Me.UltraComboEditorMapDesignation.Enabled = False

            Me.btnFlipCoords.Enabled = False

            Me.pnlResetMap.Enabled = False

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' View-mode layout: both branches enable the tool, so every tool is enabled, as are the name,
    ''' designation and flip controls. The reset panel is enabled only for a populated map that is
    ''' not the root.
    ''' </summary>
    Private Sub ResetToolBarMapViewMode()
        Dim tl As ToolBase

        Try
            For Each tl In Me.UltraToolbarsManager1.Tools
                If Not tl.Key = "EditMode" Then
                    tl.SharedProps.Enabled = True
                Else
                    tl.SharedProps.Enabled = True
                End If
            Next
            Me.UltraToolbarsManager1.Enabled = True

            Me.TextBox1.Enabled = True
            Me.UltraComboEditorMapDesignation.Enabled = True
            If Me._mapref IsNot Nothing Then
                If Me._mapref.IsRootMap Then
                    Me.pnlResetMap.Enabled = False
                Else
                    Me.pnlResetMap.Enabled = True
                End If
            Else
                Me.pnlResetMap.Enabled = False
            End If

            Me.btnFlipCoords.Enabled = True

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the manager's published mode: ZoomPanMode gives the view layout with EditMode
    ''' checked, and any other mode gives the edit layout with it unchecked.
    ''' </summary>
    Private Sub SetEditModeState(ByVal mode As eMapHostApplicationMode) Handles _mapEditModeMGR.PublishMapEditMode
        Try
            If mode = eMapHostApplicationMode.ZoomPanMode Then
                Me.ResetToolBarMapViewMode()
                CType(Me.UltraToolbarsManager1.Tools("EditMode"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
            Else
                Me.ResetToolBarMapEditMode()
                CType(Me.UltraToolbarsManager1.Tools("EditMode"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = False
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After an OK on the translated confirmation, and only with a map populated, makes this map
    ''' the only root. It clears IsRootMap on every map, detaches every site bound to this map, then
    ''' marks this map as root and raises Event_RootMapSet.
    ''' </summary>
    Private Sub ResetMapAtCurrentLocation()
        Try

            If MessageBox.Show(TranslateMapItem("MPROP_SURE_195"), "", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                If Me._mapref IsNot Nothing Then

                    'Clear all roots
                    For Each smref As SMMapReference In Me.SystemReference.Maps
                        smref.IsRootMap = False
                    Next

                    'Clear all map ref from site base objects
                    For Each sb As SiteBase In Me.SystemReference.SystemSites
                        ' Is compares reference identity, so a site is detached only when it holds
                        ' this exact SMMapReference object.
                        If sb.MapReference Is Me._mapref Then
                            sb.MapReference = Nothing
                        End If
                    Next

                    'Set this map ref as root
                    Me._mapref.IsRootMap = True
                    RaiseEvent Event_RootMapSet(Me, Me._mapref)

                End If
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try

    End Sub

    Private Sub ctlMapPropertiesVert_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' Ignores Enabled changes caused by Populate, which disables or enables the control
            ' while loading.
            If Me.blnDataIsLoading Then Exit Sub

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    Private Sub ctlMapPropertiesVert_DoneCmd(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Me.ResetMapAtCurrentLocation()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Every catch block in the control routes here, except the one in TranslateMapItem, which
    ''' returns an empty string instead.
    ''' </summary>
    Private _exceptionHandler As New UnexpectedExceptionHandler("ctlMapProperties")
    ''' <summary>
    ''' The map being shown; only Populate assigns it, and Nothing means the control is disabled.
    ''' </summary>
    Private _mapref As SMMapReference

    ''' <summary>
    ''' Everything starts disabled until Populate and the edit-mode layouts enable it. The combo box
    ''' binds to the wrapper's DisplayMember and Value properties. WinForms raises Validating before
    ''' Validated, so the check handler always runs before the rename handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            Me.UltraToolbarsManager1.Enabled = False
            Me.TextBox1.Enabled = False
            Me.UltraComboEditorMapDesignation.Enabled = False
            UltraComboEditorMapDesignation.DisplayMember = "DisplayMember"
            UltraComboEditorMapDesignation.ValueMember = "Value"


            Me.UltraComboEditorMapDesignation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown

            AddHandler UltraComboEditorMapDesignation.SelectionChangeCommitted, AddressOf mapDesignationChangeHandler
            AddHandler TextBox1.Validated, AddressOf ValidateMapName
            AddHandler TextBox1.Validating, AddressOf TextBox1_validating

            ' The DeleteMap tool is hidden, so the user cannot click it even though its key is
            ' handled.
            Me.UltraToolbarsManager1.Tools("DeleteMap").SharedProps.Visible = False

            Me.btnFlipCoords.Enabled = False

            Me.pnlResetMap.Enabled = False

        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each label, tooltip and the reset button text is looked up by key through TranslateMapItem.
    ''' </summary>
    Private Sub TranslateToolbarMap()
        Try


            Me.lblMapDesignation.Text = TranslateMapItem("MPROP_DESIG_193")
            Me.lblMapName.Text = TranslateMapItem("SMAP_NAME_164")
            'Toolbar items
            Me.UltraToolbarsManager1.Tools("NewMap").SharedProps.ToolTipTextFormatted = TranslateMapItem("SMGP_NEWMAP_107")
            Me.UltraToolbarsManager1.Tools("LoadMap").SharedProps.ToolTipTextFormatted = TranslateMapItem("SMGP_LOADMAP_108")
            Me.UltraToolbarsManager1.Tools("DeleteMap").SharedProps.ToolTipTextFormatted = TranslateMapItem("SMAP_DELETE_175")
            Me.UltraToolbarsManager1.Tools("EditMapSet").SharedProps.ToolTipTextFormatted = TranslateMapItem("MCONT_EDMAPSET_196")
            Me.UltraToolbarsManager1.Tools("EditMode").SharedProps.ToolTipTextFormatted = TranslateMapItem("TBARS_CHEDMODE_10")
            Me.UltraToolbarsManager1.Tools("Assignments").SharedProps.ToolTipTextFormatted = TranslateMapItem("MPROP_ASSIGN_192")
            Me.btnResetMap.Text = TranslateMapItem("MPROP_UNASS_209")
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the key itself when no system object is set, and an empty string if translation
    ''' throws.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Me.SystemReference IsNot Nothing Then
                Return Me.SystemReference.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Toggles the coordinates group box only on a Ctrl+click; a plain click does nothing. The And
    ''' mask tests the Control bit alone, so other held modifiers do not matter.
    ''' </summary>
    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGroupBox1.MouseDown
        Try
            If (Control.ModifierKeys And Keys.Control) <> 0 Then
                If Me.grpBoxCoordinates.Visible = False Then
                    Me.grpBoxCoordinates.Visible = True
                Else
                    Me.grpBoxCoordinates.Visible = False
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Always requests an upward flip; the second flag says whether only selected items are
    ''' flipped.
    ''' </summary>
    Private Sub btnFlipCoords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipCoords.Click
        Try
            RaiseEvent Event_FlipMapCoordinates(Me, True, Me.chkSelectedOnly.Checked)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Root maps never raise a reset request, which matches the view layout disabling the reset
    ''' panel for the root map.
    ''' </summary>
    Private Sub btnResetMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetMap.Click
        Try
            If Not Me._mapref.IsRootMap Then
                RaiseEvent Event_ResetMap(Me, Me._mapref)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex)
        End Try
    End Sub


End Class
