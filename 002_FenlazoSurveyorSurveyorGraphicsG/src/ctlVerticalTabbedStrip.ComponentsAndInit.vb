Option Compare Text

Imports System.Collections.Specialized
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Key 0 holds the layer-on icon and key 1 the layer-off icon. These icons are kept undisposed
    ''' because imgListLayers is built from them after the scan.
    ''' </summary>
    Dim cLayerStateImageList As New HybridDictionary
    ''' <summary>
    ''' Held untyped. The ClientDB property converts it to the interface on each get and set.
    ''' </summary>
    Dim m_ClientDB As Object
    Dim m_CurrentSMapSurface As Object

    ''' <summary>
    ''' One handler instance serves every catch block in the control.
    ''' </summary>
    Dim m_UnexpectedExHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlVerticalTabbedStrip")

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlVerticalTabbedStrip))
        Me.lblClose = New System.Windows.Forms.Label
        Me.tabUnlinked = New System.Windows.Forms.TabPage
        Me.panViewByOption = New System.Windows.Forms.Panel
        Me.mwtvwSurveyorObjects = New System.Windows.Forms.TreeView
        Me.mwTVGraphicObjects = New System.Windows.Forms.TreeView
        Me.panUnlinkedOptions = New System.Windows.Forms.Panel
        Me.btnRefresh = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
        Me.btnViewSurveyorObjectsByController = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
        Me.btnViewSurveyorObjectsByMGRP = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
        Me.btnViewGraphicObjects = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
        Me.tabLayers = New System.Windows.Forms.TabPage
        Me.lvwLayers = New System.Windows.Forms.ListView
        Me.imgListLayers = New System.Windows.Forms.ImageList(Me.components)
        Me.panelLayerEdit = New System.Windows.Forms.Panel
        Me.btnLayerDelete = New System.Windows.Forms.Button
        Me.btnRenameLayer = New System.Windows.Forms.Button
        Me.btnLayerAdd = New System.Windows.Forms.Button
        Me.btnToggleLayerState = New System.Windows.Forms.Button
        Me.tabLibrary = New System.Windows.Forms.TabPage
        Me.lvwMapObjects = New System.Windows.Forms.ListView
        Me.cboCategory = New System.Windows.Forms.ComboBox
        Me.tbarLibrary = New System.Windows.Forms.ToolBar
        Me.tabEditor = New System.Windows.Forms.TabControl
        Me.ttipControl = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabUnlinked.SuspendLayout()
        Me.panViewByOption.SuspendLayout()
        Me.panUnlinkedOptions.SuspendLayout()
        Me.tabLayers.SuspendLayout()
        Me.panelLayerEdit.SuspendLayout()
        Me.tabLibrary.SuspendLayout()
        Me.tabEditor.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblClose
        '
        Me.lblClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblClose.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClose.Image = CType(resources.GetObject("lblClose.Image"), System.Drawing.Image)
        Me.lblClose.Location = New System.Drawing.Point(164, 1)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(16, 16)
        Me.lblClose.TabIndex = 4
        '
        'tabUnlinked
        '
        Me.tabUnlinked.Controls.Add(Me.panViewByOption)
        Me.tabUnlinked.Controls.Add(Me.panUnlinkedOptions)
        Me.tabUnlinked.Location = New System.Drawing.Point(4, 22)
        Me.tabUnlinked.Name = "tabUnlinked"
        Me.tabUnlinked.Size = New System.Drawing.Size(176, 430)
        Me.tabUnlinked.TabIndex = 0
        Me.tabUnlinked.Text = "Unlinked"
        '
        'panViewByOption
        '
        Me.panViewByOption.Controls.Add(Me.mwtvwSurveyorObjects)
        Me.panViewByOption.Controls.Add(Me.mwTVGraphicObjects)
        Me.panViewByOption.Location = New System.Drawing.Point(4, 28)
        Me.panViewByOption.Name = "panViewByOption"
        Me.panViewByOption.Size = New System.Drawing.Size(176, 396)
        Me.panViewByOption.TabIndex = 25
        '
        'mwtvwSurveyorObjects
        '
        Me.mwtvwSurveyorObjects.AllowDrop = True
        Me.mwtvwSurveyorObjects.ImageIndex = -1
        Me.mwtvwSurveyorObjects.Location = New System.Drawing.Point(8, 204)
        Me.mwtvwSurveyorObjects.Name = "mwtvwSurveyorObjects"
        Me.mwtvwSurveyorObjects.SelectedImageIndex = -1
        Me.mwtvwSurveyorObjects.Size = New System.Drawing.Size(160, 184)
        Me.mwtvwSurveyorObjects.TabIndex = 1
        '
        'mwTVGraphicObjects
        '
        Me.mwTVGraphicObjects.ImageIndex = -1
        Me.mwTVGraphicObjects.Location = New System.Drawing.Point(4, 8)
        Me.mwTVGraphicObjects.Name = "mwTVGraphicObjects"
        Me.mwTVGraphicObjects.SelectedImageIndex = -1
        Me.mwTVGraphicObjects.Size = New System.Drawing.Size(168, 180)
        Me.mwTVGraphicObjects.TabIndex = 0
        '
        'panUnlinkedOptions
        '
        Me.panUnlinkedOptions.Controls.Add(Me.btnRefresh)
        Me.panUnlinkedOptions.Controls.Add(Me.btnViewSurveyorObjectsByController)
        Me.panUnlinkedOptions.Controls.Add(Me.btnViewSurveyorObjectsByMGRP)
        Me.panUnlinkedOptions.Controls.Add(Me.btnViewGraphicObjects)
        Me.panUnlinkedOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.panUnlinkedOptions.Location = New System.Drawing.Point(0, 0)
        Me.panUnlinkedOptions.Name = "panUnlinkedOptions"
        Me.panUnlinkedOptions.Size = New System.Drawing.Size(176, 24)
        Me.panUnlinkedOptions.TabIndex = 24
        '
        'btnRefresh
        '
        Me.btnRefresh.Command = "Refresh View"
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.IsPressed = False
        Me.btnRefresh.Location = New System.Drawing.Point(66, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(22, 24)
        Me.btnRefresh.TabIndex = 68
        Me.ttipControl.SetToolTip(Me.btnRefresh, "Refresh Active View")
        '
        'btnViewSurveyorObjectsByController
        '
        Me.btnViewSurveyorObjectsByController.Command = "View By Controller"
        Me.btnViewSurveyorObjectsByController.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnViewSurveyorObjectsByController.IsPressed = False
        Me.btnViewSurveyorObjectsByController.Location = New System.Drawing.Point(44, 0)
        Me.btnViewSurveyorObjectsByController.Name = "btnViewSurveyorObjectsByController"
        Me.btnViewSurveyorObjectsByController.Size = New System.Drawing.Size(22, 24)
        Me.btnViewSurveyorObjectsByController.TabIndex = 67
        Me.ttipControl.SetToolTip(Me.btnViewSurveyorObjectsByController, "View By Controllers")
        '
        'btnViewSurveyorObjectsByMGRP
        '
        Me.btnViewSurveyorObjectsByMGRP.Command = "View By MGRP"
        Me.btnViewSurveyorObjectsByMGRP.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnViewSurveyorObjectsByMGRP.IsPressed = False
        Me.btnViewSurveyorObjectsByMGRP.Location = New System.Drawing.Point(22, 0)
        Me.btnViewSurveyorObjectsByMGRP.Name = "btnViewSurveyorObjectsByMGRP"
        Me.btnViewSurveyorObjectsByMGRP.Size = New System.Drawing.Size(22, 24)
        Me.btnViewSurveyorObjectsByMGRP.TabIndex = 65
        Me.ttipControl.SetToolTip(Me.btnViewSurveyorObjectsByMGRP, "View By Management Groups")
        '
        'btnViewGraphicObjects
        '
        Me.btnViewGraphicObjects.Command = "View Graphic Objects"
        Me.btnViewGraphicObjects.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnViewGraphicObjects.IsPressed = False
        Me.btnViewGraphicObjects.Location = New System.Drawing.Point(0, 0)
        Me.btnViewGraphicObjects.Name = "btnViewGraphicObjects"
        Me.btnViewGraphicObjects.Size = New System.Drawing.Size(22, 24)
        Me.btnViewGraphicObjects.TabIndex = 64
        Me.ttipControl.SetToolTip(Me.btnViewGraphicObjects, "View By Graphic Objects")
        '
        'tabLayers
        '
        Me.tabLayers.Controls.Add(Me.lvwLayers)
        Me.tabLayers.Controls.Add(Me.panelLayerEdit)
        Me.tabLayers.Location = New System.Drawing.Point(4, 22)
        Me.tabLayers.Name = "tabLayers"
        Me.tabLayers.Size = New System.Drawing.Size(176, 430)
        Me.tabLayers.TabIndex = 1
        Me.tabLayers.Text = "Layers"
        Me.tabLayers.Visible = False
        '
        'lvwLayers
        '
        Me.lvwLayers.Activation = System.Windows.Forms.ItemActivation.TwoClick
        Me.lvwLayers.AllowColumnReorder = True
        Me.lvwLayers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwLayers.FullRowSelect = True
        Me.lvwLayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwLayers.HideSelection = False
        Me.lvwLayers.LabelWrap = False
        Me.lvwLayers.Location = New System.Drawing.Point(0, 24)
        Me.lvwLayers.Name = "lvwLayers"
        Me.lvwLayers.Size = New System.Drawing.Size(176, 406)
        Me.lvwLayers.SmallImageList = Me.imgListLayers
        Me.lvwLayers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwLayers.TabIndex = 49
        Me.lvwLayers.View = System.Windows.Forms.View.Details
        '
        'imgListLayers
        '
        Me.imgListLayers.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgListLayers.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgListLayers.TransparentColor = System.Drawing.Color.Transparent
        '
        'panelLayerEdit
        '
        Me.panelLayerEdit.Controls.Add(Me.btnLayerDelete)
        Me.panelLayerEdit.Controls.Add(Me.btnRenameLayer)
        Me.panelLayerEdit.Controls.Add(Me.btnLayerAdd)
        Me.panelLayerEdit.Controls.Add(Me.btnToggleLayerState)
        Me.panelLayerEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelLayerEdit.DockPadding.All = 2
        Me.panelLayerEdit.Location = New System.Drawing.Point(0, 0)
        Me.panelLayerEdit.Name = "panelLayerEdit"
        Me.panelLayerEdit.Size = New System.Drawing.Size(176, 24)
        Me.panelLayerEdit.TabIndex = 48
        '
        'btnLayerDelete
        '
        Me.btnLayerDelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnLayerDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLayerDelete.Location = New System.Drawing.Point(68, 2)
        Me.btnLayerDelete.Name = "btnLayerDelete"
        Me.btnLayerDelete.Size = New System.Drawing.Size(22, 20)
        Me.btnLayerDelete.TabIndex = 59
        '
        'btnRenameLayer
        '
        Me.btnRenameLayer.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRenameLayer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRenameLayer.Location = New System.Drawing.Point(46, 2)
        Me.btnRenameLayer.Name = "btnRenameLayer"
        Me.btnRenameLayer.Size = New System.Drawing.Size(22, 20)
        Me.btnRenameLayer.TabIndex = 58
        '
        'btnLayerAdd
        '
        Me.btnLayerAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnLayerAdd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLayerAdd.Location = New System.Drawing.Point(24, 2)
        Me.btnLayerAdd.Name = "btnLayerAdd"
        Me.btnLayerAdd.Size = New System.Drawing.Size(22, 20)
        Me.btnLayerAdd.TabIndex = 56
        '
        'btnToggleLayerState
        '
        Me.btnToggleLayerState.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnToggleLayerState.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnToggleLayerState.Location = New System.Drawing.Point(2, 2)
        Me.btnToggleLayerState.Name = "btnToggleLayerState"
        Me.btnToggleLayerState.Size = New System.Drawing.Size(22, 20)
        Me.btnToggleLayerState.TabIndex = 54
        '
        'tabLibrary
        '
        Me.tabLibrary.Controls.Add(Me.lvwMapObjects)
        Me.tabLibrary.Controls.Add(Me.cboCategory)
        Me.tabLibrary.Controls.Add(Me.tbarLibrary)
        Me.tabLibrary.Location = New System.Drawing.Point(4, 22)
        Me.tabLibrary.Name = "tabLibrary"
        Me.tabLibrary.Size = New System.Drawing.Size(176, 430)
        Me.tabLibrary.TabIndex = 2
        Me.tabLibrary.Text = "Library"
        Me.tabLibrary.Visible = False
        '
        'lvwMapObjects
        '
        Me.lvwMapObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwMapObjects.Location = New System.Drawing.Point(0, 50)
        Me.lvwMapObjects.Name = "lvwMapObjects"
        Me.lvwMapObjects.Size = New System.Drawing.Size(176, 380)
        Me.lvwMapObjects.TabIndex = 5
        '
        'cboCategory
        '
        Me.cboCategory.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboCategory.ItemHeight = 13
        Me.cboCategory.Location = New System.Drawing.Point(0, 29)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(176, 21)
        Me.cboCategory.TabIndex = 4
        '
        'tbarLibrary
        '
        Me.tbarLibrary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbarLibrary.ButtonSize = New System.Drawing.Size(22, 22)
        Me.tbarLibrary.DropDownArrows = True
        Me.tbarLibrary.Location = New System.Drawing.Point(0, 0)
        Me.tbarLibrary.Name = "tbarLibrary"
        Me.tbarLibrary.ShowToolTips = True
        Me.tbarLibrary.Size = New System.Drawing.Size(176, 29)
        Me.tbarLibrary.TabIndex = 2
        '
        'tabEditor
        '
        Me.tabEditor.AllowDrop = True
        Me.tabEditor.Controls.Add(Me.tabUnlinked)
        Me.tabEditor.Controls.Add(Me.tabLayers)
        Me.tabEditor.Controls.Add(Me.tabLibrary)
        Me.tabEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabEditor.ItemSize = New System.Drawing.Size(54, 18)
        Me.tabEditor.Location = New System.Drawing.Point(0, 0)
        Me.tabEditor.Name = "tabEditor"
        Me.tabEditor.SelectedIndex = 0
        Me.tabEditor.Size = New System.Drawing.Size(184, 456)
        Me.tabEditor.TabIndex = 2
        '
        'ctlVerticalTabbedStrip
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.lblClose)
        Me.Controls.Add(Me.tabEditor)
        Me.Name = "ctlVerticalTabbedStrip"
        Me.Size = New System.Drawing.Size(184, 456)
        Me.tabUnlinked.ResumeLayout(False)
        Me.panViewByOption.ResumeLayout(False)
        Me.panUnlinkedOptions.ResumeLayout(False)
        Me.tabLayers.ResumeLayout(False)
        Me.panelLayerEdit.ResumeLayout(False)
        Me.tabLibrary.ResumeLayout(False)
        Me.tabEditor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private Sub LoadLayerImageList()
        Try
            ' Resources are read from the assembly that contains this control.
            Dim CurrentAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim CurrentAssemblyName As String = CurrentAssembly.GetName.Name.ToString

            Dim sAST() As String = CurrentAssembly.GetManifestResourceNames
            Dim i As Integer
            Dim m_Icon As Drawing.Icon
            Dim m_IconStream As IO.Stream

            imgListLayers.ColorDepth = ColorDepth.Depth32Bit
            ' Clearing first stops a repeated call from appending a second set of images.
            imgListLayers.Images.Clear()

            ' An assembly with no resources gives an upper bound of -1, so the loop does not run.
            For i = 0 To sAST.GetUpperBound(0)
                ' Option Compare Text makes Like case-insensitive, so resource names match
                ' whatever their letter case.
                If sAST(i) Like "*layerstateon.ico" Then
                    ' Unlike this pattern, the off pattern and the button patterns need a dot
                    ' before the file name.
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        ' HybridDictionary.Add throws on a repeated key. A second resource
                        ' matching the same pattern raises an exception, and the catch below then
                        ' skips every resource still unscanned.
                        cLayerStateImageList.Add(0, m_Icon)
                    End If
                    ' The stream is closed once the Icon is built. The icon itself stays alive in
                    ' the dictionary.
                    m_IconStream.Close()
                ElseIf sAST(i) Like "*.layerstateoff.ico" Then
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        cLayerStateImageList.Add(1, m_Icon)
                    End If
                    m_IconStream.Close()
                ElseIf sAST(i) Like "*.ToggleLayerState.ico" Then
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        ' ToBitmap gives a separate bitmap, so the icon can be disposed a few
                        ' lines below without affecting the button.
                        btnToggleLayerState.Image = m_Icon.ToBitmap
                    End If
                    m_IconStream.Close()
                    m_Icon.Dispose()
                ElseIf sAST(i) Like "*.layeradd.ico" Then
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        btnLayerAdd.Image = m_Icon.ToBitmap
                    End If
                    m_IconStream.Close()
                    m_Icon.Dispose()
                ElseIf sAST(i) Like "*.layerdelete.ico" Then
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        btnLayerDelete.Image = m_Icon.ToBitmap
                    End If
                    m_IconStream.Close()
                    m_Icon.Dispose()
                ElseIf sAST(i) Like "*.layerrename.ico" Then
                    m_IconStream = CurrentAssembly.GetManifestResourceStream(sAST(i))
                    m_Icon = New Icon(m_IconStream)
                    If Not m_Icon Is Nothing Then
                        btnRenameLayer.Image = m_Icon.ToBitmap
                    End If
                    m_IconStream.Close()
                    m_Icon.Dispose()
                End If
            Next

            Dim cDrawingIcon As Drawing.Icon
            ' Images enter the list in the dictionary's enumeration order. For two entries that is
            ' insertion order, so each icon's image index follows the order its resource was
            ' found, not its 0 or 1 key.
            For Each cDrawingIcon In cLayerStateImageList.Values
                imgListLayers.Images.Add(cDrawingIcon)
            Next cDrawingIcon

            ' Assigning the list again binds the list view to the images just loaded.
            lvwLayers.SmallImageList = imgListLayers

        Catch ex As Exception
            m_UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub
    Public Sub Init(ByVal db As SMDB, ByVal clientDatabase As Object, ByVal mapSurf As Object)
        Try
            ' The database, client database and surface are all stored before LoadAll, so LoadAll
            ' can use them.
            Database = db
            ' ClientDB's setter converts the Object to IFenlazoCentralDatabase. A value that does
            ' not implement it throws here, before the surface is stored or LoadAll runs.
            ClientDB = clientDatabase
            CurrentSMapSurface = mapSurf

            ' Any exception from LoadAll is reported through the shared handler and is not passed
            ' to the caller.
            LoadAll()

        Catch ex As Exception
            m_UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The backing field is Object. The getter converts it back to the interface, so a stored value
    ''' always implements it.
    ''' </summary>
    Property ClientDB() As Tools.IFenlazoCentralDatabase
        Get
            Return m_ClientDB
        End Get
        Set(ByVal Value As Tools.IFenlazoCentralDatabase)
            m_ClientDB = Value
        End Set
    End Property

    Property Database() As SMDB
        Get
            Return m_Database
        End Get
        Set(ByVal Value As SMDB)
            m_Database = Value
        End Set
    End Property


    ''' <summary>
    ''' Stored untyped. ToggleLayerState converts it to MapSurface only when a layer is toggled.
    ''' </summary>
    Property CurrentSMapSurface() As Object
        Get
            Return m_CurrentSMapSurface
        End Get
        Set(ByVal Value As Object)
            m_CurrentSMapSurface = Value
        End Set
    End Property

    Private Sub ToggleLayerState()
        Try
            ' An empty selection returns without touching the surface.
            If lvwLayers.SelectedItems.Count = 0 Then Exit Sub

            Dim lvwI As ListViewItem
            Dim cLayerName As String
            Dim CurrentLayer As SMLayer

            For Each lvwI In lvwLayers.SelectedItems
                ' Items without a Tag are skipped, so only rows bound to a layer can be toggled.
                If Not lvwI.Tag Is Nothing Then
                    cLayerName = Trim(lvwI.Text)
                    ' Assigning a Tag of any type other than SMLayer throws here, and the catch
                    ' then skips the remaining selected items.
                    CurrentLayer = lvwI.Tag
                    ' The name, not the Tag, picks the layer. A surface that is not a MapSurface
                    ' throws InvalidCastException, and any failure stops the layers still selected
                    ' from being toggled.
                    CType(m_CurrentSMapSurface, MapSurface).ChangeLayerState(cLayerName)
                End If
            Next

        Catch ex As Exception
            ' The exception is reported and the toggle returns normally, so the caller cannot tell
            ' that some layers were not changed.
            m_UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
