' Hosts an editor for a single block definition on a private map surface (MapSurface1), which has
' a drawing toolbar and property and status controls linked to it. The two-argument constructor
' first runs the default one, which sets up the surface and its controls. It then loads categories
' from the host site, creates a scratch map and links the client database. InitForSingleBlockRef
' is called next to copy a reference's definition items onto the surface and fill the name,
' category and type fields. Name, category, type, image and transparency edits are written into
' the host site's BlockLibrary straight away, while geometry edits only set a flag that the exit
' button uses to write the surface's entities back into the current definition. The form also
' switches the host site's grid pen style on Load and restores it on Closing.
Option Compare Text

Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties
Imports Fenlazo.Surveyor.SurveyorGraphics.MapToolbars
Imports Fenlazo.Surveyor.SurveyorGraphics.Controls
Imports L337Toolkit

''' <summary>
''' Code here reads the block library through ActiveSite, while drawing, clearing and grid styling
''' of the editing canvas go through MapSurface1.ActiveSite.
''' </summary>
Public Class frmBlockDefEditor

    ''' <summary>
    ''' Backing store for ActiveSite. Handlers read its Database and BlockLibrary, so it is expected
    ''' to be set before the form is shown, as the two-argument constructor does.
    ''' </summary>
    Private m_activeSMapDatabase As SMSite
    Private m_zUnexpectedExceptionHandler As New UnexpectedExceptionHandler("frmInsertBlock")
    ''' <summary>
    ''' Rebuilt by InitImageList and read by SetNodeImageIndex. The keys are block names or the
    ''' bracketed header keys.
    ''' </summary>
    Private m_imageKeysDict As New Hashtable        '<Key>ImageKey, <Integer>ImageIndex
    ''' <summary>
    ''' Definition being edited. Its BlockName is the key most handlers use to look the definition
    ''' up again in the host library, so the name and that key must stay in step.
    ''' </summary>
    Private m_CurrentBlockDef As SMBasicBlockDefinition
    Private m_InheritedFromParent As Boolean = False
    ''' <summary>
    ''' Set by the surface's MapModified and DeletionPerformed events. Only btnExit_Click reads it,
    ''' to decide whether the surface's entities are written back.
    ''' </summary>
    Private m_bMapModified As Boolean
    Private m_zNodesDict As Hashtable
    ''' <summary>
    ''' Result flag for the caller: after exit it is True only when the surface was changed and
    ''' still holds entities.
    ''' </summary>
    Public Modified As Boolean
    ''' <summary>
    ''' Captured on Load and restored on Closing. Solid stays in effect if Load saw no grid pen.
    ''' </summary>
    Private m_originalGridDashStyle As DashStyle = DashStyle.Solid

    Private WithEvents m_MapEditMode As New MapEditModeMGR
    Public BlockDefinition As SMBasicBlockDefinition

#Region " Class Properties "
    Public Property ActiveSite() As SMSite
        Get
            Return m_activeSMapDatabase
        End Get
        Set(ByVal Value As SMSite)
            m_activeSMapDatabase = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Sets up the editing surface and its attached controls. Exceptions go to the handler, so the
    ''' form is still constructed if a step fails.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Try
            ' Map settings are applied before the status control is linked to the surface and
            ' before the surface site's grid is styled.
            Me.MapSurface1.InitMapSettings(eMapProductType.eTxMap)

            Me.Smgopcontrol1.LinkToMapSurfaceControl(Me.MapSurface1)
            Me.Smgopcontrol1.SetAppearance(eGraphicPropertiesAppearanceOptions.eStatusPanelAppearance)

            ' Alpha 150 of 255 makes the grid about 59 percent opaque. The pen is rebuilt from
            ' that colour at half a unit wide, and the dash style is set both on the database
            ' setting and on the pen itself.
            Me.MapSurface1.ActiveSite.Database.GridColor = Color.FromArgb(150, Color.DarkGray)
            Me.MapSurface1.ActiveSite.Database.GridPen = New Pen(Me.MapSurface1.ActiveSite.Database.GridColor, 0.5F)
            Me.MapSurface1.ActiveSite.Database.GridDashStyle = DashStyle.DashDotDot
            Me.MapSurface1.ActiveSite.Database.GridPen.DashStyle = DashStyle.DashDotDot

            ' Runs after the grid setup and registers the four controls with the shared
            ' initializer.
            Me.InitComponents()
        Catch ex As Exception
            m_zUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the surface, toolbar, property panel and status control to MapComponentInitializer as
    ''' one collection, passing Nothing as the first argument, then adds the toolbar's create
    ''' buttons.
    ''' </summary>
    Private Sub InitComponents()
        Try
            Dim mapComponentsInitializer As New MapComponentsInitializer.MapComponentInitializer()
            Dim mapComponents As New List(Of System.Windows.Forms.Control)

            mapComponents.Add(Me.MapSurface1)
            mapComponents.Add(Me.CtlDrawingToolbar1)
            mapComponents.Add(Me.CtlGraphicProperties1)
            mapComponents.Add(Me.Smgopcontrol1)

            ' The List is passed as the non-generic ICollection that the initializer takes.
            mapComponentsInitializer.InitMapComponents(Nothing, CType(mapComponents, ICollection))

            Me.CtlDrawingToolbar1.AddCreateButtons()
        Catch ex As Exception
            m_zUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Me.New() runs first, so every control is set up before the host site, categories, scratch
    ''' map and database links are applied.
    ''' </summary>
    Public Sub New(ByVal actSite As SMSite, ByVal db As IFenlazoCentralDatabase)
        Me.New()

        Me.ActiveSite = actSite

        Try
            ' Categories are read from ActiveSite, so it has to be assigned on the line above
            ' first.
            Me.LoadBlockCategories()

            Try
                ' A 1024 by 768 scratch map in the host site's units. A failure here is swallowed,
                ' so the colours, database links and toolbar are still set up.
                Me.MapSurface1.CreateNewMap("TempMap", New SizeF(1024, 768), actSite.Database.Units)
            Catch exp As Exception

            End Try
            Me.MapSurface1.SetMapBackgroundColor(Color.SteelBlue)
            Me.MapSurface1.SetMapLimitsColor(Color.SteelBlue)

            ' The same database object is shared by the surface, the toolbar and the property
            ' panel.
            Me.MapSurface1.ClientDB = db
            Me.CtlDrawingToolbar1.ClientDB = db
            Me.CtlGraphicProperties1.ClientDB = db

            Me.CtlDrawingToolbar1.AddCreateButtons()
            ' Builds the toolbar's block entries from the host site.
            Me.CtlDrawingToolbar1.UpdateBlocksToolbar(actSite)
        Catch ex As Exception
            m_zUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Records how the form was opened. AllBlocks, the default, means edits also rebuild the
    ''' library tree; SingleBlock is set by InitForSingleBlockRef, and then no rebuild happens.
    ''' </summary>
    Private Enum InitType
        SingleBlock
        AllBlocks
    End Enum

    Private initStatus As InitType = InitType.AllBlocks

    ''' <summary>
    ''' Rebuilds imgListBlocks and m_imageKeysDict together, so that each key's stored integer
    ''' matches the position where its image was added.
    ''' </summary>
    Private Sub InitImageList(ByVal b As eBlockViewType)
        Dim blockDef As SMBasicBlockDefinition
        Dim count As Integer
        Dim img As Icon

        Try
            Me.imgListBlocks.Images.Clear()
            Me.m_imageKeysDict.Clear()

            ' The header icon for the chosen view is stored under index 0, because count is still
            ' zero at this point.
            Select Case b
                Case eBlockViewType.AllObjects
                    img = SMDB.GetEmbeddedImageResource("[All Map Objects]", eResourceType.eIcon)
                    If img IsNot Nothing Then
                        Me.imgListBlocks.Images.Add(img)
                        Me.m_imageKeysDict.Add("[All Map Objects]", count)
                    End If

                Case eBlockViewType.Categories
                    img = SMDB.GetEmbeddedImageResource("[Block Category]", eResourceType.eIcon)
                    If img IsNot Nothing Then
                        Me.imgListBlocks.Images.Add(img)
                        Me.m_imageKeysDict.Add("[Block Category]", count)
                    End If
            End Select


            ' System blocks come first, and only those that already have an icon get an entry.
            ' Count is raised before each add, so with the header at 0 the first block image gets
            ' 1. Example: a header plus two system icons gives keys 0, 1 and 2.
            For Each blockDef In Me.ActiveSite.Database.BlockLibrary.Blocks.Values
                If blockDef.IsSystemBlock Then
                    If blockDef.Icon IsNot Nothing Then
                        img = blockDef.Icon
                        count += 1
                        Me.m_imageKeysDict.Add(blockDef.BlockName, count)
                        Me.imgListBlocks.Images.Add(img)
                    End If
                End If
            Next

            ' Every user block gets an entry. A missing icon is replaced with the embedded
            ' default, and that icon is stored on the definition, so the definition keeps it
            ' afterwards.
            For Each blockDef In Me.ActiveSite.Database.BlockLibrary.Blocks.Values
                If Not blockDef.IsSystemBlock Then
                    If blockDef.Icon IsNot Nothing Then
                        img = blockDef.Icon
                        count += 1

                        ' Hashtable.Add throws if the key is already present, and the catch below
                        ' then ends the rebuild.
                        Me.m_imageKeysDict.Add(blockDef.BlockName, count)
                        Me.imgListBlocks.Images.Add(img)
                    Else
                        img = SMDB.GetEmbeddedImageResource("[New Map Object]", eResourceType.eIcon)
                        blockDef.Icon = img
                        count += 1
                        Me.m_imageKeysDict.Add(blockDef.BlockName, count)
                        Me.imgListBlocks.Images.Add(img)
                    End If
                End If
            Next
        Catch ex As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the host database is Nothing. Otherwise Items is cleared and the library's
    ''' category values become the DataSource; a binding failure is reported rather than thrown.
    ''' </summary>
    Public Sub LoadBlockCategories()

        If Me.ActiveSite.Database IsNot Nothing Then

            Me.cboCategories.Items.Clear()

            Try
                Me.cboCategories.DataSource = Me.ActiveSite.Database.BlockLibrary.BlockCategories.Values
            Catch ex As Exception
                Me.m_zUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads one reference's definition onto the surface for editing. It switches the form to
    ''' SingleBlock mode, so later edits here do not rebuild the library tree.
    ''' </summary>
    Public Sub InitForSingleBlockRef(ByRef blkRef As SMBlockReference)

        Try
            If Me.ActiveSite.Database IsNot Nothing Then

                Me.initStatus = InitType.SingleBlock
                Dim selSet As SMSelection
                Dim obj As SMGraphicObject

                ' The definition's own items are gathered into a selection and passed to
                ' UpdateBlockDefinition against the surface site's database before anything is
                ' drawn.
                selSet = New SMSelection
                For Each obj In blkRef.BlockDef.GraphicItems
                    selSet.Add(obj)
                Next
                SMDeclarations.UpdateBlockDefinition(blkRef.BlockDef, selSet, Me.MapSurface1.ActiveSite.Database)

                ' The binding only shows BlockName. The edited text is applied to the definition
                ' and the library key in the text box's Validated event.
                Me.txtBlockName.DataBindings.Add(New Binding("Text", blkRef.BlockDef, "BlockName", False, DataSourceUpdateMode.Never))

                ' The surface is emptied before the definition's items are routed onto it, so only
                ' this block is shown.
                Me.MapSurface1.ActiveSite.Database.ClearGraphicObjects()

                Me.m_CurrentBlockDef = blkRef.BlockDef
                ' LastBounds holds the items' combined bounds before editing and is the basis for
                ' the zoom below.
                Me.m_CurrentBlockDef.LastBounds = Me.m_CurrentBlockDef.GraphicItems.GetBounds

                For Each obj In Me.m_CurrentBlockDef.GraphicItems
                    Me.MapSurface1.ActiveSite.Database.RoutAddedEntity(obj)
                Next

                ' Inflate adds 20 percent of the width and height on each side, so each grows by
                ' 40 percent. Example: bounds at (0,0) of size 10 by 5 become (-2,-1) of size 14
                ' by 7.
                Dim expandedRect As RectangleF = Me.m_CurrentBlockDef.LastBounds
                expandedRect.Inflate(0.2 * expandedRect.Width, 0.2 * expandedRect.Height)
                Me.MapSurface1.ZoomToRectangle(expandedRect, 0.1)
                Me.cboCategories.Text = Me.m_CurrentBlockDef.BlockCategory.Name
                ' Only eSimpleType shows as Simple, and every other type shows as Extended, which
                ' matches how the type combo handler maps the text back.
                If Me.m_CurrentBlockDef.Type = eBlockDefType.eSimpleType Then
                    Me.cboMapObjectType.Text = "Simple"
                Else
                    Me.cboMapObjectType.Text = "Extended"
                End If
            End If

        Catch ex As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one node for each distinct category name, then one child node for each block whose
    ''' category name has a node. The AllObjects case builds nothing.
    ''' </summary>
    Public Sub InitBlockLibrary(ByVal ebvtype As eBlockViewType)
        Dim blockDef As SMBasicBlockDefinition
        Dim usedCategoriesDict As Hashtable
        Dim blockCategory As SMBlockCategory
        Dim blocksDict As Hashtable
        Dim aCategoryNode, aBlockNode As SMBlockDefinitionTreeNode

        Try
            If Me.ActiveSite.Database IsNot Nothing Then

                Select Case ebvtype
                    Case eBlockViewType.AllObjects

                    Case eBlockViewType.Categories
                        usedCategoriesDict = New Hashtable
                        blocksDict = New Hashtable

                        usedCategoriesDict.Clear()

                        ' The image list is rebuilt first, so SetNodeImageIndex sees indexes that
                        ' match the current library.
                        Me.InitImageList(ebvtype)

                        For Each blockCategory In Me.ActiveSite.Database.BlockLibrary.BlockCategories.Values
                            ' Categories are keyed by name. A Nothing entry is skipped, and a
                            ' repeated name keeps the first node.
                            If blockCategory IsNot Nothing AndAlso _
                            Not usedCategoriesDict.ContainsKey(blockCategory.Name) Then
                                aCategoryNode = New SMBlockDefinitionTreeNode(blockCategory.Name, eBlockDefNodeType.eCategoryType)
                                aCategoryNode.NodeType = eBlockDefNodeType.eCategoryType
                                aCategoryNode.Text = blockCategory.Name
                                Me.SetNodeImageIndex(aCategoryNode, "[Block Category]")
                                aCategoryNode.Tag = blockCategory

                                blocksDict = New Hashtable
                                usedCategoriesDict.Add(blockCategory.Name, aCategoryNode)
                            End If
                        Next

                        ' Blocks with no category, or whose category name has no node, get no
                        ' node. Tag holds the definition, which DeleteBlockDef reads back from the
                        ' node.
                        For Each blockDef In Me.ActiveSite.Database.BlockLibrary.Blocks.Values
                            If blockDef IsNot Nothing AndAlso blockDef.BlockCategory IsNot Nothing Then
                                If usedCategoriesDict.ContainsKey(blockDef.BlockCategory.Name) Then
                                    aCategoryNode = DirectCast(usedCategoriesDict.Item(blockDef.BlockCategory.Name), SMBlockDefinitionTreeNode)
                                    If aCategoryNode IsNot Nothing Then
                                        aBlockNode = New SMBlockDefinitionTreeNode(blockDef.BlockName, eBlockDefNodeType.ePrimitiveType)
                                        aBlockNode.Text = blockDef.BlockName
                                        Me.SetNodeImageIndex(aBlockNode, blockDef.BlockName)
                                        aBlockNode.Tag = blockDef
                                        aCategoryNode.Nodes.Add(aBlockNode)
                                    End If
                                End If
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the key's index into both the normal and the selected image index. For an unknown
    ''' key, or on any error such as the map having been set to Nothing, it returns False and leaves
    ''' the node unchanged.
    ''' </summary>
    Private Function SetNodeImageIndex(ByRef aBlocknode As SMBlockDefinitionTreeNode, ByVal imageKey As String) As Boolean
        Try
            If Me.m_imageKeysDict.ContainsKey(imageKey) Then
                aBlocknode.ImageIndex = CInt(Me.m_imageKeysDict.Item(imageKey))
                aBlocknode.SelectedImageIndex = CInt(Me.m_imageKeysDict.Item(imageKey))

                Return True
            Else
                Return False
            End If
        Catch exp As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a non-system definition. SMDeclarations.DeleteBlockDefinition decides whether
    ''' deletion is allowed; on False the message treats the definition as in use and nothing is
    ''' removed. The library entry is removed by name only after that call succeeds.
    ''' </summary>
    Private Sub DeleteBlockDefinition(ByVal bdef As SMBasicBlockDefinition)
        Try
            If bdef Is Nothing Then Exit Sub
            If bdef IsNot Nothing Then
                If Not bdef.IsSystemBlock Then
                    If SMDeclarations.DeleteBlockDefinition(bdef, Me.ActiveSite.Database) Then
                        Me.ActiveSite.Database.BlockLibrary.Blocks.Remove(bdef.BlockName)
                        If initStatus = InitType.AllBlocks Then
                            Me.InitBlockLibrary(eBlockViewType.Categories)
                        End If
                    Else
                        MsgBox("You cannot delete Map Object Definitions that are in use.", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                Else
                    MsgBox("You cannot delete System Map Object Definitions.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub


    ''' <summary>
    ''' A primitive node deletes its whole definition, with the same checks as
    ''' DeleteBlockDefinition. An entity node removes one graphic item, keyed by the node's Tag
    ''' string, from the definition held in the parent node's Tag, then refits that definition and
    ''' its references.
    ''' </summary>
    Private Sub DeleteBlockDef(ByVal n As SMBlockDefinitionTreeNode)
        Dim aBlkDef, theCategoryBlockDef As SMBasicBlockDefinition
        Dim bounds, lastbounds As RectangleF
        Dim gpObj As SMGraphicObject
        Dim bdefToFixName As String
        Dim vec As SMVector
        Dim xScale, yScale As Single

        Try

            If n IsNot Nothing Then
                Select Case n.NodeType
                    Case eBlockDefNodeType.ePrimitiveType
                        If n.Tag IsNot Nothing Then
                            aBlkDef = n.Tag
                            If aBlkDef IsNot Nothing Then
                                If Not aBlkDef.IsSystemBlock Then
                                    If SMDeclarations.DeleteBlockDefinition(aBlkDef, Me.ActiveSite.Database) Then
                                        Me.ActiveSite.Database.BlockLibrary.Blocks.Remove(aBlkDef.BlockName)
                                        If initStatus = InitType.AllBlocks Then
                                            Me.InitBlockLibrary(eBlockViewType.Categories)
                                        End If
                                    Else
                                        MsgBox("You cannot delete Map Object Definitions that are in use.", MsgBoxStyle.Information)
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox("You cannot delete System Map Object Definitions.", MsgBoxStyle.Information)
                                    Exit Sub
                                End If
                            End If
                        End If
                    Case eBlockDefNodeType.eEntityType

                        If n.Tag IsNot Nothing Then
                            theCategoryBlockDef = n.Parent.Tag 'E.g "DN" is a category, then "DN" block table
                            If theCategoryBlockDef IsNot Nothing Then
                                ' At least two items are required, so at least one remains after
                                ' the removal.
                                If theCategoryBlockDef.GraphicItems.Count >= 2 Then
                                    If Not theCategoryBlockDef.IsSystemBlock Then
                                        bdefToFixName = n.Tag
                                        ' Bounds are taken before and after the removal. The new
                                        ' bounds give the definition's size, and the two locations
                                        ' give the vector that shifts the remaining items.
                                        lastbounds = SMDeclarations.GetBounds(theCategoryBlockDef.GraphicItems)
                                        theCategoryBlockDef.GraphicItems.RemoveByKey(bdefToFixName)

                                        bounds = SMDeclarations.GetBounds(theCategoryBlockDef.GraphicItems)
                                        theCategoryBlockDef.Size = New SizeF(bounds.Width, bounds.Height)

                                        ' The vector is built from the new bounds' location to the
                                        ' old one, and UpdateVector runs before it displaces each
                                        ' remaining item.
                                        vec = New SMVector(bounds.Location, lastbounds.Location)
                                        vec.UpdateVector()
                                        '// Now do the other necessaries(i.e displace the graphic objects' coordinates
                                        Dim subObject As SMGraphicObject
                                        For Each subObject In theCategoryBlockDef.GraphicItems.Items
                                            vec.DisplaceGraphicObject(subObject)
                                        Next

                                        'Find other entities that may be of the same block definition
                                        'and edit their offset.
                                        For Each gpObj In Me.ActiveSite.Database.ModelSpaceObjects.Values
                                            ' Each model-space block reference using this
                                            ' definition keeps its location but gets the new size
                                            ' times its own scales; names are compared without
                                            ' case under Option Compare Text. Example: new bounds
                                            ' of 4 by 2 with XScale 1.5 and YScale 2 give a 6 by 4
                                            ' rectangle.
                                            If TypeOf gpObj Is SMBlockReference Then
                                                If DirectCast(gpObj, SMBlockReference).BlockDef.BlockName = theCategoryBlockDef.BlockName Then

                                                    xScale = DirectCast(gpObj, SMBlockReference).XScale
                                                    yScale = DirectCast(gpObj, SMBlockReference).YScale

                                                    gpObj.Rectangle = New RectangleF(gpObj.Rectangle.X, gpObj.Rectangle.Y, bounds.Width * xScale, bounds.Height * yScale)
                                                    ' LastPosition is reset to the unchanged location,
                                                    ' so it matches the resized rectangle.
                                                    gpObj.LastPosition = gpObj.Rectangle.Location

                                                End If
                                            End If
                                        Next
                                    Else
                                        MsgBox("You cannot modify System Map Object Definitions.", MsgBoxStyle.Information)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        Catch exp As Exception
            m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the current definition's image and icon from a chosen file. The definition is fetched
    ''' again from the host library by name, and the tree is rebuilt in AllBlocks mode.
    ''' </summary>
    Private Sub btnBlockImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBlockImage.Click
        Dim sFname As String
        Dim bFromFile As Boolean
        Dim bdef As SMBasicBlockDefinition
        Dim btmap As Bitmap
        Dim blankicon As Icon
        Dim color As Color

        Try
            If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                With Me.GetImageDialog
                    .AddExtension = True
                    .CheckPathExists = True
                    .Filter = "Image Files(*.BMP;*.JPG;*.GIF;*.ICO)|*.BMP;*.JPG;*.GIF;*.ICO"
                    .DefaultExt = "bmp"
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    .Title = "Set Map Object Icon"
                    .RestoreDirectory = True

                    If .ShowDialog = DialogResult.OK Then
                        sFname = .FileName
                        bdef = ActiveSite.Database.BlockLibrary.GetBlockDef(Me.m_CurrentBlockDef.BlockName)
                        If bdef IsNot Nothing Then
                            ' This checks the file's extension for ".ico", ignoring case. Icon
                            ' files go through Icon, and every other file is loaded as a Bitmap.
                            If String.Compare(IO.Path.GetExtension(sFname), ".ico", StringComparison.OrdinalIgnoreCase) = 0 Then
                                blankicon = New Icon(sFname)
                                btmap = blankicon.ToBitmap
                                bFromFile = False
                            Else
                                ' The file bitmap is copied and then disposed at once, so the
                                ' image that is kept does not hold the file open.
                                Using fileBitmap As New Bitmap(sFname)
                                    btmap = New Bitmap(fileBitmap)
                                End Using
                                bFromFile = True
                            End If

                            If btmap IsNot Nothing Then
                                bdef.Image = btmap
                                ' The top-left pixel's colour becomes the transparent colour, so
                                ' an image whose corner shows its background loses that
                                ' background. The icon is built after this change, so it carries
                                ' the transparency too.
                                color = btmap.GetPixel(0, 0)
                                btmap.MakeTransparent(color)
                                bdef.Icon = Icon.FromHandle(btmap.GetHicon)
                                If Me.initStatus = InitType.AllBlocks Then
                                    Me.InitBlockLibrary(eBlockViewType.Categories)
                                End If
                            End If
                        End If
                    End If
                End With
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Touches only the host site's grid pen, which stays as it was when the pen is Nothing.
    ''' </summary>
    Private Sub frmBlockDefEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.m_InheritedFromParent = False

            If Me.ActiveSite IsNot Nothing Then
                If Me.ActiveSite.Database.GridPen IsNot Nothing Then
                    ' The host site's grid pen is switched to dash-dot-dot while this form is
                    ' open. Closing restores its previous style.
                    Me.m_originalGridDashStyle = Me.ActiveSite.Database.GridPen.DashStyle
                    Me.ActiveSite.Database.GridPen.DashStyle = DashStyle.DashDotDot
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the combo choice into the library's entry for the current definition. System blocks
    ''' are left unchanged, and a SelectedIndex of -1 (no item chosen) is ignored.
    ''' </summary>
    Private Sub cboMapObjectType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMapObjectType.SelectedIndexChanged
        Dim bdef As SMBasicBlockDefinition

        Try
            If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                bdef = Me.ActiveSite.Database.BlockLibrary.Blocks.Item(Me.m_CurrentBlockDef.BlockName)
                If bdef IsNot Nothing AndAlso Not bdef.IsSystemBlock Then
                    If Me.cboMapObjectType.SelectedIndex <> -1 Then
                        ' Under Option Compare Text this comparison ignores case. Any other item
                        ' text sets eExtendedType.
                        If Me.cboMapObjectType.Text = "Simple" Then
                            bdef.Type = eBlockDefType.eSimpleType
                        Else
                            bdef.Type = eBlockDefType.eExtendedType
                        End If
                    End If
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only checking the box asks for a colour; unchecking it changes nothing. The chosen colour is
    ''' shown on the button, made transparent in the definition's image, and the icon is then
    ''' regenerated from that image.
    ''' </summary>
    Private Sub chkTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTransparent.CheckedChanged
        Dim bdef As SMBasicBlockDefinition
        Try
            If Me.chkTransparent.Checked Then
                If Me.colDialogTransparencyKey.ShowDialog(Me) = DialogResult.OK Then
                    Me.btnTransparencyKey.BackColor = Me.colDialogTransparencyKey.Color
                    If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                        bdef = Me.ActiveSite.Database.BlockLibrary.Blocks.Item(Me.m_CurrentBlockDef.BlockName)
                        If bdef IsNot Nothing Then
                            ' bdef.Image must already be set, for example by btnBlockImage_Click;
                            ' otherwise this call fails and the handler reports it.
                            bdef.Image.MakeTransparent(Me.btnTransparencyKey.BackColor)
                            bdef.Icon = Icon.FromHandle(bdef.Image.GetHicon)
                        End If
                    End If
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the definition being edited, with the same checks as DeleteBlockDefinition.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Me.DeleteBlockDefinition(Me.m_CurrentBlockDef)
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' The old key is read from m_CurrentBlockDef and removed before bdef is renamed, because the
    ''' library is keyed by name. The entry is then added again under the new name.
    ''' </summary>
    Private Sub txtBlockName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBlockName.Validated
        Dim bdef As SMBasicBlockDefinition
        Dim validatedName As String

        Try
            If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                bdef = Me.ActiveSite.Database.BlockLibrary.Blocks.Item(Me.m_CurrentBlockDef.BlockName)
                If bdef IsNot Nothing Then
                    ' Surrounding spaces are dropped before validation, so the stored name has
                    ' none.
                    validatedName = Me.txtBlockName.Text.Trim
                    If SMDeclarations.IsValidBlockName(validatedName) = eBlockNameValidationCode.eValidationOK Then

                        Me.ActiveSite.Database.BlockLibrary.Blocks.Remove(Me.m_CurrentBlockDef.BlockName)
                        bdef.BlockName = validatedName
                        Me.ActiveSite.Database.BlockLibrary.Blocks.Add(validatedName, bdef)

                        If Me.initStatus = InitType.AllBlocks Then
                            Me.InitBlockLibrary(eBlockViewType.Categories)
                        End If
                    Else
                        ' On a failed check the library entry keeps its old name.
                        MsgBox("The name you entered either is a reserved name" & _
                        " or has illegal characters.", MsgBoxStyle.Information)
                    End If
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the trimmed text as a category of the host database and assigns it to the current
    ''' definition. Empty text or an unknown name changes nothing.
    ''' </summary>
    Private Sub cboCategories_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCategories.SelectedIndexChanged
        Dim blockCategory As SMBlockCategory

        Try
            If Len(Me.cboCategories.Text) > 0 Then
                blockCategory = Me.ActiveSite.Database.GetBlockCategory(Trim(Me.cboCategories.Text))
                If Me.m_CurrentBlockDef IsNot Nothing AndAlso blockCategory IsNot Nothing Then
                    Me.m_CurrentBlockDef.BlockCategory = blockCategory
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the current block at the origin of the host database and then closes the form.
    ''' Simple blocks take their width and height from the two numeric boxes, and other types use
    ''' the size stored in the library. The form closes even when no name is set.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bdef As SMBasicBlockDefinition
        Dim refpt As New PointF(0, 0)
        Dim size As SizeF

        Try
            If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                bdef = Me.ActiveSite.Database.BlockLibrary.GetBlockDef(Me.m_CurrentBlockDef.BlockName)
                size = Me.ActiveSite.Database.BlockLibrary.GetBlockSize(Me.m_CurrentBlockDef.BlockName)
                If bdef IsNot Nothing Then
                    If bdef.Type = eBlockDefType.eSimpleType Then
                        Me.ActiveSite.Database.InsertBlock(Me.m_CurrentBlockDef.BlockName, refpt, Convert.ToSingle(Me.numUDWidth.Value), Convert.ToSingle(Me.numUDHeight.Value))
                    Else
                        Me.ActiveSite.Database.InsertBlock(Me.m_CurrentBlockDef.BlockName, refpt, size.Width, size.Height)
                    End If
                End If
            End If

            Me.Close()
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the image key map and closes the form. If the surface changed, its entities are then
    ''' written into the current definition. Modified ends True only when there were entities to
    ''' write; an empty surface leaves it False.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.m_imageKeysDict = Nothing
            Me.Close()
            If Me.m_bMapModified Then
                Me.Modified = True
                Dim selSet As SMSelection
                selSet = Me.MapSurface1.GetAllDrawingEntities
                If selSet Is Nothing OrElse selSet.Count = 0 Then
                    Me.Modified = False
                    Exit Sub
                End If
                If Me.m_CurrentBlockDef IsNot Nothing Then
                    SMDeclarations.UpdateBlockDefinition(Me.m_CurrentBlockDef, selSet, Me.MapSurface1.ActiveSite.Database)
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    Private Sub frmBlockDefEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            If Me.ActiveSite IsNot Nothing Then
                If Me.ActiveSite.Database.GridPen IsNot Nothing Then
                    ' This restores the style the pen had before the form opened.
                    Me.ActiveSite.Database.GridPen.DashStyle = Me.m_originalGridDashStyle
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as chkTransparent_CheckedChanged, but only while the box is already checked,
    ''' so another colour can be picked.
    ''' </summary>
    Private Sub btnTransparencyKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransparencyKey.Click
        Dim bdef As SMBasicBlockDefinition
        Try
            If Me.chkTransparent.Checked Then
                If Me.colDialogTransparencyKey.ShowDialog(Me) = DialogResult.OK Then
                    Me.btnTransparencyKey.BackColor = Me.colDialogTransparencyKey.Color
                    If Len(Me.m_CurrentBlockDef.BlockName) > 0 Then
                        bdef = Me.ActiveSite.Database.BlockLibrary.Blocks.Item(Me.m_CurrentBlockDef.BlockName)
                        If bdef IsNot Nothing Then
                            bdef.Image.MakeTransparent(Me.btnTransparencyKey.BackColor)
                            bdef.Icon = Icon.FromHandle(bdef.Image.GetHicon)
                        End If
                    End If
                End If
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletions count as changes for btnExit_Click.
    ''' </summary>
    Private Sub MapSurface1_DeletionPerformed(ByVal ds As Object) Handles MapSurface1.DeletionPerformed
        Try
            Me.m_bMapModified = True
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Surface changes are only flagged here; the definition itself is updated on exit.
    ''' </summary>
    Private Sub MapSurface1_MapModified(ByVal ds As Object) Handles MapSurface1.MapModified
        Try
            Me.m_bMapModified = True
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Create buttons work only when MapEditModeMGR last published Edit mode. A String tag is
    ''' passed to the surface as the command, and tags of other types are ignored.
    ''' </summary>
    Private Sub CtlDrawingToolbar1_CreateCommand(ByVal ButtonTagValue As Object) Handles CtlDrawingToolbar1.CreateCommand
        Try
            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.Edit Then
                If TypeOf ButtonTagValue Is String Then
                    Me.MapSurface1.CreateCommand(CStr(ButtonTagValue))
                End If
            Else
                MessageBox.Show("Please unlock drawing to perform edits", "Unlock Drawing", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' Any command in progress is reset, and the block is looked up in the surface site's library
    ''' and inserted at its stored size. It then becomes the only selected object, and the surface
    ''' is put into insert-block status. Cursor.Position is in screen coordinates.
    ''' </summary>
    Private Sub CtlDrawingToolbar1_InsertMapObject(ByVal MapObjectKey As String) Handles CtlDrawingToolbar1.InsertMapObject
        Dim bDef As SMBasicBlockDefinition

        Try
            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.Edit Then
                Me.MapSurface1.ResetInprogress()
                bDef = Me.MapSurface1.ActiveSite.Database.BlockLibrary.Blocks(MapObjectKey)

                If bDef IsNot Nothing Then
                    Me.MapSurface1.InsertedMapObject = Me.MapSurface1.ActiveSite.Database.InsertBlock(MapObjectKey, New PointF(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y), bDef.Size.Width, bDef.Size.Height)
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.clear()
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.Add(Me.MapSurface1.InsertedMapObject)
                    Me.MapSurface1.MapStatus = eMapStatus.eInsertBlockCommand
                    Exit Sub
                End If
            Else
                MessageBox.Show("Please unlock drawing to perform edits", "Unlock Drawing", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch exp As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(exp, True)
        End Try
    End Sub

    ''' <summary>
    ''' When the form is first shown, a pan is simulated before the zoom to extents.
    ''' </summary>
    Private Sub InsertBlockDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            'Zoom extents
            Me.MapSurface1.SimulatePan()
            Me.MapSurface1.ZoomExtentsNew()
        Catch ex As Exception
            Me.m_zUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
