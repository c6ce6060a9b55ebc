' Builds and drives a Windows Forms drawing toolbar for a map editor: a fixed set of drop-down
' buttons for control zone boundaries, pipes and primitive shapes, followed by buttons and
' drop-down menus generated from a list of block definitions. AddCreateButtons is the single
' rebuild path; it clears buttons and images, lays out the fixed drop-downs and then calls
' SetToolbarButtons to append the block-driven part, and the two share the image list and its
' running index. AddNewBlockDef and both UpdateBlocksToolbar overloads change the definition list
' and then rebuild, so ClientDB must be set before a rebuild for its central type and translations
' to apply. Clicks on menu items and buttons become CreateCommand, InsertMapObject or
' SelectionFilter events for the host. Option Compare Text makes every = and Like string test in
' the file case-insensitive.
Option Compare Text
#Region "Imports"
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit

#End Region

''' <summary>
''' Implements IMapTranslation through TranslateMapItem, which also supplies every translated menu
''' caption built here.
''' </summary>
Public Class ctlDrawingToolbar
    Inherits ctlBasicToolbar
    Implements IMapTranslation

#Region "Private Declarations"
    ''' <summary>
    ''' Every Try block in the class reports through this one handler, always with True as the
    ''' second argument.
    ''' </summary>
    Private ReadOnly m_UnExHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlCreateToolbar")
    ''' <summary>
    ''' Backing list for MapObjectButtonTagsDict; it holds SMBasicBlockDefinition objects whose
    ''' order sets button and menu order within each group.
    ''' </summary>
    Private m_MapObjects As New ArrayList
    Private m_ImageList As New ImageList
    ''' <summary>
    ''' Must equal the number of images already in m_ImageList, because each button takes its
    ''' ImageIndex from it just before it is incremented; AddCreateButtons resets it and clears the
    ''' list together.
    ''' </summary>
    Private m_ImageIndex As Integer = 0

#Region "EventHandlers"
    ''' <summary>
    ''' Published edit modes arrive at SetMapEditMode through the Handles clause; the insertion
    ''' check in MapObjectInsertButton_Clicked reads MapEditModeMGR.LastPublishedEditMode.
    ''' </summary>
    Private WithEvents m_MapEditMode As New MapEditModeMGR
#End Region
    ''' <summary>
    ''' Read only while the toolbar is rebuilt and when captions are translated; changing it does
    ''' not refresh existing buttons until AddCreateButtons runs again.
    ''' </summary>
    Private m_HCDB As IFenlazoCentralDatabase
    Private mnuCon As New System.Windows.Forms.ContextMenu
#End Region

    Public Sub New()

        ' Starts at 28 by 28; the first rebuild in AddCreateButtons changes it to 26 by 26.
        ButtonSize = New System.Drawing.Size(28, 28)
        ' Covers clicks on button bodies; drop-down entries raise their events through per-item
        ' handlers attached by the builders.
        AddHandler ButtonClick, AddressOf ctlDrawingToolbar_ButtonClicked
        ' Replaces whatever entries the base class put in its configure menu with a single item
        ' routed to OnConfigureToolbars.
        ConfigureToolbarsMenu.MenuItems.Clear()
        ConfigureToolbarsMenu.MenuItems.Add(New MenuItem("Configure Toolbars", AddressOf OnConfigureToolbars))

    End Sub

    '''''''''''''''''''**************SMVIEWCONTROL EVENTS AND PROPERTIES GROUP*************************'''''''''''''''
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_HCDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_HCDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans the executing assembly's manifest resources in order and returns the first whose name
    ''' matches the Like pattern "*." + name + ".bmp"; for "Pipes" the pattern is *.Pipes.bmp,
    ''' matching a resource such as MyAsm.Res.Pipes.bmp. A name containing ?, #, * or [ is read as
    ''' pattern syntax. With no match, or after a handled error, it returns a blank 32 by 32 bitmap
    ''' rather than Nothing.
    ''' </summary>
    Protected Function LoadBitmap(ByVal strBitmapName As String) As Bitmap

        Try

            Dim objAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim strAssembly As String = objAssembly.GetName.Name.ToString()
            Dim arNames As String() = objAssembly.GetManifestResourceNames()
            Dim I As Integer
            For I = 0 To arNames.GetUpperBound(0)
                If arNames(I) Like ("*." + strBitmapName) + ".bmp" Then
                    Dim objStream As IO.Stream = objAssembly.GetManifestResourceStream(arNames(I))
                    Dim objBitmap As New Bitmap(objStream)
                    Return objBitmap
                End If
            Next


            Return New Bitmap(32, 32)
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
            Return New Bitmap(32, 32)
        End Try
    End Function

    ''' <summary>
    ''' Same Like search with ".ico", but it returns Nothing when nothing matches or an error is
    ''' handled, so SetToolbarButtons checks for Nothing before adding the icon to the image list.
    ''' </summary>
    Protected Function LoadIcon(ByVal strBitmapName As String) As Icon
        Try
            Dim objAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim strAssembly As String = objAssembly.GetName.Name.ToString()
            Dim arNames As String() = objAssembly.GetManifestResourceNames()
            Dim I As Integer
            For I = 0 To arNames.GetUpperBound(0)
                If arNames(I) Like ("*." + strBitmapName) + ".ico" Then
                    Dim objStream As IO.Stream = objAssembly.GetManifestResourceStream(arNames(I))
                    Dim objBitmap As New Icon(objStream)
                    Return objBitmap
                End If
            Next

            Return Nothing
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
            Return Nothing
        End Try
    End Function

    Public Event CreatePipe(ByVal sender As Object)
    Public Event CreateControlZone(ByVal sender As Object)
    Public Event CreateCommand(ByVal sender As Object)
    Public Event InsertMapObject(ByVal strBlockName As String)
    Public Event SelectionFilter()

    ''' <summary>
    ''' Handles the Primitives entries and forwards a command string as CreateCommand; an empty Tag
    ''' or caption raises nothing.
    ''' </summary>
    Private Sub CommandButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not sender Is Nothing Then
                ' SMExtendedMenuItem must be tested first because it is also a MenuItem (the
                ' builders place it in MenuItem arrays); otherwise its caption, not its Tag, would
                ' become the command.
                If TypeOf sender Is SMExtendedMenuItem Then
                    Dim mnuItem As SMExtendedMenuItem = CType(sender, SMExtendedMenuItem)
                    Dim strTag As String = CType(mnuItem.Tag, String)
                    If Len(strTag) > 0 Then
                        RaiseEvent CreateCommand(strTag)
                    End If
                ElseIf TypeOf sender Is System.Windows.Forms.MenuItem Then
                    Dim mnuItem As MenuItem = CType(sender, MenuItem)
                    ' Plain MenuItems carry no Tag command, so the trimmed caption is used, and
                    ' that caption is the translated text from TranslateMapItem.
                    Dim strTag As String = Trim(mnuItem.Text)
                    If Len(strTag) > 0 Then
                        RaiseEvent CreateCommand(strTag)
                    End If
                End If
            End If

        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the owner-drawn entries built by SetToolbarButtons; it acts only when the Tag is a
    ''' block definition with a non-empty name.
    ''' </summary>
    Private Sub MapObjectInsertButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not sender Is Nothing Then
                If TypeOf sender Is SMExtendedMenuItem Then
                    Dim mnuItem As SMExtendedMenuItem = CType(sender, SMExtendedMenuItem)
                    If TypeOf mnuItem.Tag Is SMBasicBlockDefinition Then
                        Dim objBlockDef As SMBasicBlockDefinition = CType(mnuItem.Tag, SMBasicBlockDefinition)
                        Dim strTag As String = objBlockDef.BlockName
                        If Len(strTag) > 0 Then
                            ' Insertions from the menus are raised only while the last
                            ' published edit mode is eView, the edit mode its hosts insert in.
                            ' A click in any other mode does nothing.
                            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.eView Then
                                RaiseEvent InsertMapObject(strTag)
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises the boundary command held in Tag, such as Create Controller Boundary; it has no Try
    ''' block of its own, so an exception here reaches the menu's click dispatch.
    ''' </summary>
    Private Sub CreateBoundary_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            If TypeOf sender Is SMExtendedMenuItem Then
                Dim mnuItem As SMExtendedMenuItem = CType(sender, SMExtendedMenuItem)
                Dim strTag As String = CType(mnuItem.Tag, String)
                If Len(strTag) > 0 Then
                    RaiseEvent CreateCommand(strTag)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Receives the three pipe entries and forwards their Tag text, for example Create Pressurized
    ''' Lateral, as CreateCommand; senders that are not SMExtendedMenuItem are ignored.
    ''' </summary>
    Private Sub CreatePipeButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not sender Is Nothing Then
                If TypeOf sender Is SMExtendedMenuItem Then
                    Dim mnuItem As SMExtendedMenuItem = CType(sender, SMExtendedMenuItem)
                    Dim strTag As String = CType(mnuItem.Tag, String)
                    If Len(strTag) > 0 Then
                        RaiseEvent CreateCommand(strTag)
                    End If
                End If
            End If

        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Handles clicks on a button body. Block definition Tags come from the controller zone buttons
    ''' made by SetToolbarButtons, and the two block drop-downs have Tag Nothing and are skipped.
    ''' </summary>
    Private Sub ctlDrawingToolbar_ButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Try
            If Not sender Is Nothing Then
                If Not e.Button.Tag Is Nothing Then
                    If TypeOf e.Button.Tag Is SMBasicBlockDefinition Then
                        Dim objBlockDef As SMBasicBlockDefinition = CType(e.Button.Tag, SMBasicBlockDefinition)
                        If Not objBlockDef Is Nothing Then
                            ' This path raises the insertion without the edit-mode check that
                            ' the drop-down menu entries apply.
                            RaiseEvent InsertMapObject(objBlockDef.BlockName)
                        End If
                    ElseIf TypeOf e.Button.Tag Is String Then
                        ' The fixed drop-downs are tagged Control Zones, Pipes and Primitives, so
                        ' clicking their bodies falls through here and raises nothing; only
                        ' Selection Filter, in any letter case, is acted on.
                        Dim strTAg As String = CStr(e.Button.Tag)
                        If Len(strTAg) > 0 Then
                            If strTAg = "Selection Filter" Then
                                RaiseEvent SelectionFilter()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Splits each manifest resource name on dots and compares only its last two parts with name
    ''' plus extension, so "Pipes" with rtIcon matches X.Y.Pipes.ico but not X.Y.OldPipes.ico.
    ''' Unlike LoadIcon the comparison is plain equality, so spaces and brackets in the name are
    ''' literal; a name that itself contains a dot can never match, since only one part precedes the
    ''' extension.
    ''' </summary>
    Private Function DefaultToolbarButtonImage(ByVal strBitmapName As String, ByVal rt As eResourceType) As Object
        Try

            Dim objAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim strAssembly As String = objAssembly.GetName.Name.ToString()
            Dim arNames As String() = objAssembly.GetManifestResourceNames()

            Dim I As Integer
            For I = 0 To arNames.GetUpperBound(0)
                Dim strNameParts() As String = Split(arNames(I), ".", -1, CompareMethod.Text)
                Dim strDesiredName As String

                If rt = eResourceType.rtBitmap Then
                    strDesiredName = strNameParts(strNameParts.GetUpperBound(0) - 1) + "." + strNameParts(strNameParts.GetUpperBound(0))
                    If strDesiredName = (strBitmapName & ".bmp") Then
                        Dim objStream As System.IO.Stream = objAssembly.GetManifestResourceStream(arNames(I))
                        Dim objBitmap As New Bitmap(objStream)
                        If Not objBitmap Is Nothing Then
                            ' Magenta pixels become transparent, so that colour shows the
                            ' background when drawn.
                            objBitmap.MakeTransparent(Color.Magenta)

                            Return objBitmap
                        End If
                    End If
                Else
                    strDesiredName = strNameParts(strNameParts.GetUpperBound(0) - 1) + "." + strNameParts(strNameParts.GetUpperBound(0))
                    If strDesiredName = (strBitmapName & ".ico") Then
                        Dim objStream As System.IO.Stream = objAssembly.GetManifestResourceStream(arNames(I))
                        Dim objicon As New Icon(objStream)
                        If Not objicon Is Nothing Then
                            Return objicon
                        End If
                    End If
                End If
            Next
            ' The fallback is a blank 32 by 32 Bitmap even when an icon was requested;
            ' AddCreateButtons uses TryCast to Icon, gets Nothing and adds no image.
            Return New Bitmap(32, 32)
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
            Return New Bitmap(32, 32)
        End Try
    End Function

    ''' <summary>
    ''' Adds a definition only if the list holds none equal to it, then rebuilds the whole toolbar;
    ''' a repeated call with the same object changes nothing and skips the rebuild.
    ''' </summary>
    Public Sub AddNewBlockDef(ByVal oblk As SMBasicBlockDefinition)
        Try
            If Not MapObjectButtonTagsDict Is Nothing AndAlso Not MapObjectButtonTagsDict.Contains(oblk) Then
                MapObjectButtonTagsDict.Add(oblk)
                AddCreateButtons()
            End If
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    Public Sub SetMyColorTheme()
        Try
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts the current definitions into three keyed collections by category name, then appends
    ''' one push button per controller-zone definition, a separator and two drop-down buttons whose
    ''' owner-drawn menus list the other two groups. Categories not named in the tests are left out.
    ''' Collection keys are block names, so two definitions with the same name raise an error on
    ''' Add; the handler catches it and the rest of this method is skipped.
    ''' </summary>
    Private Sub SetToolbarButtons()
        Try
            Dim CZs As New Collection
            Dim FCs As New Collection
            Dim unassignedFCs As New Collection

            Dim db As SMBasicBlockDefinition
            For Each db In MapObjectButtonTagsDict
                Dim strCat As String = db.BlockCategory.Name
                ' Sprinkler and remote control valve categories become direct push buttons; on a
                ' standard central the VIH definition alone is skipped, and with no ClientDB every
                ' one is kept.
                If (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_VIHSPRINKLERS) OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_OTHERSPRINKLERS) _
                    OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_REMOTECONTROLVALVES) Then
                    If Not ClientDB Is Nothing Then
                        If ClientDB.CentralType = eFenlazoCentralTypes.eStandard_Central Then
                            If db.BlockName = SMDeclarations.SYSTEM_BLOCKDEFNAME_VIH Then
                                ' Jumping to the label just before Next acts as a continue,
                                ' skipping the Add for this definition.
                                GoTo ContinueForEachLoop
                            Else
                                CZs.Add(db, db.BlockName, Nothing, Nothing)
                            End If

                        Else
                            CZs.Add(db, db.BlockName, Nothing, Nothing)
                        End If
                    Else
                        CZs.Add(db, db.BlockName, Nothing, Nothing)
                    End If
                ElseIf (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS) OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_WATERSOURCES) OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_DATARETRIEVALUNITS) _
                OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_WEATHERSTATIONS) OrElse (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_LOCATIONS) Then
                    ' On any central other than CIM, water sources and data retrieval units
                    ' are dropped entirely. The field controller, weather station and VSX
                    ' definitions are also dropped from their categories. With no ClientDB,
                    ' every definition is kept.
                    If Not ClientDB Is Nothing AndAlso ClientDB.CentralType <> eFenlazoCentralTypes.eCIM_Central Then
                        If String.Compare(db.BlockCategory.Name, SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_DATARETRIEVALUNITS, True) = 0 OrElse String.Compare(db.BlockCategory.Name, SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_WATERSOURCES, True) = 0 Then
                            GoTo ContinueForEachLoop
                        ElseIf String.Compare(db.BlockName, SMDeclarations.SYSTEM_BLOCKDEFNAME_FIELDCONTROLLER, True) <> 0 AndAlso String.Compare(db.BlockName, SMDeclarations.SYSTEM_BLOCKDEFNAME_WEATHERSTATION, True) <> 0 _
                        AndAlso String.Compare(db.BlockName, SMDeclarations.SYSTEM_BLOCKDEFNAME_VSX, True) <> 0 Then
                            FCs.Add(db, db.BlockName, Nothing, Nothing)
                        End If
                    Else
                        FCs.Add(db, db.BlockName, Nothing, Nothing)
                    End If
                ElseIf (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_FLOWMETERS) Then
                    FCs.Add(db, db.BlockName, Nothing, Nothing)

                ElseIf (strCat = SMDeclarations.SYSTEM_BLOCKCATEGORYNAME_UNASSIGNED) Then
                    unassignedFCs.Add(db, db.BlockName, Nothing, Nothing)
                End If


ContinueForEachLoop:
            Next


            'Now Add All The Controller Zones
            Dim objToolBarButton As ToolBarButton
            Dim CZimage As Icon
            For Each db In CZs
                ' The button carries the definition in Tag, which ctlDrawingToolbar_ButtonClicked
                ' turns into InsertMapObject; the caption is cleared and the name appears only as
                ' the tooltip.
                objToolBarButton = New ToolBarButton(db.BlockName)
                objToolBarButton.Style = ToolBarButtonStyle.PushButton
                objToolBarButton.Text = ""


                objToolBarButton.Tag = db
                CZimage = db.Icon
                ' A definition without an icon gets no ImageIndex and m_ImageIndex is left
                ' unchanged, keeping it aligned with the image list count.
                If Not CZimage Is Nothing Then
                    m_ImageList.Images.Add(CZimage)
                    objToolBarButton.ImageIndex = m_ImageIndex
                    m_ImageIndex = m_ImageIndex + 1
                End If
                objToolBarButton.ToolTipText = db.BlockName
                Buttons.Add(objToolBarButton)
            Next
            'Now Create A Separator Button
            objToolBarButton = New ToolBarButton
            objToolBarButton.Style = ToolBarButtonStyle.Separator
            Buttons.Add(objToolBarButton)
            objToolBarButton = New ToolBarButton("Other Irrigation Equipment")
            objToolBarButton.Style = ToolBarButtonStyle.DropDownButton
            objToolBarButton.Text = ""
            objToolBarButton.Tag = Nothing
            objToolBarButton.ToolTipText = ""

            ' LoadIcon returns Nothing on no match, in which case this drop-down shows no picture.
            CZimage = LoadIcon("OtherIrrigationEquipment")
            If Not CZimage Is Nothing Then
                m_ImageList.Images.Add(CZimage)
                objToolBarButton.ImageIndex = m_ImageIndex
                m_ImageIndex = m_ImageIndex + 1
            End If
            Dim menuItems As New ArrayList
            For Each db In FCs
                ' Owner drawing hands sizing and painting to MeasureMenuHandler and
                ' DrawMenuHandler, and the Tag lets both the painter and
                ' MapObjectInsertButton_Clicked reach the definition.
                Dim objmenuitem As New SMExtendedMenuItem(db.BlockName, New EventHandler(AddressOf MapObjectInsertButton_Clicked))
                objmenuitem.OwnerDraw = True
                AddHandler objmenuitem.DrawItem, AddressOf DrawMenuHandler
                AddHandler objmenuitem.MeasureItem, AddressOf MeasureMenuHandler
                objmenuitem.Tag = db
                menuItems.Add(objmenuitem)
            Next
            ' Declaring an upper bound of Count - 1 gives exactly Count slots; with no definitions
            ' the array is zero-length and the menu is attached but empty.
            Dim newArray(menuItems.Count - 1) As SMExtendedMenuItem
            menuItems.CopyTo(newArray, 0)
            Dim objcontextmenu As New ContextMenu
            objcontextmenu.MenuItems.AddRange(newArray)

            objToolBarButton.DropDownMenu = objcontextmenu


            Buttons.Add(objToolBarButton)

            objToolBarButton = New ToolBarButton("Unassigned Map Objects")
            objToolBarButton.Style = ToolBarButtonStyle.DropDownButton
            objToolBarButton.Text = ""
            objToolBarButton.Tag = Nothing
            objToolBarButton.ToolTipText = ""

            CZimage = LoadIcon("allblockdefinitions")
            If Not CZimage Is Nothing Then
                m_ImageList.Images.Add(CZimage)
                objToolBarButton.ImageIndex = m_ImageIndex
                m_ImageIndex = m_ImageIndex + 1
            End If
            ' Reusing the list is harmless because its items were already copied into newArray.
            menuItems.Clear()
            For Each db In unassignedFCs
                Dim objmenuitem As New SMExtendedMenuItem(db.BlockName, New EventHandler(AddressOf MapObjectInsertButton_Clicked))
                objmenuitem.OwnerDraw = True
                AddHandler objmenuitem.DrawItem, AddressOf DrawMenuHandler
                AddHandler objmenuitem.MeasureItem, AddressOf MeasureMenuHandler
                objmenuitem.Tag = db
                menuItems.Add(objmenuitem)
            Next
            Dim tmpArray(menuItems.Count - 1) As SMExtendedMenuItem
            menuItems.CopyTo(tmpArray, 0)
            Dim objcontextmenu1 As New ContextMenu
            objcontextmenu1.MenuItems.AddRange(tmpArray)

            objToolBarButton.DropDownMenu = objcontextmenu1
            Buttons.Add(objToolBarButton)
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each owner-drawn entry to 18 pixels high and to its text width in the toolbar's font
    ''' plus 25, so a caption measuring 75 pixels gives an entry 100 wide; the 25 matches the text
    ''' offset in DrawMenuHandler, leaving room for the 18-pixel icon. A Nothing sender gets a width
    ''' of 40.
    ''' </summary>
    Private Sub MeasureMenuHandler(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
        Try
            e.ItemHeight = 18
            If sender IsNot Nothing Then
                Dim objmenuItem As MenuItem = CType(sender, MenuItem)
                e.ItemWidth = CInt(e.Graphics.MeasureString(objmenuItem.Text, Font).Width) + 25
            Else
                e.ItemWidth = 40
            End If

        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Paints one entry: for bounds at (0, 0) sized 100 by 18, rc becomes (2, 2) sized 96 by 14,
    ''' the 18 by 18 image is drawn at (7, 1) and so ends at X 25, and the caption starts at (25, 2)
    ''' in the toolbar's font.
    ''' </summary>
    Private Sub DrawMenuHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Try
            Dim objGraphics As Graphics = e.Graphics
            Dim objmenuItem As SMExtendedMenuItem = CType(sender, SMExtendedMenuItem)
            Dim objBlockDef As SMBasicBlockDefinition = Nothing
            Dim objimage As Icon
            If objmenuItem.Tag IsNot Nothing Then
                objBlockDef = CType(objmenuItem.Tag, SMBasicBlockDefinition)
                objimage = objBlockDef.Icon
            Else
                objimage = CType(DefaultToolbarButtonImage("[New Map Object]", eResourceType.rtIcon), Icon)
            End If


            Dim rc As New Rectangle(e.Bounds.Location.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)
            Dim knownfgBrush As SolidBrush = Nothing
            Dim bkBrush As SolidBrush = Nothing
            Dim fgBrush As Brush
            ' set the brushes
            If knownfgBrush Is Nothing Then
                knownfgBrush = New SolidBrush(e.ForeColor)
            ElseIf Not knownfgBrush.Color.Equals(e.ForeColor) Then
                knownfgBrush.Dispose()
                knownfgBrush = New SolidBrush(e.ForeColor)
            End If

            ' Selected entries get a light blue fill with highlight text; all others get a white
            ' fill with the item's fore colour.
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                fgBrush = SystemBrushes.HighlightText
                bkBrush = New SolidBrush(Color.LightBlue)
            Else
                bkBrush = New SolidBrush(Color.White)

                fgBrush = knownfgBrush
            End If
            Dim parentFont As Font = CType(Me.Font, Font)

            e.DrawBackground()


            e.Graphics.FillRectangle(bkBrush, rc)
            If Not objimage Is Nothing Then
                objGraphics.DrawImage(objBlockDef.Image, rc.X + 5, rc.Y - 1, 18, 18)
            Else
                ' Without an image, an outlined 18 by 18 box marks the icon slot.
                objGraphics.DrawRectangle(SystemPens.ControlDarkDark, New Rectangle(rc.X + 5, rc.Y - 1, 18, 18))
            End If
            e.Graphics.DrawString(CType(objmenuItem, MenuItem).Text, parentFont, fgBrush, e.Bounds.X + 25, e.Bounds.Y + 2)

            e.DrawFocusRectangle()

            ' Both solid brushes are created on each paint and disposed here; the system brush
            ' used for selected text is not disposed.
            bkBrush.Dispose()
            knownfgBrush.Dispose()
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SetEnableDisableForCZMenuItems()
    End Sub
    ''' <summary>
    ''' Full rebuild: layout is suspended, buttons and images are cleared and the index reset, the
    ''' image list is fixed at 18 by 18 with 32-bit colour, then a separator and the three fixed
    ''' drop-downs are added in the order of Names before SetToolbarButtons appends the block part.
    ''' ResumeLayout sits in Finally so layout resumes even after a handled error.
    ''' </summary>
    Public Sub AddCreateButtons()
        Try
            SuspendLayout()
            Dim strItemName As String
            m_ImageIndex = 0
            Buttons.Clear()
            m_ImageList.Images.Clear()
            m_ImageList.ImageSize = New Size(18, 18)
            Me.m_ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            ButtonSize = New Size(26, 26)

            'Now Create A Separator Button
            Dim objToolBarButton As New ToolBarButton
            objToolBarButton.Style = ToolBarButtonStyle.Separator
            Buttons.Add(objToolBarButton)

            ' The Select Case below matches these literal strings, so renaming one here without
            ' its Case leaves that button unbuilt; the same strings serve as the button Tags and
            ' as the resource names of their icons.
            Dim Names() As String = {"Control Zones", "Pipes", "Primitives"}


            Dim arR() As String
            arR = Names
            For Each strItemName In arR
                Dim imageIcon As Icon
                objToolBarButton = New ToolBarButton(strItemName)
                objToolBarButton.Tag = strItemName
                objToolBarButton.Text = ""
                objToolBarButton.Style = ToolBarButtonStyle.DropDownButton
                Select Case strItemName
                    Case "Pipes"
                        imageIcon = TryCast(DefaultToolbarButtonImage("Pipes", eResourceType.rtIcon), Icon)

                        If Not imageIcon Is Nothing Then
                            m_ImageList.Images.Add(imageIcon)
                            objToolBarButton.ImageIndex = m_ImageIndex
                            m_ImageIndex = m_ImageIndex + 1
                        End If

                        ' Captions come from translation keys, but the commands raised are the
                        ' fixed English Tags, so the host receives the same command whatever the
                        ' display language.
                        Dim DistributionPipe As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRDISTPI_19"), New EventHandler(AddressOf CreatePipeButton_Clicked))
                        Dim PressurizedLateral As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRPSILAT_20"), New EventHandler(AddressOf CreatePipeButton_Clicked))

                        Dim NonPressurizedLateral As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRNONPSILAT_21"), New EventHandler(AddressOf CreatePipeButton_Clicked))
                        DistributionPipe.Tag = "Create Distribution Pipe"
                        PressurizedLateral.Tag = "Create Pressurized Lateral"
                        NonPressurizedLateral.Tag = "Create Non-Pressurized Lateral"
                        Dim contextmenu1 As New ContextMenu(New MenuItem() {DistributionPipe, PressurizedLateral, NonPressurizedLateral})

                        objToolBarButton.DropDownMenu = contextmenu1

                        objToolBarButton.ToolTipText = ""
                        Buttons.Add(objToolBarButton)
                    Case "Control Zones"
                        imageIcon = TryCast(DefaultToolbarButtonImage("Control Zones", eResourceType.rtIcon), Icon)

                        If Not imageIcon Is Nothing Then
                            m_ImageList.Images.Add(imageIcon)
                            objToolBarButton.ImageIndex = m_ImageIndex
                            m_ImageIndex = m_ImageIndex + 1
                        End If

                        Dim ctlZoneMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRCTBND_16"), New EventHandler(AddressOf CreateBoundary_Clicked))
                        Dim locGroupMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRLGBND_17"), New EventHandler(AddressOf CreateBoundary_Clicked))

                        ctlZoneMenuItem.Tag = "Create Controller Boundary"
                        locGroupMenuItem.Tag = "Create Location Group Boundary"
                        Dim boundaryMenu As ContextMenu
                        ' The separator and the ManagementGroup entry appear only when ClientDB is
                        ' set to a CIM central at the time of the rebuild.
                        If Not ClientDB Is Nothing AndAlso ClientDB.CentralType = eFenlazoCentralTypes.eCIM_Central Then
                            Dim mnuItemDash As New MenuItem("-")
                            Dim mGFeature As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRMGFEA_18"), New EventHandler(AddressOf CreateBoundary_Clicked))
                            mGFeature.Tag = "Create ManagementGroup Feature"
                            boundaryMenu = New ContextMenu(New MenuItem() {ctlZoneMenuItem, locGroupMenuItem, mnuItemDash, mGFeature})
                        Else
                            boundaryMenu = New ContextMenu(New MenuItem() {ctlZoneMenuItem, locGroupMenuItem})
                        End If
                        objToolBarButton.DropDownMenu = boundaryMenu

                        objToolBarButton.ToolTipText = ""
                        Buttons.Add(objToolBarButton)
                    Case "Primitives"
                        imageIcon = TryCast(DefaultToolbarButtonImage("Primitives", eResourceType.rtIcon), Icon)

                        If Not imageIcon Is Nothing Then
                            m_ImageList.Images.Add(imageIcon)
                            objToolBarButton.ImageIndex = m_ImageIndex
                            m_ImageIndex = m_ImageIndex + 1
                        End If

                        Dim rectangleMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRRECT_22"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim circleMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRCIRC_23"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim NPolygonMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRNPOLY_24"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim mnuCon0 As New SMExtendedMenuItem("-")
                        Dim shapeLineMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRLINE_25"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim PolylineMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CROPPOLY_26"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim closedPolylineMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRCLPOLY_27"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim curveMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRCURVE_28"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim closedCurveMenuItem As New SMExtendedMenuItem(TranslateMapItem("TBARS_CRCLCURVE_29"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim mnuCon2 As New SMExtendedMenuItem("-")
                        ' These two are plain MenuItems, so CommandButton_Clicked raises their
                        ' trimmed translated caption as the command; with no ClientDB that caption
                        ' is the translation key itself.
                        Dim shapeFontItem As New MenuItem(TranslateMapItem("TBARS_CRTEXT_30"), New EventHandler(AddressOf CommandButton_Clicked))
                        Dim shapeFontTextBlockItem As New MenuItem(TranslateMapItem("TBARS_CRTEXTBLK_31"), New EventHandler(AddressOf CommandButton_Clicked))
                        rectangleMenuItem.Tag = "Create Rectangle"
                        circleMenuItem.Tag = "Create Circle"
                        NPolygonMenuItem.Tag = "Create N-Sided Polygon"
                        shapeLineMenuItem.Tag = "Create Line"
                        PolylineMenuItem.Tag = "Create Open Polyline"
                        closedPolylineMenuItem.Tag = "Create Closed Polyline"
                        curveMenuItem.Tag = "Create Curve"
                        closedCurveMenuItem.Tag = "Create Closed Curve"
                        shapeFontItem.Text = TranslateMapItem("TBARS_CRTEXT_30")
                        shapeFontTextBlockItem.Text = TranslateMapItem("TBARS_CRTEXTBLK_31")

                        Dim contextmenu1 As New ContextMenu(New MenuItem() {rectangleMenuItem, circleMenuItem, NPolygonMenuItem, mnuCon0, shapeLineMenuItem, PolylineMenuItem, closedPolylineMenuItem,
                                                                    curveMenuItem, closedCurveMenuItem, mnuCon2, shapeFontItem, shapeFontTextBlockItem})
                        objToolBarButton.DropDownMenu = contextmenu1

                        objToolBarButton.ToolTipText = ""

                        Buttons.Add(objToolBarButton)
                        'Now Create A Separator Button
                        objToolBarButton = New ToolBarButton
                        objToolBarButton.Style = ToolBarButtonStyle.Separator
                        Buttons.Add(objToolBarButton)
                End Select
                ' Assigned on each pass; the same ImageList object later receives the images
                ' SetToolbarButtons adds, so their indexes continue from here.
                Me.ImageList = m_ImageList
            Next
            SetToolbarButtons()
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        Finally
            ResumeLayout()
        End Try


    End Sub

    ''' <summary>
    ''' Copies the definitions in SortedValuesByCat order into a fresh list that drives the rebuild.
    ''' Clear empties the previous list object itself, so any outside reference to it, such as a
    ''' list handed in through MapObjectButtonTagsDict, is emptied too. A Nothing database leaves
    ''' the toolbar unchanged.
    ''' </summary>
    Public Sub UpdateBlocksToolbar(ByVal db As SMDB)
        Try
            If Not db Is Nothing Then
                Dim BlockDefs As New ArrayList
                Dim objBlockDefinition As SMBasicBlockDefinition
                For Each objBlockDefinition In db.BlockLibrary.Blocks.SortedValuesByCat

                    BlockDefs.Add(objBlockDefinition)

                Next
                MapObjectButtonTagsDict.Clear()
                MapObjectButtonTagsDict = BlockDefs
                AddCreateButtons()
            End If
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the SMDB overload, reading the block library through the site's database; a Nothing
    ''' site leaves the toolbar unchanged.
    ''' </summary>
    Public Sub UpdateBlocksToolbar(ByVal ste As SMSite)
        Try
            If Not ste Is Nothing Then
                Dim BlockDefs As New ArrayList
                Dim objBlockDefinition As SMBasicBlockDefinition
                For Each objBlockDefinition In ste.Database.BlockLibrary.Blocks.SortedValuesByCat

                    BlockDefs.Add(objBlockDefinition)

                Next
                MapObjectButtonTagsDict.Clear()
                MapObjectButtonTagsDict = BlockDefs
                AddCreateButtons()
            End If
        Catch ex As Exception
            Me.m_UnExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Setting this replaces the list without rebuilding; AddCreateButtons must run afterwards for
    ''' the toolbar to show it, and AddNewBlockDef adds nothing while it is Nothing.
    ''' </summary>
    Public Property MapObjectButtonTagsDict() As ArrayList
        Get
            Return m_MapObjects
        End Get
        Set(ByVal Value As ArrayList)
            m_MapObjects = Value
        End Set
    End Property

#Region "EventHandler"
    Private Sub SetMapEditMode(ByVal CurrentMapEditMode As eMapHostApplicationMode) Handles m_MapEditMode.PublishMapEditMode
        Try
        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "Translations"
    ''' <summary>
    ''' Returns the ClientDB translation when one is set and otherwise the key unchanged, so
    ''' TBARS_CRRECT_22 becomes the caption itself; any exception yields an empty string, giving a
    ''' blank caption that CommandButton_Clicked would ignore.
    ''' </summary>
    Public Function TranslateMapItem(key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not ClientDB Is Nothing Then
                Return ClientDB.TranslateMapItem(key)
            Else
                Return key

            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

End Class
