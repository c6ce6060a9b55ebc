' Shows and edits the name and designation of one map reference, and passes its button clicks on
' as events for the host to act on. Populate is the entry point: it stores the reference in _m,
' fills the name box and the designation combo, and shows or hides the action buttons based on the
' last published edit mode. Later mode changes from the edit-mode manager repeat that show/hide
' choice. A rename passes through ValidateTextBox1 (Validating) and then EventTextBox1KeyLostFocus
' (Validated), which rewrites the map's URI. Setting SystemReference fills in the translated
' labels and tooltips.
Option Compare Text

Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlShared
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Infragistics.Win
Imports System.IO.Path

''' <summary>
''' Holds at most one map reference at a time in _m; a null _m means the control is disabled.
''' </summary>
Public Class ctlMapProperties
    Implements IMapTranslation
#Region "Events"

    Public Event Event_NewMap(ByVal sender As Object)
    Public Event Event_AddMapToMapSet(ByVal sender As Object)
    Public Event Event_EditMapSet(ByVal sender As Object)
    Public Event Event_MakeAssignments(ByVal sender As Object)
    ''' <summary>
    ''' The map reference sent is whatever _m holds at click time, which is Nothing if Populate was
    ''' last given Nothing.
    ''' </summary>
    Public Event Event_DeleteMap(ByVal sender As Object, ByVal mr As IMSCore.CoreFramework.SMMapReference)
    ''' <summary>
    ''' oldPath is the map's URI as it was before the rename was applied.
    ''' </summary>
    Public Event Event_MapRenamed(ByVal sender As Object, ByVal mr As IMSCore.CoreFramework.SMMapReference, ByVal oldPath As String)
    Public Event Event_RootMapSet(ByVal sender As Object, ByVal mr As IMSCore.CoreFramework.SMMapReference)


    ''' <summary>
    ''' Stores the system only; unlike the SystemReference setter it does not call SetText, so
    ''' labels keep their designer text.
    ''' </summary>
    Public Sub Init(ByVal sysobj As IMSCore.CoreFramework.IMMSSystem)
        Try
            _systemReference = sysobj

        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub

    Private Sub EventButtonNewMap(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_NewMap(Me)

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub EventButtonAddMapToMapSet(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_AddMapToMapSet(Me)

        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub

    Private Sub EventButtonEditMapSet(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_EditMapSet(Me)

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub EventButtonMakeAssignments(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_MakeAssignments(Me)

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub EventButtonDeleteMap(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent Event_DeleteMap(Me, _m)
        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Runs only after ValidateTextBox1 left Cancel False. An unchanged name also passes
    ''' validation, so the URI update and rename event happen even when the name did not change. The
    ''' event's sender is the text box, not this control.
    ''' </summary>
    Private Sub EventTextBox1KeyLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)


        Try
            If _m Is Nothing = False Then
                Dim NewMapName As String = TextBox1.Text
                If Len(NewMapName) > 0 Then
                    ' Read before the update call so the event can carry the URI as it was before
                    ' the rename.
                    Dim oldpath As String = _m.MapURI

                    IMSCore.CoreFramework.SMMapReference.UpdateURIFromMapName(NewMapName, MapType.Static, _m)

                    RaiseEvent Event_MapRenamed(sender, _m, oldpath)

                End If
            End If
        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Checks run in order and the first decisive one wins. Empty text puts back the current name
    ''' and accepts it. An unchanged name is accepted before the file-exists test, which would
    ''' otherwise find the map's own file. The text must be a valid file name, and it must not
    ''' already exist as a map file.
    ''' </summary>
    Private Sub ValidateTextBox1(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Try
            If Len(TextBox1.Text) = 0 Then
                If _m Is Nothing = False Then
                    TextBox1.Text = GetFileNameWithoutExtension(_m.MapURI)
                End If
                e.Cancel = False
                Exit Sub
            End If

            ' If _m is Nothing, GetFileNameWithoutExtension(_m.MapURI) throws and the empty Catch
            ' moves on to the remaining checks.
            Try
                If String.Compare(GetFileNameWithoutExtension(_m.MapURI), TextBox1.Text) = 0 Then
                    e.Cancel = False
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            If IsValidFileNameOrPath(TextBox1.Text) Then
                e.Cancel = False
            Else
                MessageBox.Show("Invalid file name entered!", "Map Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Exit Sub
            End If

            ' This check ignores case, unlike the one above. Example: current name "Plant", typed
            ' "plant". The earlier case-sensitive compare differs and the name is a valid file
            ' name. If File.Exists finds Plant.smp, this case-insensitive compare sees the same
            ' name and skips the "already exists" error, so the change is accepted.
            If MapNameExists(TextBox1.Text) AndAlso (_m Is Nothing OrElse String.Compare(GetFileNameWithoutExtension(_m.MapURI), TextBox1.Text, True) <> 0) Then
                MessageBox.Show("Map name already exists. Please enter a new name.", "New Map Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Exit Sub
            End If


            e.Cancel = False

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds
    ''' &lt;CommonApplicationDataFolderPath&gt;\Data\Maps\&lt;ActiveDatabase&gt;\&lt;mapName&gt;.smp;
    ''' for example "North" checks North.smp in the active database's map folder. If an exception is
    ''' handled, the function reaches its end and returns the Boolean default, False.
    ''' </summary>
    Private Function MapNameExists(ByVal mapName As String) As Boolean
        Try
            Dim mapPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase & "\" & mapName & ".smp"

            Return System.IO.File.Exists(mapPath)

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try

    End Function


#End Region

#Region "Declarations"
    ''' <summary>
    ''' WithEvents so OnMachineConnectionStateChange can handle the system's SelectionChanged event.
    ''' </summary>
    Private WithEvents _systemReference As IMSCore.CoreFramework.IMMSSystem

    Private m_icp As New L337Toolkit.UnexpectedExceptionHandler("ctlMapProperties")
    ''' <summary>
    ''' Its PublishMapEditMode event drives OnMapEditModeChanged. Populate reads the shared
    ''' LastPublishedEditMode for the initial state.
    ''' </summary>
    Private WithEvents _mapEditModeMGR As New MapEditModeMGR
    Private _m As IMSCore.CoreFramework.SMMapReference
    ''' <summary>
    ''' Starts True and is set again for the duration of Populate; only EventValueChanged reads it.
    ''' </summary>
    Private _loading As Boolean = True


#End Region

#Region "Propeties"
    Public Property SystemReference() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _systemReference

        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            ' A null value is stored, but the label text is left as it was.
            _systemReference = value
            If value Is Nothing = False Then
                SetText()
            End If

        End Set
    End Property
#End Region

#Region "Populate"
    ''' <summary>
    ''' Given Nothing, clears the fields and disables the whole control; the Finally block still
    ''' resets _loading. Otherwise only the Editing mode locks here, while OnMapEditModeChanged
    ''' unlocks only for Displaying. A mode that is neither is therefore treated differently by the
    ''' two.
    ''' </summary>
    Public Sub Populate(ByVal mr As IMSCore.CoreFramework.SMMapReference)
        Try
            _loading = True

            _m = mr

            If mr Is Nothing Then
                TextBox1.Clear()
                UltraComboEditorMapDesignation.Clear()
                Me.Enabled = False
                Exit Sub
            Else
                'enable everything
                Me.Enabled = True
                'populate with real values
                TextBox1.Text = GetFileNameWithoutExtension(mr.MapURI)


                PopulateUltraComboEditorMapDesignation()

                If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.eMapHostApplicationMode_Editing Then
                    Locked()
                Else
                    Unlocked()
                End If
            End If


        Catch ex As Exception
            m_icp.HandleException(ex, True)

        Finally
            _loading = False

        End Try

    End Sub

    ''' <summary>
    ''' Needs _systemReference to be set; if it is not, the Maps access throws and is passed to the
    ''' exception handler. The choices depend on the map set. With exactly one map, Submap is left
    ''' out. With at most one global/overview map, Submap is left out only for a root-map candidate.
    ''' With no current map, or with more than one global/overview map, every MapDesignation value
    ''' is offered.
    ''' </summary>
    Private Sub PopulateUltraComboEditorMapDesignation()
        Try
            UltraComboEditorMapDesignation.Items.Clear()
            Dim MapDesignationList As New List(Of MapDesignationWrapper)

            'look at all the values of the MapDesignation enum
            Dim mapDesignationArray() As MapDesignation = System.Enum.GetValues(GetType(MapDesignation))

            If _systemReference.Maps.Count = 1 Then
                For Each designation As MapDesignation In mapDesignationArray
                    If designation <> MapDesignation.Submap Then
                        Dim mdw As MapDesignationWrapper = New MapDesignationWrapper(designation)
                        MapDesignationList.Add(mdw)
                    End If
                Next
            ElseIf _systemReference.Maps.GlobalOrOverviewCount <= 1 Then
                If _m Is Nothing = False Then
                    If _m.IsRootMapCandidate = True Then
                        'ok there is only one overview/global and this is an overview/global
                        For Each designation As MapDesignation In mapDesignationArray
                            If designation <> MapDesignation.Submap Then
                                Dim mdw As MapDesignationWrapper = New MapDesignationWrapper(designation)
                                MapDesignationList.Add(mdw)
                            End If
                        Next
                    Else
                        'ok there is only one overview/global and this is not an overview/global
                        For Each designation As MapDesignation In mapDesignationArray
                            Dim mdw As MapDesignationWrapper = New MapDesignationWrapper(designation)
                            MapDesignationList.Add(mdw)
                        Next
                    End If
                Else
                    'there is only one overview/global and no mapref exists
                    For Each designation As MapDesignation In mapDesignationArray
                        Dim mdw As MapDesignationWrapper = New MapDesignationWrapper(designation)
                        MapDesignationList.Add(mdw)
                    Next
                End If

            Else                        'ok there are many, allow everything
                For Each designation As MapDesignation In mapDesignationArray
                    Dim mdw As MapDesignationWrapper = New MapDesignationWrapper(designation)
                    MapDesignationList.Add(mdw)
                Next
            End If

            ' The combo binds to the wrappers' DisplayMember and Value properties as set in the
            ' constructor.
            UltraComboEditorMapDesignation.DataSource = MapDesignationList

            ' Selects the item whose wrapper matches _m's designation. A designation other than
            ' the three handled cases leaves nothing selected.
            If _m Is Nothing = False Then
                Select Case _m.MapDesignation
                    Case MapDesignation.Global
                        For Each vli As ValueListItem In UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If DirectCast(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.Global Then
                                    UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next

                    Case MapDesignation.Overview
                        For Each vli As ValueListItem In UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If DirectCast(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.Overview Then
                                    UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next

                    Case MapDesignation.Submap
                        For Each vli As ValueListItem In UltraComboEditorMapDesignation.Items
                            If TypeOf vli.ListObject Is MapDesignationWrapper Then
                                If DirectCast(vli.ListObject, MapDesignationWrapper).Value = MapDesignation.Submap Then
                                    UltraComboEditorMapDesignation.SelectedItem = vli
                                End If
                            End If
                        Next

                        ' The text is also set directly, which covers the case where the list
                        ' built above left Submap out.
                        UltraComboEditorMapDesignation.Text = "Submap"

                End Select
            End If


        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try


    End Sub

#End Region

#Region "User Made Changes"

    ''' <summary>
    ''' Writes the chosen designation straight to _m. The list is then rebuilt, because which
    ''' choices are offered depends on the maps' designations.
    ''' </summary>
    Private Sub UltraComboEditorMapDesignation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            Dim selectedItem As Object = UltraComboEditorMapDesignation.SelectedItem
            If selectedItem Is Nothing = False Then
                If TypeOf selectedItem Is ValueListItem Then
                    Dim gvli As ValueListItem = DirectCast(selectedItem, ValueListItem)
                    If gvli.ListObject Is Nothing = False Then
                        If TypeOf gvli.ListObject Is MapDesignationWrapper Then
                            _m.MapDesignation = CType(gvli.ListObject, MapDesignationWrapper).Value
                        End If
                    End If
                    PopulateUltraComboEditorMapDesignation()
                End If
            End If
        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub EventValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _loading Then
                Exit Sub
            End If
        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Mode Changed"

    ''' <summary>
    ''' Hides every action button, including delete, and disables both editors. The root-map button
    ''' and label are hidden only when a map is loaded.
    ''' </summary>
    Private Sub Locked()
        Try
            btnAssignments.Visible = False
            btnDeleteMap.Visible = False
            btnLoadMap.Visible = False
            btnNewMap.Visible = False
            btnEditMapSet.Visible = False
            TextBox1.Enabled = False
            UltraComboEditorMapDesignation.Enabled = False
            If _m Is Nothing = False Then
                btnSetAsRootMap.Visible = False
                lblSetAsRoot.Visible = False
            End If


        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Shows every action button except delete, whose visibility is left as it was.
    ''' </summary>
    Private Sub Unlocked()
        Try
            btnAssignments.Visible = True
            btnLoadMap.Visible = True
            btnNewMap.Visible = True
            btnEditMapSet.Visible = True
            TextBox1.Enabled = True
            UltraComboEditorMapDesignation.Enabled = True

            ' The set-as-root button is offered only for a map that is not already the root.
            If _m Is Nothing = False Then
                If _m.IsRootMap = True Then
                    btnSetAsRootMap.Visible = False
                    lblSetAsRoot.Visible = False
                Else
                    btnSetAsRootMap.Visible = True
                    lblSetAsRoot.Visible = True
                End If
            End If

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Only Displaying unlocks; every other mode locks.
    ''' </summary>
    Private Sub OnMapEditModeChanged(ByVal currentmode As eMapHostApplicationMode) Handles _mapEditModeMGR.PublishMapEditMode
        Try

            If currentmode = eMapHostApplicationMode.eMapHostApplicationMode_Displaying Then
                Unlocked()
            Else
                Locked()

            End If

        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub



    Private Sub OnMachineConnectionStateChange(ByVal ss As GenericCommManager.mdlDeclarations.ISystemDevice) Handles _systemReference.SelectionChanged
        'sendmachinecommand made sync so formlock isnt needed
        Try


        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try
    End Sub

#End Region

#Region "Controls"

    ''' <summary>
    ''' Runs only after the user confirms. Every map's root flag is cleared first, so _m ends up as
    ''' the only root. Any site whose map reference is _m is detached. Then _m is marked root and
    ''' listeners are told. Confirming with no map loaded changes nothing.
    ''' </summary>
    Private Sub SetAsRootMap()
        Try


            If MessageBox.Show(TranslateMapItem("MPROP_SURE_195"), "", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                If _m Is Nothing = False Then
                    For Each Map As IMSCore.CoreFramework.SMMapReference In _systemReference.Maps
                        Map.IsRootMap = False
                    Next

                    For Each site As IMSCore.CoreFramework.SiteBase In _systemReference.SystemSites
                        If site.MapReference Is _m Then
                            site.MapReference = Nothing

                        End If
                    Next

                    _m.IsRootMap = True
                    RaiseEvent Event_RootMapSet(Me, _m)


                End If
            End If
        Catch ex As Exception
            m_icp.HandleException(ex, True)

        End Try


    End Sub

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Everything starts hidden and disabled until Populate and a mode change enable it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try

            'Add any initialization after the InitializeComponent() call.
            btnAssignments.Visible = False
            btnDeleteMap.Visible = False
            btnLoadMap.Visible = False
            btnNewMap.Visible = False
            btnEditMapSet.Visible = False
            TextBox1.Enabled = False
            UltraComboEditorMapDesignation.Enabled = False
            btnSetAsRootMap.Visible = False
            lblSetAsRoot.Visible = False

            UltraComboEditorMapDesignation.DisplayMember = "DisplayMember"
            UltraComboEditorMapDesignation.ValueMember = "Value"
            ' DropDownList restricts the combo to the bound designation items.
            UltraComboEditorMapDesignation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList


            AddHandler btnAssignments.Click, AddressOf EventButtonMakeAssignments
            AddHandler btnDeleteMap.Click, AddressOf EventButtonDeleteMap
            AddHandler btnEditMapSet.Click, AddressOf EventButtonEditMapSet
            AddHandler btnLoadMap.Click, AddressOf EventButtonAddMapToMapSet
            AddHandler btnNewMap.Click, AddressOf EventButtonNewMap
            AddHandler btnSetAsRootMap.Click, AddressOf EventButtonSetAsRootMap
            AddHandler UltraComboEditorMapDesignation.SelectionChangeCommitted, AddressOf UltraComboEditorMapDesignation_SelectionChangeCommitted
            ' Validating runs ValidateTextBox1 first; Validated then applies the rename only if
            ' Cancel stayed False.
            AddHandler TextBox1.Validated, AddressOf EventTextBox1KeyLostFocus
            AddHandler TextBox1.Validating, AddressOf ValidateTextBox1

        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try


    End Sub


#End Region

#Region "Helpers"
    ''' <summary>
    ''' Most strings go through TranslateMapItem, so without a system the keys themselves are shown.
    ''' The delete and edit tooltips come from I18n instead.
    ''' </summary>
    Private Sub SetText()
        Try
            lblMapDesignation.Text = TranslateMapItem("MPROP_DESIG_193")

            lblMapName.Text = TranslateMapItem("SMAP_NAME_164")
            lblSetAsRoot.Text = TranslateMapItem("MPROP_SROOT_194")

            ToolTip1.SetToolTip(btnNewMap, TranslateMapItem("SMGP_NEWMAP_107"))
            ToolTip1.SetToolTip(btnAssignments, TranslateMapItem("MPROP_ASSIGN_192"))
            ToolTip1.SetToolTip(btnLoadMap, TranslateMapItem("SMGP_LOADMAP_108"))
            ToolTip1.SetToolTip(btnDeleteMap, GenericCommManager.I18n.GetString("ALAR_DELETE_836"))
            ToolTip1.SetToolTip(btnEditMapSet, GenericCommManager.I18n.GetString("FRMC_EDIT_327"))

            ToolTip1.SetToolTip(btnSetAsRootMap, TranslateMapItem("MPROP_SROOT_194"))
        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the key unchanged when no system is set, and an empty string if translation throws.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If SystemReference Is Nothing = False Then
                Return SystemReference.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Click handler for btnSetAsRootMap, wired in the constructor.
    ''' </summary>
    Private Sub EventButtonSetAsRootMap(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            SetAsRootMap()
        Catch ex As Exception
            m_icp.HandleException(ex, True)
        End Try
    End Sub

End Class
