' Shows the system's map references in a grid and lets a toolbar load, create, delete, copy or
' root-mark them. Setting SystemReference binds the grid to UndeletedMaps, a freshly filtered list
' of maps not marked DeletedFromSystem, and each change rebinds through ReloadData so grid row
' indexes match that list. Toolbar keys route to LoadMap, NewMap, DeleteMap, SetAsRootMap and
' SaveMapAs; the last three act on the row found by GetActiveMap. Added maps take their ID from
' the system's NextID counter, which is advanced right after, and each addition marks the system
' CreatedNeedsDownload. Errors are caught per method and passed to ehException instead of reaching
' the caller.
Option Compare Text
Option Explicit On

Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools


''' <summary>
''' Control manages the list of maps contained in the system.
''' </summary>
Partial Public Class ctlMaps
    Inherits UserControl

#Region "Local Variables"
    ''' <summary>
    ''' Bound system whose Maps collection and NextID counters every edit here works on; it is
    ''' assigned through SystemReference so the grid is loaded at the same time.
    ''' </summary>
    Private WithEvents _system As IMMSSystem

    ''' <summary>
    ''' Shared handler that the Catch blocks pass errors to, with True as second argument; the
    ''' method then returns, so toolbar and grid event code never sees the exception.
    ''' </summary>
    Private ehException As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlMaps")

    ''' <summary>
    ''' Map under the grid's active row, refreshed whenever a row or cell is activated; GetActiveMap
    ''' looks the row up again instead of reading this field.
    ''' </summary>
    Private MapReference As SMMapReference

#End Region

#Region "Event Declarations"

    Public Event LoadMapEvent(ByVal sender)

    Public Event NewMapEvent(ByVal sender)

    Public Event MapDeletedEvent(ByVal sender)

    Public Event RootMapSetEvent(ByVal sender As Object, ByVal mr As SMMapReference)

    Public Event MapSaveAsEvent(ByVal sender As Object, ByVal mrToSaveAs As SMMapReference)

#End Region

#Region "Properties"
    Public Property SystemReference() As IMMSSystem
        Get
            Return Me._system
        End Get
        Set(ByVal value As IMMSSystem)
            ' Setting the reference rebinds the grid at once; assigning Nothing stores it but
            ' leaves the grid showing the previous list, because LoadSystemData exits early.
            Me._system = value
            Me.LoadSystemData()
        End Set
    End Property

    ''' <summary>
    ''' Builds a new collection on every read, in the same order as SystemReference.Maps minus
    ''' entries marked DeletedFromSystem; a null Maps collection yields an empty list rather than
    ''' Nothing. Grid row indexes line up with it only while Maps is unchanged since the last
    ''' rebind.
    ''' </summary>
    Public ReadOnly Property UndeletedMaps As SMMapReferences
        Get
            Dim StandardMaps As SMMapReferences = New SMMapReferences
            If Me.SystemReference.Maps Is Nothing Then
                Return StandardMaps
            End If
            For Each amap As SMMapReference In Me.SystemReference.Maps
                If amap.DataStatus <> ControllerEmulation.SharedLib.DataStatus_e.DeletedFromSystem Then
                    StandardMaps.Add(amap)
                End If
            Next
            Return StandardMaps
        End Get
    End Property

#End Region

#Region "Methods"

    Private Sub LoadLocalVariables()
        Try

        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Protected Sub LoadSystemData()
        Try
            ' With no system set there is nothing to bind, so the grid is left as it is.
            If Me.SystemReference Is Nothing Then
                Exit Sub
            End If
            LoadLocalVariables()
            Me.UltraGrid1.DataSource = Me.UndeletedMaps
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub


    'TOOLBAR BUTTON CLICK EVENT
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Dim strKey As String
        Try
            ' Keys are lowercased before matching, and Option Compare Text makes the Select Case
            ' comparison ignore case anyway; a key not listed falls through and nothing happens.
            strKey = e.Tool.Key.ToLower
            Select Case strKey
                Case Is = "loadmap"
                    Me.LoadMap()
                Case Is = "newmap"
                    Me.NewMap()
                Case Is = "deletemap"
                    Me.DeleteMap()
                Case Is = "setasrootmap"
                    Me.SetAsRootMap()
                Case Is = "savemapas"
                    Me.SaveMapAs()
            End Select
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub UltraGrid1_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterCellActivate
        Try
            ' Takes the map at the active row's index from the bound list; if no row is active,
            ' ActiveRow is Nothing and the exception goes to ehException.
            MapReference = CType(UltraGrid1.DataSource, SMMapReferences).Item(UltraGrid1.ActiveRow.Index)
            If MapReference.MapType = MapType.None Then Exit Sub
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub UltraGrid1_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterRowActivate
        Try
            ' Same lookup as on cell activation, so MapReference follows the selection whether the
            ' user clicks a cell or moves between rows.
            MapReference = CType(UltraGrid1.DataSource, SMMapReferences).Item(UltraGrid1.ActiveRow.Index)
            If MapReference.MapType = MapType.None Then Exit Sub
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            Dim intColumn As Integer
            ' Every column is left-aligned first; the per-column settings below then hide, order
            ' or size specific ones. Column names must match the bound SMMapReference properties,
            ' or the lookup throws and the rest of the layout is skipped.
            For intColumn = 0 To UltraGrid1.DisplayLayout.Bands(0).Columns.Count - 1
                UltraGrid1.DisplayLayout.Bands(0).Columns(intColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Next
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapID").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapName").Header.VisiblePosition = 1
            ' MapName is fixed and widened so the name stays in view; MapURI below gets the same
            ' treatment, while the other named columns are hidden.
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapName").Header.Fixed = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapName").Width = 285
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapName").Header.Caption = "Map Name"
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapName").CellActivation = Activation.NoEdit

            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").Header.VisiblePosition = 2
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").Header.Caption = "Designation"
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").CellActivation = Activation.NoEdit
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").Hidden = True

            UltraGrid1.DisplayLayout.Bands(0).Columns("MapServerSource").Header.VisiblePosition = 3
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapServerSource").CellActivation = Activation.NoEdit
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapServerSource").Header.Caption = "Server Source"
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapServerSource").Hidden = True

            UltraGrid1.DisplayLayout.Bands(0).Columns("MapType").Header.VisiblePosition = 4
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapType").CellActivation = Activation.NoEdit
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapType").Header.Caption = "Type"
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapType").Hidden = True

            UltraGrid1.DisplayLayout.Bands(0).Columns("MapURI").Header.VisiblePosition = 5
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapURI").Header.Fixed = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapURI").CellActivation = Activation.NoEdit
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapURI").Width = 200
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapURI").Header.Caption = "URI/Path"

            UltraGrid1.DisplayLayout.Bands(0).Columns("NavParams").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("DataStatus").Hidden = True

            UltraGrid1.DisplayLayout.Bands(0).Columns("IsRootMap").CellActivation = Activation.NoEdit
            UltraGrid1.DisplayLayout.Bands(0).Columns("IsRootMap").Header.Caption = "Root Map"
            UltraGrid1.DisplayLayout.Bands(0).Columns("IsRootMap").Hidden = True
            ' Builds a drop-down list from the MapDesignation enum values, giving Global, Overview
            ' and Submap readable captions, so the MapDesignation column displays those names
            ' instead of raw enum values.
            Dim vlDesignation As New ValueList
            Dim mdArray() As MapDesignation = [Enum].GetValues(GetType(MapDesignation))
            Dim strDesignation As String
            For Each md As MapDesignation In mdArray
                Select Case md
                    Case Is = MapDesignation.Global
                        strDesignation = "Global"
                    Case Is = MapDesignation.Overview
                        strDesignation = "Overview"
                    Case MapDesignation.Submap
                        strDesignation = "Submap"
                End Select
                vlDesignation.ValueListItems.Add(md, strDesignation)
            Next
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").ValueList = vlDesignation
            UltraGrid1.DisplayLayout.Bands(0).Columns("MapDesignation").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub LoadMap()
        Try
            Using sfile As New frmSelectFile
            ' Browsing starts in the active database's map folder,
            ' CommonApplicationDataFolderPath\Data\Maps\ActiveDatabase, and only .smp files are
            ' offered.
            sfile.DirectoryPath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase
            sfile.FileFilter = "*.smp"
            If sfile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' An OK with no file picked adds nothing.
                If Len(sfile.SelectedFile) > 0 Then
                    Dim mapUri As String = sfile.DirectoryPath & "\" & sfile.SelectedFile
                    'We need to check if this map has already been added to the system
                    Dim fndMapRef As SMMapReference = Nothing
                    ' A file counts as already present when some map of type Filename has the same
                    ' full path, compared ignoring case; a match makes the method exit without any
                    ' message.
                    For Each amap As SMMapReference In Me.SystemReference.Maps
                        If amap.MapType = MapType.Filename AndAlso _
                            String.Compare(amap.MapURI, mapUri, True) = 0 _
                        Then
                            fndMapRef = amap
                        End If
                    Next
                    If fndMapRef IsNot Nothing Then
                        'We found a match, so we can't add same map again.
                        Exit Sub
                    End If
                    Dim mrAdd As SMMapReference = New SMMapReference
                    mrAdd.ParentSystem = Me.SystemReference
                    ' The map takes the current counter value and the counter is then advanced,
                    ' e.g. NextID 7 gives this map ID 7 and leaves 8 for the next one; without the
                    ' increment the next addition would reuse the same ID.
                    mrAdd.MapID = Me.SystemReference.NextID(TableType.SMMapReference)
                    Me.SystemReference.NextID(TableType.SMMapReference) += 1
                    mrAdd.MapDesignation = MapDesignation.None
                    mrAdd.MapType = MapType.Filename
                    mrAdd.MapServerSource = MapServerSource.None
                    mrAdd.MapURI() = mapUri
                    Me.SystemReference.Maps.Add(mrAdd)
                    ' Marks the system CreatedNeedsDownload, then rebinds the grid so the new row
                    ' shows up.
                    Me.SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.CreatedNeedsDownload
                    Me.ReloadData()


                End If
            End If
            End Using

        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Picks the first free .smp path in the active database's map folder: first the file named
    ''' after the database, then that name with 1, 2, 3 appended. For a database named Site it tries
    ''' Site.smp, then Site1.smp, Site2.smp, returning the first that does not exist; the loop ends
    ''' only when a free name is found.
    ''' </summary>
    Private Function NewMapFileURI() As String
        Try
            Dim strFlName As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & _
                                     "\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & ".smp"
            If IO.File.Exists(strFlName) = False Then
                Return strFlName

            End If
            Dim lb As Integer = 1
            Do
                strFlName = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & _
                                "\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & lb & ".smp"

                If IO.File.Exists(strFlName) = False Then
                    Return strFlName
                End If
                lb += 1
            Loop
        Catch ex As Exception
            ehException.HandleException(ex, True)
            ' On an exception the function returns Nothing, and NewMap stores that as the map URI.
            Exit Function
        End Try
    End Function

    Private Sub CopyTemplateFile(ByVal fnm As String)
        Try

        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a map with a generated file path and MapType.None, whereas LoadMap and SaveMapAs add
    ''' maps of type Filename.
    ''' </summary>
    Private Sub NewMap()
        Try
            Dim mrAdd As SMMapReference = New SMMapReference
            mrAdd.ParentSystem = Me.SystemReference
            mrAdd.MapID = Me.SystemReference.NextID(TableType.SMMapReference)
            Me.SystemReference.NextID(TableType.SMMapReference) += 1
            mrAdd.MapType = MapType.None
            mrAdd.MapDesignation = MapDesignation.None
            mrAdd.MapServerSource = MapServerSource.None
            mrAdd.MapURI = NewMapFileURI()
            CopyTemplateFile(mrAdd.MapURI)
            Me.SystemReference.Maps.Add(mrAdd)
            Me.SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.CreatedNeedsDownload
            Me.ReloadData()
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub DeleteMap()
        Try
            ' Works on the map under the active grid row; when no maps are listed GetActiveMap
            ' returns Nothing and nothing happens.
            Dim mr As SMMapReference = GetActiveMap()
            If mr IsNot Nothing Then
                ' The root map is refused first, before any usage search.
                If mr.IsRootMap Then
                    MessageBox.Show("You can't delete the root map. First change the root map assignment.", "Delete Map Reference", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                'Make sure the map isn't in-use before we delete
                'Otherwise, assume it is ok to delete....

                If Me.SystemReference IsNot Nothing Then
                    Dim ss As SiteBase
                    ' Refuses deletion if any site, or any controller of a site, holds this exact
                    ' reference object (an identity check, not by ID or path); the first hit shows
                    ' its FullName and stops the deletion.
                    For Each ss In Me.SystemReference.SystemSites
                        ' An exception while reading a site's own reference is swallowed, and that
                        ' site's controllers are still checked.
                        Try
                            If ss.MapReference Is mr Then
                                MessageBox.Show("You can't delete maps that are in-use in the system. Map is referenced by " & ss.FullName, "Delete Map Reference", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        Catch ex As Exception

                        End Try

                        For Each cn As ControllerBase In ss.SiteControllers
                            'generally a site would have max 1 controller and no map reference
                            'but we never know, maybe one controller per site for graphic maps
                            If cn.MapReference Is mr Then
                                MessageBox.Show("You can't delete maps that are in-use in the system. Map is referenced by " & cn.FullName, "Delete Map Reference", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        Next
                    Next
                End If

                ' Deletion is a status change: the reference stays in Maps but UndeletedMaps
                ' filters it out from now on.
                mr.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DeletedFromSystem
                ' The file is removed after the status change; if that fails the error is
                ' reported, the map stays marked deleted and the grid is still reloaded.
                Try
                    If Len(mr.MapURI) > 0 Then
                        If IO.File.Exists(mr.MapURI) = True Then
                            IO.File.Delete(mr.MapURI)
                        End If
                    End If
                Catch ex As Exception
                    ehException.HandleException(ex, True)
                End Try
                ReloadData()
            End If
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Public Sub ReloadData()
        Try
            ' Rebinding to a freshly built UndeletedMaps is how each edit here becomes visible,
            ' and it restores the match between grid row indexes and the filtered list.
            UltraGrid1.DataSource = UndeletedMaps
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    Private Sub SetAsRootMap()
        Try
            Dim mr As SMMapReference = GetActiveMap()
            ' Sets the flag on the active map only; with no maps listed mr is Nothing and the
            ' assignment throws into the handler. DeleteMap refuses any map carrying this flag.
            mr.IsRootMap = True
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected map's file under a name the user chooses; the copy joins the map set as
    ''' a map of its own.
    ''' </summary>
    Private Sub SaveMapAs()
        Try
            Dim mr As SMMapReference = GetActiveMap()
            ' The save dialog opens in the folder of the selected map's file.
            Using dlg As New SaveFileDialog With {.Filter = "smp files (*.smp)|*.smp", .InitialDirectory = IO.Path.GetDirectoryName(mr.MapURI)}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                ' The file is copied first, overwriting any file at the target; if the copy
                ' throws, no reference is added.
                IO.File.Copy(mr.MapURI, dlg.FileName, True)
                ' The ID is read from NextID inside the initializer and the counter is advanced on
                ' the next line, the same pattern as LoadMap and NewMap.
                Dim mrAdd As New SMMapReference With {.ParentSystem = Me.SystemReference, .MapID = Me.SystemReference.NextID(TableType.SMMapReference),
                    .MapDesignation = MapDesignation.None, .MapType = MapType.Filename, .MapServerSource = MapServerSource.None, .MapURI = dlg.FileName}
                Me.SystemReference.NextID(TableType.SMMapReference) += 1
                Me.SystemReference.Maps.Add(mrAdd)
                Me.SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.CreatedNeedsDownload
                Me.ReloadData()
            End Using
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Helper procedures"

    ''' <summary>
    ''' Returns the map at the active row's index in a newly filtered UndeletedMaps, relying on the
    ''' grid being bound to a list in that same order. Returns Nothing when there are no undeleted
    ''' maps, and also, through the handler, when no row is active.
    ''' </summary>
    Private Function GetActiveMap() As SMMapReference
        Try
            Dim mc As SMMapReferences = UndeletedMaps
            If Not mc Is Nothing AndAlso mc.Count > 0 Then
                Return CType(Me.UndeletedMaps, SMMapReferences).Item(Me.UltraGrid1.ActiveRow.Index)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ehException.HandleException(ex, True)
            Exit Function
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Builds the designer controls; the grid stays empty until SystemReference is set.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
